' Saves and restores a project as an XML file holding the properties with their parcels, polygons
' and points, building points, road-name labels, free texts and the print dialog's settings. The
' save handler builds the XML by hand, line by line, and passes every free-text value through
' XmlTekst. The open handler lets the user pick a file and hands its path to AabnProjekt, which
' parses it with XmlDocument and rebuilds the form's arrays. Coordinates are written with a period
' as decimal mark, and AabnProjekt swaps the period back to DecimalSeparator before parsing.
' Loading replaces the arrays wholesale, then sets the print controls and refreshes the status,
' buttons and view.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.IO
Imports System.Text
Imports System.Xml



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Escapes the characters that are special in XML (&lt;, &gt;, &amp;, " and ') so text placed
    ''' between tags cannot break the hand-built document. For example "A &amp; B" is written as "A
    ''' &amp;amp; B", and XmlDocument gives "A &amp; B" back through InnerText when the project is
    ''' loaded.
    ''' </summary>
    Private Function XmlTekst(ByVal tekst As String) As String
        Return System.Security.SecurityElement.Escape(tekst)
    End Function

    ''' <summary>
    ''' Gemmer ejendomme med jordstykker, bygninger, vejnavne, fritekst og printindstillinger til en projektfil. Projektfilen er en xml
    ''' Kan åbnes med btnAabnProjekt_Click
    ''' </summary>
    Private Sub btnGemProjekt_Click(sender As Object, e As EventArgs) Handles btnGemProjekt.Click
        ' The dialog only picks the path; nothing is written unless the user confirms with OK.
        Dim fileSave As New SaveFileDialog
        fileSave.DefaultExt = "pop"
        fileSave.Filter = "NorvoTia-projekt (*.pop)|*.pop"
        ' AabnProjekt sets saveasDir to the folder of the last opened project, so saving starts
        ' there; an empty string leaves the dialog's own default folder.
        If saveasDir.Length > 0 Then
            fileSave.InitialDirectory = saveasDir
        End If

        If fileSave.ShowDialog = DialogResult.OK Then
            ' False means an existing file at the chosen path is overwritten, not appended to;
            ' UTF-8 matches the encoding named in the XML declaration written next.
            Dim textfil As New StreamWriter(fileSave.FileName, False, Encoding.UTF8)
            textfil.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            ' NorvoTia is the root element, and AabnProjekt finds every section with paths
            ' starting at "NorvoTia/", so tag names here and in AabnProjekt must stay in step.
            textfil.WriteLine("<NorvoTia>")

            'Ejendom:
            For i = 0 To Ejendom.Length - 1
                ' The id attribute numbers properties in array order, but AabnProjekt never reads
                ' it; only the order of the elements in the file decides each property's index on
                ' load.
                textfil.WriteLine("  <Ejendom id=""" & i.ToString & """>")
                ' Numbers and flags are written with plain ToString, for example "True" or "False"
                ' for ArealEfterCirka, and AabnProjekt assigns the read text straight back to the
                ' same fields.
                textfil.WriteLine("    <BFEEjendomsnummer>" & Ejendom(i).BFEEjendomsnummer.ToString & "</BFEEjendomsnummer>")
                textfil.WriteLine("    <Beliggenhed>" & XmlTekst(Ejendom(i).Adgangsadresse) & "</Beliggenhed>")
                textfil.WriteLine("    <Ejernavn>" & XmlTekst(Ejendom(i).Ejernavn) & "</Ejernavn>")
                textfil.WriteLine("    <Ejeradresse>" & XmlTekst(Ejendom(i).Ejeradresse) & "</Ejeradresse>")
                textfil.WriteLine("    <ArealFoer>" & Ejendom(i).ArealFoer.ToString & "</ArealFoer>")
                textfil.WriteLine("    <ArealEfter>" & Ejendom(i).ArealEfter.ToString & "</ArealEfter>")
                textfil.WriteLine("    <ArealEfterCirka>" & Ejendom(i).ArealEfterCirka.ToString & "</ArealEfterCirka>")
                textfil.WriteLine("    <Betegnelse>" & XmlTekst(Ejendom(i).Betegnelse) & "</Betegnelse>")
                textfil.WriteLine("    <Betegnelse2>" & XmlTekst(Ejendom(i).Betegnelse2) & "</Betegnelse2>")

                ' Only R, G and B are stored; alpha is not saved, and AabnProjekt rebuilds the
                ' color with alpha 255.
                textfil.WriteLine("    <FladeFarve>")
                textfil.WriteLine("      <R>" & Ejendom(i).FladeFarve.R.ToString & "</R>")
                textfil.WriteLine("      <G>" & Ejendom(i).FladeFarve.G.ToString & "</G>")
                textfil.WriteLine("      <B>" & Ejendom(i).FladeFarve.B.ToString & "</B>")
                textfil.WriteLine("    </FladeFarve>")
                textfil.WriteLine("    <PrikMoenster>" & Ejendom(i).PrikMoenster.ToString & "</PrikMoenster>")

                'Jordstykke:
                If Ejendom(i).Jordstykke IsNot Nothing Then
                    For ii = 0 To Ejendom(i).Jordstykke.Length - 1
                        textfil.WriteLine("    <Jordstykke>")
                        textfil.WriteLine("      <Areal>" & Ejendom(i).Jordstykke(ii).Areal.ToString & "</Areal>")
                        textfil.WriteLine("      <Matrikelnr>" & XmlTekst(Ejendom(i).Jordstykke(ii).Matrikelnr) & "</Matrikelnr>")
                        textfil.WriteLine("      <Ejerlavsnavn>" & XmlTekst(Ejendom(i).Jordstykke(ii).Ejerlavsnavn) & "</Ejerlavsnavn>")
                        textfil.WriteLine("      <Ejerlavsnr>" & XmlTekst(Ejendom(i).Jordstykke(ii).Ejerlavsnr) & "</Ejerlavsnr>")
                        ' ".###" prints at most three decimals and drops trailing zeros, and
                        ' Replace turns a comma decimal mark into a period, so 712345.6 under a
                        ' comma culture becomes "712345,6" and is written as "712345.6". East and
                        ' north are separated by a single space, which AabnProjekt splits on.
                        textfil.WriteLine("      <Centroide>" & Ejendom(i).Jordstykke(ii).Centroide.E.ToString(".###").Replace(",", ".") & " " & Ejendom(i).Jordstykke(ii).Centroide.N.ToString(".###").Replace(",", ".") & "</Centroide>")
                        textfil.WriteLine("      <Centroidehenvisning>" & Ejendom(i).Jordstykke(ii).Centroidehenvisning.E.ToString(".###").Replace(",", ".") & " " & Ejendom(i).Jordstykke(ii).Centroidehenvisning.N.ToString(".###").Replace(",", ".") & "</Centroidehenvisning>")
                        textfil.WriteLine("      <OprindeligEjendomID>" & Ejendom(i).Jordstykke(ii).OprindeligEjendomID & "</OprindeligEjendomID>")
                        'Polygon:
                        For p5 = 0 To Ejendom(i).Jordstykke(ii).Polygon.Length - 1
                            textfil.WriteLine("      <Polygon>")
                            textfil.WriteLine("        <Indrering>" & Ejendom(i).Jordstykke(ii).Polygon(p5).Indrering.ToString & "</Indrering>")
                            textfil.WriteLine("        <Punkter>")
                            For p6 = 0 To Ejendom(i).Jordstykke(ii).Polygon(p5).Punkter.Length - 1
                                textfil.WriteLine("          <Punkt>" & Ejendom(i).Jordstykke(ii).Polygon(p5).Punkter(p6).E.ToString(".###").Replace(",", ".") & " " & Ejendom(i).Jordstykke(ii).Polygon(p5).Punkter(p6).N.ToString(".###").Replace(",", ".") & "</Punkt>")
                            Next
                            textfil.WriteLine("        </Punkter>")
                            textfil.WriteLine("      </Polygon>")
                        Next
                        textfil.WriteLine("    </Jordstykke>")
                    Next
                End If
                textfil.WriteLine("  </Ejendom>")
            Next

            'Bygning:
            If bygning IsNot Nothing Then
                For i = 0 To bygning.Length - 1
                    textfil.WriteLine("  <Bygning>")
                    ' A building is saved as a single E/N point.
                    textfil.WriteLine("    <Punkt>" & bygning(i).E.ToString(".###").Replace(",", ".") & " " & bygning(i).N.ToString(".###").Replace(",", ".") & "</Punkt>")
                    textfil.WriteLine("  </Bygning>")
                Next
            End If

            'Vejnavn:
            If vejnavn IsNot Nothing Then
                For i = 0 To vejnavn.Length - 1
                    textfil.WriteLine("  <Vejnavn>")
                    ' The inner element repeats the outer name; AabnProjekt finds it with
                    ' SelectSingleNode("Vejnavn") relative to the outer node.
                    textfil.WriteLine("    <Vejnavn>" & XmlTekst(vejnavn(i).Navn) & "</Vejnavn>")
                    textfil.WriteLine("    <Punkt>" & vejnavn(i).Punkt.E.ToString(".###").Replace(",", ".") & " " & vejnavn(i).Punkt.N.ToString(".###").Replace(",", ".") & "</Punkt>")
                    ' "0.###" keeps a leading zero, so a direction of 0.5 is written "0.5",
                    ' whereas ".###" would give ".5".
                    textfil.WriteLine("    <Retning>" & vejnavn(i).Retning.ToString("0.###").Replace(",", ".") & "</Retning>")
                    textfil.WriteLine("  </Vejnavn>")
                Next
            End If

            'Fritekst:
            If fritekst IsNot Nothing Then
                For i = 0 To fritekst.Length - 1
                    textfil.WriteLine("  <Fritekst>")
                    textfil.WriteLine("    <Fritekst>" & XmlTekst(fritekst(i).Tekst) & "</Fritekst>")
                    textfil.WriteLine("    <Punkt>" & fritekst(i).Punkt.E.ToString(".###").Replace(",", ".") & " " & fritekst(i).Punkt.N.ToString(".###").Replace(",", ".") & "</Punkt>")
                    textfil.WriteLine("    <Fontstr>" & fritekst(i).FontStr.ToString & "</Fontstr>")
                    textfil.WriteLine("  </Fritekst>")
                Next
            End If

            'Printindstillinger:
            If papircenterNE.N > 0.1 Then
                textfil.WriteLine("  <Printindstillinger>")
                ' ".000" always gives three decimals, so 6178901.5 is written as "6178901.500".
                textfil.WriteLine("    <PapircenterNE>" & Me.papircenterNE.E.ToString(".000").Replace(",", ".") & " " & Me.papircenterNE.N.ToString(".000").Replace(",", ".") & "</PapircenterNE>")
                ' Combo box and text box values are stored as their displayed text; AabnProjekt
                ' adds an unknown scale or signer to the list before selecting it.
                textfil.WriteLine("    <Maalforhold>" & XmlTekst(FormPrint.cbMaalforhold.Text) & "</Maalforhold>")
                textfil.WriteLine("    <Papirlayout>" & XmlTekst(FormPrint.cbPapirlayout.Text) & "</Papirlayout>")
                textfil.WriteLine("    <Anledning>" & XmlTekst(FormPrint.tbAnledning.Text) & "</Anledning>")
                textfil.WriteLine("    <Underskriver>" & XmlTekst(FormPrint.cbUnderskriver.Text) & "</Underskriver>")
                textfil.WriteLine("    <JNR>" & XmlTekst(FormPrint.tbJnr.Text) & "</JNR>")
                textfil.WriteLine("    <Udskriftskvalitet>" & FormPrint.nupUdskriftskvalitet.Value.ToString & "</Udskriftskvalitet>")
                ' Checked.ToString writes "True" or "False"; AabnProjekt lowercases the text and
                ' compares it with "true", so any other value reads back as unchecked.
                textfil.WriteLine("    <UdskrivMatrikelnumre>" & FormPrint.cbUdskrivMatrikelnumre.Checked.ToString & "</UdskrivMatrikelnumre>")
                textfil.WriteLine("    <KorthovedHoejreSide>" & FormPrint.cbKorthovedHoejreSide.Checked.ToString & "</KorthovedHoejreSide>")
                ' The unit is written as "HA" when the hectare option is checked and "M2"
                ' otherwise; AabnProjekt checks for "ha" in any case and treats every other value
                ' as square metres.
                textfil.Write("    <Arealenhed>")
                If FormPrint.rbArealHA.Checked = True Then
                    textfil.Write("HA")
                Else
                    textfil.Write("M2")
                End If
                textfil.WriteLine("</Arealenhed>")

                textfil.WriteLine("  </Printindstillinger>")
            End If

            textfil.WriteLine("</NorvoTia>")
            ' Closing flushes the writer's buffer; until then the file on disk may be incomplete.
            textfil.Close()

        End If
    End Sub


    Private Sub btnAabnProjekt_Click(sender As Object, e As EventArgs) Handles btnAabnProjekt.Click
        ' SkiftOrdre is called with an empty string before the dialog opens, whether or not the
        ' user then cancels.
        SkiftOrdre("")
        Dim fileOpen As New OpenFileDialog
        fileOpen.DefaultExt = "proj"
        fileOpen.Filter = "NorvoTia-projekt (*.pop)|*.pop"
        ' Loading only happens on OK; cancelling leaves the current project untouched.
        If fileOpen.ShowDialog = DialogResult.OK Then
            AabnProjekt(fileOpen.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the project state from a saved file. Each section's array is set to Nothing and
    ''' then grown by one slot per XML element, so an empty section leaves the array Nothing rather
    ''' than empty, which matches how the save handler skips Nothing arrays. Child tags that are
    ''' missing leave the fields at their default values.
    ''' </summary>
    Private Sub AabnProjekt(ByVal filnavn As String)
        Dim jallanixXml As New XmlDocument()
        Dim jallanixEjendom, jallanixBygning, jallanixVejnavn, jallanixFritekst As XmlNodeList
        If System.IO.File.Exists(filnavn) Then

            ' Load parses the whole file first; malformed XML throws out of this method before any
            ' array has been cleared, so the current project stays as it was.
            jallanixXml.Load(filnavn)

            ' Clearing first makes the loop start from an empty array, so properties of the
            ' project already open are not kept.
            Ejendom = Nothing
            jallanixEjendom = jallanixXml.SelectNodes("NorvoTia/Ejendom")
            For Each ejendomnode As XmlNode In jallanixEjendom
                If Ejendom Is Nothing Then
                    ReDim Ejendom(0)
                Else
                    ' ReDim Preserve copies the existing elements into an array one longer; for
                    ' three Ejendom nodes the length goes 1, 2, 3, and the new element is always
                    ' the last one, at Length - 1.
                    ReDim Preserve Ejendom(Ejendom.Length)
                End If
                Dim ejendomindx As Integer = Ejendom.Length - 1
                ' Assigning Nothing gives the new element default values, so every field the file
                ' lacks keeps its default.
                Ejendom(ejendomindx) = Nothing
                If ejendomnode.SelectSingleNode("BFEEjendomsnummer") IsNot Nothing Then
                    ' InnerText is a string; VB converts it to the field's type on assignment when
                    ' that type differs.
                    Ejendom(ejendomindx).BFEEjendomsnummer = ejendomnode.SelectSingleNode("BFEEjendomsnummer").InnerText
                End If
                If ejendomnode.SelectSingleNode("Beliggenhed") IsNot Nothing Then
                    Ejendom(ejendomindx).Adgangsadresse = ejendomnode.SelectSingleNode("Beliggenhed").InnerText
                End If
                If ejendomnode.SelectSingleNode("Ejernavn") IsNot Nothing Then
                    Ejendom(ejendomindx).Ejernavn = ejendomnode.SelectSingleNode("Ejernavn").InnerText
                End If
                If ejendomnode.SelectSingleNode("Ejeradresse") IsNot Nothing Then
                    Ejendom(ejendomindx).Ejeradresse = ejendomnode.SelectSingleNode("Ejeradresse").InnerText
                End If
                If ejendomnode.SelectSingleNode("ArealFoer") IsNot Nothing Then
                    Ejendom(ejendomindx).ArealFoer = ejendomnode.SelectSingleNode("ArealFoer").InnerText
                End If
                If ejendomnode.SelectSingleNode("ArealEfter") IsNot Nothing Then
                    Ejendom(ejendomindx).ArealEfter = ejendomnode.SelectSingleNode("ArealEfter").InnerText
                End If
                ' When the tag is absent the flag is set to False explicitly.
                If ejendomnode.SelectSingleNode("ArealEfterCirka") IsNot Nothing Then
                    Ejendom(ejendomindx).ArealEfterCirka = ejendomnode.SelectSingleNode("ArealEfterCirka").InnerText
                Else
                    Ejendom(ejendomindx).ArealEfterCirka = False
                End If
                If ejendomnode.SelectSingleNode("Betegnelse") IsNot Nothing Then
                    Ejendom(ejendomindx).Betegnelse = ejendomnode.SelectSingleNode("Betegnelse").InnerText
                End If
                If ejendomnode.SelectSingleNode("Betegnelse2") IsNot Nothing Then
                    Ejendom(ejendomindx).Betegnelse2 = ejendomnode.SelectSingleNode("Betegnelse2").InnerText
                End If
                If ejendomnode.SelectSingleNode("PrikMoenster") IsNot Nothing Then
                    Ejendom(ejendomindx).PrikMoenster = ejendomnode.SelectSingleNode("PrikMoenster").InnerText
                End If

                If ejendomnode.SelectSingleNode("FladeFarve") IsNot Nothing Then
                    Dim flade As XmlNode = ejendomnode.SelectSingleNode("FladeFarve")
                    ' Alpha is fixed at 255, so colors come back fully opaque; the R, G and B
                    ' texts are converted to Integer, and FromArgb throws ArgumentException if one
                    ' lies outside 0 to 255.
                    Ejendom(ejendomindx).FladeFarve = Color.FromArgb(255, flade.SelectSingleNode("R").InnerText, flade.SelectSingleNode("G").InnerText, flade.SelectSingleNode("B").InnerText)
                End If

                ' The path is relative to this property's node, so only its own parcels are found.
                Dim jallanixJordstykke As XmlNodeList = ejendomnode.SelectNodes("Jordstykke")
                For Each jordstykkenode As XmlNode In jallanixJordstykke
                    If Ejendom(ejendomindx).Jordstykke Is Nothing Then
                        ReDim Ejendom(ejendomindx).Jordstykke(0)
                    Else
                        ReDim Preserve Ejendom(ejendomindx).Jordstykke(Ejendom(ejendomindx).Jordstykke.Length)
                    End If
                    Dim jordstykkeindx As Integer = Ejendom(ejendomindx).Jordstykke.Length - 1
                    Ejendom(ejendomindx).Jordstykke(jordstykkeindx) = Nothing
                    If jordstykkenode.SelectSingleNode("Areal") IsNot Nothing Then
                        Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Areal = jordstykkenode.SelectSingleNode("Areal").InnerText
                    End If
                    If jordstykkenode.SelectSingleNode("Matrikelnr") IsNot Nothing Then
                        Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Matrikelnr = jordstykkenode.SelectSingleNode("Matrikelnr").InnerText
                    End If
                    If jordstykkenode.SelectSingleNode("Ejerlavsnavn") IsNot Nothing Then
                        Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Ejerlavsnavn = jordstykkenode.SelectSingleNode("Ejerlavsnavn").InnerText
                    End If
                    If jordstykkenode.SelectSingleNode("Ejerlavsnr") IsNot Nothing Then
                        Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Ejerlavsnr = jordstykkenode.SelectSingleNode("Ejerlavsnr").InnerText
                    End If
                    If jordstykkenode.SelectSingleNode("Centroide") IsNot Nothing Then
                        ' The save handler writes "E N" separated by one space; text that does not
                        ' split into exactly two parts leaves the centroid at zero and raises no
                        ' error.
                        Dim tempstr() As String = jordstykkenode.SelectSingleNode("Centroide").InnerText.Split(" ")
                        If tempstr.Length = 2 Then
                            ' The file always uses a period; replacing it with DecimalSeparator
                            ' lets CDbl, which parses with the current culture, read the number.
                            ' With DecimalSeparator "," the text "712345.678" becomes "712345,678"
                            ' and parses as 712345.678.
                            Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Centroide.E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                            Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Centroide.N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                        End If
                    End If
                    If jordstykkenode.SelectSingleNode("Centroidehenvisning") IsNot Nothing Then
                        Dim tempstr() As String = jordstykkenode.SelectSingleNode("Centroidehenvisning").InnerText.Split(" ")
                        If tempstr.Length = 2 Then
                            Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Centroidehenvisning.E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                            Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Centroidehenvisning.N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                        End If
                    End If
                    If jordstykkenode.SelectSingleNode("OprindeligEjendomID") IsNot Nothing Then
                        Ejendom(ejendomindx).Jordstykke(jordstykkeindx).OprindeligEjendomID = jordstykkenode.SelectSingleNode("OprindeligEjendomID").InnerText
                    End If

                    Dim jallanixPolygon As XmlNodeList = jordstykkenode.SelectNodes("Polygon")
                    For Each polygonnode As XmlNode In jallanixPolygon
                        If Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon Is Nothing Then
                            ReDim Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(0)
                        Else
                            ReDim Preserve Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon.Length)
                        End If
                        ' The polygon slot is created even when the node has no Indrering or
                        ' Punkter, so the polygon count equals the number of Polygon elements.
                        Dim polygonindx As Integer = Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon.Length - 1
                        If polygonnode.SelectSingleNode("Indrering") IsNot Nothing Then
                            Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Indrering = polygonnode.SelectSingleNode("Indrering").InnerText
                        End If
                        If polygonnode.SelectSingleNode("Punkter") IsNot Nothing Then
                            Dim jallanixPunkt As XmlNodeList = polygonnode.SelectNodes("Punkter/Punkt")
                            For Each punktnode As XmlNode In jallanixPunkt
                                Dim tempstr() As String = punktnode.InnerText.Split(" ")
                                ' A point whose text does not split into two parts is skipped and
                                ' gets no slot, so Punkter only grows for well-formed points and
                                ' stays Nothing if there are none.
                                If tempstr.Length = 2 Then
                                    If Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter Is Nothing Then
                                        ReDim Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter(0)
                                    Else
                                        ReDim Preserve Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter(Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter.Length)
                                    End If
                                    Dim punktindx As Integer = Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter.Length - 1
                                    Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter(punktindx).E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                                    Ejendom(ejendomindx).Jordstykke(jordstykkeindx).Polygon(polygonindx).Punkter(punktindx).N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                                End If
                            Next
                        End If
                    Next
                Next

            Next

            ' Buildings, road names and free texts are rebuilt like the properties: cleared, then
            ' grown by one element per node.
            bygning = Nothing
            jallanixBygning = jallanixXml.SelectNodes("NorvoTia/Bygning")
            For Each bygningnode As XmlNode In jallanixBygning
                If bygning Is Nothing Then
                    ReDim bygning(0)
                Else
                    ReDim Preserve bygning(bygning.Length)
                End If
                Dim bygningindx As Integer = bygning.Length - 1
                bygning(bygningindx) = Nothing
                Dim nyepunktnode As XmlNode = bygningnode.SelectSingleNode("Punkt")
                ' A Punkt child is required here: without it nyepunktnode is Nothing and the
                ' InnerText call throws. A malformed point still keeps its slot, left at E = 0 and
                ' N = 0.
                Dim tempstr() As String = nyepunktnode.InnerText.Split(" ")
                If tempstr.Length = 2 Then
                    bygning(bygningindx).E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                    bygning(bygningindx).N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                End If
            Next

            vejnavn = Nothing
            jallanixVejnavn = jallanixXml.SelectNodes("NorvoTia/Vejnavn")
            For Each vejnavnnode As XmlNode In jallanixVejnavn
                If vejnavn Is Nothing Then
                    ReDim vejnavn(0)
                Else
                    ReDim Preserve vejnavn(vejnavn.Length)
                End If
                Dim vejnavnindx As Integer = vejnavn.Length - 1
                vejnavn(vejnavnindx) = Nothing
                ' Relative to the outer Vejnavn node this finds the inner Vejnavn child holding
                ' the name; the Vejnavn, Punkt and Retning children are all read without a
                ' presence check.
                vejnavn(vejnavnindx).Navn = vejnavnnode.SelectSingleNode("Vejnavn").InnerText

                Dim nyepunktnode As XmlNode = vejnavnnode.SelectSingleNode("Punkt")
                Dim tempstr() As String = nyepunktnode.InnerText.Split(" ")
                If tempstr.Length = 2 Then
                    vejnavn(vejnavnindx).Punkt.E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                    vejnavn(vejnavnindx).Punkt.N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                End If
                ' The period is swapped for DecimalSeparator as with the coordinates, then the
                ' text is converted implicitly to the field's type.
                vejnavn(vejnavnindx).Retning = vejnavnnode.SelectSingleNode("Retning").InnerText.Replace(".", Me.DecimalSeparator)
            Next

            fritekst = Nothing
            jallanixFritekst = jallanixXml.SelectNodes("NorvoTia/Fritekst")
            For Each fritekstnode As XmlNode In jallanixFritekst
                If fritekst Is Nothing Then
                    ReDim fritekst(0)
                Else
                    ReDim Preserve fritekst(fritekst.Length)
                End If
                Dim fritekstindx As Integer = fritekst.Length - 1
                fritekst(fritekstindx) = Nothing
                fritekst(fritekstindx).Tekst = fritekstnode.SelectSingleNode("Fritekst").InnerText

                Dim nyepunktnode As XmlNode = fritekstnode.SelectSingleNode("Punkt")
                Dim tempstr() As String = nyepunktnode.InnerText.Split(" ")
                If tempstr.Length = 2 Then
                    fritekst(fritekstindx).Punkt.E = CDbl(tempstr(0).Replace(".", Me.DecimalSeparator))
                    fritekst(fritekstindx).Punkt.N = CDbl(tempstr(1).Replace(".", Me.DecimalSeparator))
                End If
                ' The font string is restored exactly as it was saved.
                fritekst(fritekstindx).FontStr = fritekstnode.SelectSingleNode("Fontstr").InnerText
            Next

            ' Each print setting is applied only when its tag exists, so a file without
            ' Printindstillinger leaves papircenterNE and every print control as it was.
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/PapircenterNE") IsNot Nothing Then
                Dim tempstr() As String = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/PapircenterNE").InnerText.Split(" ")
                If tempstr.Length = 2 Then
                    papircenterNE.E = CDbl(tempstr(0).Replace(".", DecimalSeparator))
                    papircenterNE.N = CDbl(tempstr(1).Replace(".", DecimalSeparator))
                End If
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Maalforhold") IsNot Nothing Then
                ' A scale not yet in the list is added first so the combo box can show it; loading
                ' the same value again does not add it twice.
                If Not FormPrint.cbMaalforhold.Items.Contains(jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Maalforhold").InnerText) Then
                    FormPrint.cbMaalforhold.Items.Add(jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Maalforhold").InnerText)
                End If
                FormPrint.cbMaalforhold.Text = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Maalforhold").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Papirlayout") IsNot Nothing Then
                ' The paper layout is set as text only, without being added to the list.
                FormPrint.cbPapirlayout.Text = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Papirlayout").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Anledning") IsNot Nothing Then
                FormPrint.tbAnledning.Text = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Anledning").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Underskriver") IsNot Nothing Then
                If Not FormPrint.cbUnderskriver.Items.Contains(jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Underskriver").InnerText) Then
                    FormPrint.cbUnderskriver.Items.Add(jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Underskriver").InnerText)
                End If
                FormPrint.cbUnderskriver.Text = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Underskriver").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/JNR") IsNot Nothing Then
                FormPrint.tbJnr.Text = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/JNR").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Udskriftskvalitet") IsNot Nothing Then
                ' The text is converted implicitly to Decimal; a value outside the control's
                ' Minimum and Maximum makes the assignment throw ArgumentOutOfRangeException.
                FormPrint.nupUdskriftskvalitet.Value = jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Udskriftskvalitet").InnerText
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/UdskrivMatrikelnumre") IsNot Nothing Then
                ' ToLower lets the "True" written by Boolean.ToString match; any other text
                ' unchecks the box.
                If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/UdskrivMatrikelnumre").InnerText.ToLower = "true" Then
                    FormPrint.cbUdskrivMatrikelnumre.Checked = True
                Else
                    FormPrint.cbUdskrivMatrikelnumre.Checked = False
                End If
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/KorthovedHoejreSide") IsNot Nothing Then
                If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/KorthovedHoejreSide").InnerText.ToLower = "true" Then
                    FormPrint.cbKorthovedHoejreSide.Checked = True
                Else
                    FormPrint.cbKorthovedHoejreSide.Checked = False
                End If
            End If
            If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Arealenhed") IsNot Nothing Then
                ' Only "ha", in any case, selects hectares; every other value selects square
                ' metres.
                If jallanixXml.SelectSingleNode("NorvoTia/Printindstillinger/Arealenhed").InnerText.ToLower = "ha" Then
                    FormPrint.rbArealHA.Checked = True
                Else
                    FormPrint.rbArealM2.Checked = True
                End If
            End If

            ' The folder part of the path becomes the start folder of the next save dialog.
            saveasDir = Path.GetDirectoryName(filnavn)

            ' These run after all arrays and print settings are in place, so they see the newly
            ' loaded project; PerformClick raises the zoom button's Click event as if the user had
            ' clicked it.
            skrivMaalforholdIStatus()
            OpdaterKnapStatus()

            BtnZoomExtents.PerformClick()
        Else
            ' When the path does not exist, nothing is cleared and the user only sees a message
            ' naming the path.
            MsgBox("Filen " & filnavn & " eksisterer ikke!")
        End If
    End Sub

End Class
