' Loads the map window's start-up settings and reloads background maps on F5. On load it reads
' key=value pairs from norvotia.ini next to the executable, and closes the form if that file or
' the NorvoTiasti key is missing. It then compares the title's trailing version number with one
' fetched over HTTP, and reads logo, transparency and margin from the user registry. Next it
' builds the background-map list from wms.ini into cbWMSValg and WMSKald, and enables the property
' buttons and Timer1 only if an MSXML 6.0 COM object can be created. Last it opens a .pop project
' named on the command line, registers the .pop file association for the current user and fills
' FormPrint's signer list.
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices   'til zoomRectangle-redigeringen
Imports System.Net            'til kald af WMS
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An upper bound, not a count: m_Points(MAX_POINT) declares nine elements, indexes 0 to 8.
    ''' </summary>
    Const MAX_POINT = 8  'max angulære punkter på jordstykke
    Private m_Points(MAX_POINT) As Point
    Private imgWMSBasis() As Image = Nothing, imgWMS() As Image = Nothing 'ved ændring af WMS-cbox, skal begge ændres, jævnfør danGrafik()
    Private panelTegningImage As Image = Nothing
    Private punkterNE() As Punkt
    Private punkterXY() As Point, punktXYTracking As Point
    Private punktID As Integer
    Public Shared Ejendom() As Ejendom
    ''' <summary>
    ''' Both are read from norvotia.ini in Form1_Load; if either is empty, or no logo or signer is
    ''' set, visIndstillinger becomes True.
    ''' </summary>
    Public Shared KMSKortforsyningBrugernavn As String
    Public Shared KMSKortforsyningPassword As String
    ''' <summary>
    ''' If either is still empty after norvotia.ini is read, the user is told that new properties
    ''' cannot be added.
    ''' </summary>
    Public DatafordelerBrugernavn As String
    Public DatafordelerPassword As String
    ''' <summary>
    ''' Addresses of the outside services, each read from a key of its own in norvotia.ini.
    ''' </summary>
    Public DatafordelerAdresse As String = "https://services.datafordeler.dk"
    Public DawaAdresse As String = "https://dawa.aws.dk"
    Public DataforsyningenAdresse As String = "https://api.dataforsyningen.dk"
    Public EjeroplysningerAdresse As String = "https://ejeroplysninger.example"
    Public OpdateringAdresse As String = "http://www.opdatering.example"
    Public Shared NorvoTiasti As String
    ''' <summary>
    ''' Taken from the current culture when the form is constructed, for example "," under a Danish
    ''' culture.
    ''' </summary>
    Public DecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    Public Shared Logofil As String
    ''' <summary>
    ''' Grows by one for each underskriver key in norvotia.ini, in file order, and stays Nothing if
    ''' the file has none.
    ''' </summary>
    Public Shared Underskriver As String()
    ''' <summary>
    ''' Set to 9 at the start of Form1_Load and then replaced by the registry value PrintBundMargin
    ''' when that read succeeds; norvotia.ini does not set it.
    ''' </summary>
    Public Shared PrintBundMargin As Integer
    Private SkalaMPerUnit As Double
    Public Logobredde As Integer
    Private panelcenterNE As Punkt
    Private bmpJordstykkerIndividuelleFarver As Bitmap
    ''' <summary>
    ''' A full path including the hive name, as Registry.GetValue needs. The CreateSubKey call in
    ''' Form1_Load names the same key relative to CurrentUser, and registry key names ignore case.
    ''' </summary>
    Public Const registryKey As String = "HKEY_CURRENT_USER\Software\jallanix\norvotia"
    Private Const unitsPerMM As Double = 3.937007874015748

    Private ordre As String
    Private tidlOrdre As String
    Private ejendomIDFra As Integer
    Private jordstykkeIDFra As Integer
    Public aktuelEjendomid As Integer
    Public aktuelJordstykkeid As Integer
    Public WMSKald() As WMSKald
    Private punkterSkaering() As Punkt
    Private bygning() As Punkt
    Private vejnavn() As Vejnavn
    Private fritekst() As Fritekst
    ''' <summary>
    ''' True when any needed setting is missing after load; it is only assigned when the MSXML check
    ''' succeeds.
    ''' </summary>
    Private visIndstillinger As Boolean
    ''' <summary>
    ''' Read from the registry value Transparens, with 20 when that value is absent.
    ''' </summary>
    Private transparency As Integer
    Private vejnavneliste() As Vejnavne
    ''' <summary>
    ''' Stays empty unless the first command-line argument is an existing directory.
    ''' </summary>
    Private saveasDir As String = ""
    Private papircenterNE As Punkt

    Private components As System.ComponentModel.IContainer

    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents panelTegning As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnZoomInd As System.Windows.Forms.Button
    Friend WithEvents btnZoomUd As System.Windows.Forms.Button
    Friend WithEvents btnPan As System.Windows.Forms.Button
    Friend WithEvents BtnZoomExtents As System.Windows.Forms.Button
    Friend WithEvents btnOverfoerflade As System.Windows.Forms.Button
    Friend WithEvents btnRedigerEjendom As System.Windows.Forms.Button
    Friend WithEvents btnPlacerBygning As System.Windows.Forms.Button
    Friend WithEvents btnDelFlade As System.Windows.Forms.Button
    Friend WithEvents btnOpretSelvstaendigEjendom As System.Windows.Forms.Button
    Friend WithEvents btnIndstillinger As System.Windows.Forms.Button
    Friend WithEvents toolTipIkoner As System.Windows.Forms.ToolTip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents cbWMSValg As System.Windows.Forms.ComboBox

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Calls indlaesWMS, then danGrafik, then Invalidate, so the panel repaints only after both
    ''' have run.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F5 Then
            indlaesWMS()
            danGrafik()
            panelTegning.Invalidate()
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'læs datagrundlag
        KMSKortforsyningBrugernavn = "" : KMSKortforsyningPassword = "" : DatafordelerBrugernavn = "" : DatafordelerPassword = "" : NorvoTiasti = "" : Logobredde = 40 : PrintBundMargin = 9
        If File.Exists(Application.StartupPath & "\norvotia.ini") Then
            Dim oFile As StreamReader = New StreamReader(Application.StartupPath & "\norvotia.ini", System.Text.Encoding.Default)
            Dim srLine As String
            Do
                srLine = oFile.ReadLine
                If srLine IsNot Nothing Then
                    Dim srParam As String() = srLine.Split("=")
                    ' The line is split on every "=", so "password=ab=c" gives three parts and is
                    ' dropped. Lines with an empty key or value, or starting with "#", are skipped
                    ' too. Keys match without regard to case through ToLower, while values keep
                    ' their case.
                    If srParam.Length = 2 AndAlso srParam(0).Length > 0 AndAlso srParam(1).Length > 0 AndAlso CStr(srLine.Chars(0)) <> "#" Then
                        If srParam(0).ToLower = "kmskortforsyningbrugernavn" Then
                            KMSKortforsyningBrugernavn = srParam(1)
                        End If
                        If srParam(0).ToLower = "kmskortforsyningpassword" Then
                            KMSKortforsyningPassword = srParam(1)
                        End If
                        If srParam(0).ToLower = "datafordelerbrugernavn" Then
                            DatafordelerBrugernavn = srParam(1)
                        End If
                        If srParam(0).ToLower = "datafordelerpassword" Then
                            DatafordelerPassword = srParam(1)
                        End If
                        If srParam(0).ToLower = "norvotiasti" Then
                            NorvoTiasti = srParam(1)
                            ' The trailing backslash is stripped so that later joins with "\" give
                            ' a single separator. For example, "C:\NorvoTia\" becomes "C:\NorvoTia".
                            If CStr(NorvoTiasti.Chars(NorvoTiasti.Length - 1)) = "\" Then NorvoTiasti = NorvoTiasti.Remove(NorvoTiasti.Length - 1, 1)
                        End If
                        If srParam(0).ToLower = "datafordeleradresse" Then DatafordelerAdresse = srParam(1)
                        If srParam(0).ToLower = "dawaadresse" Then DawaAdresse = srParam(1)
                        If srParam(0).ToLower = "dataforsyningenadresse" Then DataforsyningenAdresse = srParam(1)
                        If srParam(0).ToLower = "ejeroplysningeradresse" Then EjeroplysningerAdresse = srParam(1)
                        If srParam(0).ToLower = "opdateringadresse" Then OpdateringAdresse = srParam(1)
                        If srParam(0).ToLower = "logobredde" Then
                            Try
                                Logobredde = CInt(srParam(1))
                            Catch ex As Exception
                                MsgBox("Kunne ikke læse logobredde i NorvoTia.ini")
                            End Try
                        End If
                        If srParam(0).ToLower = "underskriver" Then
                            If Underskriver Is Nothing Then
                                ReDim Underskriver(0)
                            Else
                                ' VB array bounds are upper indexes, so ReDim Preserve to Length
                                ' adds exactly one slot: a length of 2 becomes indexes 0 to 2, and
                                ' the new last slot is filled next.
                                ReDim Preserve Underskriver(Underskriver.Length)
                            End If
                            Underskriver(Underskriver.Length - 1) = srParam(1)
                        End If
                    End If
                End If
            Loop While srLine IsNot Nothing
            oFile.Close()
            If DatafordelerBrugernavn = "" Or DatafordelerPassword = "" Then
                MsgBox("For at kunne tilføje nye ejendeomme til NorvoTia, skal DatafordelerBrugernavn og DatafordelerPassword sættes i norvotia.ini" & vbNewLine & "Se mere på datafordeler.dk om oprettelse af tjenestebruger.")
            End If
        Else
            MsgBox("NorvoTia.ini ikke fundet", MsgBoxStyle.Critical)
            ' Closing during Load, followed by Exit Sub, keeps the rest of start-up from running.
            Me.Close()
            Exit Sub
        End If
        If NorvoTiasti.Length = 0 Then
            MsgBox("NorvoTiasti ikke angivet i NorvoTia.ini!", MsgBoxStyle.Critical)
            Me.Close()
            Exit Sub
        End If

        'Gennemtjek versionsnummer mod jallanix-server. Versionsnummeret er de sidste cifre i formens titel
        Try
            ' Proxy = Nothing makes this request skip any system proxy; the later nyheder.txt
            ' request does not set it.
            Dim myHttpWebRequest As HttpWebRequest = HttpWebRequest.Create(OpdateringAdresse & "/norvotia/versionscheck.txt")
            myHttpWebRequest.Proxy = Nothing
            Dim myHttpWebResponse As HttpWebResponse = myHttpWebRequest.GetResponse()
            Dim receiveStream As Stream = myHttpWebResponse.GetResponseStream()
            Dim readStream As New StreamReader(receiveStream, System.Text.Encoding.UTF8)
            Dim JALLANIXVersionsnr As String = readStream.ReadToEnd()

            ' The version is the text after the last space in the form title, and the server file
            ' must hold a bare integer. Title "NorvoTia 17" against server "18" triggers the
            ' prompt. A non-numeric value or a network error lands in the Catch, and loading
            ' continues.
            If CInt(Me.Text.Substring(Me.Text.LastIndexOf(" ") + 1)) < CInt(JALLANIXVersionsnr) Then
                If MsgBox("Der er ny version af NorvoTia tilgængelig på www.opdatering.example/norvotia." & vbNewLine & "Programpakken downloades og lægges på server som tidligere versioner." & vbNewLine & "Vil du læse nyheder.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    myHttpWebRequest = HttpWebRequest.Create(OpdateringAdresse & "/norvotia/nyheder.txt")
                    myHttpWebResponse = myHttpWebRequest.GetResponse()
                    receiveStream = myHttpWebResponse.GetResponseStream()
                    ' The news text is decoded with Encoding.Default, whereas the version text is
                    ' decoded as UTF-8, and it is put in the variable that held the version.
                    readStream = New StreamReader(receiveStream, System.Text.Encoding.Default)
                    JALLANIXVersionsnr = readStream.ReadToEnd()

                    FormVisNyheder.tbNyheder.Clear()
                    FormVisNyheder.tbNyheder.AppendText(JALLANIXVersionsnr)
                    FormVisNyheder.ShowDialog()
                End If
            End If
        Catch ex As Exception
            MsgBox("Versionscheck af NorvoTia lykkedes ikke. JALLANIX-server ikke tilgængelig!")
        End Try

        'Slet eventuel gammel registry oversigtskort2009
        If My.Computer.Registry.CurrentUser.OpenSubKey("software\JALLANIX\oversigtskort2009", True) IsNot Nothing Then
            ' Only this one obsolete key is removed; its sibling keys under the same parent stay.
            My.Computer.Registry.CurrentUser.DeleteSubKey("software\JALLANIX\oversigtskort2009")
        End If
        Try
            ' CreateSubKey makes sure the key exists first. Registry.GetValue returns the given
            ' default for an absent value but Nothing for an absent key, and ToString on Nothing
            ' would throw.
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\JALLANIX\norvotia")
            Logofil = My.Computer.Registry.GetValue(registryKey, "AktuelLogo", "").ToString
            ' The strings are converted implicitly to Integer, so a non-numeric entry ends in the
            ' empty Catch and leaves the reads after it in this block undone.
            transparency = My.Computer.Registry.GetValue(registryKey, "Transparens", "20").ToString
            PrintBundMargin = My.Computer.Registry.GetValue(registryKey, "PrintBundMargin", "9").ToString
        Catch oEx As Exception

        End Try
        'ToolTip ikoner
        toolTipIkoner.SetToolTip(btnAdminEjendomme, "Tilføj/fjern ejendomme")
        toolTipIkoner.SetToolTip(btnAabnProjekt, "Åbn eksisterende projekt")
        toolTipIkoner.SetToolTip(btnGemProjekt, "Gem projekt")
        toolTipIkoner.SetToolTip(btnZoomInd, "Zoom ind")
        toolTipIkoner.SetToolTip(btnZoomWindow, "Zoom vindue")
        toolTipIkoner.SetToolTip(btnZoomUd, "Zoom ud")
        toolTipIkoner.SetToolTip(btnZoomTastMaalforhold, "Zoom til indtastet målforhold")
        toolTipIkoner.SetToolTip(btnPan, "Panorér")
        toolTipIkoner.SetToolTip(BtnZoomExtents, "Zoom helt ud")
        toolTipIkoner.SetToolTip(btnRedigerEjendom, "Redigér ejendom")
        toolTipIkoner.SetToolTip(btnOverfoerflade, "Overfør jordstykke fra en ejendom til en anden")
        toolTipIkoner.SetToolTip(btnOpretSelvstaendigEjendom, "Opret selvstændig ejendom")
        toolTipIkoner.SetToolTip(btnDelFlade, "Opdel jordstykke i 2 dele")
        toolTipIkoner.SetToolTip(btnPlacerBygning, "Marker landbrugsbygninger på kortet")
        toolTipIkoner.SetToolTip(btnPlacerCentroide, "Placér eller fjern matrikelnummer")
        toolTipIkoner.SetToolTip(btnPrint, "Udskriv kort")
        toolTipIkoner.SetToolTip(btnIndstillinger, "Indstillinger")
        toolTipIkoner.SetToolTip(btnHelp, "Hjælp")
        toolTipIkoner.SetToolTip(btnOptagAfstand, "Optag afstand på kort")
        toolTipIkoner.SetToolTip(btnVejnavn, "Indsæt eller fjern vejnavn")
        toolTipIkoner.SetToolTip(btnFritekst, "Påsæt fritekst")
        ' The no-background entry always comes first, so map titles start at combo index 1. As
        ' long as every section has exactly one kortnavn line, combo index i+1 matches WMSKald(i).
        cbWMSValg.Items.Add("Intet baggrundskort")
        'læs WMS-kald
        If File.Exists(Application.StartupPath & "\wms.ini") Then
            Dim oFile As StreamReader = New StreamReader(Application.StartupPath & "\wms.ini", System.Text.Encoding.Default)
            Dim WMSCount As Integer = -1
            Dim srLine As String
            Do
                srLine = oFile.ReadLine
                ' https://konf.kortforsyningen.dk/typo3conf/index_forbruger.php?id=7    beskrivelse af WMS-parametre
                Dim idx As Integer
                ' A "#" anywhere on the line drops the whole line here, unlike norvotia.ini, where
                ' only a leading "#" marks a comment.
                If srLine IsNot Nothing AndAlso srLine.IndexOf("#") = -1 Then
                    If WMSCount >= 0 Then WMSCount = WMSCount + 1
                    ' A line holding both brackets starts a new section, and WMSKald grows by one;
                    ' after a second header idx is 1. Because idx is declared inside the loop
                    ' without an initializer, VB keeps its value between iterations, so key lines
                    ' after a header fill that header's entry.
                    If srLine.IndexOf("[") > -1 And srLine.IndexOf("]") > -1 Then
                        If WMSKald IsNot Nothing Then idx = WMSKald.Length Else idx = 0
                        ReDim Preserve WMSKald(idx)
                        WMSKald(idx) = New WMSKald()
                    End If
                    If srLine.IndexOf("kortnavn=") > -1 Then
                        ' Replace removes every occurrence of the key text, so "kortnavn=Ortofoto"
                        ' stores "Ortofoto".
                        WMSKald(idx).Titel = srLine.Replace("kortnavn=", "")
                        cbWMSValg.Items.Add(WMSKald(idx).Titel)
                    End If
                    If srLine.IndexOf("url=") > -1 Then WMSKald(idx).URL = srLine.Replace("url=", "")
                    If srLine.IndexOf("urlbasis=") > -1 Then WMSKald(idx).URLBasis = srLine.Replace("urlbasis=", "")
                    ' The remainder is converted with CInt, so "makspixelstr=2048" stores 2048.
                    If srLine.IndexOf("makspixelstr=") > -1 Then WMSKald(idx).MaksPixelStr = CInt(srLine.Replace("makspixelstr=", ""))
                End If
            Loop While srLine IsNot Nothing
            oFile.ReadLine()
            oFile.Close()
        Else
            MsgBox("Filen wms.ini ikke fundet", MsgBoxStyle.Critical)
        End If
        Try
            ' Only creating the object is tested and the object is never used; if creation fails,
            ' the buttons and Timer1 are not enabled here and visIndstillinger is not assigned.
            Dim oXmlHttp = CreateObject("MSXML2.XMLHTTP.6.0")         ' Har brugeren installeret MSXML 6.0???
            btnAdminEjendomme.Enabled = True
            btnAabnProjekt.Enabled = True
            ' Underskriver(0) is read only after OrElse has confirmed the array exists, which the
            ' plain Or around this group would not ensure on its own.
            If KMSKortforsyningBrugernavn = "" Or KMSKortforsyningPassword = "" Or Logofil = "" Or (Underskriver Is Nothing OrElse Underskriver(0) = "") Then
                visIndstillinger = True
            Else
                visIndstillinger = False
            End If
            Timer1.Enabled = True
        Catch ex As Exception
            MsgBox("NorvoTia skal bruge et objekt i styresystemet, som tilsyneladende ikke er installeret." & vbNewLine & "Download og installér Microsoft Core XML Services (MSXML) 6.0.")
        Finally
        End Try
        ' Index 0 of GetCommandLineArgs is the program itself, so the first user argument is index
        ' 1. A path containing ".pop" anywhere opens as a project, and otherwise an existing
        ' folder becomes the save-as directory.
        If Environment.GetCommandLineArgs.Length > 1 Then
            Dim CmdLine As String = Environment.GetCommandLineArgs(1)
            If CmdLine.IndexOf(".pop") > -1 Then
                AabnProjekt(CmdLine)
            ElseIf System.IO.Directory.Exists(CmdLine) Then
                saveasDir = CmdLine
            End If
        End If
        Try
            ' The association is registered per user under Software\Classes. Opening a .pop file
            ' then runs norvotia.cmd in NorvoTiasti with the quoted file path as %1, and the
            ' DefaultIcon takes the first icon of norvotia.exe.
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\Classes\.pop").SetValue("", "JALLANIXOversigtskortfile", Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\Classes\JALLANIXOversigtskortfile\DefaultIcon").SetValue("", NorvoTiasti & "\norvotia.exe,0", Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\Classes\JALLANIXOversigtskortfile\shell\open\command").SetValue("", NorvoTiasti & "\norvotia.cmd ""%1""", Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
        End Try
        'PrintDokumentet - seneste underskriver
        FormPrint.cbUnderskriver.Text = My.Computer.Registry.GetValue(registryKey, "AktuelUnderskriver", "")
        ' The Text set just above comes from the registry, so the last chosen signer is shown even
        ' when it is not among the ini entries added next.
        FormPrint.cbUnderskriver.Items.Clear()
        If Underskriver IsNot Nothing Then
            For i As Integer = 0 To Underskriver.Length - 1
                FormPrint.cbUnderskriver.Items.Add(Underskriver(i))
            Next
        End If
        Dim Arealenhed As String
        Arealenhed = My.Computer.Registry.GetValue(registryKey, "Arealenhed", "ha").ToString
        ' Only the exact value "m2" selects the square-metre option; any other stored value,
        ' including the default "ha", leaves that option untouched.
        If Arealenhed = "m2" Then
            FormPrint.rbArealM2.Checked = True
        End If
    End Sub


End Class
