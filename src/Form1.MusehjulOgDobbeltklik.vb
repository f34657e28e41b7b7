' Zooms the drawing with the mouse wheel and finishes a digitised parcel split on double-click.
' The wheel handler moves panelcenterNE toward or away from the map point under the cursor and
' multiplies SkalaMPerUnit by the same factor, then rebuilds the graphics and the status scale.
' The double-click handler acts only in the "delflade3" mode: it checks both ends of the digitised
' line against a colour-coded bitmap, asks for confirmation before lavOpdeling, and always clears
' the mode afterwards.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub Button3_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub panelTegning_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Dim punktXY1 As New Punkt
        Dim punktNE2 As New Punkt
        punktXY1 = BeregnNEfraXY(e.X, e.Y)
        ' The factor is 1 - Delta/500, so one notch up (Delta 120) gives 0.76 and the centre moves
        ' 24% toward the cursor point, which stays put on screen.
        punktNE2.N = (panelcenterNE.N - punktXY1.N) * (1 - e.Delta / 500) + punktXY1.N
        punktNE2.E = (panelcenterNE.E - punktXY1.E) * (1 - e.Delta / 500) + punktXY1.E

        panelcenterNE = punktNE2
        SkalaMPerUnit *= (1 - e.Delta / 500)
        fjernWMS()
        danGrafik()

        panelTegning.Invalidate()
        skrivMaalforholdIStatus()
    End Sub

    Private Sub panelTegning_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles panelTegning.MouseDoubleClick
        If ordre = "delflade3" Then
            ' Only punkterNE loses its last entry; punkterXY keeps its full length.
            ReDim Preserve punkterNE(punkterNE.Length - 2)
            Dim farve As Color
            Dim faerdigtpunkt As Boolean = False
            farve = bmpJordstykkerIndividuelleFarver.GetPixel(punkterXY(0).X, punkterXY(0).Y)
            ' The pixel's green channel is compared with ejendomIDFra and its blue channel with
            ' jordstykkeIDFra.
            If ejendomIDFra = farve.G And jordstykkeIDFra = farve.B Then faerdigtpunkt = True
            farve = bmpJordstykkerIndividuelleFarver.GetPixel(punkterXY(punkterXY.Length - 1).X, punkterXY(punkterXY.Length - 1).Y)

            If ejendomIDFra = farve.G And jordstykkeIDFra = farve.B Then faerdigtpunkt = True

            If faerdigtpunkt Then
                MsgBox("Første og sidste punkt skal ligge udenfor valgt jordstykke", MsgBoxStyle.Critical)
            Else
                If MessageBox.Show("Ønsker du at foretage den digitaliserede opdeling af matr.nr. " & Ejendom(ejendomIDFra).Jordstykke(jordstykkeIDFra).Matrikelnr & "?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    lavOpdeling()
                End If
            End If
            SkiftOrdre("")
            danGrafik()
            panelTegning.Invalidate()

        End If

    End Sub

End Class
