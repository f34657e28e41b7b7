Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program once, on a UI thread of its own, the way its Main does (My.Application.Run), and
''' lets a test act on Form1 on that thread and answer, in turn, each modal box that the act opens.
''' A box that a test does not expect fails it.
''' </summary>
Public Module Ui
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Const RegistryKey As String = "HKEY_CURRENT_USER\Software\jallanix\norvotia"
    ''' <summary>What the start showed by itself: the text of each box, in turn.</summary>
    Public ReadOnly StartBoxes As New List(Of String)
    Private main As Form1

    Public Class Answer
        Public Expected As String
        Public Act As Action(Of Form)
        ''' <summary>Runs on the test thread while the dialog stays open, and closes it.</summary>
        Public Within As Action(Of Form)
    End Class

    ''' <summary>Dialogs that a Within answer holds open: not taken for new boxes.</summary>
    Private ReadOnly busy As New List(Of Form)

    ''' <summary>A dialog of the program, of type T, worked in by act from the test thread; act closes it.</summary>
    Public Function Within(Of T As Form)(act As Action(Of T)) As Answer
        Return New Answer With {.Expected = GetType(T).Name, .Within = Sub(d) act(CType(d, T))}
    End Function

    ''' <summary>A message box whose text holds part, closed with result.</summary>
    Public Function Box(part As String, Optional result As DialogResult = DialogResult.OK) As Answer
        Return New Answer With {.Expected = part, .Act = Sub(d) d.DialogResult = result}
    End Function

    ''' <summary>A dialog of the program, of type T, handled by act on the UI thread.</summary>
    Public Function Dialog(Of T As Form)(act As Action(Of T)) As Answer
        Return New Answer With {.Expected = GetType(T).Name, .Act = Sub(d) act(CType(d, T))}
    End Function

    ''' <summary>An open or save file dialog, given this file name and confirmed.</summary>
    Public Function FileChosen(path As String) As Answer
        Return New Answer With {.Expected = "FileDialog", .Act = Sub(d)
                                                                      Dim name = AllControls(d).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                                                                      name.Text = path
                                                                      AllControls(d).OfType(Of Button).First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("Open")).PerformClick()
                                                                  End Sub}
    End Function

    Public Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Form1, started on first use with a norvotia.ini of the test's own.</summary>
    Public Function Form() As Form1
        If main Is Nothing Then Start()
        Return main
    End Function

    ''' <summary>The service stand-in's address and the copy of its data that the tests may change.</summary>
    Public Stub As String
    ''' <summary>The update server: a stand-in of its own on the same data, as the real one is a host of its own.</summary>
    Public Opdatering As String
    Public ReadOnly StubData As String = Path.Combine(Folder, "tjenester-data")

    ''' <summary>Writes the program's norvotia.ini: every service at the stand-in, the update server at opdatering.</summary>
    Public Sub WriteIni(opdatering As String)
        File.WriteAllText(Path.Combine(Folder, "norvotia.ini"), String.Join(vbLf, {
            "norvotiasti=" & Folder.TrimEnd("/"c), "logobredde=40",
            "kmskortforsyningbrugernavn=kms", "kmskortforsyningpassword=kmspw",
            "datafordelerbrugernavn=norvotia", "datafordelerpassword=hemmeligt", "underskriver=Test Testesen",
            "datafordeleradresse=" & Stub, "dawaadresse=" & Stub, "dataforsyningenadresse=" & Stub,
            "ejeroplysningeradresse=" & Stub, "opdateringadresse=" & opdatering}))
    End Sub

    Private Sub CopyStubData()
        If Directory.Exists(StubData) Then Directory.Delete(StubData, True)
        Dim source = Path.Combine(Folder, "data")
        For Each f In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim target = Path.Combine(StubData, f.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
    End Sub

    ''' <summary>Starts a stand-in on a free port of 127.0.0.1, serving StubData, and returns its address once it answers.</summary>
    Private Function StartStub() As String
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim address = "http://127.0.0.1:" & port
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "Tjenester.exe") & """ " & port & " """ & StubData & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim stand = Process.Start(info)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() stand.Kill()
        stand.BeginOutputReadLine()
        Dim started As Date = Now
        Do
            Try
                Using client As New Net.WebClient()
                    client.DownloadString(address & "/norvotia/versionscheck.txt")
                End Using
                Return address
            Catch ex As Net.WebException When (Now - started).TotalSeconds < 30
                Thread.Sleep(200)
            End Try
        Loop
    End Function

    Private Sub Start()
        CopyStubData()
        Stub = StartStub()
        Opdatering = StartStub()
        ' The version check leaves its responses open, which holds a connection each of the update
        ' server's; the tests start Form1 more than once in one process.
        Net.ServicePointManager.FindServicePoint(New Uri(Opdatering)).ConnectionLimit = 100
        WriteIni(Opdatering)
        ' The background maps of wms.ini, served by the stand-in.
        Dim wms = Path.Combine(Folder, "wms.ini")
        File.WriteAllText(wms, Text.RegularExpressions.Regex.Replace(File.ReadAllText(wms), "url=https?://[^/?]+", "url=" & Stub))
        ' No logo chosen yet, so the start opens the settings dialog by itself.
        Microsoft.Win32.Registry.SetValue(RegistryKey, "AktuelLogo", "")
        Dim ui As New Thread(Sub() Global.Oversigtskort.My.MyProject.Application.Run(New String() {}))
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Dim started As Date = Now
        Do
            Dim d = OpenDialog()
            If d IsNot Nothing Then
                StartBoxes.Add(Describe(d))
                d.Invoke(Sub() d.DialogResult = DialogResult.Cancel)
                WaitClosed(d)
            End If
            main = Application.OpenForms.OfType(Of Form1).FirstOrDefault(Function(f) f.Visible)
            If main IsNot Nothing AndAlso StartBoxes.Count >= 1 Then Exit Do
            If (Now - started).TotalSeconds > 30 Then Throw New TimeoutException("The program did not start: " & String.Join(" | ", StartBoxes))
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Runs act on the UI thread, answers each box that it opens with the answers in turn, and
    ''' rethrows what act threw.
    ''' </summary>
    Public Sub Run(act As Action, ParamArray answers() As Answer)
        Dim f = Form()
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        f.BeginInvoke(CType(Sub()
                                Try
                                    act()
                                Catch ex As Exception
                                    err = ex
                                Finally
                                    done.Set()
                                End Try
                            End Sub, MethodInvoker))
        For Each a In answers
            Dim d = WaitDialog(done)
            If d Is Nothing Then Throw New Exception("Expected a box with «" & a.Expected & "», none came. " & err?.ToString)
            Dim text = Describe(d)
            If Not text.Contains(a.Expected) Then
                d.Invoke(Sub() d.DialogResult = DialogResult.Cancel)
                Throw New Exception("Expected a box with «" & a.Expected & "», got «" & text & "»")
            End If
            If a.Within IsNot Nothing Then
                busy.Add(d)
                Try
                    a.Within(d)
                Finally
                    busy.Remove(d)
                End Try
            Else
                d.BeginInvoke(CType(Sub() a.Act(d), MethodInvoker))
            End If
            WaitClosed(d)
        Next
        Dim extra = WaitDialog(done)
        If extra IsNot Nothing Then
            Dim text = Describe(extra)
            extra.Invoke(Sub() extra.DialogResult = DialogResult.Cancel)
            Throw New Exception("Unexpected box: «" & text & "»")
        End If
        If err IsNot Nothing Then Throw New Exception("The program threw: " & err.Message, err)
    End Sub

    ''' <summary>The panel point of a map coordinate.</summary>
    Public Function XY(e As Double, n As Double) As Point
        Return Read(Function() CType(CallPrivate("BeregnXYfraNE", e, n), Point))
    End Function

    ''' <summary>Raises a mouse event of control (OnMouseDown, Up, Move, DoubleClick, Wheel) on the UI thread, as the mouse does.</summary>
    Public Sub Mouse(control As Control, kind As String, args As MouseEventArgs, ParamArray answers() As Answer)
        Run(Sub() GetType(Control).GetMethod("OnMouse" & kind, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {args}), answers)
    End Sub

    ''' <summary>Runs fn on the UI thread and returns its value; no box may open.</summary>
    Public Function Read(Of T)(fn As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = fn())
        Return result
    End Function

    ''' <summary>A private field of Form1.</summary>
    Public Function Field(Of T)(name As String) As T
        Return CType(GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).GetValue(Form()), T)
    End Function

    Public Sub SetField(name As String, value As Object)
        GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).SetValue(Form(), value)
    End Sub

    ''' <summary>Calls a private method of Form1 (on the UI thread, inside Run).</summary>
    Public Function CallPrivate(name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form(), args)
    End Function

    Private Function OpenDialog() As Form
        Try
            Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.IsHandleCreated AndAlso TypeOf x IsNot Form1 AndAlso Not busy.Contains(x))
        Catch ex As InvalidOperationException
            Return Nothing ' the list changed while it was read
        End Try
    End Function

    Private Function WaitDialog(done As ManualResetEventSlim) As Form
        Dim started As Date = Now
        Do
            Dim d = OpenDialog()
            If d IsNot Nothing Then Return d
            If done.Wait(50) AndAlso OpenDialog() Is Nothing Then Return Nothing
        Loop While (Now - started).TotalSeconds < 60
        Throw New TimeoutException("The act neither ended nor opened a box")
    End Function

    Private Sub WaitClosed(d As Form)
        Dim started As Date = Now
        While d.Visible AndAlso (Now - started).TotalSeconds < 10
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>A message box's text, else the dialog's type name and title.</summary>
    Public Function Describe(d As Form) As String
        Dim t = d.GetType()
        Dim text = t.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If text IsNot Nothing Then Return CStr(text.GetValue(d))
        Dim kind = If(AllControls(d).OfType(Of Button).Any(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("Open")) AndAlso t.Assembly Is GetType(Form).Assembly, "FileDialog ", "")
        Return kind & t.Name & " " & d.Text
    End Function
End Module
