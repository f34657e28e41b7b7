Imports System.Threading
Imports Oversigtskort

''' <summary>J2 update check, J4 and J5 adding properties, J6 deleting them, J10 the background map, against the service stand-in.</summary>
<Collection("Form1")>
Public Class ServiceTests
    ''' <summary>
    ''' Polls ready on the UI thread every 100 ms and throws a TimeoutException named by what after
    ''' 15 seconds.
    ''' </summary>
    Private Shared Sub Until(what As String, ready As Func(Of Boolean))
        Dim started As Date = Now
        Do Until Read(ready)
            If (Now - started).TotalSeconds > 15 Then Throw New TimeoutException(what)
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Opens FormAdminEjendomme from its button with no properties, runs act in it, then closes it.</summary>
    Private Shared Sub Admin(act As Action(Of FormAdminEjendomme))
        ' Properties left by earlier tests are cleared, so each test starts with none.
        Run(Sub() Form1.Ejendom = Nothing)
        Run(Sub() Form().btnAdminEjendomme.PerformClick(), Within(Of FormAdminEjendomme)(Sub(d)
                                                                                              Try
                                                                                                  act(d)
                                                                                              Finally
                                                                                                  ' The form is closed even when an assertion inside
                                                                                                  ' act fails, so the next test does not find it open.
                                                                                                  Run(Sub() d.Close())
                                                                                              End Try
                                                                                          End Sub))
    End Sub

    Private Shared Sub AddByAddress(d As FormAdminEjendomme, husnr As String, ParamArray boxes() As Answer)
        Run(Sub()
                ' Postal code 8370 and the prefix "S" make the form fetch street names in the
                ' background. The list is awaited before the house number is entered.
                d.tbPostnr.Text = "8370"
                d.tbVejnavn.Text = "S"
            End Sub)
        Until("street names", Function() d.lbVejnavn.Items.Count > 0)
        Assert.Equal({"Søbyvej"}, Read(Function() d.lbVejnavn.Items.Cast(Of String).ToArray()))
        Run(Sub()
                d.tbHusnr.Text = husnr
                d.btnTilfoejFraAdresse.PerformClick()
            End Sub, boxes)
    End Sub

    Private Shared Sub AddByParcel(d As FormAdminEjendomme, matrikelnr As String, ejerlav As String, ParamArray boxes() As Answer)
        Run(Sub()
                d.tbMatrikelnr.Text = matrikelnr
                d.tbEjerlavsnavn.Text = ejerlav
            End Sub)
        ' A numeric district code is used as it stands. A name only works once its autocomplete
        ' list has arrived.
        If Not IsNumeric(ejerlav) Then Until("district names", Function() d.lbEjerlavsnavn.Items.Count > 0)
        Run(Sub() d.btnTilfoejFraMatrikelnr.PerformClick(), boxes)
    End Sub

    <Fact>
    Public Sub J4_AddPropertyFromAddress()
        Admin(Sub(d)
                  AddByAddress(d, "12")
                  Dim e = Assert.Single(Form1.Ejendom)
                  Assert.Equal(5001001, e.BFEEjendomsnummer)
                  Assert.Equal({"3a", "3b"}, e.Jordstykke.Select(Function(j) j.Matrikelnr))
                  Assert.Equal({False, True}, e.Jordstykke(0).Polygon.Select(Function(p) p.Indrering))
                  Assert.Equal("Søby, Haslund", e.Jordstykke(1).Ejerlavsnavn)
                  Assert.Equal(565370.0, e.Jordstykke(1).Centroide.E)
                  Assert.Equal(142100, e.ArealFoer)
                  Assert.Equal("Søbyvej 12, 8370 Hadsten", e.Adgangsadresse)
                  Assert.Equal("Anna Andersen/Bent Andersen", e.Ejernavn)
                  Assert.Equal("Søbyvej 12, 8370 Hadsten", e.Ejeradresse)
                  Assert.Equal("Matr.nr. 3a m.fl. ", e.Betegnelse)
                  Assert.Equal("5001001 - 2 jordstykker", Read(Function() d.tvEjendomme.Nodes(0).Text))
                  ' Drawn: the hit-test picture holds both parcels of property 0.
                  Dim hits = Read(Function()
                                      Dim bmp = Field(Of Bitmap)("bmpJordstykkerIndividuelleFarver")
                                      ' Every fourth pixel in each direction is sampled, and the
                                      ' alpha byte is masked off, so only the 24-bit colour values
                                      ' are compared.
                                      Return Enumerable.Range(0, bmp.Width \ 4).SelectMany(Function(x) Enumerable.Range(0, bmp.Height \ 4).Select(Function(y) bmp.GetPixel(x * 4, y * 4).ToArgb() And &HFFFFFF)).Distinct().ToArray()
                                  End Function)
                  Assert.Contains(&H0, hits)
                  Assert.Contains(&H1, hits)
              End Sub)
    End Sub

    <Fact>
    Public Sub J4_UnknownAddressAndTheSamePropertyTwiceAreRefused()
        Admin(Sub(d)
                  ' An unknown house number gives a box and adds nothing, so Ejendom stays
                  ' Nothing.
                  AddByAddress(d, "99", Box("Adresse ikke fundet"))
                  Assert.Null(Form1.Ejendom)
                  AddByAddress(d, "12")
                  ' The same address twice is refused with a box, and the list keeps one property.
                  AddByAddress(d, "12", Box("Ejendom er allerede tilføjet!"))
                  Assert.Single(Form1.Ejendom)
              End Sub)
    End Sub

    <Fact>
    Public Sub J5_AddPropertyFromParcelNumberAndDistrictName()
        Admin(Sub(d)
                  ' The prefix "Sø" matches two districts. Parcel 4's property also holds the
                  ' common lot 7f, and Yes keeps it.
                  AddByParcel(d, "4", "Sø", Box("Matrikelnummer 7f er fælleslod.", DialogResult.Yes))
                  Assert.Equal({"Søby, Haslund - 1151", "Sønderby, Haslund - 1152"}, Read(Function() d.lbEjerlavsnavn.Items.Cast(Of String).ToArray()))
                  Dim e = Assert.Single(Form1.Ejendom)
                  Assert.Equal({"4", "7f"}, e.Jordstykke.Select(Function(j) j.Matrikelnr))
                  Assert.True(e.Jordstykke(1).Faelleslod)
                  Assert.Equal(62400, e.ArealFoer)
                  Assert.Equal("Carl Christensen", e.Ejernavn)
              End Sub)
    End Sub

    <Fact>
    Public Sub J5_CommonLotLeftOutAndNumericDistrictCode()
        Admin(Sub(d)
                  ' No leaves 7f out. ArealFoer then falls from 62400 to 60000, so the common lot
                  ' accounts for 2400 of it, and ArealEfter equals ArealFoer.
                  AddByParcel(d, "4", "1151", Box("er fælleslod", DialogResult.No))
                  AddByParcel(d, "1", "1152")
                  Assert.Equal({5001002, 5002001}, Form1.Ejendom.Select(Function(e) e.BFEEjendomsnummer))
                  Assert.Equal({"4"}, Form1.Ejendom(0).Jordstykke.Select(Function(j) j.Matrikelnr))
                  Assert.Equal(60000, Form1.Ejendom(0).ArealFoer)
                  Assert.Equal(60000, Form1.Ejendom(0).ArealEfter)
                  Assert.Equal("Sønderby, Haslund", Form1.Ejendom(1).Betegnelse2)
                  ' Parcel 8 in 1152 also raises the common-lot question, and after No it ends in
                  ' "Ejendom ikke fundet!". The count stays at 2.
                  AddByParcel(d, "8", "1152", Box("er fælleslod", DialogResult.No), Box("Ejendom ikke fundet!"))
                  AddByParcel(d, "99", "1152", Box("Ejendom ikke fundet!"))
                  Assert.Equal(2, Form1.Ejendom.Length)
              End Sub)
    End Sub

    <Fact>
    Public Sub J5_WrongPasswordIsRefusedByTheRegister()
        ' The password is read before the change and restored in Finally, so later tests still
        ' reach the register.
        Dim password = Form().DatafordelerPassword
        Run(Sub() Form().DatafordelerPassword = "forkert")
        Try
            Admin(Sub(d) AddByParcel(d, "1", "1152", Box("Er brugernavn og password udfyldt korrekt"), Box("Ejendom ikke fundet!")))
            Assert.Null(Form1.Ejendom)
        Finally
            Run(Sub() Form().DatafordelerPassword = password)
        End Try
    End Sub

    <Fact>
    Public Sub J6_DeleteSelectedRefusedWhenMovedAndDeleteAll()
        Admin(Sub(d)
                  AddByParcel(d, "1", "1152")
                  AddByParcel(d, "2c", "1152")
                  AddByAddress(d, "12")
                  ' A parcel of the first property moved into the third, as the move tool does it.
                  Run(Sub()
                          ' ReDim Preserve grows the third property to three parcels. The third
                          ' slot then holds the same parcel object as the first property.
                          ReDim Preserve Form1.Ejendom(2).Jordstykke(2)
                          Form1.Ejendom(2).Jordstykke(2) = Form1.Ejendom(0).Jordstykke(0)
                      End Sub)
                  Run(Sub()
                          d.tvEjendomme.SelectedNode = d.tvEjendomme.Nodes(0)
                          d.btnSletEjendom.PerformClick()
                      End Sub, Box("Denne ejendom kan ikke slettes, da dele af den er overført til anden ejendom!"))
                  Assert.Equal(3, Form1.Ejendom.Length)
                  Run(Sub()
                          ' Ejendom(1) is the property of parcel 2c. It has no parcel moved out,
                          ' so it can be deleted.
                          d.tvEjendomme.SelectedNode = d.tvEjendomme.Nodes(1)
                          d.btnSletEjendom.PerformClick()
                      End Sub)
                  Assert.Equal({5002001, 5001001}, Form1.Ejendom.Select(Function(e) e.BFEEjendomsnummer))
                  ' After the deletion, the third property's own parcels refer to index 1 instead
                  ' of 2. The parcel moved in from the first property keeps 0.
                  Assert.Equal({1, 1, 0}, Form1.Ejendom(1).Jordstykke.Select(Function(j) j.OprindeligEjendomID))
                  Assert.Equal(2, Read(Function() d.tvEjendomme.Nodes.Count))
                  ' A parcel node selected deletes its own property.
                  Run(Sub()
                          ' A parcel node counts as its property. Holding a parcel moved in from
                          ' another property does not block the deletion.
                          d.tvEjendomme.SelectedNode = d.tvEjendomme.Nodes(1).Nodes(0)
                          d.btnSletEjendom.PerformClick()
                      End Sub)
                  Assert.Equal({5002001}, Form1.Ejendom.Select(Function(e) e.BFEEjendomsnummer))
                  ' No keeps everything. Yes sets Ejendom to Nothing and empties the tree.
                  Run(Sub() d.btnSletAlleEjendomme.PerformClick(), Box("Er du sikker", DialogResult.No))
                  Assert.Equal(1, Form1.Ejendom.Length)
                  Run(Sub() d.btnSletAlleEjendomme.PerformClick(), Box("Er du sikker", DialogResult.Yes))
                  Assert.Null(Form1.Ejendom)
                  Assert.Equal(0, Read(Function() d.tvEjendomme.Nodes.Count))
              End Sub)
    End Sub

    <Fact>
    Public Sub J10_BackgroundMapIsFetchedForThePanelAndDrawnUnderTheParcels()
        Admin(Sub(d) AddByParcel(d, "1", "1152"))
        Dim f = Form()
        ' Index 1 is "Ortofoto", as the start test lists the choices.
        Run(Sub() f.cbWMSValg.SelectedIndex = 1)
        Dim tiles = Field(Of Image())("imgWMS")
        Dim panel = Read(Function() f.panelTegning.Size)
        Assert.NotNull(tiles)
        ' One row of tiles, at most 1200 pixels wide, covering the panel (twice over when zoomed far out).
        Dim factor = tiles(0).Height \ panel.Height
        Assert.Equal(panel.Width * factor, tiles.Sum(Function(t) t.Width))
        Dim corner = Read(Function() CType(Field(Of Image)("panelTegningImage"), Bitmap).GetPixel(2, 2))
        Assert.Equal(Color.FromArgb(236, 244, 228).ToArgb(), corner.ToArgb())
        ' F5 and the link fetch the map again.
        Run(Sub() SetField("imgWMS", Nothing))
        Run(Sub() CallPrivate("Form1_KeyDown", f, New KeyEventArgs(Keys.F5)))
        Assert.NotNull(Field(Of Image())("imgWMS"))
        Run(Sub() SetField("imgWMS", Nothing))
        Run(Sub() CallPrivate("llLaesWMSIgen_LinkClicked", f, New LinkLabelLinkClickedEventArgs(f.llLaesWMSIgen.Links(0))))
        Assert.NotNull(Field(Of Image())("imgWMS"))
        Run(Sub() f.cbWMSValg.SelectedIndex = 0)
        ' "Intet baggrundskort" drops the tiles, and the corner of the drawing becomes fully
        ' transparent.
        Assert.Null(Field(Of Image())("imgWMS"))
        Assert.Equal(0, Read(Function() CType(Field(Of Image)("panelTegningImage"), Bitmap).GetPixel(2, 2).A))
    End Sub

    ''' <summary>A second start of the program (a new Form1) with the update server at opdatering holding version.</summary>
    Private Shared Sub StartAgain(version As String, opdatering As String, ParamArray boxes() As Answer)
        File.WriteAllText(Path.Combine(StubData, "norvotia", "versionscheck.txt"), version)
        Microsoft.Win32.Registry.SetValue(RegistryKey, "AktuelLogo", "logo.bmp")
        WriteIni(opdatering)
        Run(Sub() Form1.Ejendom = Nothing) ' as at a start
        Dim again As Form1 = Nothing
        Try
            Run(Sub()
                    again = New Form1()
                    again.Show()
                End Sub, boxes)
        Finally
            ' The extra window is closed and the normal server address and empty logo are set
            ' back, even when an expected box did not come.
            If again IsNot Nothing Then Run(Sub() again.Close())
            WriteIni(Opdatering)
            Microsoft.Win32.Registry.SetValue(RegistryKey, "AktuelLogo", "")
        End Try
    End Sub

    <Fact>
    Public Sub J2_NewerVersionOffersTheNews()
        Form()
        Dim news As String = Nothing
        ' 20991231 is later than 20241210, so the box comes. Yes opens FormVisNyheder, whose text
        ' is read before it is closed.
        StartAgain("20991231", Opdatering, Box("Der er ny version af NorvoTia", DialogResult.Yes), Dialog(Of FormVisNyheder)(Sub(v)
                                                                                                                        news = v.tbNyheder.Text
                                                                                                                        v.Close()
                                                                                                                    End Sub))
        Assert.StartsWith("NorvoTia 20241210", news)
        ' The responses that the check leaves open hold the update server's connections, not the services'.
        Admin(Sub(d) AddByAddress(d, "12"))
        Assert.Single(Form1.Ejendom)
        StartAgain("20991231", Opdatering, Box("Der er ny version af NorvoTia", DialogResult.No))
    End Sub

    <Fact>
    Public Sub J2_SameVersionShowsNothingAndNoServerSaysSo()
        Form()
        ' The same version and an older one both start without any box.
        StartAgain("20241210", Opdatering)
        StartAgain("20241209", Opdatering)
        ' Nothing listens on port 9, so the check fails and the program says the server cannot be
        ' reached.
        StartAgain("20991231", "http://127.0.0.1:9", Box("Versionscheck af NorvoTia lykkedes ikke. JALLANIX-server ikke tilgængelig!"))
    End Sub
End Class
