' Prints the map on a chosen A-series sheet and splits one parcel of a property along a polyline
' the user has drawn. Helpers cover parcel area, millimetre-to-printer conversion, header
' placement and the on-screen scale. All of it works on shared form state: unitsPerMM converts
' millimetres, SkalaMPerUnit holds the screen scale, and
' Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra) is the parcel to split. lavOpdeling reads the
' polyline from punkterNE (map coordinates) and punkterXY (the same points on screen, at the same
' indices) and looks up parcel membership in bmpJordstykkerIndividuelleFarver. It then replaces
' the parcel by its pieces and fills in their areas through beregnJordstykkeAreal.
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the paper layout chosen in FormPrint to PrintDocument1, then lets the user pick a
    ''' printer and prints. The layout text must be exactly two space-separated words, size then
    ''' orientation: "A3 liggende" gives a 297×420 mm sheet in landscape. Any other word count
    ''' leaves size and orientation as they were, and an unknown size word still sets the
    ''' orientation.
    ''' </summary>
    Private Sub PrintEfterValg()

        FormPrint.setVars()

        Dim arrPapirStr() As String
        arrPapirStr = FormPrint.cbPapirlayout.Text.Split(" ")
        If arrPapirStr.Length() = 2 Then
            Select Case arrPapirStr(0)
                Case "A4"
                    ' PaperSize takes hundredths of an inch, so unitsPerMM is used here as the
                    ' per-millimetre factor. Ceiling rounds up, so the sheet is never smaller than
                    ' its nominal size; the sizes are given portrait, and Landscape rotates them.
                    Dim A4 As PaperSize = New Printing.PaperSize("PaperA4", CInt(Math.Ceiling(210 * unitsPerMM)), CInt(Math.Ceiling(297 * unitsPerMM)))
                    ' The size is set both on the printer defaults and on the document, because
                    ' the print dialog below is seeded from PrinterSettings.
                    PrintDocument1.PrinterSettings.DefaultPageSettings.PaperSize = A4
                    PrintDocument1.DefaultPageSettings.PaperSize = A4
                Case "A3"
                    Dim A3 As PaperSize = New Printing.PaperSize("PaperA3", CInt(Math.Ceiling(297 * unitsPerMM)), CInt(Math.Ceiling(420 * unitsPerMM)))
                    PrintDocument1.PrinterSettings.DefaultPageSettings.PaperSize = A3
                    PrintDocument1.DefaultPageSettings.PaperSize = A3
                Case "A2"
                    Dim A2 As PaperSize = New Printing.PaperSize("PaperA2", CInt(Math.Ceiling(420 * unitsPerMM)), CInt(Math.Ceiling(594 * unitsPerMM)))
                    PrintDocument1.PrinterSettings.DefaultPageSettings.PaperSize = A2
                    PrintDocument1.DefaultPageSettings.PaperSize = A2
                Case "A1"
                    Dim A1 As PaperSize = New Printing.PaperSize("PaperA1", CInt(Math.Ceiling(594 * unitsPerMM)), CInt(Math.Ceiling(840 * unitsPerMM)))
                    PrintDocument1.PrinterSettings.DefaultPageSettings.PaperSize = A1
                    PrintDocument1.DefaultPageSettings.PaperSize = A1
            End Select
            ' Any second word other than "liggende" gives portrait.
            If arrPapirStr(1) = "liggende" Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
        End If
        ' The dialog starts from the document's settings and writes them back only on OK;
        ' cancelling prints nothing.
        PrintDialog1.PrinterSettings = PrintDocument1.PrinterSettings
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
            PrintDocument1.Print()
        End If
    End Sub
    ''' <summary>
    ''' Returns the parcel's area: the trapezoid formula per ring, outer rings added and holes
    ''' subtracted, then scaled from the projection plane by the squared scale factor.
    ''' </summary>
    Private Function beregnJordstykkeAreal(jordstykke As Jordstykke) As Double
        Dim jAreal As Double = 0
        'Beregning af polygonens areal. Ydre ringe lægges til, indre ringe trækkes fra.
        For u = 0 To jordstykke.Polygon.Length - 1
            Dim kordinatAreal As Double = 0
            ' Stops one short of the last point, so each ring must repeat its first point at the
            ' end. The sign depends on direction, hence Math.Abs. For example, the ring
            ' (0,0),(100,0),(100,100),(0,100),(0,0) sums to −10000, so 10000 is added for an outer
            ' ring or subtracted for a hole.
            For i = 0 To jordstykke.Polygon(u).Punkter.Length - 2
                kordinatAreal += ((jordstykke.Polygon(u).Punkter(i + 1).E - jordstykke.Polygon(u).Punkter(i).E) * (jordstykke.Polygon(u).Punkter(i + 1).N + jordstykke.Polygon(u).Punkter(i).N)) / 2
            Next
            If jordstykke.Polygon(u).Indrering = False Then
                jAreal += Math.Abs(kordinatAreal)
            Else
                jAreal -= Math.Abs(kordinatAreal)
            End If
        Next
        'Arealet er beregnet i et plant koordinatsystem. Det skal nu korrigeres til kuglen:
        Dim ArealKorrektion As Double = 0.9996 / Math.Cos((jordstykke.Polygon(0).Punkter(0).E - 500000) / 6378137)
        jAreal = jAreal / (ArealKorrektion * ArealKorrektion)
        ' CInt rounds to a whole number (banker's rounding at .5) although the return type is
        ' Double.
        Return CInt(jAreal)
    End Function
    ''' <summary>
    ''' Converts a layout x in millimetres to printer units. When the sheet is more than 10 mm wider
    ''' than FormPrint.papirBredde, no correction is applied; otherwise the printable area's left
    ''' offset is subtracted.
    ''' </summary>
    Public Function MM2PrinterX(mm As Double) As Integer
        If PrintDocument1.DefaultPageSettings.PaperSize.Width > (FormPrint.papirBredde + 10) * unitsPerMM Then
            Return CInt(mm * unitsPerMM)
        Else
            Return CInt(mm * unitsPerMM - PrintDocument1.DefaultPageSettings.PrintableArea.Left) ' Der korrigeres for printerens margin
        End If
    End Function
    ''' <summary>
    ''' Same rule vertically: compares the sheet height with FormPrint.papirHoejde and subtracts
    ''' PrintableArea.Top.
    ''' </summary>
    Public Function MM2PrinterY(mm As Double) As Integer
        If PrintDocument1.DefaultPageSettings.PaperSize.Height > (FormPrint.papirHoejde + 10) * unitsPerMM Then
            Return CInt(mm * unitsPerMM)
        Else
            Return CInt(mm * unitsPerMM - PrintDocument1.DefaultPageSettings.PrintableArea.Top) ' Der korrigeres for printerens margin
        End If
    End Function
    ''' <summary>
    ''' Finds the y (in the units of papirHoejde) where the header text starts, subtracting from the
    ''' usable height each block stacked below it. With no logo, no bygning and two properties:
    ''' papirHoejde − PrintBundMargin − 31 − 2 − 20 − 6 − 8 − 3.
    ''' </summary>
    Public Function BeregnHovedStartY() As Integer
        Dim Y As Integer = FormPrint.papirHoejde - PrintBundMargin
        If Logofil.Length > 0 AndAlso File.Exists(NorvoTiasti & "\" & Logofil) Then
            ' Image.FromFile keeps the file locked until the image is disposed, so it is released
            ' right after its size is read.
            Dim img As Image = Image.FromFile(Path.Combine(NorvoTiasti, Logofil))
            ' Logo height follows Logobredde at the image's aspect ratio, with at least 25
            ' reserved. Logobredde 40 with a 400×100 px image gives 10, so 25 is used; the Double
            ' is converted implicitly into the Integer Y.
            Y -= Math.Max(Logobredde * img.Height / img.Width, 25)
            img.Dispose()
            img = Nothing
        Else
            ' Fixed space when Logofil is empty or the file is missing.
            Y -= 31
        End If
        If Not bygning Is Nothing Then Y -= 5
        Y -= 2
        Y -= Ejendom.Length * 10
        Y -= 6
        Y -= 8
        Y -= 3 ' Placer tekst ikke helt nede
        Return Y
    End Function
    ''' <summary>
    ''' Fires once: disabling itself first stops repeat ticks, then it opens the settings through
    ''' the button when visIndstillinger is set.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If visIndstillinger Then btnIndstillinger.PerformClick()
    End Sub
    Private Sub btnOptagAfstand_Click(sender As Object, e As EventArgs) Handles btnOptagAfstand.Click
        SkiftOrdre("optagafstand1")
    End Sub
    Private Sub btnZoomTastMaalforhold_Click(sender As Object, e As EventArgs) Handles btnZoomTastMaalforhold.Click
        ' Clears the current command before asking.
        SkiftOrdre("")
        Dim strMaalforhold As String
        ' Repeats until the answer is a number or empty; InputBox returns "" on Cancel, which ends
        ' without zooming.
        Do
            strMaalforhold = InputBox("Zoom til målforhold 1:", "Zoom til indtastet målforhold", "25000")
        Loop Until strMaalforhold = "" Or IsNumeric(strMaalforhold)
        If IsNumeric(strMaalforhold) Then
            ' A scale of 1:N means N/1000 metres per millimetre, divided by unitsPerMM for metres
            ' per drawing unit; 25000 gives 25 m per mm. CInt rounds a decimal entry. The WMS
            ' layer is dropped and the graphics rebuilt at the new scale.
            SkalaMPerUnit = CInt(strMaalforhold) / 1000 / unitsPerMM
            fjernWMS()
            danGrafik()
            panelTegning.Invalidate()
            skrivMaalforholdIStatus()
        End If
    End Sub
    ''' <summary>
    ''' Inverse of the zoom formula: SkalaMPerUnit·unitsPerMM·1000 gives N back. A zero scale, for
    ''' example from entering "0", blanks the label.
    ''' </summary>
    Private Sub skrivMaalforholdIStatus()
        If SkalaMPerUnit > 0 Then
            ToolStripStatusLabel1.Text = "Aktuelt målforhold på skærm er ca. 1:" & CInt(SkalaMPerUnit * unitsPerMM * 1000).ToString()
        Else
            ToolStripStatusLabel1.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Splits the parcel along punkterNE. It first builds a line graph from the parcel's rings plus
    ''' the polyline pieces lying inside it, then traces every face by walking from line to line.
    ''' Each outer face becomes a new parcel that replaces the original, holes are attached, and
    ''' areas are recomputed. A self-crossing polyline, or a walk that cannot continue, stops with a
    ''' message.
    ''' </summary>
    Private Sub lavOpdeling()
        Dim pixelColor As Color
        Dim skaering As Boolean = False

        ' Tests only non-adjacent segment pairs (u starts at i+2), so shared vertices of
        ' neighbouring segments are not counted; fewer than 4 points have no such pair. A result
        ' with E and N above 0.1 is treated as a crossing.
        If punkterNE.Length >= 4 Then
            For i = 0 To punkterNE.Length - 4 'Kontrollerer alle skæringer mellem linjerne i den tegnede polylinje
                For u = i + 2 To punkterNE.Length - 2
                    Dim skaeringPunkt As Punkt = beregnSkaering(punkterNE(i), punkterNE(i + 1), punkterNE(u), punkterNE(u + 1))
                    If skaeringPunkt.E > 0.1 And skaeringPunkt.N > 0.1 Then
                        skaering = True
                    End If
                Next
            Next
        End If
        If skaering = True Then
            MsgBox("Skærende polylinjer understøttes ikke i denne funktion")
        Else
            Dim linjer() As Linje
            ' Indexed like punkterSkaering (0 to 1000): True means the polyline piece from that
            ' point to the next lies inside the parcel and becomes a dividing line.
            Dim bFladeSkalOpdeles(1000) As Boolean 'Hvis en flade skal opdeles, angives værdien True ellers False
            Dim iSkaering As Integer = -1 'ArrayIndex
            Dim iLinje As Integer = 0 'Det antal linjer der er defineret i arrayet linjer
            punkterSkaering = Nothing

            'Først laves en komplet linjeoversigt
            For iPolygon = 0 To Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon.Length - 1
                If iPolygon = 0 Then
                    ' The first ring sets the upper bound to Length−2, one line per consecutive
                    ' point pair; each later ring adds Length−1 more. iLinje counts filled lines
                    ' and matches linjer.Length.
                    ReDim linjer(Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Punkter.Length - 2)
                Else
                    ReDim Preserve linjer(linjer.Length + (Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Punkter.Length - 2))
                End If

                For i = 0 To Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Punkter.Length - 2

                    iLinje += 1

                    linjer(iLinje - 1).Punkt1 = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Punkter(i)
                    linjer(iLinje - 1).Punkt2 = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Punkter(i + 1)
                    linjer(iLinje - 1).FladeTilVenstre = 1
                    linjer(iLinje - 1).FladeTilHoejre = 0
                    linjer(iLinje - 1).ErDelAfIndreRing = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Polygon(iPolygon).Indrering

                Next
            Next

            'For hvert linjestykke på bundlinjen udføres følgende:
            For iBundlinjepunkter = 0 To punkterNE.Length - 2
                ' The colour-coded bitmap holds the property index in green and the parcel index
                ' in blue at each screen pixel. The segment start, looked up at punkterXY, is
                ' inside the parcel when both match.
                pixelColor = bmpJordstykkerIndividuelleFarver.GetPixel(punkterXY(iBundlinjepunkter).X, punkterXY(iBundlinjepunkter).Y)
                Dim iEjd As Integer = pixelColor.G
                Dim iJd As Integer = pixelColor.B
                If iEjd = ejendomIDFra And iJd = jordstykkeIDFra Then
                    iSkaering += 1
                    ReDim Preserve punkterSkaering(iSkaering)
                    punkterSkaering(iSkaering) = punkterNE(iBundlinjepunkter)
                    bFladeSkalOpdeles(iSkaering) = True
                End If

                Dim iSkaeringStart As Integer = iSkaering
                'jeg skal beregne alle skæringer på bundlinjen(mellem to punkter, herefter skal de ordnes efter distance til punkterNE(iBundlinjepunkter)
                For iLinjerForOpdeling = 0 To iLinje - 1
                    Dim S As Punkt = beregnSkaering(linjer(iLinjerForOpdeling).Punkt1, linjer(iLinjerForOpdeling).Punkt2, punkterNE(iBundlinjepunkter), punkterNE(iBundlinjepunkter + 1))
                    ' A zero E or N is taken as no crossing.
                    If S.E <> 0 And S.N <> 0 Then
                        iSkaering += 1
                        ReDim Preserve punkterSkaering(iSkaering)
                        punkterSkaering(iSkaering).E = S.E
                        punkterSkaering(iSkaering).N = S.N
                        'Der oprettes nu en ny linje der starter i det nye punkt
                        iLinje += 1
                        ReDim Preserve linjer(iLinje - 1)
                        linjer(iLinje - 1).Punkt1 = punkterSkaering(iSkaering)
                        linjer(iLinje - 1).Punkt2 = linjer(iLinjerForOpdeling).Punkt2
                        linjer(iLinje - 1).FladeTilHoejre = linjer(iLinjerForOpdeling).FladeTilHoejre
                        linjer(iLinje - 1).FladeTilVenstre = linjer(iLinjerForOpdeling).FladeTilVenstre

                        linjer(iLinjerForOpdeling).Punkt2 = punkterSkaering(iSkaering) 'Den nuværende linje(iLinjerForOpdeling) afsluttes ved det nye punkt
                        linjer(iLinje - 1).ErDelAfIndreRing = False
                        linjer(iLinjerForOpdeling).ErDelAfIndreRing = False
                    End If
                Next

                ' Exchange sort of this segment's crossings by squared distance from its start, so
                ' they follow the direction of travel. A recorded inside start point stays in
                ' front at iSkaeringStart.
                If iSkaering > iSkaeringStart + 1 Then
                    For iSone1 = iSkaeringStart + 1 To iSkaering - 1
                        For iSone2 = iSone1 + 1 To iSkaering
                            If ((punkterSkaering(iSone1).E - punkterNE(iBundlinjepunkter).E) ^ 2 + (punkterSkaering(iSone1).N - punkterNE(iBundlinjepunkter).N) ^ 2) > ((punkterSkaering(iSone2).E - punkterNE(iBundlinjepunkter).E) ^ 2 + (punkterSkaering(iSone2).N - punkterNE(iBundlinjepunkter).N) ^ 2) Then
                                Dim t As Punkt = punkterSkaering(iSone1)
                                punkterSkaering(iSone1) = punkterSkaering(iSone2)
                                punkterSkaering(iSone2) = t
                            End If
                        Next
                    Next
                End If

                ' Toggles inside/outside at each crossing. A point is flagged when it is the first
                ' overall, when the previous one was unflagged, or when it already was (the inside
                ' start). With the start inside and crossings c1, c2: c1 is False and c2 True, so
                ' start→c1 is inside and c1→c2 outside. The last flag carries into the next
                ' segment.
                For iPolylinjerForOpdeling = iSkaeringStart + 1 To iSkaering
                    If iPolylinjerForOpdeling = 0 OrElse bFladeSkalOpdeles(iPolylinjerForOpdeling - 1) = False OrElse bFladeSkalOpdeles(iPolylinjerForOpdeling) = True Then
                        bFladeSkalOpdeles(iPolylinjerForOpdeling) = True
                    Else
                        bFladeSkalOpdeles(iPolylinjerForOpdeling) = False
                    End If
                Next
            Next
            'Nu er alle skæringer fundet og ordnet. Der oprettes linjer mellem skæringspunkterne, hvor bFladeSkalOpdeles() = True. Punkt1=punkterSkaering(index-1), Punkt2=punkterSkaering(index), FladeTilHoejre = 1 og FladeTilVenstre=1

            If iSkaering > 0 Then
                ' Each flagged point is joined to the next by a line with both faces open, so one
                ' dividing line borders both pieces it separates.
                For u = 1 To iSkaering
                    If bFladeSkalOpdeles(u - 1) = True Then
                        ReDim Preserve linjer(linjer.Length)
                        iLinje += 1
                        linjer(iLinje - 1).Punkt1 = punkterSkaering(u - 1)
                        linjer(iLinje - 1).Punkt2 = punkterSkaering(u)

                        linjer(iLinje - 1).FladeTilHoejre = 1
                        linjer(iLinje - 1).FladeTilVenstre = 1
                    End If
                Next
            End If

            'Hver linje har en flade til venstre og en flade til højre. Fladerne findes ved at følge linjerne fra linje til linje, indtil startpunktet nås igen.
            Dim Polygon() As Polygon

            Dim iLinjeSoeg As Integer = -1

            'Der holdes øje med de linjer, der allerede er brugt som del af en anden flade.
            If Not linjer Is Nothing Then
                For iLinjeStart = 0 To linjer.Length - 1
                    ' Every line with an untraced left face starts a new face. The face begins
                    ' marked as a hole and becomes outer once any line not from an inner ring is
                    ' used.
                    If linjer(iLinjeStart).FladeTilVenstre = 1 Then
                        If Polygon Is Nothing Then
                            ReDim Polygon(0)
                        Else

                            ReDim Preserve Polygon(Polygon.Length)
                        End If
                        iLinjeSoeg = Polygon.Length - 1
                        Polygon(iLinjeSoeg).Indrering = True
                        ReDim Preserve Polygon(iLinjeSoeg).Punkter(1)
                        Polygon(iLinjeSoeg).Punkter(0) = linjer(iLinjeStart).Punkt1
                        Polygon(iLinjeSoeg).Punkter(1) = linjer(iLinjeStart).Punkt2
                        linjer(iLinjeStart).FladeTilVenstre = 2 'Denne siden er herefter fundet
                        'Der ledes efter en linje, der starter eller slutter i det sidste punkt, og hvor fladen på den side stadig kan søges
                        Dim iSoeg As Integer = 1 'Der er udfyldt værdier i 0 og 1
                        Dim bErDelAfIndreRing As Boolean = linjer(iLinjeStart).ErDelAfIndreRing
                        If bErDelAfIndreRing = False Then Polygon(iLinjeSoeg).Indrering = False
' Walk step: from the last point, consider lines leaving forward (start here, left open) or
' backward (end here, right open). The one with the largest BeregnVinkel value below 360 wins, and
' −100 lets any value win.
search:
                        Dim bestlinje As Integer = -1
                        Dim bestVinkelTilBaglaens As Double = -100
                        Dim vinkel As Double
                        Dim bestFlade As Integer = 0
                        For i2 = 0 To linjer.Length - 1
                            If Polygon(iLinjeSoeg).Punkter(iSoeg).E = linjer(i2).Punkt1.E And Polygon(iLinjeSoeg).Punkter(iSoeg).N = linjer(i2).Punkt1.N And linjer(i2).FladeTilVenstre = 1 Then
                                vinkel = BeregnVinkel(Polygon(iLinjeSoeg).Punkter(iSoeg - 1), Polygon(iLinjeSoeg).Punkter(iSoeg), linjer(i2).Punkt2)
                                If vinkel > bestVinkelTilBaglaens And vinkel < 360 Then
                                    bestVinkelTilBaglaens = vinkel
                                    bestlinje = i2
                                    bestFlade = 2
                                End If
                            End If
                            If Polygon(iLinjeSoeg).Punkter(iSoeg).E = linjer(i2).Punkt2.E And Polygon(iLinjeSoeg).Punkter(iSoeg).N = linjer(i2).Punkt2.N And linjer(i2).FladeTilHoejre = 1 Then
                                vinkel = BeregnVinkel(Polygon(iLinjeSoeg).Punkter(iSoeg - 1), Polygon(iLinjeSoeg).Punkter(iSoeg), linjer(i2).Punkt1)
                                If vinkel > bestVinkelTilBaglaens And vinkel < 360 Then
                                    bestVinkelTilBaglaens = vinkel
                                    bestlinje = i2
                                    bestFlade = 1
                                End If
                            End If
                        Next
                        iSoeg += 1
                        ReDim Preserve Polygon(iLinjeSoeg).Punkter(iSoeg)
                        ' With no continuation the sub leaves here before Ejendom is touched, so
                        ' the parcel stays whole.
                        If bestFlade = 0 Then
                            MsgBox("Ups")
                            Exit Sub
                        End If
                        If bestFlade = 2 Then
                            Polygon(iLinjeSoeg).Punkter(iSoeg) = linjer(bestlinje).Punkt2
                            linjer(bestlinje).FladeTilVenstre = 2
                        End If
                        If bestFlade = 1 Then
                            Polygon(iLinjeSoeg).Punkter(iSoeg) = linjer(bestlinje).Punkt1
                            linjer(bestlinje).FladeTilHoejre = 2
                        End If
                        If linjer(bestlinje).ErDelAfIndreRing = False Then Polygon(iLinjeSoeg).Indrering = False

                        ' The face is closed when the newest point equals the start exactly. Exact
                        ' comparison works because points are copied from line ends, not
                        ' recomputed, and the ring ends with its start repeated, as
                        ' beregnJordstykkeAreal expects.
                        If Polygon(iLinjeSoeg).Punkter(0).E = Polygon(iLinjeSoeg).Punkter(iSoeg).E And Polygon(iLinjeSoeg).Punkter(0).N = Polygon(iLinjeSoeg).Punkter(iSoeg).N Then 'Punktet er sammenfaldende med startpunktet
                        Else
                            GoTo search
                        End If
                    End If
                Next
                'Hver ydre polygon bliver et nyt jordstykke med det oprindelige jordstykkes oplysninger. Det oprindelige jordstykke fjernes herefter.
                Dim Afdeling(Polygon.Length - 1) As Integer
                For i = 0 To Polygon.Length - 1
                    If Polygon(i).Indrering = False Then
                        ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length)
                        ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 1).Polygon(0)
                        Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 1).Polygon(0) = Polygon(i)
                        Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 1).Matrikelnr = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Matrikelnr
                        Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 1).Ejerlavsnavn = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Ejerlavsnavn
                        Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 1).OprindeligEjendomID = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).OprindeligEjendomID
                        ' New parcels are appended after the original, so removing the original
                        ' shifts each down by one. With 3 parcels, splitting parcel 1 into two
                        ' adds them at 3 and 4, which become 2 and 3.
                        Afdeling(i) = Ejendom(ejendomIDFra).Jordstykke.Length - 2 'Jordstykkets index, efter at det oprindelige jordstykke er fjernet
                    End If
                Next
                ' Removes the original parcel by shifting later ones down and trimming the array.
                ' Areal is not copied, so new parcels start at 0.
                For i = jordstykkeIDFra To Ejendom(ejendomIDFra).Jordstykke.Length - 2
                    Ejendom(ejendomIDFra).Jordstykke(i) = Ejendom(ejendomIDFra).Jordstykke(i + 1)
                Next
                ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 2)
                danGrafik()

                'De indre ringe tilføjes det jordstykke, hvis ydre polygon omslutter dem
                For i = 0 To Polygon.Length - 1
                    If Polygon(i).Indrering = True Then
                        Dim hoejreEllerVenstre As Integer = 0
                        Dim start As Punkt 'Den nye linje
                        start = Polygon(i).Punkter(0)
                        ' The test line runs from 10000 left to 10000 right of the hole's first
                        ' point, tilted by 0.001 in N.
                        start.E -= 10000
                        start.N += 0.001
                        Dim ende As Punkt
                        ende = Polygon(i).Punkter(0)
                        ende.E += 10000
                        ende.N -= 0.001
                        For u = 0 To Polygon.Length - 1
                            Dim skaeringEjendomV As Integer = 0 'Skal tjekkes for modulus 2
                            Dim skaeringEjendomH As Integer = 0
                            If Polygon(u).Indrering = False Then
                                For i2 = 0 To Polygon(u).Punkter.Length - 2
                                    ' Only edges whose ends lie on opposite sides of the point's N
                                    ' count. Odd crossing counts both left and right of the point
                                    ' mean it is inside that outer face; if none match, the hole
                                    ' goes to parcel 0.
                                    If Math.Sign(Polygon(u).Punkter(i2).N - Polygon(i).Punkter(0).N) <> Math.Sign(Polygon(u).Punkter(i2 + 1).N - Polygon(i).Punkter(0).N) Then
                                        Dim P As Punkt = beregnSkaering(Polygon(u).Punkter(i2), Polygon(u).Punkter(i2 + 1), start, ende)
                                        If P.E < Polygon(i).Punkter(0).E Then
                                            skaeringEjendomV += 1
                                        Else
                                            skaeringEjendomH += 1
                                        End If
                                    End If
                                Next
                            End If

                            If skaeringEjendomV Mod 2 = 1 And skaeringEjendomH Mod 2 = 1 Then
                                hoejreEllerVenstre = Afdeling(u)
                            End If
                        Next
                        ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(hoejreEllerVenstre).Polygon(Ejendom(ejendomIDFra).Jordstykke(hoejreEllerVenstre).Polygon.Length)
                        Ejendom(ejendomIDFra).Jordstykke(hoejreEllerVenstre).Polygon(Ejendom(ejendomIDFra).Jordstykke(hoejreEllerVenstre).Polygon.Length - 1) = Polygon(i)
                    End If
                Next
                ' ArealEfter is rebuilt over all parcels of the property. Only areas below 0.1
                ' (the new parcels) are computed, after holes are attached so that they are
                ' subtracted.
                Ejendom(ejendomIDFra).ArealEfter = 0
                For i = 0 To Ejendom(ejendomIDFra).Jordstykke.Length - 1

                    If Ejendom(ejendomIDFra).Jordstykke(i).Areal < 0.1 Then Ejendom(ejendomIDFra).Jordstykke(i).Areal = beregnJordstykkeAreal(Ejendom(ejendomIDFra).Jordstykke(i))
                    Ejendom(ejendomIDFra).ArealEfter += Ejendom(ejendomIDFra).Jordstykke(i).Areal
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the WMS layer, rebuilds the graphics and repaints.
    ''' </summary>
    Private Sub llLaesWMSIgen_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llLaesWMSIgen.LinkClicked
        indlaesWMS()
        danGrafik()
        panelTegning.Invalidate()
    End Sub

End Class
