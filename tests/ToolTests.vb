Imports System.Reflection
Imports Oversigtskort

''' <summary>The map tools of Form1 (J9, J11 to J19, J22), used with the mouse on panelTegning.</summary>
<Collection("Form1")>
Public Class ToolTests
    Private ReadOnly f As Form1

    ''' <summary>
    ''' xUnit builds a new ToolTests for each test, so this runs before every test. It reopens
    ''' to-ejendomme.pop on the one shared Form1, which gives each test the same two properties
    ''' whatever earlier tests changed.
    ''' </summary>
    Public Sub New()
        f = Form()
        ' AabnProjekt is private, so it is called through reflection inside Run, on the UI thread;
        ' Run is given no answers, so any box the load opens fails the test.
        Run(Sub() CallPrivate("AabnProjekt", Path.Combine(Folder, "to-ejendomme.pop")))
    End Sub

    ''' <summary>Raises a mouse event of panelTegning (Down, Up, Move, DoubleClick) at the map coordinate.</summary>
    Private Sub Mouse(kind As String, e As Double, n As Double, button As MouseButtons, ParamArray boxes() As Answer)
        ' The pixel comes from Form1's current centre and scale, so it must be computed just
        ' before the event, in the state the handler will see.
        Dim p = XY(e, n)
        ' Clicks is 2 only for DoubleClick and the wheel delta is 0; Ui.Mouse answers the boxes in
        ' order as the handler opens them and fails on any other box.
        Ui.Mouse(f.panelTegning, kind, New MouseEventArgs(button, If(kind = "DoubleClick", 2, 1), p.X, p.Y, 0), boxes)
    End Sub

    Private Sub Click(e As Double, n As Double, ParamArray boxes() As Answer)
        ' Only the Down carries the answers, so a box opened by the Up would count as unexpected.
        Mouse("Down", e, n, MouseButtons.Left, boxes)
        Mouse("Up", e, n, MouseButtons.Left)
    End Sub

    Private Function Scale() As Double
        ' Tests compare against the value read at their start, as the absolute scale depends on
        ' the panel size.
        Return Field(Of Double)("SkalaMPerUnit")
    End Function

    ''' <summary>An InputBox answered with text (Cancel for Nothing).</summary>
    Private Shared Function Input(text As String) As Answer
        Return New Answer With {.Expected = "", .Act = Sub(d)
                                                          ' Nothing cancels the InputBox; otherwise the first
                                                          ' TextBox is filled and the button whose text holds
                                                          ' OK is clicked, on the UI thread.
                                                          If text Is Nothing Then
                                                              d.DialogResult = DialogResult.Cancel
                                                          Else
                                                              AllControls(d).OfType(Of TextBox).First().Text = text
                                                              AllControls(d).OfType(Of Button).First(Function(b) b.Text.Contains("OK")).PerformClick()
                                                          End If
                                                      End Sub}
    End Function

    <Fact>
    Public Sub J9_ZoomInOutExtentsWheelAndPan()
        Dim s0 = Scale()
        Run(Sub() f.btnZoomInd.PerformClick())
        ' One zoom in multiplies SkalaMPerUnit by 0.8 and zoom out restores it, compared to 9
        ' decimals.
        Assert.Equal(s0 * 0.8, Scale(), 9)
        Run(Sub() f.btnZoomUd.PerformClick())
        Assert.Equal(s0, Scale(), 9)
        ' The shown ratio is CInt(scale·100/25.4·1000); for example a scale of 1.27 gives
        ' 1.27·100/25.4·1000 = 5000, i.e. 1:5000.
        Assert.Equal("Aktuelt målforhold på skærm er ca. 1:" & CInt(s0 * 100 / 25.4 * 1000), Read(Function() f.ToolStripStatusLabel1.Text))
        Dim c0 = Field(Of Punkt)("panelcenterNE")
        Run(Sub() f.btnPan.PerformClick())
        Mouse("Down", 550100, 6200100, MouseButtons.Left)
        Mouse("Move", 550150, 6200100, MouseButtons.Left)
        Mouse("Up", 550150, 6200100, MouseButtons.Left)
        ' Dragging 50 m east moves the centre 50 m west, so the map follows the cursor.
        Assert.Equal(c0.E - 50, Field(Of Punkt)("panelcenterNE").E, 0)
        Run(Sub() f.BtnZoomExtents.PerformClick())
        ' Zoom extents brings back the centre and the scale the project opened with, so s0 is the
        ' extents scale.
        Assert.Equal(550250.0, Field(Of Punkt)("panelcenterNE").E)
        Assert.Equal(s0, Scale(), 9)
        Dim p = XY(550100, 6200100)
        ' The wheel event goes to the form, not to panelTegning; one notch of 120 gives 0.76 of
        ' the scale.
        Ui.Mouse(f, "Wheel", New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 120))
        Assert.Equal(s0 * 0.76, Scale(), 9)
        ' Mapping the same pixel back with BeregnNEfraXY checks that the wheel zooms about the
        ' cursor.
        Dim under = Read(Function() CType(CallPrivate("BeregnNEfraXY", p.X, p.Y), Punkt))
        Assert.Equal(550100.0, under.E, 0) ' the point under the cursor stays there
    End Sub

    <Fact>
    Public Sub J9_ZoomWindowNeedsMoreThanFivePixels()
        Run(Sub() f.btnZoomWindow.PerformClick())
        Dim a = XY(550000, 6200200)
        Mouse("Down", 550000, 6200200, MouseButtons.Left)
        ' Releasing 4 pixels right and down of the press is no window, so the tool stays waiting
        ' in zoomwindow2.
        Ui.Mouse(f.panelTegning, "Up", New MouseEventArgs(MouseButtons.Left, 1, a.X + 4, a.Y + 4, 0))
        Assert.Equal("zoomwindow2", Field(Of String)("ordre"))
        Mouse("Move", 550100, 6200100, MouseButtons.Left)
        ' The window now runs from 550000 to 550100 east and from 6200100 to 6200200 north, so its
        ' centre E is 550050 and ordre is cleared.
        Mouse("Up", 550100, 6200100, MouseButtons.Left)
        Assert.Equal("", Field(Of String)("ordre"))
        Assert.Equal(550050.0, Field(Of Punkt)("panelcenterNE").E, 0)
        ' The 100 m window height fills the panel height; for example 500 pixels would give 0.2 m
        ' per pixel.
        Assert.Equal(100.0 / Read(Function() f.panelTegning.Height), Scale(), 1)
    End Sub

    <Fact>
    Public Sub J9_TypedScaleAsksAgainAndEmptyCancels()
        Dim s0 = Scale()
        ' Answers go to boxes in turn: "abc" is asked again, then the empty answer ends it with
        ' the scale unchanged.
        Run(Sub() f.btnZoomTastMaalforhold.PerformClick(), Input("abc"), Input(""))
        Assert.Equal(s0, Scale())
        Run(Sub() f.btnZoomTastMaalforhold.PerformClick(), Input("5000"))
        ' The inverse of the status formula: 5000/1000/(100/25.4) = 1.27 m per unit.
        Assert.Equal(5000 / 1000 / (100 / 25.4), Scale(), 9)
        Assert.Equal("Aktuelt målforhold på skærm er ca. 1:5000", Read(Function() f.ToolStripStatusLabel1.Text))
    End Sub
    <Fact>
    Public Sub J11_EditPropertyPickedOnTheMap()
        Dim edited As String = Nothing
        Run(Sub() f.btnRedigerEjendom.PerformClick())
        ' The click picks property 1 ("Blå") on the Down, and the dialog is worked on the UI
        ' thread before OK.
        Click(550400, 6200050, Dialog(Of FormRedigerEjendom)(Sub(d)
                                                                 edited = d.tbBetegnelse.Text & "|" & d.tbArealFoer.Text & "|" & d.tbEjernavn.Text
                                                                 d.tbArealEfter.Text = "19000"
                                                                 d.tbEjernavn.Text = "Ny Ejer"
                                                                 d.cbPrikMoenster.Checked = True
                                                                 d.btnOK.PerformClick()
                                                             End Sub))
        ' The dialog opens with the stored values, read before they are changed.
        Assert.Equal("Blå|20000|Blå Ejer", edited)
        ' Ejendom is shared on the Form1 type, so OK writes straight into it.
        Assert.Equal(19000, Form1.Ejendom(1).ArealEfter)
        Assert.Equal("Ny Ejer", Form1.Ejendom(1).Ejernavn)
        Assert.True(Form1.Ejendom(1).PrikMoenster)
        ' The next edit is of the other property, and shows its data.
        Run(Sub() f.btnRedigerEjendom.PerformClick())
        Click(550100, 6200150, Dialog(Of FormRedigerEjendom)(Sub(d)
                                                                 edited = d.tbBetegnelse.Text & "|" & d.tbArealFoer.Text & "|" & d.tbEjernavn.Text
                                                                 d.btnOK.PerformClick()
                                                             End Sub))
        Assert.Equal("Rød|57500|Rød Ejer", edited)
        ' The second edit leaves the first property's new owner as it was.
        Assert.Equal("Ny Ejer", Form1.Ejendom(1).Ejernavn)
        Assert.Equal("Rød Ejer", Form1.Ejendom(0).Ejernavn)
    End Sub

    <Fact>
    Public Sub J11_NonNumericAreaIsRefusedAndNothingWrittenBack()
        Run(Sub() f.btnRedigerEjendom.PerformClick())
        ' The Box answer takes the message that follows the dialog's OK.
        Click(550400, 6200050, Dialog(Of FormRedigerEjendom)(Sub(d)
                                                                 d.tbArealFoer.Text = "mange"
                                                                 d.tbEjernavn.Text = "Ny Ejer"
                                                                 d.btnOK.PerformClick()
                                                             End Sub), Box("mange kunne ikke omsættes til et helt tal"))
        ' The owner name is unchanged too, so the number is checked before any field is written
        ' back.
        Assert.Equal("Blå Ejer", Form1.Ejendom(1).Ejernavn)
        Assert.Equal(20000, Form1.Ejendom(1).ArealFoer)
    End Sub

    <Fact>
    Public Sub J12_MoveParcelByClickAndFromTheList()
        Run(Sub() f.btnOverfoerflade.PerformClick())
        ' The first click picks parcel 2 of property 0, the second picks property 1 as the target.
        Click(550250, 6200100)
        Click(550400, 6200050)
        Assert.Equal({"1a"}, Form1.Ejendom(0).Jordstykke.Select(Function(j) j.Matrikelnr))
        Assert.Equal({"3b", "2"}, Form1.Ejendom(1).Jordstykke.Select(Function(j) j.Matrikelnr))
        ' Areas move with the parcel: 57500 − 20000 = 37500 and 20000 + 20000 = 40000.
        Assert.Equal(37500, Form1.Ejendom(0).ArealEfter)
        Assert.Equal(40000, Form1.Ejendom(1).ArealEfter)
        ' Back through the right-click list: 5 is no property and is asked again; cancel moves nothing.
        Run(Sub() f.btnOverfoerflade.PerformClick())
        Click(550250, 6200150)
        ' Typed numbers count from 1; with two properties 5 is asked again and Cancel moves
        ' nothing.
        Mouse("Down", 550250, 6200150, MouseButtons.Right, Input("5"), Input(Nothing))
        Assert.Equal(2, Form1.Ejendom(1).Jordstykke.Length)
        Run(Sub() f.btnOverfoerflade.PerformClick())
        Click(550250, 6200150)
        Mouse("Down", 550250, 6200150, MouseButtons.Right, Input("1"))
        ' "1" is Ejendom(0), so the parcel goes back and both areas return.
        Assert.Equal({"1a", "2"}, Form1.Ejendom(0).Jordstykke.Select(Function(j) j.Matrikelnr))
        Assert.Equal(57500, Form1.Ejendom(0).ArealEfter)
        Assert.Equal(20000, Form1.Ejendom(1).ArealEfter)
    End Sub

    <Fact>
    Public Sub J13_ParcelBecomesAPropertyOfItsOwn()
        Run(Sub() f.btnOpretSelvstaendigEjendom.PerformClick())
        Click(550250, 6200100)
        ' The parcel becomes a third property at index 2, coloured with TildelFarve of that index.
        Assert.Equal(3, Form1.Ejendom.Length)
        Assert.Equal("2", Form1.Ejendom(2).Jordstykke.Single().Matrikelnr)
        Assert.Equal(20000, Form1.Ejendom(2).ArealEfter)
        Assert.Equal(37500, Form1.Ejendom(0).ArealEfter)
        Assert.Equal(f.TildelFarve(2), Form1.Ejendom(2).FladeFarve)
    End Sub

    ''' <summary>Draws a split line through the points, the last one double-clicked, as a user does.</summary>
    Private Sub SplitLine(points As Double(,), ParamArray boxes() As Answer)
        ' Every point, the last included, is clicked, then a Down and DoubleClick end the line;
        ' only the DoubleClick gets the boxes, so the question comes there.
        For i = 0 To points.GetLength(0) - 1
            Click(points(i, 0), points(i, 1))
        Next
        Dim last = points.GetLength(0) - 1
        Mouse("Down", points(last, 0), points(last, 1), MouseButtons.Left)
        Mouse("DoubleClick", points(last, 0), points(last, 1), MouseButtons.Left, boxes)
    End Sub

    <Fact>
    Public Sub J14_SplitParcelAlongADrawnLine()
        ' A fixed 1:5000 scale makes the pixel size, and with it the rounding of the line, the
        ' same in every run.
        Run(Sub() f.btnZoomTastMaalforhold.PerformClick(), Input("5000"))
        Run(Sub() f.btnDelFlade.PerformClick())
        Click(550250, 6200100)
        ' The north–south line has both ends outside the parcel, which the refusal test shows is
        ' required.
        SplitLine({{550240, 6200250}, {550240, 6199950}}, Box("Ønsker du at foretage den digitaliserede opdeling af matr.nr. 2?", DialogResult.Yes))
        Dim parts = Form1.Ejendom(0).Jordstykke.Where(Function(j) j.Matrikelnr = "2").ToArray()
        Assert.Equal(2, parts.Length)
        ' 20000 m² in the projection is 20015 m² on the ground, as the scale factor there is 0.99963.
        Assert.InRange(parts.Sum(Function(j) j.Areal), 20010, 20020)
        Assert.InRange(parts.Min(Function(j) j.Areal), 7800, 8200) ' the line lies on whole pixels
        ' The property total is 37500 for the untouched 1a plus the computed areas of the parts,
        ' no longer the registered 20000.
        Assert.Equal(37500 + parts.Sum(Function(j) j.Areal), Form1.Ejendom(0).ArealEfter)
        ' The east part split along a line that crosses its vertical edges.
        Run(Sub() f.btnDelFlade.PerformClick())
        Click(550270, 6200100)
        ' The east-west line crosses the east part's vertical edges; its parts are added and the
        ' total stays.
        SplitLine({{550230, 6200120}, {550310, 6200120}}, Box("Ønsker du at foretage den digitaliserede opdeling af matr.nr. 2?", DialogResult.Yes))
        parts = Form1.Ejendom(0).Jordstykke.Where(Function(j) j.Matrikelnr = "2").ToArray()
        Assert.Equal(3, parts.Length)
        Assert.InRange(parts.Sum(Function(j) j.Areal), 20010, 20020)
    End Sub

    <Fact>
    Public Sub J14_LineEndingInsideOrCrossingItselfIsRefused()
        Run(Sub() f.btnZoomTastMaalforhold.PerformClick(), Input("5000"))
        Run(Sub() f.btnDelFlade.PerformClick())
        Click(550250, 6200100)
        ' The line ends at 6200100, inside the parcel, so the split is refused before any
        ' question.
        SplitLine({{550240, 6200250}, {550240, 6200100}}, Box("Første og sidste punkt skal ligge udenfor valgt jordstykke"))
        Run(Sub() f.btnDelFlade.PerformClick())
        Click(550250, 6200100)
        ' This polyline crosses itself; it is confirmed first and refused after.
        SplitLine({{550240, 6200250}, {550245, 6200050}, {550280, 6200150}, {550220, 6200155}, {550215, 6199950}},
                  Box("Ønsker du at foretage", DialogResult.Yes), Box("Skærende polylinjer understøttes ikke i denne funktion"))
        ' Neither refusal changes the parcels.
        Assert.Equal({"1a", "2"}, Form1.Ejendom(0).Jordstykke.Select(Function(j) j.Matrikelnr))
    End Sub

    <Fact>
    Public Sub J15_MarkAndUnmarkFarmBuildings()
        Run(Sub() f.btnPlacerBygning.PerformClick())
        Click(550050, 6200150)
        ' The click adds a second building point after the one from the project.
        Assert.Equal(2, Field(Of Punkt())("bygning").Length)
        Assert.Equal(550050.0, Field(Of Punkt())("bygning")(1).E, 0)
        Dim near = XY(550150, 6200150)
        ' A press 5 pixels off the existing building at 550150 still hits it and removes it; a
        ' Down alone is enough.
        Ui.Mouse(f.panelTegning, "Down", New MouseEventArgs(MouseButtons.Left, 1, near.X + 5, near.Y - 5, 0))
        Assert.Equal(550050.0, Field(Of Punkt())("bygning").Single().E, 0)
    End Sub

    <Fact>
    Public Sub J16_PlaceAndRemoveParcelNumberAndArrow()
        Run(Sub() f.btnPlacerCentroide.PerformClick())
        ' The clicks pick the parcel, place its number, then the point its arrow refers to.
        Click(550400, 6200050)
        Click(550450, 6200080)
        Click(550350, 6200020)
        Dim j = Form1.Ejendom(1).Jordstykke(0)
        Assert.Equal(550450.0, j.Centroide.E, 0)
        Assert.Equal(550350.0, j.Centroidehenvisning.E, 0)
        Assert.Equal(6200020.0, j.Centroidehenvisning.N, 0)
        Run(Sub() f.btnPlacerCentroide.PerformClick())
        Click(550400, 6200050)
        ' After picking the parcel again, a right click on the number clears both points to 0.
        Mouse("Down", 550450, 6200080, MouseButtons.Right)
        Assert.Equal(0.0, Form1.Ejendom(1).Jordstykke(0).Centroide.E)
        Assert.Equal(0.0, Form1.Ejendom(1).Jordstykke(0).Centroidehenvisning.E)
    End Sub

    ''' <summary>FormFritekst answered with text and font size, or closed with Fortryd.</summary>
    Private Shared Function Fritekst(text As String, size As String) As Answer
        Return Dialog(Of FormFritekst)(Sub(d)
                                           If text Is Nothing Then
                                               ' Fortryd closes the dialog without text; else the
                                               ' size goes in as combo text, so a non-number can be
                                               ' tried.
                                               d.btnFortryd.PerformClick()
                                           Else
                                               d.tbFritekst.Text = text
                                               d.cbFontStr.Text = size
                                               d.btnOK.PerformClick()
                                           End If
                                       End Sub)
    End Function

    <Fact>
    Public Sub J17_AddEditAndDeleteFreeText()
        Run(Sub() f.btnFritekst.PerformClick())
        Click(550400, 6200150, Fritekst("Ny mark", "20"))
        Dim t = Field(Of Fritekst())("fritekst")
        ' The project already holds "Hej & farvel"; the click on an empty spot adds the new text
        ' after it.
        Assert.Equal({"Hej & farvel", "Ny mark"}, t.Select(Function(x) x.Tekst))
        Assert.Equal(20, t(1).FontStr)
        Run(Sub() f.btnFritekst.PerformClick())
        ' A click on the same spot edits text 1 in place instead of adding.
        Click(550400, 6200150, Fritekst("Gammel mark", "10"))
        Assert.Equal("Gammel mark", Field(Of Fritekst())("fritekst")(1).Tekst)
        Assert.Equal(10, Field(Of Fritekst())("fritekst")(1).FontStr)
        Run(Sub() f.btnFritekst.PerformClick())
        ' Fortryd on an existing text deletes it.
        Click(550100, 6200180, Fritekst(Nothing, Nothing))
        Assert.Equal({"Gammel mark"}, Field(Of Fritekst())("fritekst").Select(Function(x) x.Tekst))
    End Sub

    <Fact>
    Public Sub J17_FontSizeMustBeAWholeNumber()
        Run(Sub() f.btnFritekst.PerformClick())
        ' The refused size does not stop the text; it is kept with size 16, as the asserts show.
        Click(550400, 6200150, Fritekst("Skrå", "stor"), Box("Fontstørrelse skal være et heltal!"))
        Assert.Equal("Skrå", Field(Of Fritekst())("fritekst")(1).Tekst)
        Assert.Equal(16, Field(Of Fritekst())("fritekst")(1).FontStr)
    End Sub

    <Fact>
    Public Sub J18_MeasureDistance()
        Dim shown As String = Nothing
        Run(Sub() f.btnOptagAfstand.PerformClick())
        Click(550000, 6200000)
        Click(550300, 6200000, New Answer With {.Expected = "Afstand: ", .Act = Sub(d)
                                                                                    shown = Describe(d)
                                                                                    d.DialogResult = DialogResult.OK
                                                                                End Sub})
        ' Substring(9) drops "Afstand: "; for example "Afstand: 300,1m" gives "300,1", then 300.1
        ' after the comma becomes a dot.
        Dim metres = Double.Parse(shown.Substring(9).TrimEnd("m"c).Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
        ' 300 m in the projection is about 300.1 m on the ground; the range 299.09 to 301.12
        ' allows the factor between 0.9996 and 0.9997.
        Assert.InRange(metres, 299.0 / 0.9997, 301.0 / 0.9996)
    End Sub

    <Fact>
    Public Sub J19_PlainClickShowsTheParcelArea()
        Run(Sub() f.BtnZoomExtents.PerformClick())
        Click(550250, 6200100)
        ' With no tool chosen, a click puts the parcel's registered area in the status bar.
        Assert.Equal("Areal af 2: 20000m2", Read(Function() f.ToolStripStatusLabel3.Text))
    End Sub

    <Fact>
    Public Sub J22_RoadNameToolAndRoadNamesOnTheMap()
        Dim p = XY(550250, 6200210)
        ' Counts opaque (alpha over 100), dark (brightness under 0.3) pixels on the 61 pixels of
        ' the row around the road name, read on the UI thread.
        Dim around = Function() Read(Function()
                                         Dim img = CType(Field(Of Image)("panelTegningImage"), Bitmap)
                                         Return Enumerable.Range(-30, 61).Count(Function(dx) img.GetPixel(p.X + dx, p.Y).A > 100 AndAlso img.GetPixel(p.X + dx, p.Y).GetBrightness() < 0.3)
                                     End Function)
        Assert.True(around() > 3, "the road name is drawn")
        ' Button.OnClick is protected, so it is invoked through reflection to run the tool's click
        ' handler.
        Run(Sub() GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.btnVejnavn, {EventArgs.Empty}))
        Assert.Equal("vejnavn1", Field(Of String)("ordre"))
        Click(550250, 6200210)
        ' A click on the name removes it, and the row around it holds no dark pixels any more.
        Assert.Empty(Field(Of Vejnavn())("vejnavn"))
        Assert.Equal(0, around())
        ' The tool stays active; a click where no road is shows a message.
        Click(550250, 6200210, Box("Ingen vej og intet vejnavn fundet. Prøv igen"))
    End Sub
End Class
