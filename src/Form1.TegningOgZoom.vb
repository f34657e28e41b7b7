' Handles mouse input and painting on the drawing panel for each interactive mode named by the
' string in ordre: panning, window zoom, distance capture, area digitising and print-frame
' placement. MouseMove stores the cursor in punkterXY (or punktXYTracking) and invalidates; Paint
' blits the cached panelTegningImage and draws the mode's overlay on top. MouseUp finishes pan and
' window zoom by converting pixel points to N/E with BeregnNEfraXY, moving panelcenterNE or
' SkalaMPerUnit, then calling fjernWMS and danGrafik before repainting. Each mode relies on an
' earlier step having stored the first point in punkterXY(0).
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Tegning og zoom"

    ''' <summary>
    ''' Several modes reuse punkterXY: element 0 is the anchor set elsewhere, and element 1 is the
    ''' live cursor, kept by ReDim Preserve.
    ''' </summary>
    Private Sub panelTegning_MouseMove(sender As Object, e As MouseEventArgs) Handles panelTegning.MouseMove
        ' Needs punkterXY to hold at least one digitised point, because the last element is the
        ' fixed end of the rubber-band line.
        If ordre = "delflade3" Then 'Digitaliser delflader
            ' The repaint area is built from the previous tracking point before it moves, so the
            ' old rubber-band line is erased, and then from the new one, so the new line is drawn.
            Dim r As New Rectangle(Min(punkterXY(punkterXY.Length - 1).X, punktXYTracking.X - 10), Min(punkterXY(punkterXY.Length - 1).Y, punktXYTracking.Y - 10), Abs(punktXYTracking.X - punkterXY(punkterXY.Length - 1).X) + 20, Abs(punktXYTracking.Y - punkterXY(punkterXY.Length - 1).Y) + 20)
            punktXYTracking = New Point(e.X, e.Y)
            panelTegning.Invalidate(r)
            panelTegning.Invalidate(New Rectangle(Min(punkterXY(punkterXY.Length - 1).X, punktXYTracking.X - 10), Min(punkterXY(punkterXY.Length - 1).Y, punktXYTracking.Y - 10), Abs(punktXYTracking.X - punkterXY(punkterXY.Length - 1).X) + 20, Abs(punktXYTracking.Y - punkterXY(punkterXY.Length - 1).Y) + 20))
        End If

        ' The pan only follows the cursor while the left button is held, so moving without
        ' dragging changes nothing.
        If ordre = "pan" And e.Button = Windows.Forms.MouseButtons.Left Then 'Pan af kortudsnit
            ReDim Preserve punkterXY(1)
            punkterXY(1) = New Point(e.X, e.Y)
            panelTegning.Invalidate()
        End If

        If ordre = "optagafstand2" Then 'Optagafstand
            ReDim Preserve punkterXY(1)
            punkterXY(1) = New Point(e.X, e.Y)
            panelTegning.Invalidate()
        End If

        ' In print mode the array shrinks to a single point, the cursor, which Paint uses as the
        ' centre of the paper frame.
        If ordre = "print" Then
            ReDim punkterXY(0)
            punkterXY(0) = New Point(e.X, e.Y)
            panelTegning.Invalidate()
        End If

        If ordre = "zoomwindow2" Then 'windowzoom
            ReDim Preserve punkterXY(1)
            punkterXY(1) = New Point(e.X, e.Y)

            panelTegning.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Pan and window zoom both end here, and the new view only takes effect once danGrafik
    ''' rebuilds the graphics.
    ''' </summary>
    Private Sub panelTegning_MouseUp(sender As Object, e As MouseEventArgs) Handles panelTegning.MouseUp
        If ordre = "pan" Then 'Pan af kortudsnit
            SkiftOrdre("")
            Dim p As Punkt = BeregnNEfraXY(punkterXY(0).X, punkterXY(0).Y)
            Dim p2 As Punkt = BeregnNEfraXY(e.X, e.Y)
            ' The centre moves by start minus end in map units, so the map content follows the
            ' drag. Dragging toward a point 50 m further east moves the centre 50 m west.
            panelcenterNE.N += p.N - p2.N
            panelcenterNE.E += p.E - p2.E
            fjernWMS()
            danGrafik()
            panelTegning.Invalidate()
        End If

        If ordre = "zoomwindow2" Then 'windowzoom
            ReDim Preserve punkterXY(1)
            punkterXY(1) = New Point(e.X, e.Y)
            ' A drag of 5 pixels or less on either axis is ignored. The mode stays unchanged and
            ' the panel is simply redrawn.
            If Abs(punkterXY(1).X - punkterXY(0).X) > 5 And Abs(punkterXY(1).Y - punkterXY(0).Y) > 5 Then
                Dim p(1) As Punkt
                p(0) = BeregnNEfraXY(punkterXY(0).X, punkterXY(0).Y)
                p(1) = BeregnNEfraXY(punkterXY(1).X, punkterXY(1).Y)
                Dim minN As Double = Min(p(0).N, p(1).N)
                Dim maxN As Double = Max(p(0).N, p(1).N)
                Dim minE As Double = Min(p(0).E, p(1).E)
                Dim maxE As Double = Max(p(0).E, p(1).E)
                panelcenterNE.N = (maxN - minN) / 2 + minN
                panelcenterNE.E = (maxE - minE) / 2 + minE
                ' The larger of the two metre-per-pixel ratios is chosen so the whole box fits.
                ' For a box 200 m north-south by 400 m east-west on a 500×800 panel, the ratios
                ' are 0.4 and 0.5, giving 0.5, so the east extent fills the width.
                SkalaMPerUnit = Max((maxN - minN) / panelTegning.Height, (maxE - minE) / panelTegning.Width)
                SkiftOrdre("")
                fjernWMS()
            End If
            danGrafik()
            panelTegning.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Each branch first draws the cached image and then the overlay. A pan draws only the image,
    ''' shifted by the drag vector, instead of redrawing the map.
    ''' </summary>
    Private Sub panelTegning_Paint(sender As Object, e As PaintEventArgs) Handles panelTegning.Paint
        If ordre = "pan" Then 'Pan af kortudsnit
            ' Only an anchor plus a cursor point gives an offset, so nothing is painted until the
            ' first drag move.
            If Not punkterXY Is Nothing AndAlso punkterXY.Length = 2 Then
                e.Graphics.DrawImage(panelTegningImage, punkterXY(1).X - punkterXY(0).X, punkterXY(1).Y - punkterXY(0).Y)
            End If
        ElseIf ordre = "optagafstand2" Then 'Optag afstand
            If Not punkterXY Is Nothing AndAlso punkterXY.Length = 2 Then
                e.Graphics.DrawImage(panelTegningImage, 0, 0)
                e.Graphics.DrawLine(Pens.Black, punkterXY(0), punkterXY(1))
            End If
        ElseIf ordre = "delflade3" Then  'Digitaliser delflader
            e.Graphics.DrawImage(panelTegningImage, 0, 0)
            e.Graphics.DrawLine(Pens.Black, punkterXY(punkterXY.Length - 1), punktXYTracking)
        ElseIf ordre = "zoomwindow2" Then
            e.Graphics.DrawImage(panelTegningImage, 0, 0)
            ' Min and Abs normalise the corners, so the rectangle draws correctly whichever way
            ' the user drags.
            Dim r As New Rectangle(Min(punkterXY(0).X, punkterXY(1).X), Min(punkterXY(0).Y, punkterXY(1).Y), Abs(punkterXY(1).X - punkterXY(0).X), Abs(punkterXY(1).Y - punkterXY(0).Y))
            e.Graphics.DrawRectangle(Pens.Black, r)
        ElseIf ordre = "print" AndAlso punkterXY IsNot Nothing Then
            e.Graphics.DrawImage(panelTegningImage, 0, 0)
            ' Paper millimetres times the scale denominator over 1000 give ground metres, and
            ' dividing by SkalaMPerUnit gives pixels. For example, 297 mm at a denominator of 1000
            ' is 297 m, which at 0.5 m per pixel is 594 px.
            Dim breddePix As Integer = FormPrint.papirBredde * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit 'skaler fra mm til målestoksforhold og meter, og udskift målestoksforhold med SkalaMPerUnit
            Dim hoejdePix As Integer = FormPrint.papirHoejde * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit
            e.Graphics.DrawRectangle(Pens.Black, punkterXY(0).X - CInt(breddePix / 2), punkterXY(0).Y - CInt(hoejdePix / 2), breddePix, hoejdePix)
            ' The returned value is subtracted from half the paper height like the millimetre
            ' margins, so it acts as a distance down from the paper's top edge in paper units.
            Dim korthovedStartYPix As Integer = BeregnHovedStartY()

            Dim r() As Point
            ' When the paper is no wider than 211 mm, the outline is a four-corner band across the
            ' full inset width. It runs from 10 mm below the top edge down to the start height of
            ' the header.
            If Not FormPrint.papirBredde > 211 Then 'kun højre side
                ReDim r(3)
                r(0) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                r(1) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                r(2) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                r(3) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
            Else
                ReDim r(5)
                ' On wider paper a six-corner outline covers the inset paper, except for a 200
                ' mm-wide column below the header start height. That column lies on the right or
                ' the left, depending on the checkbox.
                If FormPrint.cbKorthovedHoejreSide.Checked Then
                    r(0) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(1) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(2) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y + CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    ' The inset of 210 mm, against 10 mm for the other edges, leaves the 200 mm
                    ' column outside the polygon.
                    r(3) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 210) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y + CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(4) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 210) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(5) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                Else
                    r(0) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(1) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(2) = New Point(punkterXY(0).X + CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y + CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(3) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 210) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y + CInt((FormPrint.papirHoejde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(4) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 210) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                    r(5) = New Point(punkterXY(0).X - CInt((FormPrint.papirBredde / 2 - 10) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit), punkterXY(0).Y - CInt((FormPrint.papirHoejde / 2 - korthovedStartYPix) * FormPrint.maalforhold / 1000 / Me.SkalaMPerUnit))
                End If
            End If
            ' All corners are in panel pixels around the cursor, so the outline moves with the
            ' mouse and scales with the current zoom.
            e.Graphics.DrawPolygon(Pens.Black, r)
        Else
            ' When no overlay mode applies, including print mode before any cursor point exists,
            ' only the cached image is shown.
            e.Graphics.DrawImage(panelTegningImage, New Point(0, 0))
        End If
    End Sub

#End Region

End Class
