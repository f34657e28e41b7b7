' Lets the user build the main form's list of properties (Form1.Ejendom) by looking each one up
' either from a street address or from a parcel number plus ejerlav, and shows that list as a tree
' with one node per property and one child per parcel. Both add buttons go through
' HentEjendomFraWFS, which downloads the property's parcels, rings, areas, centroids and access
' address; TilfoejOISOplysninger then adds owner data before the property is appended. Typing in
' the search boxes restarts two timers whose ticks fill the street-name and ejerlav suggestion
' lists, and the ejerlav list is kept in step with the Ejerlav array. Every add or delete ends by
' rebuilding the tree and asking Form1 to redraw. Deletion depends on each top-level tree node's
' Index being equal to its property's array index.
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Windows.Forms

Public Class FormAdminEjendomme
    ''' <summary>
    ''' Suggestions from the last ejerlav search, in the same order as the entries of
    ''' lbEjerlavsnavn, so the list's SelectedIndex picks the matching code; rebuilt by Timer2_Tick.
    ''' </summary>
    Dim Ejerlav() As EjerlavsStruct

    ''' <summary>
    ''' The address lookup yields a matrikel number and ejerlav code, which then go through the same
    ''' property download as the parcel-number path.
    ''' </summary>
    Private Sub btnTilfoejFraAdresse_Click(sender As Object, e As EventArgs) Handles btnTilfoejFraAdresse.Click
        Dim Matrikelnummer As AdresseClass
        Dim nyIndeks As Integer
        Dim temp As Ejendom

        Dim ejendomsEksistererAllerede As Boolean

        ' All three boxes must be filled and a street chosen in lbVejnavn; the chosen list entry,
        ' not the typed text, is sent as the street name, URL-encoded because it goes into a query
        ' string.
        If tbVejnavn.Text.Length > 0 And tbHusnr.Text.Length > 0 And tbPostnr.Text.Length > 0 And lbVejnavn.SelectedIndex > -1 Then
            ' Disabled while the blocking requests run and re-enabled at the end of this branch.
            btnTilfoejFraAdresse.Enabled = False
            Matrikelnummer = ReturnerMatrFraAdresse(WebUtility.UrlEncode(lbVejnavn.SelectedItem.ToString), tbHusnr.Text, tbPostnr.Text)
            If Matrikelnummer IsNot Nothing Then
                ' The address result carries matrikelnr and the ejerlav code under adgangsadresse;
                ' these become the filter values for the property download.
                temp = HentEjendomFraWFS(Matrikelnummer.adgangsadresse.matrikelnr, Matrikelnummer.adgangsadresse.ejerlav.kode)
                ' A positive BFE number is taken as a found property; this test does not look at
                ' whether any parcel was kept, unlike the parcel-number path.
                If temp.BFEEjendomsnummer > 0 Then
                    ejendomsEksistererAllerede = False
                    ' Duplicate check by BFE number against every property already in the project;
                    ' the loop runs to the end even after a match.
                    If Form1.Ejendom IsNot Nothing Then
                        For i As Integer = 0 To Form1.Ejendom.Length - 1
                            If temp.BFEEjendomsnummer = Form1.Ejendom(i).BFEEjendomsnummer Then
                                ejendomsEksistererAllerede = True
                            End If
                        Next
                    End If

                    If ejendomsEksistererAllerede = False Then
                        ' Owner data is fetched only for a property that will actually be added,
                        ' and the returned value replaces temp.
                        temp = TilfoejOISOplysninger(temp)
                        If Form1.Ejendom Is Nothing Then
                            nyIndeks = 0
                        Else
                            nyIndeks = Form1.Ejendom.Length
                        End If
                        ' Grows the shared array by one; nyIndeks equals the old length, which is
                        ' also the index HentEjendomFraWFS used to pick the colour, so colour and
                        ' position agree.
                        ReDim Preserve Form1.Ejendom(nyIndeks)
                        Form1.Ejendom(nyIndeks) = New Ejendom
                        Form1.Ejendom(nyIndeks) = temp
                        If Form1.Ejendom(nyIndeks).Jordstykke IsNot Nothing Then
                            For i As Integer = 0 To Form1.Ejendom(nyIndeks).Jordstykke.Length - 1
                                ' Each parcel records the index of the property it came from;
                                ' btnSletEjendom uses this to refuse deleting a property whose
                                ' parcels sit in another property, and renumbers it when earlier
                                ' properties are removed.
                                Form1.Ejendom(nyIndeks).Jordstykke(i).OprindeligEjendomID = nyIndeks
                            Next
                        End If
                    Else
                        MsgBox("Ejendom er allerede tilføjet!")
                    End If
                End If
            Else
                MsgBox("Adresse ikke fundet")
            End If
            btnTilfoejFraAdresse.Enabled = True
        End If
        ' Runs even when the guard fails or nothing was added, so the tree and drawing are always
        ' rebuilt from Form1.Ejendom; Invalidate comes last so the panel repaints after the
        ' graphics are rebuilt.
        udfyldTabel()
        Form1.zoomExtents()
        Form1.fjernWMS()
        Form1.danGrafik()
        Form1.panelTegning.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch in array order, so the top-level node at Index m always
    ''' stands for Form1.Ejendom(m); deletion relies on that. A Nothing or empty array leaves the
    ''' tree empty.
    ''' </summary>
    Private Sub udfyldTabel()
        tvEjendomme.Nodes.Clear()
        Dim JordStykkerIEjendom As Integer
        Dim infotekst As String
        If Form1.Ejendom IsNot Nothing Then
            For m = 0 To Form1.Ejendom.Length - 1
                If Form1.Ejendom(m).Jordstykke IsNot Nothing Then
                    JordStykkerIEjendom = Form1.Ejendom(m).Jordstykke.Length
                Else
                    JordStykkerIEjendom = 0
                End If
                ' The label is the BFE number and parcel count in Danish singular or plural: one
                ' parcel gives "1 jordstykke", while zero or three give "jordstykker".
                infotekst = Form1.Ejendom(m).BFEEjendomsnummer & " - " & JordStykkerIEjendom.ToString & " jordstyk"
                If JordStykkerIEjendom = 1 Then
                    infotekst &= "ke"
                Else
                    infotekst &= "ker"
                End If
                tvEjendomme.Nodes.Add(infotekst)

                If JordStykkerIEjendom > 0 Then
                    For n = 0 To JordStykkerIEjendom - 1
                        infotekst = Form1.Ejendom(m).Jordstykke(n).Matrikelnr & " " & Form1.Ejendom(m).Jordstykke(n).Ejerlavsnavn
                        ' Node m exists here because exactly one top-level node was added for each
                        ' earlier property in this loop.
                        tvEjendomme.Nodes(m).Nodes.Add(infotekst)
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds a property from a typed matrikel number and an ejerlav given either as a number typed
    ''' in tbEjerlavsnavn or as the suggestion selected in lbEjerlavsnavn.
    ''' </summary>
    Private Sub btnTilfoejFraMatrikelnr_Click(sender As Object, e As EventArgs) Handles btnTilfoejFraMatrikelnr.Click
        Dim ejendomsEksistererAllerede As Boolean
        Dim temp As Ejendom
        Dim nyIndeks As Integer

        ' Numeric text in tbEjerlavsnavn wins over any list selection; Timer2_Tick does not search
        ' for numeric text and leaves the list empty then.
        If tbMatrikelnr.Text.Length > 0 And (lbEjerlavsnavn.SelectedIndex > -1 Or IsNumeric(tbEjerlavsnavn.Text)) Then
            btnTilfoejFraMatrikelnr.Enabled = False
            If IsNumeric(tbEjerlavsnavn.Text) Then
                temp = HentEjendomFraWFS(tbMatrikelnr.Text, tbEjerlavsnavn.Text)
            Else
                ' The selected index maps straight into Ejerlav because both were filled in the
                ' same loop in Timer2_Tick.
                temp = HentEjendomFraWFS(tbMatrikelnr.Text, Ejerlav(lbEjerlavsnavn.SelectedIndex).Ejerlavsnr)
            End If
            ' A result with no kept parcels counts as not found, which also covers the case where
            ' the user declined every fælleslod parcel.
            If temp.Jordstykke IsNot Nothing Then
                ejendomsEksistererAllerede = False
                If Form1.Ejendom IsNot Nothing Then
                    For i As Integer = 0 To Form1.Ejendom.Length - 1
                        If temp.BFEEjendomsnummer = Form1.Ejendom(i).BFEEjendomsnummer Then
                            ejendomsEksistererAllerede = True
                        End If
                    Next
                End If

                If ejendomsEksistererAllerede = False Then
                    temp = TilfoejOISOplysninger(temp)

                    If Form1.Ejendom Is Nothing Then
                        nyIndeks = 0
                    Else
                        nyIndeks = Form1.Ejendom.Length
                    End If
                    ReDim Preserve Form1.Ejendom(nyIndeks)
                    Form1.Ejendom(nyIndeks) = New Ejendom
                    Form1.Ejendom(nyIndeks) = temp
                    If Form1.Ejendom(nyIndeks).Jordstykke IsNot Nothing Then
                        For i As Integer = 0 To Form1.Ejendom(nyIndeks).Jordstykke.Length - 1
                            Form1.Ejendom(nyIndeks).Jordstykke(i).OprindeligEjendomID = nyIndeks
                        Next
                    End If
                Else
                    MsgBox("Ejendom er allerede tilføjet!")
                End If
            Else
                MsgBox("Ejendom ikke fundet!")
            End If

            btnTilfoejFraMatrikelnr.Enabled = True
        End If
        udfyldTabel()
        Form1.zoomExtents()
        Form1.fjernWMS()
        Form1.danGrafik()
        Form1.panelTegning.Invalidate()
    End Sub

    ''' <summary>
    ''' Removes the selected property and shifts later properties down, keeping every parcel's
    ''' OprindeligEjendomID pointing at the same property as before.
    ''' </summary>
    Private Sub btnSletEjendom_Click(sender As Object, e As EventArgs) Handles btnSletEjendom.Click
        If tvEjendomme.SelectedNode IsNot Nothing AndAlso tvEjendomme.SelectedNode.Index > -1 Then
            ' A selected parcel node stands for its property.
            If tvEjendomme.SelectedNode.Parent IsNot Nothing Then tvEjendomme.SelectedNode = tvEjendomme.SelectedNode.Parent
            Dim ikkeFlyttet As Boolean
            Dim jj As Integer
            Dim kk As Integer
            Dim ll As Integer

            ikkeFlyttet = True
            ' Looks through every other property for a parcel whose origin is the selected index;
            ' any such parcel blocks the deletion.
            For j = 0 To Form1.Ejendom.Length - 1
                If Form1.Ejendom(j).Jordstykke IsNot Nothing Then
                    For k = 0 To Form1.Ejendom(j).Jordstykke.Length - 1
                        If Not j = tvEjendomme.SelectedNode.Index And Form1.Ejendom(j).Jordstykke(k).OprindeligEjendomID = tvEjendomme.SelectedNode.Index Then
                            ikkeFlyttet = False
                        End If
                    Next
                End If
            Next

            ' Entries from the selected index onward are shifted down one place, then the last
            ' slot is dropped. Example: with properties 0, 1 and 2 and node 1 selected, entry 2 is
            ' copied to 1 and the array shrinks to two entries.
            If ikkeFlyttet = True Then
                If tvEjendomme.SelectedNode.Index < Form1.Ejendom.Length - 1 Then
                    jj = tvEjendomme.SelectedNode.Index
                    kk = Form1.Ejendom.Length - 2
                    For ll = jj To kk
                        Form1.Ejendom(ll) = Form1.Ejendom(ll + 1)
                    Next
                End If
                ' Shrinking a one-entry array to upper bound -1 leaves a zero-length array rather
                ' than Nothing, which udfyldTabel and the loops here treat as empty.
                ReDim Preserve Form1.Ejendom(Form1.Ejendom.Length - 2)

                ' SelectedNode.Index still gives the removed position because the tree is not
                ' rebuilt until below. Origins above it drop by one, so in the example above a
                ' parcel with origin 2 now has origin 1.
                For jj = 0 To Form1.Ejendom.Length - 1
                    If Form1.Ejendom(jj).Jordstykke IsNot Nothing Then
                        For kk = 0 To Form1.Ejendom(jj).Jordstykke.Length - 1
                            If Form1.Ejendom(jj).Jordstykke(kk).OprindeligEjendomID > tvEjendomme.SelectedNode.Index Then
                                Form1.Ejendom(jj).Jordstykke(kk).OprindeligEjendomID -= 1
                            End If
                        Next
                    End If
                Next
            Else
                MsgBox("Denne ejendom kan ikke slettes, da dele af den er overført til anden ejendom!", MsgBoxStyle.Critical)
            End If
            ' The tree is rebuilt only after renumbering, since clearing its nodes earlier would
            ' lose the selected index used above.
            udfyldTabel()
            Form1.zoomExtents()
            Form1.fjernWMS()
            Form1.danGrafik()
            Form1.panelTegning.Invalidate()
        End If
    End Sub

    Private Sub tbVejnavn_KeyDown(sender As Object, e As KeyEventArgs) Handles tbVejnavn.KeyDown
        ' PerformClick has no effect while the button is disabled, so Enter adds only when the
        ' enabling rules below allow it.
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraAdresse.PerformClick()
        End If
    End Sub

    Private Sub tbHusnr_KeyDown(sender As Object, e As KeyEventArgs) Handles tbHusnr.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraAdresse.PerformClick()
        End If
    End Sub

    Private Sub tbPostnr_KeyDown(sender As Object, e As KeyEventArgs) Handles tbPostnr.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraAdresse.PerformClick()
        End If
    End Sub

    Private Sub tbMatrikelnrKeyDown(sender As Object, e As KeyEventArgs) Handles tbMatrikelnr.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraMatrikelnr.PerformClick()
        End If
    End Sub

    Private Sub tbEjerlavsnavnKeyDown(sender As Object, e As KeyEventArgs) Handles tbEjerlavsnavn.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraMatrikelnr.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Switching Timer1 off and on restarts its interval, so street suggestions are fetched once
    ''' typing pauses rather than on every keystroke.
    ''' </summary>
    Private Sub tbVejnavn_TextChanged(sender As Object, e As EventArgs) Handles tbVejnavn.TextChanged
        Timer1.Enabled = False
        Timer1.Enabled = True
        ' The postcode is not tested here; it decides whether these boxes can be edited at all.
        If tbHusnr.Text.Length > 0 And tbVejnavn.Text.Length > 0 Then
            btnTilfoejFraAdresse.Enabled = True
        Else
            btnTilfoejFraAdresse.Enabled = False
        End If
    End Sub

    Private Sub tbHusnr_TextChanged(sender As Object, e As EventArgs) Handles tbHusnr.TextChanged
        If tbHusnr.Text.Length > 0 And tbVejnavn.Text.Length > 0 Then
            btnTilfoejFraAdresse.Enabled = True
        Else
            btnTilfoejFraAdresse.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Street and house number can be edited only while the postcode has exactly four characters;
    ''' any other length disables them again.
    ''' </summary>
    Private Sub tbKomPostKode_TextChanged(sender As Object, e As EventArgs) Handles tbPostnr.TextChanged
        If tbPostnr.Text.Length = 4 Then
            tbVejnavn.Enabled = True
            tbHusnr.Enabled = True
        Else
            tbVejnavn.Enabled = False
            tbHusnr.Enabled = False
        End If
    End Sub

    Private Sub tbMatrikelnr_TextChanged(sender As Object, e As EventArgs) Handles tbMatrikelnr.TextChanged
        If tbMatrikelnr.Text.Length > 0 And tbEjerlavsnavn.Text.Length > 0 Then
            btnTilfoejFraMatrikelnr.Enabled = True
        Else
            btnTilfoejFraMatrikelnr.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Downloads one property identified by a single parcel and returns it with every accepted
    ''' parcel, its rings, area and centroid, a label and the access address. It returns Nothing
    ''' when a download or parse fails or no property ID is found.
    ''' </summary>
    Function HentEjendomFraWFS(matrikelnummer, ejerlavsnummer) As Ejendom
        ' Ref. https://download.kortforsyningen.dk/content/betjeningsblade

        ' --- henter jordstykke-information med polygon og fælleslods-information ---
        Dim EjendomReturn As Ejendom = Nothing
        ' The wait cursor and status text are reset on every exit, including the early Return
        ' Nothing paths.
        Me.Cursor = Cursors.WaitCursor

        tsStatus.Text = "Henter ejendom via WFS fra datafordeler.dk"
        ' DoEvents lets the status text repaint before the blocking downloads start.
        Application.DoEvents()

        Dim xmlJordstykkeString As String = ""
        Dim xmlPolygonString As String = ""
        Dim fortsaet As Boolean = True
        Dim client As New System.Net.WebClient
        client.Encoding = Encoding.UTF8
        ServicePointManager.Expect100Continue = True
        ' ServicePointManager settings are process-wide, so every later request uses TLS 1.2; each
        ' method here sets them again before its own request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim JordstykkeXmlDoc As New XmlDocument
        Dim PolygonXmlDoc As New XmlDocument
        ' The manager is built on PolygonXmlDoc's name table and is used only for the WFS
        ' documents; the REST document is queried with unprefixed paths.
        Dim nsmgr As New XmlNamespaceManager(PolygonXmlDoc.NameTable)
        nsmgr.AddNamespace("mat", "http://data.gov.dk/schemas/matrikel/1")
        nsmgr.AddNamespace("gml", "http://www.opengis.net/gml/3.2")

        Try
            Dim B = Form1.DatafordelerBrugernavn
            Dim p = Form1.DatafordelerPassword
            ' The first request returns the property record for this parcel, used later only for
            ' ejerlav names. The second returns the WFS feature for that one parcel, filtered on
            ' matrikelnummer and ejerlavskode. Credentials from Form1 are sent as query
            ' parameters.
            xmlJordstykkeString = client.DownloadString(Form1.DatafordelerAdresse & "/Matriklen2/Matrikel/2.0.0/REST/SamletFastEjendom?username=" & B & "&password=" & p & "&Matrikelnr=" & matrikelnummer & "&Ejerlavskode=" & ejerlavsnummer & "&format=xml")
            xmlPolygonString = client.DownloadString(Form1.DatafordelerAdresse & "/MATRIKLEN2/MatGaeldendeOgForeloebigWFS/1.0.0/WFS?username=" & B & "&password=" & p & "&service=WFS&request=getfeature&typename=Jordstykke_Gaeldende&Version=1.1.0&Filter=<Filter><And><PropertyIsEqualTo><PropertyName>matrikelnummer</PropertyName><Literal>" & matrikelnummer & "</Literal></PropertyIsEqualTo><PropertyIsEqualTo><PropertyName>ejerlavskode</PropertyName><Literal>" & ejerlavsnummer & "</Literal></PropertyIsEqualTo></And></Filter>")
        Catch ex As System.Exception
            MsgBox("Kunne ikke forbinde til https://services.datafordeler.dk" & vbNewLine & "Er brugernavn og password udfyldt korrekt (tjenestebruger på datafordeler.dk)?")
            fortsaet = False
        End Try

        If fortsaet Then
            Try
                ' An empty or non-XML reply makes LoadXml throw, which ends the lookup with
                ' Nothing.
                JordstykkeXmlDoc.LoadXml(xmlJordstykkeString)
                PolygonXmlDoc.LoadXml(xmlPolygonString)
            Catch ex As System.Exception
                MsgBox("Svaret fra services.datafordeler.dk er tomt." & vbNewLine & "Er brugernavn og password udfyldt korrekt?")
                Me.Cursor = Cursors.Default
                Return Nothing
            End Try

            Dim EjendomsNummer As String = ""

            'tjekker, om matrikeloplysningen indeholder fælleslod, hvis ja der udtrækkes ejendomsnummer
            If PolygonXmlDoc.SelectSingleNode("//mat:samletFastEjendomLokalId", nsmgr) IsNot Nothing Then
                ' The property ID read from the single-parcel feature drives a second WFS query
                ' that returns every parcel of that property, replacing the first polygon
                ' document. Without this ID the property is never built.
                EjendomsNummer = PolygonXmlDoc.SelectSingleNode("//mat:samletFastEjendomLokalId", nsmgr).InnerText

                'henter oplysninger om fælles polygon med afgrænsning af alle jordstykker indgået i fælleslod.
                xmlPolygonString = ""
                Try
                    Dim B = Form1.DatafordelerBrugernavn
                    Dim p = Form1.DatafordelerPassword
                    xmlPolygonString = client.DownloadString(Form1.DatafordelerAdresse & "/MATRIKLEN2/MatGaeldendeOgForeloebigWFS/1.0.0/WFS?username=" & B & "&password=" & p & "&service=WFS&request=getfeature&typename=Jordstykke_Gaeldende&Version=1.1.0&Filter=<Filter><PropertyIsEqualTo><PropertyName>samletFastEjendomLokalId</PropertyName><Literal>" & EjendomsNummer & "</Literal></PropertyIsEqualTo></Filter>")
                Catch ex As System.Exception
                    MsgBox("Kunne ikke forbinde til https://services.datafordeler.dk")
                    Me.Cursor = Cursors.Default
                    Return Nothing
                End Try
                PolygonXmlDoc.LoadXml(xmlPolygonString)
            End If

            If PolygonXmlDoc IsNot Nothing Then
                ' Comparing with "" is true for any non-empty ID, so this block runs only when an
                ' ID was found above.
                If EjendomsNummer > "" Then
                    Dim i, j, k As Integer
                    EjendomReturn = New Ejendom
                    EjendomReturn.BFEEjendomsnummer = EjendomsNummer
                    If Form1.Ejendom IsNot Nothing Then
                        ' The colour index is the current number of properties, which is the same
                        ' index the callers will store the property at.
                        EjendomReturn.FladeFarve = Form1.TildelFarve(Form1.Ejendom.Length)
                    Else
                        EjendomReturn.FladeFarve = Form1.TildelFarve(0)
                    End If
                    EjendomReturn.ArealEfterCirka = False
                    Dim jordstykkeNodes As XmlNodeList = PolygonXmlDoc.SelectNodes("//mat:Jordstykke_Gaeldende", nsmgr)
                    If jordstykkeNodes IsNot Nothing Then
                        j = -1
                        ' Both areas start at zero, and each accepted parcel adds its registered
                        ' area to both; for example, parcels of 1200 and 300 give 1500 for each.
                        EjendomReturn.ArealFoer = 0
                        EjendomReturn.ArealEfter = 0
                        For Each xnode As XmlNode In jordstykkeNodes
                            Dim jfIFaelleslod As Boolean = False
                            fortsaet = True
                            ' A missing faelleslod element or the text "false" means an ordinary
                            ' parcel; anything else asks the user, and No skips the parcel
                            ' entirely, leaving it out of areas, drawing and label.
                            If xnode.SelectSingleNode("mat:faelleslod", nsmgr) IsNot Nothing AndAlso xnode.SelectSingleNode("mat:faelleslod", nsmgr).InnerText <> "false" Then
                                jfIFaelleslod = True
                                If MsgBox("Matrikelnummer " & xnode.SelectSingleNode("mat:matrikelnummer", nsmgr).InnerText & " er fælleslod." & vbNewLine & "Ønskes dette jordstykke medtaget på kort og i arealberegning?", MsgBoxStyle.YesNo, "Fælleslod fundet") = MsgBoxResult.No Then
                                    fortsaet = False
                                End If
                            End If
                            If fortsaet Then
                                j += 1
                                ' j counts only accepted parcels, so the array grows by one per
                                ' kept parcel and stays Nothing if none is kept.
                                ReDim Preserve EjendomReturn.Jordstykke(j)
                                EjendomReturn.Jordstykke(j) = New Jordstykke
                                EjendomReturn.Jordstykke(j).Faelleslod = jfIFaelleslod
                                ' The service writes decimals with a point; swapping in
                                ' Form1.DecimalSeparator before the value is stored turns "12.5"
                                ' into "12,5" where the separator is a comma.
                                EjendomReturn.Jordstykke(j).Areal = xnode.SelectSingleNode("mat:registreretAreal", nsmgr).InnerText.Replace(".", Form1.DecimalSeparator)
                                EjendomReturn.ArealFoer += EjendomReturn.Jordstykke(j).Areal
                                EjendomReturn.ArealEfter += EjendomReturn.Jordstykke(j).Areal
                                EjendomReturn.Jordstykke(j).Matrikelnr = xnode.SelectSingleNode("mat:matrikelnummer", nsmgr).InnerText
                                EjendomReturn.Jordstykke(j).Ejerlavsnr = xnode.SelectSingleNode("mat:ejerlavskode", nsmgr).InnerText
                                ' Makes one more request per accepted parcel, so a property with
                                ' many parcels makes as many extra round trips.
                                EjendomReturn.Jordstykke(j).Centroide = HentCentroideFraWFS(EjendomReturn.Jordstykke(j).Matrikelnr, EjendomReturn.Jordstykke(j).Ejerlavsnr)

                                ' The path finds LinearRing elements exactly three levels below
                                ' the feature element; the ring array is sized to the number found
                                ' before it is filled.
                                Dim polygonNodes As XmlNodeList = xnode.SelectNodes("*/*/*/gml:LinearRing", nsmgr)
                                If polygonNodes IsNot Nothing Then
                                    ReDim EjendomReturn.Jordstykke(j).Polygon(polygonNodes.Count - 1)
                                    i = -1
                                    For Each polyNode As XmlNode In polygonNodes
                                        Dim liste As String()
                                        i += 1
                                        EjendomReturn.Jordstykke(j).Polygon(i) = New Polygon
                                        ' A ring whose parent is gml:exterior is the outer
                                        ' boundary; a ring under any other parent is marked as a
                                        ' hole.
                                        If polyNode.ParentNode.Name.ToLower = "gml:exterior" Then
                                            EjendomReturn.Jordstykke(j).Polygon(i).Indrering = False
                                        Else
                                            EjendomReturn.Jordstykke(j).Polygon(i).Indrering = True
                                        End If
                                        ' Coordinates come either as one gml:pos per point or,
                                        ' failing that, as a single gml:posList.
                                        Dim punktNoder As XmlNodeList = polyNode.SelectNodes("gml:pos", nsmgr)
                                        If punktNoder IsNot Nothing AndAlso punktNoder.Count > 0 Then
                                            ReDim EjendomReturn.Jordstykke(j).Polygon(i).Punkter(punktNoder.Count - 1)
                                            k = -1
                                            For Each xn As XmlNode In punktNoder
                                                ' Each pos holds E and N separated by a space, and
                                                ' only the first two parts are used.
                                                liste = xn.InnerText.Split(" ")
                                                If liste IsNot Nothing Then
                                                    k += 1
                                                    EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k) = New Punkt
                                                    EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k).E = liste(0).Replace(".", Form1.DecimalSeparator)
                                                    EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k).N = liste(1).Replace(".", Form1.DecimalSeparator)
                                                End If
                                            Next
                                        Else
                                            Dim koordinatNode As XmlNode = polyNode.SelectSingleNode("gml:posList", nsmgr)
                                            If koordinatNode IsNot Nothing Then
                                                liste = koordinatNode.InnerText.Split(" ")
                                                ' posList is a flat run of E and N values, so point
                                                ' k takes items 2k and 2k+1; for example, six values
                                                ' give three points with indices 0 to 2.
                                                ReDim EjendomReturn.Jordstykke(j).Polygon(i).Punkter(liste.Length / 2 - 1)
                                                If liste IsNot Nothing Then
                                                    For k = 0 To CInt((liste.Length / 2 - 1))
                                                        EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k) = New Punkt
                                                        EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k).E = liste(k * 2).Replace(".", Form1.DecimalSeparator)
                                                        EjendomReturn.Jordstykke(j).Polygon(i).Punkter(k).N = liste(k * 2 + 1).Replace(".", Form1.DecimalSeparator)
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' The ejerlav name comes from the first REST reply, matched on the
                                ' parcel's matrikel number as a quoted string and its ejerlav code
                                ' as a number; the matching node must be present there.
                                EjendomReturn.Jordstykke(j).Ejerlavsnavn = JordstykkeXmlDoc.SelectSingleNode("//properties[matrikelnummer='" & EjendomReturn.Jordstykke(j).Matrikelnr & "' and ejerlavskode=" & EjendomReturn.Jordstykke(j).Ejerlavsnr & "]/ejerlavsnavn").InnerText
                            End If
                        Next

                        ' Every parcel declined, or none found: no label, and the caller finds no parcels.
                        If EjendomReturn.Jordstykke IsNot Nothing Then
                            'Laver betegnelse
                            Dim mtknr As String = EjendomReturn.Jordstykke(0).Matrikelnr
                            Dim ejerlavsNavn As String = EjendomReturn.Jordstykke(0).Ejerlavsnavn
                            ' Takes the first parcel that is not fælleslod for the label. If every
                            ' parcel is fælleslod, the loop stops at the last index and the first
                            ' parcel's values remain. For example, fælleslod, ordinary, ordinary
                            ' gives the second parcel's number.
                            j = -1
                            Do
                                j += 1
                                If EjendomReturn.Jordstykke(j).Faelleslod = False Then
                                    mtknr = EjendomReturn.Jordstykke(j).Matrikelnr
                                    ejerlavsNavn = EjendomReturn.Jordstykke(j).Ejerlavsnavn
                                End If
                            Loop Until EjendomReturn.Jordstykke(j).Faelleslod = False Or j = EjendomReturn.Jordstykke.Length - 1

                            ' More than one kept parcel adds "m.fl. ", so two parcels give
                            ' "Matr.nr. <nr> m.fl. ", with the ejerlav name in Betegnelse2.
                            EjendomReturn.Betegnelse = "Matr.nr. " & mtknr & " "
                            If EjendomReturn.Jordstykke.Length > 1 Then
                                EjendomReturn.Betegnelse &= "m.fl. "
                            End If
                            EjendomReturn.Betegnelse2 = ejerlavsNavn
                        End If
                    End If
                    ' Runs whenever an ID was found, even when no parcel was kept.
                    EjendomReturn.Adgangsadresse = HentAdgangsadresseFraREST(EjendomReturn.BFEEjendomsnummer)
                End If
            End If
        End If
        tsStatus.Text = "OK"
        Me.Cursor = Cursors.Default
        Return EjendomReturn
    End Function

    ''' <summary>
    ''' Returns the first access-address text listed for the BFE number. A failed request gives "",
    ''' while an unparsable reply or one without that node gives the function's default, Nothing.
    ''' </summary>
    Function HentAdgangsadresseFraREST(bfenr) As String
        Dim AdgAdresse As String = ""

        Me.Cursor = Cursors.WaitCursor

        tsStatus.Text = "Henter adgangsadresse fra datafordeler.dk"
        Application.DoEvents()

        Dim reply As String = ""
        Dim fortsaet As Boolean = True
        Dim client As New System.Net.WebClient
        client.Encoding = Encoding.UTF8
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim EjendomsbeliggenhedXmlDoc As New XmlDocument
        Dim PolygonXmlDoc As New XmlDocument
        Dim nsmgr As New XmlNamespaceManager(PolygonXmlDoc.NameTable)
        nsmgr.AddNamespace("mat", "http://data.gov.dk/schemas/matrikel/1")
        nsmgr.AddNamespace("gml", "http://www.opengis.net/gml/3.2")

        Try
            Dim B = Form1.DatafordelerBrugernavn
            Dim p = Form1.DatafordelerPassword
            reply = client.DownloadString(Form1.DatafordelerAdresse & "/EBR/Ejendomsbeliggenhed/1/REST/Ejendomsbeliggenhed?username=" & B & "&password=" & p & "&BFEnr=" & bfenr & "&format=xml")
        Catch ex As System.Exception
            MsgBox("Kunne ikke forbinde til https://services.datafordeler.dk" & vbNewLine & "Er brugernavn og password udfyldt korrekt (tjenestebruger på datafordeler.dk)?")
            fortsaet = False
        End Try

        If fortsaet Then
            Try
                EjendomsbeliggenhedXmlDoc.LoadXml(reply)
                ' SelectSingleNode returns the first match in document order, so with several
                ' house numbers only the first address is kept; a missing node throws and lands in
                ' the Catch.
                AdgAdresse = EjendomsbeliggenhedXmlDoc.SelectSingleNode("//properties/husnummer/husnummer_item/adgangsadressebetegnelse").InnerText
            Catch ex As System.Exception
                MsgBox("Svaret fra services.datafordeler.dk er tomt." & vbNewLine & "Er brugernavn og password udfyldt korrekt?")
                Me.Cursor = Cursors.Default
                ' Exit Function returns the function's unset value, Nothing, rather than the empty
                ' AdgAdresse.
                Exit Function
            End Try
        End If

        tsStatus.Text = "OK"
        Me.Cursor = Cursors.Default
        Return AdgAdresse
    End Function

    ''' <summary>
    ''' Returns the parcel's centroid. A failed request, or a reply without the matching parcel,
    ''' gives a Punkt with default values; an unparsable reply gives Nothing.
    ''' </summary>
    Function HentCentroideFraWFS(matrikelnummer, ejerlavsnummer) As Punkt
        Dim centroide As New Punkt

        Dim client As New WebClient
        client.Encoding = Encoding.UTF8
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim ejendomFundet As Boolean = True

        Dim Respons As String = ""
        Me.Cursor = Cursors.WaitCursor

        tsStatus.Text = "Henter centroide via WFS fra datafordeler.dk"
        Application.DoEvents()

        Try
            Dim B = Form1.DatafordelerBrugernavn
            Dim p = Form1.DatafordelerPassword
            ' Asks for the property record of this parcel, limited by the status parameter; the
            ' reply lists the property's parcels, and the path below picks this one.
            Respons = client.DownloadString(Form1.DatafordelerAdresse & "/MATRIKLEN2/Matrikel/2.0.0/rest/SamletFastEjendom?Ejerlavskode=" & ejerlavsnummer & "&Matrikelnr=" & matrikelnummer & "&username=" & B & "&password=" & p & "&status=G%C3%A6ldende&format=xml")
        Catch ex As System.Exception
            MsgBox("Kunne ikke forbinde til https://services.datafordeler.dk")
            ejendomFundet = False
        End Try

        If ejendomFundet Then
            Dim xmlDoc As New XmlDocument

            Try
                xmlDoc.LoadXml(Respons)
            Catch ex As System.Exception
                MsgBox("Svaret fra services.datafordeler.dk er tomt." & vbNewLine & "Er brugernavn og password udfyldt korrekt?")
                Me.Cursor = Cursors.Default
                Return Nothing
            End Try

            ' The predicate matches the parcel by number as a string and by ejerlav code as a
            ' number, the same way HentEjendomFraWFS finds the ejerlav name.
            If xmlDoc IsNot Nothing AndAlso xmlDoc.SelectSingleNode("//jordstykke/jordstykke_item/properties[matrikelnummer='" & matrikelnummer & "' and ejerlavskode=" & ejerlavsnummer & "]/centroide/centroide_item/geometri") IsNot Nothing Then
                Dim EjendomsNr As String = xmlDoc.SelectSingleNode("//jordstykke/jordstykke_item/properties[matrikelnummer='" & matrikelnummer & "' and ejerlavskode=" & ejerlavsnummer & "]/centroide/centroide_item/geometri").InnerText

                ' Keeps the text between the first "(" and the ")" after it; for example, "X(12.5
                ' 34.75)" becomes "12.5 34.75".
                EjendomsNr = EjendomsNr.Substring(EjendomsNr.IndexOf("(") + 1)
                EjendomsNr = EjendomsNr.Substring(0, EjendomsNr.IndexOf(")"))
                Dim liste As String() = EjendomsNr.Split(" ")
                ' Only a two-part result is accepted, E then N, with the decimal point swapped for
                ' the local separator; anything else leaves the default values.
                If liste.Length = 2 Then
                    centroide.E = liste(0).Replace(".", Form1.DecimalSeparator)
                    centroide.N = liste(1).Replace(".", Form1.DecimalSeparator)
                End If
            End If
        End If
        tsStatus.Text = "OK"
        Me.Cursor = Cursors.Default
        Return centroide
    End Function

    ''' <summary>
    ''' Looks up an address by postcode, street name and house number, and returns the first match
    ''' or Nothing.
    ''' </summary>
    Public Function ReturnerMatrFraAdresse(vejnavn As String, husnr As String, kompostkode As String) As AdresseClass
        tsStatus.Text = "Henter matrikelnummer fra DAWA"
        Application.DoEvents()

        Dim client As New WebClient
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        client.Encoding = Encoding.UTF8
        Dim respons As String = ""

        Try
            ' The postcode is read straight from tbPostnr, while the street name arrives already
            ' URL-encoded from the caller.
            respons = client.DownloadString(Form1.DawaAdresse & "/adresser?postnr=" & tbPostnr.Text & "&vejnavn=" & vejnavn & "&husnr=" & husnr)
            Dim wr As List(Of AdresseClass) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of AdresseClass))(respons)
            ' No match deserializes to an empty list, so wr(0) throws. That, and any network or
            ' JSON error, is caught and gives Nothing, which the caller reports as an address not
            ' found.
            ReturnerMatrFraAdresse = wr(0)
        Catch ex As System.Exception
            ReturnerMatrFraAdresse = Nothing
        End Try
        tsStatus.Text = "OK"
    End Function

    ''' <summary>
    ''' Fills the owner names and addresses for the property's BFE number and returns the property.
    ''' When the download or parsing fails, it shows a message and leaves the owner fields as they
    ''' were.
    ''' </summary>
    Public Function TilfoejOISOplysninger(ejendom As Ejendom)
        Me.Cursor = Cursors.WaitCursor
        tsStatus.Text = "Tilføjer ejeroplysninger"
        Application.DoEvents()

        Dim client As New WebClient
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        client.Encoding = Encoding.UTF8
        ' Sends the token as an HTTP Bearer Authorization header on this client's request.
        client.Headers.Add("Authorization", "Bearer YOUR_API_TOKEN")
        Dim reply As String = ""

        Try
            reply = client.DownloadString(Form1.EjeroplysningerAdresse & "/GetEjeroplysninger/" & ejendom.BFEEjendomsnummer.ToString)
            Dim wr As List(Of EjerClass) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of EjerClass))(reply)
            ' Both fields are reset only after a successful reply, so earlier values survive a
            ' failed request.
            ejendom.Ejernavn = ""
            ejendom.Ejeradresse = ""
            If wr IsNot Nothing Then
                For Each ejer As EjerClass In wr
                    ' Names are joined with "/" in reply order; for example, owners A and B give
                    ' "A/B" once the trailing slash is trimmed below.
                    ejendom.Ejernavn += ejer.navn & "/"
                    ' Each pair of spaces collapses to one in a single pass, so four spaces in a
                    ' row become two.
                    ejer.adresse = ejer.adresse.Replace("  ", " ")
                    ' Contains is a substring test, so an address already present, or contained in
                    ' one already added, is not repeated; owners sharing an address list it once.
                    If ejendom.Ejeradresse.Contains(ejer.adresse) = False Then
                        ejendom.Ejeradresse += ejer.adresse & "/"
                    End If
                Next
                ejendom.Ejernavn = ejendom.Ejernavn.TrimEnd("/")
                ejendom.Ejeradresse = ejendom.Ejeradresse.TrimEnd("/")
            End If
        Catch ex As System.Exception
            MsgBox("Kunne ikke forbinde til https://ejeroplysninger.example" & vbNewLine & "Ejeroplysninger kunne ikke hentes")
        End Try
        tsStatus.Text = "OK"
        Me.Cursor = Cursors.Default
        Return ejendom
    End Function

    ''' <summary>
    ''' The tree is filled when the form opens, so properties already in the project show at once.
    ''' </summary>
    Private Sub FormAdminEjendomme_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        udfyldTabel()
        ToolTip1.SetToolTip(tbVejnavn, "Indtast første del af vejnavn...")
        ToolTip1.SetToolTip(tbEjerlavsnavn, "Indtast første del af ejerlavsnavn eller helt ejerlavsnummer...")
    End Sub

    Private Sub tbEjerlavsnavn_TextChanged(sender As Object, e As EventArgs) Handles tbEjerlavsnavn.TextChanged
        ' Works like the Timer1 restart, so ejerlav suggestions are fetched once typing pauses.
        Timer2.Enabled = False
        Timer2.Enabled = True
        If tbMatrikelnr.Text.Length > 0 And tbEjerlavsnavn.Text.Length > 0 Then
            btnTilfoejFraMatrikelnr.Enabled = True
        Else
            btnTilfoejFraMatrikelnr.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs once per pause in typing because it switches its own timer off first. The list is
    ''' cleared even when no search is made, which also drops the selection the address button
    ''' needs.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        'kode for auto-udfyldning af vejnavne
        lbVejnavn.Items.Clear()
        If (tbPostnr.Text.Length = 3 Or tbPostnr.Text.Length = 4) And tbVejnavn.Text.Length > 0 Then
            tsStatus.Text = "Henter vejnavne fra DAWA"
            Application.DoEvents()
            Dim DawaAPIclient As New WebClient
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            DawaAPIclient.Encoding = Encoding.UTF8
            Dim respons As String = ""
            Try
                ' The trailing * asks for street names beginning with the typed text within the
                ' postcode.
                respons = DawaAPIclient.DownloadString(Form1.DawaAdresse & "/vejnavne?postnr=" & tbPostnr.Text & "&q=" & tbVejnavn.Text & "*")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            Try
                Dim wr As List(Of VejnavnClass) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of VejnavnClass))(respons)
                For Each vej As VejnavnClass In wr
                    lbVejnavn.Items.Add(vej.navn)
                Next
                If wr.Count > 0 Then
                    ' Selecting the first suggestion satisfies the SelectedIndex test in
                    ' btnTilfoejFraAdresse, so Enter adds at once using the top match.
                    lbVejnavn.SetSelected(0, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            tsStatus.Text = "OK"
            Application.DoEvents()
        End If
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        'kode for auto-udfyldning af ejerlavsnavne
        lbEjerlavsnavn.Items.Clear()
        ' Numeric text is not searched because btnTilfoejFraMatrikelnr uses it directly as an
        ' ejerlav code, and the list then stays empty.
        If tbEjerlavsnavn.Text.Length > 0 And IsNumeric(tbEjerlavsnavn.Text) = False Then
            tsStatus.Text = "Henter ejerlavsnavne fra api.dataforsyningen.dk"
            Application.DoEvents()
            Dim DawaAPIclient As New WebClient
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            DawaAPIclient.Encoding = Encoding.UTF8
            Dim respons As String = ""
            Try
                respons = DawaAPIclient.DownloadString(Form1.DataforsyningenAdresse & "/ejerlav/autocomplete?q=" & tbEjerlavsnavn.Text)
                Dim wr As List(Of EjerlavForslagClass) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of EjerlavForslagClass))(respons)
                ' Ejerlav is rebuilt with one slot per suggestion, in the same loop that fills the
                ' list, so list entry i always matches Ejerlav(i); zero suggestions give an empty
                ' array.
                ReDim Ejerlav(wr.Count - 1)
                Dim j As Integer = -1
                For Each forslag As EjerlavForslagClass In wr
                    j += 1
                    Ejerlav(j).Ejerlavsnavn = forslag.ejerlav.navn
                    Ejerlav(j).Ejerlavsnr = forslag.ejerlav.kode
                    lbEjerlavsnavn.Items.Add(Ejerlav(j).Ejerlavsnavn & " - " & Ejerlav(j).Ejerlavsnr)
                Next
                If lbEjerlavsnavn.Items.Count > 0 Then
                    ' Preselecting the first entry lets the parcel-number path run without a click
                    ' in the list.
                    lbEjerlavsnavn.SelectedIndex = 0
                End If
            Catch ex As System.Exception
                MsgBox("Kunne ikke forbinde til https://api.dataforsyningen.dk")
            End Try
            tsStatus.Text = "OK"
            Application.DoEvents()
        End If
    End Sub

    Private Sub lbVejnavn_KeyDown(sender As Object, e As KeyEventArgs) Handles lbVejnavn.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraAdresse.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' The clicks select the entry under the mouse first, so the add runs with that street.
    ''' </summary>
    Private Sub lbVejnavn_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbVejnavn.MouseDoubleClick
        btnTilfoejFraAdresse.PerformClick()
    End Sub

    Private Sub lbEjerlavsnavn_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbEjerlavsnavn.MouseDoubleClick
        btnTilfoejFraMatrikelnr.PerformClick()
    End Sub

    Private Sub lbEjerlavsnavn_KeyDown(sender As Object, e As KeyEventArgs) Handles lbEjerlavsnavn.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnTilfoejFraMatrikelnr.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Clears the whole project after confirmation; Nothing is the empty state that every loop in
    ''' this form checks for.
    ''' </summary>
    Private Sub btnSletAlleEjendomme_Click(sender As Object, e As EventArgs) Handles btnSletAlleEjendomme.Click
        If Form1.Ejendom IsNot Nothing Then
            If MsgBox("Er du sikker på, at du vil slette alle ejendomme i projektet?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Form1.Ejendom = Nothing
                udfyldTabel()
                Form1.zoomExtents()
                Form1.fjernWMS()
                Form1.danGrafik()
                Form1.panelTegning.Invalidate()
            End If
        End If
    End Sub
End Class
