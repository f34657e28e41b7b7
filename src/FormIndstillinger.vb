' Shows and edits the program's settings: account values read from Form1, plus logo, transparency
' and print bottom margin kept under a per-user registry key. On load it fills the labels from
' Form1's fields, reads the registry values into the controls, and lists the .bmp files in
' Form1.NorvoTiasti as logo choices. OK writes the three values back to the same key as strings
' and closes. Fortryd closes without writing.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports Microsoft.Win32

Public Class FormIndstillinger

    Private Const registryKey As String = "HKEY_CURRENT_USER\Software\jallanix\norvotia"

    ' Opret og vis formular for indstillinger, som valg af logo-fil
    Private Sub FormIndstillinger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Indlæs indstillinger fra NorvoTia.ini og vis for brugeren

        If Form1.KMSKortforsyningBrugernavn.Length Then
            ' Length is used as a Boolean, so any non-empty value counts as set.
            Me.lblKMSBrugernavn.Text = Form1.KMSKortforsyningBrugernavn
        Else
            Me.lblKMSBrugernavn.Text = "Ikke sat i ini-fil"
        End If

        If Form1.KMSKortforsyningPassword.Length Then
            Me.lblKMSPassword.Text = Form1.KMSKortforsyningPassword
        Else
            Me.lblKMSPassword.Text = "Ikke sat i ini-fil"
        End If

        If Form1.DatafordelerBrugernavn.Length Then
            Me.lblDatafordelerBrugernavn.Text = Form1.DatafordelerBrugernavn
        Else
            Me.lblDatafordelerBrugernavn.Text = "Ikke sat i ini-fil"
        End If

        If Form1.DatafordelerPassword.Length Then
            Me.lblDatafordelerPassword.Text = Form1.DatafordelerPassword
        Else
            Me.lblDatafordelerPassword.Text = "Ikke sat i ini-fil"
        End If

        ' If any read or conversion throws, the remaining reads are skipped and those controls
        ' keep their designer values.
        Try
            Me.cbLogo.Text = My.Computer.Registry.GetValue(registryKey, "AktuelLogo", "")
            ' When the value is missing, "20" is returned and converted implicitly to the
            ' trackbar's integer.
            Me.trackbarTransparency.Value = My.Computer.Registry.GetValue(registryKey, "Transparens", "20")
            Me.lblTransparencyPercent.Text = My.Computer.Registry.GetValue(registryKey, "Transparens", "20") & "%"
            ' CInt then CStr normalises the stored text; a non-numeric value throws here.
            Me.tbPrintBundMargin.Text = CStr(CInt(My.Computer.Registry.GetValue(registryKey, "PrintBundMargin", "9")))
        Catch ex As Exception

        End Try

        ' Definer scanning af logo-bibliotek
        If System.IO.Directory.Exists(Form1.NorvoTiasti) Then

            Dim dInfo As DirectoryInfo = New DirectoryInfo(Form1.NorvoTiasti)
            Dim files As FileInfo() = dInfo.GetFiles("*.bmp")

            Me.cbLogo.Items.Clear()
            For Each File As FileInfo In files
                ' nordpil.bmp is left out of the logo choices.
                If File.Name <> "nordpil.bmp" Then
                    Me.cbLogo.Items.Add(File.Name)
                End If
            Next

        Else
            MsgBox("Mappen " & Form1.NorvoTiasti & " angivet i NorvoTia.ini eksisterer ikke!")
        End If

        ' Titel
        Me.lblLogo.Text = "Logo (anvendes i korthoved i " & Form1.Logobredde.ToString & "mm bredde):"

    End Sub

    ' Brugeren klikker på OK, gem data i registreringsdatabasen
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        My.Computer.Registry.SetValue(registryKey, "AktuelLogo", Me.cbLogo.Text)
        My.Computer.Registry.SetValue(registryKey, "Transparens", Me.trackbarTransparency.Value.ToString)
        ' The margin is stored as raw text; the next load converts it with CInt.
        My.Computer.Registry.SetValue(registryKey, "PrintBundMargin", Me.tbPrintBundMargin.Text)

        Me.Close()

    End Sub

    ' Brugeren klikker på Fortryd, luk formular
    Private Sub btnFortryd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFortryd.Click

        ' Nothing is written, so the next load shows the previously saved values.
        Me.Close()

    End Sub

    Private Sub btnGennemse_Click(sender As Object, e As EventArgs)
        ' Åbn dialog til valg af logo-fil
        Dim OpenFileDialog1 As OpenFileDialog = New OpenFileDialog()
        OpenFileDialog1.Title = "Vælg logo-fil"
        OpenFileDialog1.Filter = "Grafik-filer|*.jpg;*.bmp;*.gif"

        Select Case OpenFileDialog1.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                ' Gem stien til logo-fil
                Me.cbLogo.Text = OpenFileDialog1.FileName
        End Select
    End Sub

    Private Sub trackbarTransparency_ValueChanged(sender As Object, e As EventArgs) Handles trackbarTransparency.ValueChanged
        ' Keeps the label in step as the slider moves, matching the format set at load.
        Me.lblTransparencyPercent.Text = Me.trackbarTransparency.Value.ToString & "%"
    End Sub

End Class
