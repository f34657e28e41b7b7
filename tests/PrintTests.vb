Imports System.Drawing.Imaging
Imports System.Threading
Imports Oversigtskort

''' <summary>J3 the settings dialog and J20 the printed overview map (to CUPS' PDF printer).</summary>
<Collection("Form1")>
Public Class PrintTests
    ''' <summary>
    ''' Every test in the Form1 collection shares this window. For that reason, each test here ends
    ''' by setting an empty logo, transparency 20 and margin 9 again.
    ''' </summary>
    Private ReadOnly f As Form1
    ''' <summary>
    ''' cups-pdf writes its files into this folder, and NextPdf watches it for a file that was not
    ''' there before.
    ''' </summary>
    Private ReadOnly pdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    Public Sub New()
        f = Form()
        ' A logo in the program's folder: green, twice as wide as high.
        Using logo As New Bitmap(80, 40)
            Using g = Graphics.FromImage(logo)
                g.Clear(Color.FromArgb(0, 160, 0))
            End Using
            logo.Save(Path.Combine(Folder, "logo.bmp"), ImageFormat.Bmp)
        End Using
        ' The private AabnProjekt is called on the UI thread, so every test starts from the same
        ' two-property drawing without going through the file dialog.
        Run(Sub() CallPrivate("AabnProjekt", Path.Combine(Folder, "to-ejendomme.pop")))
    End Sub

    Private Sub Settings(logo As String, transparency As Integer, margin As String)
        Run(Sub() f.btnIndstillinger.PerformClick(), Dialog(Of FormIndstillinger)(Sub(d)
                                                                                      ' The dialog must list logo.bmp from the program's
                                                                                      ' folder but must not offer nordpil.bmp as a logo.
                                                                                      Assert.Contains("logo.bmp", d.cbLogo.Items.Cast(Of String))
                                                                                      Assert.DoesNotContain("nordpil.bmp", d.cbLogo.Items.Cast(Of String))
                                                                                      d.cbLogo.Text = logo
                                                                                      d.trackbarTransparency.Value = transparency
                                                                                      d.tbPrintBundMargin.Text = margin
                                                                                      d.btnOK.PerformClick()
                                                                                  End Sub))
    End Sub

    <Fact>
    Public Sub J3_SettingsAreKeptInTheRegistryAndApplied()
        Settings("logo.bmp", 50, "12")
        Assert.Equal("logo.bmp", Microsoft.Win32.Registry.GetValue(RegistryKey, "AktuelLogo", ""))
        Assert.Equal("50", Microsoft.Win32.Registry.GetValue(RegistryKey, "Transparens", ""))
        Assert.Equal("12", Microsoft.Win32.Registry.GetValue(RegistryKey, "PrintBundMargin", ""))
        Assert.Equal("logo.bmp", Form1.Logofil)
        Assert.Equal(12, Form1.PrintBundMargin)
        ' The map is drawn again at half transparency.
        Dim p = XY(550250, 6200100)
        ' XY turns map coordinates into panel pixels. At transparency 50 the alpha should be about
        ' 255 × 0.5 ≈ 128, and the range 120–135 allows for rounding.
        Assert.InRange(Read(Function() CType(Field(Of Image)("panelTegningImage"), Bitmap).GetPixel(p.X, p.Y).A), 120, 135)
        ' Fortryd keeps what was stored.
        Run(Sub() f.btnIndstillinger.PerformClick(), Dialog(Of FormIndstillinger)(Sub(d)
                                                                                      d.trackbarTransparency.Value = 80
                                                                                      d.btnFortryd.PerformClick()
                                                                                  End Sub))
        ' The 80 set before Fortryd must not reach the registry.
        Assert.Equal("50", Microsoft.Win32.Registry.GetValue(RegistryKey, "Transparens", ""))
        Settings("", 20, "9")
    End Sub

    ''' <summary>Waits for the next PDF that cups-pdf writes, and returns its text and its first page as a picture.</summary>
    Private Function NextPdf(before As String()) As (Text As String, Page As Bitmap)
        ' The folder is polled every half second. A PDF counts only if it was not in before and is
        ' no longer empty, and the wait gives up after 120 seconds.
        Dim started As Date = Now
        Dim pdf As String
        Do
            Thread.Sleep(500)
            pdf = If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf").Except(before).FirstOrDefault(), Nothing)
            If (Now - started).TotalSeconds > 120 Then Throw New TimeoutException("No PDF came from the printer")
        Loop While pdf Is Nothing OrElse New FileInfo(pdf).Length = 0
        ' A non-empty file may still be growing, so the code waits one more second before handing
        ' it to pdftoppm and pdftotext.
        Thread.Sleep(1000)
        Dim png = Path.Combine(Folder, "udskrift")
        ' With -singlefile, pdftoppm writes only the first page, to png & ".png". At -r 40 an A4
        ' page comes out at about 331 × 468 pixels, which keeps Count's GetPixel loop short.
        Process.Start(New ProcessStartInfo("pdftoppm", "-png -r 40 -singlefile """ & pdf & """ """ & png & """") With {.UseShellExecute = False}).WaitForExit()
        Dim text = Path.Combine(Folder, "udskrift.txt")
        Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & pdf & """ """ & text & """") With {.UseShellExecute = False}).WaitForExit()
        Return (File.ReadAllText(text), New Bitmap(png & ".png"))
    End Function

    ''' <summary>
    ''' Counts the pixels of the whole page that near accepts, checking them one by one.
    ''' </summary>
    Private Shared Function Count(page As Bitmap, near As Func(Of Color, Boolean)) As Integer
        Dim n = 0
        For x = 0 To page.Width - 1
            For y = 0 To page.Height - 1
                If near(page.GetPixel(x, y)) Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub J20_PrintTheOverviewMap()
        Settings("logo.bmp", 20, "9")
        ' When the folder does not exist yet, the empty list makes every later PDF count as new.
        Dim before = If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder), {})
        Dim printer As String = Nothing
        ' This answers the printer dialog: it records how Describe names the dialog, which is
        ' checked for "Print" below, and then closes it with OK, so the job goes to the default
        ' printer.
        Dim printed As New Answer With {.Expected = "", .Act = Sub(d)
                                                                   printer = Describe(d)
                                                                   d.DialogResult = DialogResult.OK
                                                               End Sub}
        ' No to reusing earlier choices opens FormPrint. Its OK then leaves the main window
        ' waiting for a click on the map, with ordre set to "print".
        Run(Sub() f.btnPrint.PerformClick(), Box("Vil du udskrive direkte med tidligere valg?", DialogResult.No),
            Dialog(Of FormPrint)(Sub(d)
                                     d.cbMaalforhold.Text = "2000"
                                     d.cbPapirlayout.Text = "A4 stående"
                                     d.tbAnledning.Text = "Jordfordeling"
                                     d.cbUnderskriver.Text = "Test Testesen"
                                     d.rbArealM2.Checked = True
                                     d.btnOK.PerformClick()
                                 End Sub))
        Assert.Equal("print", Field(Of String)("ordre"))
        Dim centre = XY(550250, 6200100)
        ' A move and then a left press at the project's centre place the print area. The printer
        ' dialog that follows is answered by printed.
        Mouse(f.panelTegning, "Move", New MouseEventArgs(MouseButtons.None, 0, centre.X, centre.Y, 0))
        Mouse(f.panelTegning, "Down", New MouseEventArgs(MouseButtons.Left, 1, centre.X, centre.Y, 0), printed)
        Dim result = NextPdf(before)
        Assert.Contains("Print", printer)
        ' More than 200 strongly red pixels and more than 100 strongly blue pixels show that both
        ' properties' parcels are on the printed page at 40 dpi.
        Assert.True(Count(result.Page, Function(c) c.R > 200 AndAlso c.G < 140 AndAlso c.B < 140) > 200, "red parcels")
        Assert.True(Count(result.Page, Function(c) c.B > 200 AndAlso c.R < 140 AndAlso c.G < 140) > 100, "blue parcel")
        ' A second print offers the earlier choices and prints straight away.
        before = Directory.GetFiles(pdfFolder)
        ' Yes skips FormPrint and the click on the map and goes straight to the printer dialog.
        Run(Sub() f.btnPrint.PerformClick(), Box("Vil du udskrive direkte med tidligere valg?", DialogResult.Yes), printed)
        NextPdf(before)
        ' A landscape layout prints a page wider than high.
        before = Directory.GetFiles(pdfFolder)
        Run(Sub() f.btnPrint.PerformClick(), Box("Vil du udskrive direkte med tidligere valg?", DialogResult.No),
            Dialog(Of FormPrint)(Sub(d)
                                     d.cbPapirlayout.Text = "A3 liggende"
                                     d.btnOK.PerformClick()
                                 End Sub))
        Mouse(f.panelTegning, "Move", New MouseEventArgs(MouseButtons.None, 0, centre.X, centre.Y, 0))
        Mouse(f.panelTegning, "Down", New MouseEventArgs(MouseButtons.Left, 1, centre.X, centre.Y, 0), printed)
        Dim wide = NextPdf(before).Page
        ' FormPrint is the My.Forms default instance, which outlives this test. Its layout is set
        ' back to portrait before the assertion, so that a failing assertion does not leave
        ' landscape behind for later tests.
        Run(Sub() Global.Oversigtskort.My.MyProject.Forms.FormPrint.cbPapirlayout.Text = "A4 stående")
        Assert.True(wide.Width > wide.Height, "landscape")
        Settings("", 20, "9")
    End Sub

    ''' <summary>PrintDocument1's page drawn into a bitmap, with the area unit stored as the print dialog stores it.</summary>
    Private Function Page(unit As String) As Bitmap
        ' The unit is written before setVars runs, so the page is drawn with this unit.
        Microsoft.Win32.Registry.SetValue(RegistryKey, "Arealenhed", unit)
        ' 827 × 1170 pixels is A4 at 100 dpi (8.27 × 11.7 inches). The same rectangle serves as
        ' both margin and page bounds.
        Dim bmp As New Bitmap(827, 1170)
        Run(Sub()
                Global.Oversigtskort.My.MyProject.Forms.FormPrint.setVars()
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    Dim whole As New Rectangle(0, 0, 827, 1170)
                    ' The print handler is called directly with a Graphics on the bitmap, so no
                    ' printer or PDF is involved.
                    CallPrivate("PrintDocument1_PrintPage", f.PrintDocument1, New Printing.PrintPageEventArgs(g, whole, whole, New Printing.PageSettings()))
                End Using
            End Sub)
        Return bmp
    End Function

    <Fact>
    Public Sub J20_LegendHasARowPerPropertyAndTheChosenAreaUnit()
        Dim m2 = Page("m2"), ha = Page("ha")
        ' Legend swatches: one red and one blue square, in the column left of the property names.
        Dim swatches = Enumerable.Range(0, 60).Select(Function(x) Enumerable.Range(880, 120).Select(Function(y) m2.GetPixel(x, y)))
        Assert.Contains(swatches.SelectMany(Function(c) c), Function(c) c.R > 200 AndAlso c.G < 140 AndAlso c.B < 140)
        Assert.Contains(swatches.SelectMany(Function(c) c), Function(c) c.B > 200 AndAlso c.R < 140 AndAlso c.G < 140)
        ' The area columns change with the unit, the rest of the page does not.
        Dim differs = Function(x0 As Integer, x1 As Integer) Enumerable.Range(x0, x1 - x0).Any(Function(x) Enumerable.Range(900, 90).Any(Function(y) m2.GetPixel(x, y) <> ha.GetPixel(x, y)))
        Assert.True(differs(610, 790), "the areas")
        Assert.False(differs(0, 600), "the rest")
        ' "ha" is stored again as the unit, so the choice made here does not carry over to other
        ' tests.
        Microsoft.Win32.Registry.SetValue(RegistryKey, "Arealenhed", "ha")
    End Sub
End Class
