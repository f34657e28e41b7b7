' Handles mouse presses on the drawing panel by checking the command string ordre against a chain
' of independent If blocks, so each click is read by whichever tool is active: panning, measuring,
' editing, moving or splitting parcels between properties, placing buildings, parcel labels, road
' names and free text, printing and zooming. Parcels are found by reading the pixel under the
' cursor from bmpJordstykkerIndividuelleFarver, whose green channel holds the property index and
' blue channel the parcel index, with 255 in either treated as no parcel. Multi-step tools advance
' ordre from click to click, and the blocks for later steps sit above earlier ones so that one
' click moves a tool forward only one step. Changes to the shared Ejendom, bygning, vejnavn and
' fritekst arrays are followed by danGrafik and panelTegning.Invalidate to rebuild and repaint the
' drawing.
Option Explicit On

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '****************************************************************************************************
    Private Sub panelTegning_MouseDown(sender As Object, e As MouseEventArgs) Handles panelTegning.MouseDown
        ' Pan only stores where the press happened, replacing punkterXY with a single point; this
        ' handler does nothing further with it.
        If ordre = "pan" Then
            'nyt punkt til OS
            ReDim punkterXY(0)

            punkterXY(0) = New Point(e.X, e.Y)

        End If

        ' Checked before the optagafstand1 block so that the click which stores the first point
        ' and switches ordre to optagafstand2 is not also measured as the second point.
        If ordre = "optagafstand2" Then
            Dim OSfactor As Double
            Dim afstand As Double

            ' The factor comes from the clicked point's easting: it is 0.9996 when E is 500000 and
            ' rises as E moves away on either side, because the cosine falls.
            OSfactor = 0.9996 / Math.Cos((BeregnNEfraXY(e.X, e.Y).E - 500000) / 6378137)

            ' Pixel length times metres per pixel, divided by the factor. For example, 100 px at
            ' 0.5 m/px with factor 0.9996 gives 50.02 m.
            afstand = (Math.Sqrt(((e.X - punkterXY(0).X) ^ 2) + ((e.Y - punkterXY(0).Y) ^ 2))) * SkalaMPerUnit / OSfactor

            ' The #.00 format prints two decimals and drops a leading zero, so a distance of 0.5
            ' is shown as "Afstand: .50m".
            MsgBox("Afstand: " & afstand.ToString("#.00") & "m")
            ' Leaves measuring after one distance, so a new measurement has to start again from
            ' optagafstand1.
            SkiftOrdre("")
            panelTegning.Invalidate()
        End If
        If ordre = "optagafstand1" Then
            'nyt punkt til OS
            ReDim punkterXY(0)

            punkterXY(0) = New Point(e.X, e.Y)

            ' The first point stays in punkterXY(0), which the optagafstand2 block reads as the
            ' start of the line on the next click.
            ordre = "optagafstand2"
            ToolStripStatusLabel1.Text = "Udpeg punkt 2"

        End If

        If ordre = "redigerejendom" Then
            ' Only aktuelEjendomid is written to the shared field; the parcel index here is a
            ' local used just for the no-parcel test.
            Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
            aktuelEjendomid = farve.G
            Dim aktuelJordstykkeid As Integer = farve.B
            ' 255 in either channel means the click hit no parcel, so the dialog is skipped; the
            ' mode is reset below either way.
            If aktuelEjendomid < 255 And aktuelJordstykkeid < 255 Then
                FormRedigerEjendom.ShowDialog()
                danGrafik()
                panelTegning.Invalidate()
            End If
            SkiftOrdre("")
        End If

        ' A middle or other button press skips the whole transfer step and leaves ordre at
        ' overfoerfladetil.
        If ordre = "overfoerfladetil" And (e.Button = MouseButtons.Left Or e.Button = MouseButtons.Right) Then
            Dim ejendomIDTil As Integer
            ' Left click takes the target property from the pixel; a background pixel gives 255,
            ' which the range test below rejects.
            If e.Button = MouseButtons.Left Then
                ejendomIDTil = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y).G
            End If
            ' Right click lists every property except the source, numbered from 1, and asks for a
            ' number instead of a map click.
            If e.Button = MouseButtons.Right Then
                Dim besked As String = ""
                Dim input As String = ""
                For i = 0 To Ejendom.Length - 1
                    If Not i = ejendomIDFra Then besked = besked & (i + 1).ToString & ") " & Ejendom(i).Betegnelse & vbNewLine
                Next
                besked = besked & vbNewLine & "Indtast nummer:"

                Dim inputTomt, inputOK As Boolean
                ' Repeats the prompt until the answer is empty or a number n with 1 <= n <=
                ' Ejendom.Length; with 5 properties, entering 0 or 6 asks again.
                Do
                    input = InputBox(besked, "Vælg modtagerejendom", "")

                    inputTomt = (input = "")
                    ' AndAlso keeps CInt from running on non-numeric text, where it would throw.
                    inputOK = (IsNumeric(input) AndAlso CInt(input) - 1 < Ejendom.Length AndAlso CInt(input) - 1 >= 0)
                Loop Until inputTomt Or inputOK
                ' An empty answer becomes -1, which fails the test below and only resets the mode.
                If input.Length > 0 Then
                    ejendomIDTil = CInt(input) - 1
                Else
                    ejendomIDTil = -1 'ingen ejendom valgt
                End If
            End If

            ' Needs a real property other than the source; choosing the source itself, cancelling
            ' or clicking the background resets the mode without moving anything.
            If ejendomIDTil >= 0 And ejendomIDTil < 255 And Not ejendomIDFra = ejendomIDTil Then
                'nyt jordstykke i ejerlisten til ejendomIDTil
                Dim jordstykkeIDTil As Integer = Ejendom(ejendomIDTil).Jordstykke.Length
                ' Grows the target's parcel array by one and puts the moved parcel at the new last
                ' index.
                ReDim Preserve Ejendom(ejendomIDTil).Jordstykke(jordstykkeIDTil)

                'overfør jordstykke fra en ejendomsliste til en anden ejendomsliste
                Ejendom(ejendomIDTil).Jordstykke(jordstykkeIDTil) = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra)
                ' Removes the source parcel by shifting later entries down one and then cutting
                ' the last slot: for [a, b, c] and index 0 the shift gives [b, c, c] and the ReDim
                ' leaves [b, c]. If the parcel is already last only the ReDim acts, and a property
                ' that had one parcel ends with an empty array.
                If jordstykkeIDFra < Ejendom(ejendomIDFra).Jordstykke.Length - 1 Then
                    For x = jordstykkeIDFra To Ejendom(ejendomIDFra).Jordstykke.Length - 2
                        Ejendom(ejendomIDFra).Jordstykke(x) = Ejendom(ejendomIDFra).Jordstykke(x + 1)
                    Next
                End If

                'opdater ejendomslister
                ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 2) 'der er denne gang blevet fjernet et jordstykke
                'nyt ejendomsareal i ejerlisten til ejendomIDFra
                Ejendom(ejendomIDFra).ArealEfter = 0
                ' ArealEfter of both properties is rebuilt from zero as the sum of their parcels'
                ' Areal, so a property left without parcels ends at 0.
                If Ejendom(ejendomIDFra).Jordstykke.Length > 0 Then
                    For x = 0 To Ejendom(ejendomIDFra).Jordstykke.Length - 1
                        Ejendom(ejendomIDFra).ArealEfter = Ejendom(ejendomIDFra).ArealEfter + Ejendom(ejendomIDFra).Jordstykke(x).Areal
                    Next
                End If

                'nyt ejendomsareal i ejerlisten til ejendomIDTil
                Ejendom(ejendomIDTil).ArealEfter = 0
                If Ejendom(ejendomIDTil).Jordstykke.Length > 0 Then
                    For x = 0 To Ejendom(ejendomIDTil).Jordstykke.Length - 1
                        Ejendom(ejendomIDTil).ArealEfter = Ejendom(ejendomIDTil).ArealEfter + Ejendom(ejendomIDTil).Jordstykke(x).Areal
                    Next
                End If
                danGrafik()
                panelTegning.Invalidate()
                SkiftOrdre("")
            Else
                SkiftOrdre("")
            End If

        End If

        ' Picks the parcel to move; a background click leaves ordre unchanged so the user can
        ' click again, and the next click is taken by the overfoerfladetil block above.
        If ordre = "overfoerfladefra" Then
            Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
            ejendomIDFra = farve.G
            jordstykkeIDFra = farve.B
            If ejendomIDFra < 255 And jordstykkeIDFra < 255 Then
                ordre = "overfoerfladetil"
                ToolStripStatusLabel1.Text = "Udpeg ejendom som jordstykket skal overføres til - højreklik for at vælge fra liste"
            End If
        End If


        'NYEJENDOM
        If ordre = "opretejendom" Then
            'tilføj jordstykke
            Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
            ' ejendomIDFra and jordstykkeIDFra are reused as the source of the parcel that moves
            ' into the new property.
            ejendomIDFra = farve.G
            jordstykkeIDFra = farve.B
            ' These bounds checks take the place of the 255 test: a background pixel fails them
            ' while there are fewer than 256 properties or parcels, and a miss keeps the mode
            ' active.
            If Ejendom.Length > ejendomIDFra Then
                If Ejendom(ejendomIDFra).Jordstykke.Length > jordstykkeIDFra Then
                    Dim ejendomIDTil As Integer
                    ' The new property's index is the old array length, so it is appended at the
                    ' end and TildelFarve gets that index for its FladeFarve.
                    ejendomIDTil = Ejendom.Length
                    'opret ejendom
                    ReDim Preserve Ejendom(ejendomIDTil)
                    Ejendom(ejendomIDTil) = New Ejendom
                    Ejendom(ejendomIDTil).BFEEjendomsnummer = 0
                    ReDim Ejendom(ejendomIDTil).Jordstykke(0)
                    Ejendom(ejendomIDTil).FladeFarve = TildelFarve(ejendomIDTil)
                    'overfør jordstykke til ny ejendom
                    Ejendom(ejendomIDTil).Jordstykke(0) = Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra)
                    ' Same shift-and-shrink removal as in the transfer step; the source property
                    ' may end with no parcels.
                    If jordstykkeIDFra < Ejendom(ejendomIDFra).Jordstykke.Length - 1 Then
                        'indsnævr jordstykkeliste for modtager-ejendom
                        For x = jordstykkeIDFra To Ejendom(ejendomIDFra).Jordstykke.Length - 2
                            Ejendom(ejendomIDFra).Jordstykke(x) = Ejendom(ejendomIDFra).Jordstykke(x + 1)
                        Next
                    End If

                    'opdater ejendomslisten hos eksisterende ejendom
                    ReDim Preserve Ejendom(ejendomIDFra).Jordstykke(Ejendom(ejendomIDFra).Jordstykke.Length - 2)
                    'nyt ejendomsareal i ejerlisten til nyoprettet ejendom
                    Ejendom(ejendomIDTil).ArealEfter = 0
                    ' The new property holds exactly one parcel, so its ArealEfter equals that
                    ' parcel's Areal.
                    If Ejendom(ejendomIDTil).Jordstykke.Length > 0 Then
                        For x = 0 To Ejendom(ejendomIDTil).Jordstykke.Length - 1
                            Ejendom(ejendomIDTil).ArealEfter = Ejendom(ejendomIDTil).ArealEfter + Ejendom(ejendomIDTil).Jordstykke(x).Areal
                        Next
                    End If

                    'nyt ejendomsareal i ejerlisten til ejendomIDFra
                    Ejendom(ejendomIDFra).ArealEfter = 0
                    If Ejendom(ejendomIDFra).Jordstykke.Length > 0 Then
                        For x = 0 To Ejendom(ejendomIDFra).Jordstykke.Length - 1
                            Ejendom(ejendomIDFra).ArealEfter = Ejendom(ejendomIDFra).ArealEfter + Ejendom(ejendomIDFra).Jordstykke(x).Areal
                        Next
                    End If
                    danGrafik()
                    panelTegning.Invalidate()
                    SkiftOrdre("")
                End If
            End If
        End If

        'DELFLADE
        If ordre = "delflade2" Or ordre = "delflade3" Then
            ' The first digitised point switches delflade2 to delflade3; from then on every click
            ' adds one point the same way.
            ordre = "delflade3"
            ' punkterNE and punkterXY grow together so index punktID is the same point in map and
            ' screen coordinates; Nothing counts as empty.
            If Not punkterNE Is Nothing Then punktID = punkterNE.Length Else punktID = 0
            'for hvert måle-punkt, tilføj et punkt til OS

            'NE
            ReDim Preserve punkterNE(punktID)
            punkterNE(punktID) = BeregnNEfraXY(e.X, e.Y)

            'XY
            ReDim Preserve punkterXY(punktID)
            punkterXY(punktID) = New Point(e.X, e.Y)

            ' The status names the next point: after storing the first point (punktID 0) it asks
            ' for point 2.
            ToolStripStatusLabel1.Text = "Digitaliser punkt " & (punktID + 2) & " i linjen. Afslut med dobbeltklik udenfor valgt jordstykke."
            danGrafik()
            panelTegning.Invalidate()
        End If

        ' Placed after the delflade2/3 block so the click that chooses the parcel is not stored as
        ' the first line point.
        If ordre = "delflade1" Then
            Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
            ejendomIDFra = farve.G
            jordstykkeIDFra = farve.B
            If ejendomIDFra < 255 And jordstykkeIDFra < 255 Then
                ordre = "delflade2"
                ' ReDim to -1 gives zero-length arrays, so the first line point lands at index 0.
                ReDim punkterNE(-1)
                ReDim punkterXY(-1)
                ToolStripStatusLabel1.Text = "Digitaliser linje, som definerer skæringen. Start udenfor valgt jordstykke."
            End If
        End If

        'BYGNINGER
        If ordre = "placerbygning" Then
            'loop igennem punkter..
            Dim eksisterendePunkt As Boolean
            ' A click near an existing building point removes it; otherwise a new point is added,
            ' so the tool toggles points on and off.
            eksisterendePunkt = False
            If Not bygning Is Nothing Then
                ' Walking from the end lets an entry be removed without skipping any, since the
                ' entries shifted down have already been checked; every point within 10 pixels is
                ' removed, not only the nearest.
                For x = bygning.Length - 1 To 0 Step -1 'og der leder bagfra
                    Dim punktXY As Point
                    punktXY = BeregnXYfraNE(bygning(x).E, bygning(x).N)
                    ' Points are stored as N/E, so each is turned back into screen pixels before
                    ' the 10-pixel radius is tested.
                    If Math.Sqrt((punktXY.X - e.X) ^ 2 + (punktXY.Y - e.Y) ^ 2) < 10 Then
                        eksisterendePunkt = True
                        If x < bygning.Length - 1 Then
                            For y = x To bygning.Length - 2
                                bygning(y) = bygning(y + 1)
                            Next
                        End If
                        ' Removing the only point leaves an empty array rather than Nothing; the
                        ' Length-based append below handles both.
                        ReDim Preserve bygning(bygning.Length - 2)
                    End If

                Next
            End If
            Dim nr As Integer
            If eksisterendePunkt = False Then
                'punkt findes ikke - tilføj punkt
                If Not bygning Is Nothing Then
                    nr = bygning.Length
                Else
                    nr = 0
                End If
                ReDim Preserve bygning(nr)
                bygning(nr) = New Punkt
                bygning(nr) = BeregnNEfraXY(e.X, e.Y)
            End If
            danGrafik()
            panelTegning.Invalidate()
        End If

        ' Right click in the arrow step clears only the arrow end, keeping the label position set
        ' in the step before.
        If ordre = "placercentroide3" And e.Button = MouseButtons.Right Then
            'hvis der klikkes med højre museknap: Slet henvisning
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroidehenvisning.E = 0
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroidehenvisning.N = 0
            danGrafik()
            panelTegning.Invalidate()
            SkiftOrdre("")
        End If

        ' Left click stores the arrow end for the parcel chosen in placercentroide1 and finishes
        ' the tool.
        If ordre = "placercentroide3" And e.Button = MouseButtons.Left Then
            Dim punktXY As Point
            punktXY = New Point(e.X, e.Y)
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroidehenvisning = BeregnNEfraXY(punktXY.X, punktXY.Y)
            danGrafik()
            panelTegning.Invalidate()
            SkiftOrdre("")
        End If

        ' Checked after the placercentroide3 blocks, so moving to step 3 below does not run a
        ' step-3 block on the same click.
        If ordre = "placercentroide2" And e.Button = MouseButtons.Right Then
            'hvis der klikkes med højre museknap: Slet centroide
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroide.E = 0
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroide.N = 0
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroidehenvisning.E = 0
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroidehenvisning.N = 0
            danGrafik()
            panelTegning.Invalidate()
            SkiftOrdre("")
        End If

        ' Buttons other than left and right do nothing here and keep the tool waiting.
        If ordre = "placercentroide2" And e.Button = MouseButtons.Left Then
            'andet klik, punkt udpeget
            Dim punktXY As Point
            punktXY = New Point(e.X, e.Y)
            Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Centroide = BeregnNEfraXY(punktXY.X, punktXY.Y)

            ordre = "placercentroide3"
            ToolStripStatusLabel1.Text = "Udpeg placering af endepunkt af henvisningspil. Højreklik for ikke at vise henvisningspil."

            danGrafik()
            panelTegning.Invalidate()
        End If
        ' Both indices go into the shared fields here, since the later steps index
        ' Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid) with them; a background click
        ' keeps placercentroide1 active.
        If ordre = "placercentroide1" Then
            Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
            aktuelEjendomid = farve.G
            aktuelJordstykkeid = farve.B
            If aktuelEjendomid < 255 And aktuelJordstykkeid < 255 Then
                ordre = "placercentroide2"
                ToolStripStatusLabel1.Text = "Udpeg placering af matrikelnummer. Højreklik for ikke at vise matrikelnummeret."
            End If
        End If
        ' The clicked point becomes the paper centre in N/E before printing starts.
        If ordre = "print" Then
            'nyt punkt til OS
            ReDim punkterXY(0)

            punkterXY(0) = New Point(e.X, e.Y)

            papircenterNE = BeregnNEfraXY(punkterXY(0).X, punkterXY(0).Y)
            panelTegning.Invalidate()
            SkiftOrdre("")
            PrintEfterValg()
        End If

        ' Only the first corner is stored; no block in this handler reads zoomwindow2.
        If ordre = "zoomwindow1" Then
            'nyt punkt til OS
            ReDim punkterXY(0)

            punkterXY(0) = New Point(e.X, e.Y)

            ordre = "zoomwindow2"
        End If

        'vejnavn
        If ordre = "vejnavn2" And e.Button = MouseButtons.Left Then
            ' Moves the label just added, which is always the last vejnavn entry, to the clicked
            ' position and goes back to picking roads.
            Dim vejnavn1 As Punkt = BeregnNEfraXY(e.X, e.Y)
            vejnavn(vejnavn.Length - 1).Punkt = vejnavn1
            ToolStripStatusLabel1.Text = "Udpeg vej - udpeg allerede indlagt vejnavn for at slette vejnavn"
            ordre = "vejnavn1"
            danGrafik()
            panelTegning.Invalidate()
        Else
            ' Right click accepts the current position; ordre becomes vejnavn1, but the button is
            ' not left, so the vejnavn1 block does not fire on this click.
            If ordre = "vejnavn2" And e.Button = MouseButtons.Right Then

                ToolStripStatusLabel1.Text = "Udpeg vej - udpeg allerede indlagt vejnavn for at slette vejnavn"
                ordre = "vejnavn1"
            End If
            ' This block, the free-text block and the empty-mode block sit inside the Else, so
            ' none of them runs on a left click in vejnavn2.
            If ordre = "vejnavn1" And e.Button = MouseButtons.Left Then
                Dim pktVejudpeg As Punkt = BeregnNEfraXY(e.X, e.Y)
                Dim pktVejnr As Integer = -1 'udkig efter eksisterende vejnavn
                If Not vejnavn Is Nothing Then
                    ' Distances are in metres and dividing by SkalaMPerUnit turns them into
                    ' pixels; the limit shrinks to each better match, so the nearest label within
                    ' 20 pixels wins.
                    Dim maxAfstandVejnavn As Double = 20 'pixels
                    For i = 0 To vejnavn.Length - 1
                        Dim afstand As Double = Math.Sqrt((vejnavn(i).Punkt.E - pktVejudpeg.E) ^ 2 + (vejnavn(i).Punkt.N - pktVejudpeg.N) ^ 2)
                        If afstand / SkalaMPerUnit < maxAfstandVejnavn Then
                            pktVejnr = i
                            maxAfstandVejnavn = afstand / SkalaMPerUnit
                        End If
                    Next
                    ' Clicking an existing label deletes it instead of adding a new one.
                    If pktVejnr > -1 Then
                        'punkt fundet - slet punkt
                        For x = pktVejnr To vejnavn.Length - 2
                            vejnavn(x) = vejnavn(x + 1)
                        Next
                        ReDim Preserve vejnavn(vejnavn.Length - 2)
                        danGrafik()
                        panelTegning.Invalidate()
                    End If
                End If
                ' Only when no label was hit is the click used to look for a road.
                If pktVejnr = -1 Then
                    'intet vejnavn fundet - tilføj vejnavn
                    Dim maxafstand As Double = 10
                    Dim vejnavnVej As String = ""
                    Dim vejnavnretning As Double = 0
                    ' Every segment of every road in vejnavneliste is tested; maxafstand starts at
                    ' 10 pixels and shrinks to the closest road found so far.
                    If Not vejnavneliste Is Nothing Then
                        For i = 0 To vejnavneliste.Length - 1
                            For ii = 0 To vejnavneliste(i).Punkter.Length - 2
                                Dim vejAfstand As New DALDOL
                                ' A segment counts only when its DAL lies strictly between 0 and
                                ' Linjedist, and its absolute DOL in pixels must beat the current
                                ' maxafstand.
                                vejAfstand.Beregn(pktVejudpeg.N, pktVejudpeg.E, vejnavneliste(i).Punkter(ii).N, vejnavneliste(i).Punkter(ii).E, vejnavneliste(i).Punkter(ii + 1).N, vejnavneliste(i).Punkter(ii + 1).E)
                                'hvis DAL er større end 0 OG mindre en ellepsoide-distancen
                                If vejAfstand.DAL > 0 And vejAfstand.DAL < vejAfstand.Linjedist Then
                                    If Math.Abs(vejAfstand.DOL) / SkalaMPerUnit < maxafstand Then
                                        'gem informationer
                                        maxafstand = Math.Abs(vejAfstand.DOL) / SkalaMPerUnit
                                        vejnavnVej = vejnavneliste(i).Vejnavn
                                        vejnavnretning = vejAfstand.Linjeretning
                                        ' Directions strictly between π/2 and 3π/2 are turned back
                                        ' by π into the other half-turn; for example 3.49 rad
                                        ' becomes about 0.35.
                                        If vejnavnretning > Math.PI / 2 And vejnavnretning < Math.PI / 2 * 3 Then vejnavnretning = vejnavnretning - Math.PI
                                    End If
                                End If

                            Next
                        Next
                    End If

                    ' Any accepted road lowers maxafstand below 10, but a match between 9.99 and
                    ' 10 pixels is still treated as none found.
                    If maxafstand < 9.99 Then
                        'indsæt vejnavn
                        If vejnavn Is Nothing Then
                            ReDim vejnavn(0)
                        Else
                            ' The new label is appended last, which the vejnavn2 step relies on
                            ' when it moves vejnavn(vejnavn.Length - 1).
                            ReDim Preserve vejnavn(vejnavn.Length)
                        End If
                        vejnavn(vejnavn.Length - 1).Navn = vejnavnVej
                        vejnavn(vejnavn.Length - 1).Punkt = pktVejudpeg
                        vejnavn(vejnavn.Length - 1).Retning = vejnavnretning
                        danGrafik()
                        panelTegning.Invalidate()
                        ordre = "vejnavn2"
                        ToolStripStatusLabel1.Text = "Udpeg placering af vejnavn - højreklik for at godkende nuværende placering"
                    Else
                        MsgBox("Ingen vej og intet vejnavn fundet. Prøv igen")
                    End If
                End If

            End If

            'Fritekst
            If ordre = "fritekst1" Then
                ' Same nearest-within-20-pixels search as for road labels, applied to fritekst.
                Dim fritekstPunkt As Punkt = BeregnNEfraXY(e.X, e.Y)
                Dim fritekstNr As Integer = -1 'udkig efter eksisterende fritekst
                If Not fritekst Is Nothing Then
                    Dim maxAfstandVejnavn As Double = 20 'pixels
                    For i = 0 To fritekst.Length - 1
                        Dim afstand As Double = Math.Sqrt((fritekst(i).Punkt.E - fritekstPunkt.E) ^ 2 + (fritekst(i).Punkt.N - fritekstPunkt.N) ^ 2)
                        If afstand / SkalaMPerUnit < maxAfstandVejnavn Then
                            fritekstNr = i
                            maxAfstandVejnavn = afstand / SkalaMPerUnit
                        End If
                    Next
                End If
                If fritekstNr > -1 Then
                    'fritekst fundet - rediger
                    FormFritekst.tbFritekst.Text = fritekst(fritekstNr).Tekst
                    FormFritekst.cbFontStr.Text = fritekst(fritekstNr).FontStr.ToString

                    ' OK saves the edited text and size; closing the dialog any other way deletes
                    ' the text.
                    If FormFritekst.ShowDialog = DialogResult.OK Then
                        fritekst(fritekstNr).Tekst = FormFritekst.tbFritekst.Text
                        ' FontStr takes the combo text by implicit conversion; if that fails the
                        ' message is shown and the previous size stays while the new text is kept.
                        Try
                            fritekst(fritekstNr).FontStr = FormFritekst.cbFontStr.Text
                        Catch ex As Exception
                            MsgBox("Fontstørrelse skal være et heltal!")
                        End Try
                    Else
                        'slet fritekst
                        For x = fritekstNr To fritekst.Length - 2
                            fritekst(x) = fritekst(x + 1)
                        Next
                        ' Shift-and-shrink removal; deleting the last text leaves an empty array.
                        ReDim Preserve fritekst(fritekst.Length - 2)
                    End If
                Else
                    'fritekst ikke fundet - tilføj fritekst
                    FormFritekst.tbFritekst.Text = ""
                    ' A new text starts in the dialog with empty text and size 16.
                    FormFritekst.cbFontStr.Text = "16"

                    If FormFritekst.ShowDialog = DialogResult.OK Then
                        ' fritekst is Nothing until the first text is added and grows by one after
                        ' that.
                        If fritekst Is Nothing Then
                            ReDim fritekst(0)
                        Else
                            ReDim Preserve fritekst(fritekst.Length)
                        End If
                        fritekst(fritekst.Length - 1).Tekst = FormFritekst.tbFritekst.Text
                        fritekst(fritekst.Length - 1).Punkt = fritekstPunkt
                        Try
                            ' The entry is already added here, so a font size that fails to
                            ' convert leaves it with text and position and the dialog's starting
                            ' size 16, since a size of 0 can't be drawn.
                            fritekst(fritekst.Length - 1).FontStr = FormFritekst.cbFontStr.Text
                        Catch ex As Exception
                            fritekst(fritekst.Length - 1).FontStr = 16
                            MsgBox("Fontstørrelse skal være et heltal!")
                        End Try
                    End If
                End If
                ' The tool ends after one add, edit or delete.
                SkiftOrdre("")
                danGrafik()
                panelTegning.Invalidate()
            End If

            ' With no tool active a click only reports the parcel's area; this also runs on the
            ' same click after an earlier block that leaves ordre empty.
            If ordre = "" Then
                'udpeg jordstykkenummer
                If Not bmpJordstykkerIndividuelleFarver Is Nothing Then
                    ' Skipped while the picking bitmap is Nothing; it also overwrites the shared
                    ' aktuelEjendomid.
                    Dim farve As Color = bmpJordstykkerIndividuelleFarver.GetPixel(e.X, e.Y)
                    aktuelEjendomid = farve.G
                    Dim aktuelJordstykkeid As Integer = farve.B
                    If aktuelEjendomid < 255 And aktuelJordstykkeid < 255 Then
                        ToolStripStatusLabel3.Text = "Areal af " & Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Matrikelnr & ": " & Ejendom(aktuelEjendomid).Jordstykke(aktuelJordstykkeid).Areal & "m2"
                    End If
                End If
            End If
        End If

    End Sub


End Class
