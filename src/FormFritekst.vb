''' <summary>
''' Puts keyboard focus in the text box each time the form activates.
''' </summary>
Public Class FormFritekst

    Private Sub FormFritekst_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        tbFritekst.Focus()
    End Sub
End Class
