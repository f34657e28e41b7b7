Imports System.Drawing.Imaging
Imports Oversigtskort

''' <summary>J1 start, J7 open, J8 save.</summary>
<Collection("Form1")>
Public Class ProjectTests
    Private ReadOnly Pop As String = Path.Combine(Folder, "to-ejendomme.pop")

    Private Sub OpenProject(file As String)
        ' Clicks the open button and answers the file dialog with file.
        Run(Sub() Form().btnAabnProjekt.PerformClick(), FileChosen(file))
    End Sub

    <Fact>
    Public Sub J1_StartReadsTheSettingsEnablesTheButtonsAndRegistersPop()
        Dim f = Form()
        ' The start shows exactly one box or dialog, and its description begins with
        ' FormIndstillinger.
        Assert.StartsWith("FormIndstillinger", Assert.Single(StartBoxes))
        Assert.Equal({"Intet baggrundskort", "Ortofoto", "Skaermkort"}, Read(Function() f.cbWMSValg.Items.Cast(Of String).ToArray()))
        Assert.True(Read(Function() f.btnAdminEjendomme.Enabled AndAlso f.btnAabnProjekt.Enabled))
        Assert.Equal("Test Testesen", Form1.Underskriver(0))
        Assert.Equal(Folder.TrimEnd("/"c), Form1.NorvoTiasti)
        ' The default value of .pop under the user's Classes key names a class. The open command
        ' of that class must run norvotia.cmd from the program's folder with the file as "%1".
        Dim cls = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\.pop", "", "")
        Assert.Equal(Folder.TrimEnd("/"c) & "\norvotia.cmd ""%1""", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Classes\" & cls & "\shell\open\command", "", ""))
    End Sub

    <Fact>
    Public Sub J7_OpenBringsBackTheWholeProjectAndZoomsToIt()
        OpenProject(Pop)
        Dim ejendom = Form1.Ejendom
        Assert.Equal({1001, 2002}, ejendom.Select(Function(e) e.BFEEjendomsnummer))
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), ejendom(0).FladeFarve.ToArgb())
        Assert.Equal({"1a", "2"}, ejendom(0).Jordstykke.Select(Function(j) j.Matrikelnr))
        Assert.Equal({False, True}, ejendom(0).Jordstykke(0).Polygon.Select(Function(p) p.Indrering))
        Assert.Equal(550050.0, ejendom(0).Jordstykke(0).Polygon(1).Punkter(0).E)
        Assert.Equal("Blå Ejer", ejendom(1).Ejernavn)
        Assert.Equal(6200150.0, Field(Of Punkt())("bygning")(0).N)
        Assert.Equal("Testvej", Field(Of Vejnavn())("vejnavn")(0).Navn)
        Assert.Equal(0.5, Field(Of Vejnavn())("vejnavn")(0).Retning)
        Assert.Equal("Hej & farvel", Field(Of Fritekst())("fritekst")(0).Tekst)
        ' The print settings stored in the project are loaded into FormPrint's default instance.
        ' The project's unit is M2, as the saved file shows, so the ha button stays unchecked.
        Assert.Equal({"2000", "A4 stående", "Jordfordeling", "42", "80", "False"}, Read(Function()
                                                                                              Dim p = Global.Oversigtskort.My.MyProject.Forms.FormPrint
                                                                                              Return {p.cbMaalforhold.Text, p.cbPapirlayout.Text, p.tbAnledning.Text, p.tbJnr.Text, p.nupUdskriftskvalitet.Value.ToString, p.rbArealHA.Checked.ToString}
                                                                                          End Function))
        ' Zoomed to the extents: 550000-550500 E, 6200000-6200200 N.
        Dim center = Field(Of Punkt)("panelcenterNE")
        Assert.Equal(550250.0, center.E)
        Assert.Equal(6200100.0, center.N)
        Assert.True(Read(Function() Form().btnGemProjekt.Enabled AndAlso Form().btnPrint.Enabled))
    End Sub

    <Fact>
    Public Sub J7_OpenMissingFileSaysSo()
        Dim missing = Path.Combine(Folder, "findes-ikke.pop")
        ' The path goes straight to AabnProjekt, bypassing the file dialog, and the only thing
        ' expected is the box naming the path.
        Run(Sub() CallPrivate("AabnProjekt", missing), Box("Filen " & missing & " eksisterer ikke!"))
    End Sub

    <Fact>
    Public Sub J8_SavedProjectOpensToTheSameContent()
        OpenProject(Pop)
        Dim first = Path.Combine(Folder, "gemt1.pop"), second = Path.Combine(Folder, "gemt2.pop")
        ' Both files are deleted first, so that a save failing silently cannot leave a match from
        ' an earlier run.
        File.Delete(first) : File.Delete(second)
        Run(Sub() Form().btnGemProjekt.PerformClick(), FileChosen(first))
        OpenProject(first)
        Run(Sub() Form().btnGemProjekt.PerformClick(), FileChosen(second))
        Dim saved = File.ReadAllText(first)
        ' Saving, opening that file and saving again must give the same text, so an open followed
        ' by a save loses and changes nothing.
        Assert.Equal(saved, File.ReadAllText(second))
        Dim doc As New Xml.XmlDocument()
        doc.Load(first)
        Assert.Equal(2, doc.SelectNodes("NorvoTia/Ejendom").Count)
        ' In the file, a point is written as E and N separated by a space. The first point of the
        ' inner ring is 550050 6200050.
        Assert.Equal("550050 6200050", doc.SelectSingleNode("NorvoTia/Ejendom/Jordstykke/Polygon[Indrering='True']/Punkter/Punkt").InnerText)
        ' The ampersand of "Hej & farvel" is stored escaped.
        Assert.Equal("Hej &amp; farvel", doc.SelectSingleNode("NorvoTia/Fritekst/Fritekst").InnerXml)
        Assert.Equal("M2", doc.SelectSingleNode("NorvoTia/Printindstillinger/Arealenhed").InnerText)
    End Sub

    ''' <summary>The program started as a user starts it with a project: its window shows the two properties in their colours.</summary>
    <Fact>
    Public Sub J7_ProjectOnTheCommandLineIsOpenedAndDrawn()
        Form()
        ' The child process reads this logo from the registry. The Finally block clears it again.
        Microsoft.Win32.Registry.SetValue(RegistryKey, "AktuelLogo", "logo.bmp")
        ' A screen of its own, so that only this program's windows are on it.
        Dim screen = ":" & (50 + Process.GetCurrentProcess().Id Mod 1000).ToString()
        Using x = Process.Start(New ProcessStartInfo("Xvfb", screen & " -screen 0 1280x1024x24") With {.UseShellExecute = False})
            ' The program runs under mono with the project path as its only argument, as the .pop
            ' registration would start it.
            Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "norvotia.exe") & """ """ & Pop & """") With {.UseShellExecute = False}
            info.EnvironmentVariables("DISPLAY") = screen
            ' Xvfb is given a second to open the display before the program connects to it.
            Threading.Thread.Sleep(1000)
            Using p = Process.Start(info)
                Try
                    Dim started As Date = Now
                    ' Waits up to 60 seconds for a visible window whose title contains "NorvoTia
                    ' v", then three more seconds for the drawing.
                    Do Until Shell("xdotool search --onlyvisible --name ""NorvoTia v""", screen).Length > 0 OrElse (Now - started).TotalSeconds > 60
                        Threading.Thread.Sleep(1000)
                    Loop
                    Threading.Thread.Sleep(3000)
                    Dim shot = Path.Combine(Folder, "kommandolinje.png")
                    ' ImageMagick's import captures the whole root window of the private screen.
                    Shell("import -window root " & shot, screen)
                    Using bmp As New Bitmap(shot)
                        Dim red = 0, blue = 0
                        ' Only every second pixel in each direction is read, so the counts are
                        ' about a quarter of the coloured pixels.
                        For i = 0 To bmp.Width - 1 Step 2
                            For j = 0 To bmp.Height - 1 Step 2
                                Dim c = bmp.GetPixel(i, j)
                                If c.R > 180 AndAlso c.G < 120 AndAlso c.B < 120 Then red += 1
                                If c.B > 180 AndAlso c.R < 120 AndAlso c.G < 120 Then blue += 1
                            Next
                        Next
                        Assert.True(red > 2000 AndAlso blue > 1000, $"red {red}, blue {blue}")
                    End Using
                Finally
                    ' Both processes are killed even when the assertion fails, so no X server or
                    ' program is left running.
                    p.Kill()
                    x.Kill()
                    Microsoft.Win32.Registry.SetValue(RegistryKey, "AktuelLogo", "")
                End Try
            End Using
        End Using
    End Sub

    Private Shared Function Shell(command As String, screen As String) As String
        ' The command is wrapped in single quotes for sh -c, so it must not hold a single quote
        ' itself. Its trimmed standard output is returned.
        Dim info As New ProcessStartInfo("sh", "-c '" & command & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("DISPLAY") = screen
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function
End Class
