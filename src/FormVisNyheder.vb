''' <summary>
''' Scrolls the tbNyheder text box to its caret once the form is first shown.
''' </summary>
Public Class FormVisNyheder
    Private Sub FormVisNyheder_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        tbNyheder.ScrollToCaret()
    End Sub
End Class
