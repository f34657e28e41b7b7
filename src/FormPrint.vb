''' <summary>
''' Copies the print settings chosen on the form into public fields that other code reads once
''' setVars has run, which happens when OK is clicked. Paper layout text is turned into a height and
''' width pair, and picking a layout warns about heavy print jobs at A2 and A1, capping the quality
''' spinner at 75 for A1 and allowing 100 otherwise.
''' </summary>
Public Class FormPrint
    Public maalforhold As String
    Public papirHoejde As Integer
    Public papirBredde As Integer
    Public anledning As String
    Public underskrift As String
    Public jnr As String
    Public erLoaded As Boolean = False
    Public korthovedHoejreSide As Boolean = False
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        setVars()
    End Sub
    Public Sub setVars()
        maalforhold = cbMaalforhold.Text
        ' Landscape swaps the portrait pair, so "A3 stående" gives height 420 and width 297, while
        ' "A3 liggende" gives 297 and 420; text with no matching case leaves both fields as they
        ' were, which is 0 before any match.
        Select Case cbPapirlayout.Text
            Case "A0 liggende"
                papirHoejde = 840
                papirBredde = 1188
            Case "A1 stående"
                papirHoejde = 840
                papirBredde = 594
            Case "A1 liggende"
                papirHoejde = 594
                papirBredde = 840
            Case "A2 stående"
                papirHoejde = 594
                papirBredde = 420
            Case "A2 liggende"
                papirHoejde = 420
                papirBredde = 594
            Case "A3 stående"
                papirHoejde = 420
                papirBredde = 297
            Case "A3 liggende"
                papirHoejde = 297
                papirBredde = 420
            Case "A4 stående"
                papirHoejde = 297
                papirBredde = 210
        End Select
        anledning = tbAnledning.Text
        underskrift = cbUnderskriver.Text
        jnr = tbJnr.Text
    End Sub

    Private Sub linklblUdskriftskvalitet_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblUdskriftskvalitet.LinkClicked
        MsgBox("Ved print på A2 og større papir kan printjobbet fra NorvoTia være mere krævende, " & vbCrLf & "end din tålmodighed og printerens hukommelse tillader." & vbCrLf & "Ved at sætte udskriftskvaliteten ned formindskes størrelsen af det printjob, der sendes til printeren.", MsgBoxStyle.Information)
    End Sub

    Private Sub cbPapirlayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPapirlayout.SelectedIndexChanged
        ' IndexOf finds the size anywhere in the text, so both orientations of a size trigger the
        ' message.
        If cbPapirlayout.Text.IndexOf("A2") > -1 Then MsgBox("Ved udskrift i A2 kan det være nødvendigt at nedsætte udskriftkvaliteten for ikke at overbelaste systemet")
        If cbPapirlayout.Text.IndexOf("A1") > -1 Then
            MsgBox("Ved udskrift i A1 er det være nødvendigt at nedsætte udskriftkvaliteten for ikke at overbelaste systemet")
            ' A quality above 75 is lowered to 75, a lower one is kept; only then is the maximum
            ' lowered to match.
            nupUdskriftskvalitet.Value = Math.Min(nupUdskriftskvalitet.Value, 75)
            nupUdskriftskvalitet.Maximum = 75
        Else
            ' Leaving A1 raises only the limit back to 100; a quality already lowered to 75 stays
            ' there.
            nupUdskriftskvalitet.Maximum = 100
        End If
    End Sub
End Class
