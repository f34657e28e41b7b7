' Renders one printed page of the property map. An off-screen bitmap with a fixed number of pixels
' per paper millimetre first receives optional WMS background tiles. A second bitmap of the same
' size collects parcel fills, outlines, parcel numbers, building circles, road names and free
' texts, and is blended onto the first with the chosen transparency. The combined image is scaled
' onto the printer page. The header, property table, legend, logo, footer texts and corner marks
' are then drawn straight onto the page on top of it. Map coordinates are placed relative to
' papircenterNE using the print scale from FormPrint, and the status label is changed during
' rendering and restored at the end.
Imports System.IO
Imports System.IO.Ports
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Drawing.Text
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole sheet in one call and never sets HasMorePages, so each print job produces a
    ''' single page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim scalePrint As Integer = FormPrint.maalforhold
        ' Kvalitetsfaktor is the number of work-bitmap pixels per paper millimetre, with 10 at 100
        ' % quality.
        Dim Kvalitetsfaktor As Integer = 10
        ' The Integer assignment rounds the scaled value. Quality 100 gives 10, quality 250 gives
        ' 25, and quality 55 gives 5.5, which rounds to 6.
        Kvalitetsfaktor *= (FormPrint.nupUdskriftskvalitet.Value / 100)
        Dim pixelf As Imaging.PixelFormat = PixelFormat.Format32bppArgb
        ' The work bitmap covers the whole sheet. For example, 210 × 297 at factor 10 gives 2100 ×
        ' 2970 pixels, and every map coordinate below is converted into this pixel space.
        Dim bmpWMS As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde, pixelf)
        Dim g As Graphics
        g = g.FromImage(bmpWMS)
        ' Saved so the label can be put back after the temporary progress text.
        Dim oldstatustext As String = ToolStripStatusLabel1.Text
        ' Falls back to "ha" when the registry value is absent. Any other stored value makes the
        ' table print square metres.
        Dim arealenhed As String = My.Computer.Registry.GetValue(registryKey, "Arealenhed", "ha").ToString
        ' Height of one table row in millimetres, used both for the grid lines and for the text
        ' offsets inside each row.
        Dim liste_hoejde As Integer = 10
        Dim x, y As Integer

        ' Combo entry 0 means no background map. Entries from 1 upward map to WMSKald(index - 1).
        If cbWMSValg.SelectedIndex > 0 Then 'WMS
            Dim pointN, pointE As Integer
            Dim forskubN, forskubE As Integer

            ' The requested raster is exactly the work-bitmap size, so one fetched pixel lands on
            ' one bitmap pixel.
            pointE = Kvalitetsfaktor * FormPrint.papirBredde
            pointN = Kvalitetsfaktor * FormPrint.papirHoejde

            ' Baggrundsbillede
            forskubN = 0
            forskubE = 0
            Dim ImgWMS As Image() = Nothing

            'Hent WMS billede
            If Me.WMSKald(cbWMSValg.SelectedIndex - 1).URLBasis Is Nothing = False Then
                forskubN = 0
                forskubE = 0
                ' Ground resolution is passed as metres per pixel, scale / (factor * 1000). At
                ' 1:4000 and factor 10 that is 0.4 m per pixel, so 2100 pixels span 840 m.
                ImgWMS = HentWMS(Me.WMSKald(cbWMSValg.SelectedIndex - 1).URLBasis, papircenterNE, scalePrint / (Kvalitetsfaktor * 1000), pointE, pointN)
                If ImgWMS Is Nothing = False Then
                    ' Tiles are laid on a 1200-pixel grid, left to right and then top to bottom,
                    ' taking array entries in order. Once the array runs out, the last tile is
                    ' reused. A 2100 × 2970 page gives columns at 0 and 1200 and rows at 0, 1200
                    ' and 2400, which is six cells.
                    Do
                        x = 0
                        Do
                            ' The destination uses the tile's own size, so a smaller edge tile is
                            ' copied unscaled rather than stretched to 1200 pixels.
                            Dim dr As New Rectangle(x, forskubN, ImgWMS(forskubE).Width, ImgWMS(forskubE).Height)
                            Dim sr As New Rectangle(0, 0, ImgWMS(forskubE).Width, ImgWMS(forskubE).Height)
                            g.DrawImage(ImgWMS(forskubE), dr, sr, GraphicsUnit.Pixel)
                            x += 1200
                            If ImgWMS.Length > forskubE + 1 Then forskubE += 1
                        Loop Until x >= pointE
                        forskubN += 1200
                    Loop Until forskubN >= pointN
                    ' Tiles are released right after drawing because each is a full bitmap held
                    ' only for this page.
                    For Each tile As Image In ImgWMS
                        tile.Dispose()
                    Next
                End If
                ImgWMS = Nothing
            End If

            forskubN = 0
            forskubE = 0
            ' The main layer is always requested when a WMS entry is selected, whether or not a
            ' base layer exists.
            ImgWMS = HentWMS(Me.WMSKald(cbWMSValg.SelectedIndex - 1).URL, papircenterNE, scalePrint / (Kvalitetsfaktor * 1000), pointE, pointN)
            If ImgWMS Is Nothing = False Then
                Do
                    x = 0
                    Do
                        Dim dr As New Rectangle(x, forskubN, ImgWMS(forskubE).Width, ImgWMS(forskubE).Height)
                        Dim sr As New Rectangle(0, 0, ImgWMS(forskubE).Width, ImgWMS(forskubE).Height)
                        g.DrawImage(ImgWMS(forskubE), dr, sr, GraphicsUnit.Pixel)
                        x += 1200
                        If ImgWMS.Length > forskubE + 1 Then forskubE += 1
                    Loop Until x >= pointE
                    forskubN += 1200
                Loop Until forskubN >= pointN
                For Each tile As Image In ImgWMS
                    tile.Dispose()
                Next
            End If
            ImgWMS = Nothing
        End If

        ToolStripStatusLabel1.Text = "Danner udskrift"
        ' Lets the status label repaint before the long, UI-blocking rendering below.
        System.Windows.Forms.Application.DoEvents()

        'Opret matrix der anvendes til gennemsigtighed ved farvelægning
        Dim matrixItems As Single()()
        ' This is an identity matrix except for the alpha row, which scales alpha by (100 -
        ' transparency) / 100. A transparency of 30 leaves the property overlay at 70 % opacity.
        matrixItems = {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, (100 - transparency) / 100, 0}, New Single() {0, 0, 0, 0, 1}}

        Dim ColorMatrix As New ColorMatrix(matrixItems)

        ' One ImageAttributes instance is used both for copying each parcel and for the final
        ' overlay blend.
        Dim ia As New ImageAttributes

        ' All drawing to the printer page, including the header and table, happens inside this
        ' block. Without properties, only the bitmaps are created and released.
        If Ejendom Is Nothing = False Then 'Teg ejerlavsgrænser m.m.
            ' Shared pen for parcel outlines and leader lines. Its width is in work-bitmap pixels.
            Dim pFremKant As Pen = New Pen(Color.Black, 2.54)

            ' The overlay bitmap starts fully transparent, so only what is drawn on it covers the
            ' background map.
            Dim bmpEjer As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde, pixelf)
            Dim gEjer As Graphics
            gEjer = gEjer.FromImage(bmpEjer)
            Dim brushHvid As New SolidBrush(Color.White)
            Dim rect As New Rectangle(0, 0, Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde)
            Dim i, j, t As Integer
            Dim polygonPoints As Point()
            For i = 0 To Ejendom.Length - 1
                If Ejendom(i).Jordstykke Is Nothing = False Then
                    For j = 0 To Ejendom(i).Jordstykke.Length - 1
                        ' Each parcel gets its own white bitmap, which is copied onto the overlay
                        ' with white keyed out. The white background and white-filled holes
                        ' therefore stay see-through and do not cover earlier parcels.
                        Dim bmpJordstykke As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde, pixelf)
                        Dim gJordstykke As Graphics
                        gJordstykke = gJordstykke.FromImage(bmpJordstykke)
                        gJordstykke.FillRectangle(brushHvid, 0, 0, bmpJordstykke.Width, bmpJordstykke.Height)
                        For t = 0 To Ejendom(i).Jordstykke(j).Polygon.Length - 1
                            ' The point buffer is resized for every ring, because rings have
                            ' different vertex counts.
                            ReDim polygonPoints(Ejendom(i).Jordstykke(j).Polygon(t).Punkter.Length - 1)
                            For p As Integer = 0 To Ejendom(i).Jordstykke(j).Polygon(t).Punkter.Length - 1
                                ' Page centre plus offset in metres times pixels per metre, factor
                                ' * 1000 / scale. At 1:4000 and factor 10 that is 2.5 px/m, so a
                                ' vertex 100 m east of papircenterNE lands 250 px right of centre.
                                ' Y is subtracted because north points up while pixel rows grow
                                ' downward.
                                polygonPoints(p) = New Point With {
                                    .X = (Kvalitetsfaktor * FormPrint.papirBredde / 2) + (Ejendom(i).Jordstykke(j).Polygon(t).Punkter(p).E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint),
                                    .Y = (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (Ejendom(i).Jordstykke(j).Polygon(t).Punkter(p).N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint)}
                            Next
                            If polygonPoints Is Nothing = False Then
                                ' Outer rings get the property pattern. Inner rings (Indrering)
                                ' are filled white and so become holes after the colour key.
                                If Ejendom(i).Jordstykke(j).Polygon(t).Indrering = False Then
                                    ' The pattern bitmap is as large as the page, so the texture
                                    ' brush never visibly repeats across a parcel.
                                    Dim bmpFlademoenster As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde)
                                    Dim gFlademoenster As Graphics
                                    gFlademoenster = gFlademoenster.FromImage(bmpFlademoenster)
                                    ' The fill colour comes from the property given by
                                    ' OprindeligEjendomID, which is used as an index into Ejendom.
                                    ' A parcel therefore keeps the colour of its original
                                    ' property.
                                    Dim bEjendomFarve As New SolidBrush(Ejendom(Ejendom(i).Jordstykke(j).OprindeligEjendomID).FladeFarve)
                                    gFlademoenster.FillRectangle(bEjendomFarve, 0, 0, bmpFlademoenster.Width, bmpFlademoenster.Height)
                                    If Ejendom(Ejendom(i).Jordstykke(j).OprindeligEjendomID).PrikMoenster = True Then
                                        Dim H, L, S As Double
                                        ' Dots use the complementary hue. H = 30 becomes 210, and
                                        ' H = 300 becomes 480 − 360 = 120, while lightness and
                                        ' saturation stay the same.
                                        RgbToHls(bEjendomFarve.Color.R, bEjendomFarve.Color.G, bEjendomFarve.Color.B, H, L, S)
                                        H += 180
                                        If H > 360 Then H -= 360

                                        Dim r, gr, b As Double
                                        HlsToRgb(H, L, S, r, gr, b)

                                        Dim bPrikFarve As New SolidBrush(Color.Red)
                                        bPrikFarve.Color = Color.FromArgb(255, r, gr, b)

                                        ' Dots are 20 px apart, and each next row is shifted 6 px
                                        ' further right, which forms diagonal rows. Starting at
                                        ' −width keeps the shifted lower rows covering the left
                                        ' edge.
                                        For w As Integer = -bmpFlademoenster.Width To bmpFlademoenster.Width Step 20
                                            Dim b2 As Integer = 0
                                            For py As Integer = 0 To bmpFlademoenster.Height Step 20
                                                gFlademoenster.FillEllipse(bPrikFarve, w + b2, py, 6, 6)
                                                b2 += 6
                                            Next
                                        Next
                                        bPrikFarve.Dispose()
                                    End If

                                    ' The parcel now belongs to a different property than it came
                                    ' from. Stripes in the current property's colour are laid over
                                    ' the original colour to show this.
                                    If i <> Ejendom(i).Jordstykke(j).OprindeligEjendomID Then
                                        Dim pEjerlavFarve As New Pen(Ejendom(i).FladeFarve, 5)
                                        ' Each line runs from (0, b) to (width, b − width), a 45°
                                        ' diagonal. Letting b run to height + width makes the
                                        ' lines starting below the bottom edge still cross the
                                        ' lower-right corner.
                                        For b As Integer = 0 To bmpFlademoenster.Height + bmpFlademoenster.Width Step 20
                                            gFlademoenster.DrawLine(pEjerlavFarve, 0, b, bmpFlademoenster.Width, b - bmpFlademoenster.Width)
                                        Next
                                        pEjerlavFarve.Dispose()
                                    End If


                                    ' The brush is built only once the pattern is complete and is
                                    ' used for this single ring fill.
                                    Dim flademoensterBrush As New TextureBrush(bmpFlademoenster)
                                    gFlademoenster.Dispose()
                                    bmpFlademoenster.Dispose()
                                    bEjendomFarve.Dispose()
                                    gJordstykke.FillPolygon(flademoensterBrush, polygonPoints)
                                    flademoensterBrush.Dispose()
                                Else
                                    ' Whites out the hole so the colour key later makes it
                                    ' transparent and the background map shows through.
                                    gJordstykke.FillPolygon(brushHvid, polygonPoints)
                                End If
                                ' Outlines are drawn on every ring, so holes also get a black
                                ' border.
                                gJordstykke.DrawPolygon(pFremKant, polygonPoints)
                            End If
                        Next
                        ' White is the transparent key for the parcel copy. The value is the same
                        ' on every iteration.
                        ia.SetColorKey(Color.White, Color.White)
                        ' A 1:1 pixel copy of the full parcel bitmap onto the overlay, skipping
                        ' its white pixels.
                        gEjer.DrawImage(bmpJordstykke, rect, 0, 0, FormPrint.papirBredde * Kvalitetsfaktor, FormPrint.papirHoejde * Kvalitetsfaktor, GraphicsUnit.Pixel, ia)
                        gJordstykke.Dispose()
                        bmpJordstykke.Dispose()

                        If FormPrint.cbUdskrivMatrikelnumre.Checked = True Then
                            ' A centroid rounding to 0 in either coordinate counts as missing, and
                            ' then no label is drawn. And evaluates both tests, so both
                            ' coordinates must be non-zero.
                            If CInt(Ejendom(i).Jordstykke(j).Centroide.E) <> 0 And CInt(Ejendom(i).Jordstykke(j).Centroide.N) <> 0 Then
                                Dim cp As New Point With {
                                .X = (Kvalitetsfaktor * FormPrint.papirBredde / 2) + (Ejendom(i).Jordstykke(j).Centroide.E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint),
                                .Y = (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (Ejendom(i).Jordstykke(j).Centroide.N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint)}
                                ' Font size follows print quality so labels stay the same physical
                                ' size: quality 100 gives 25, and quality 200 gives 50 at twice
                                ' the pixel density.
                                Dim Matrikelfont As New Font("MatrikArial", Convert.ToSingle((FormPrint.nupUdskriftskvalitet.Value * 25) / 100), FontStyle.Italic)
                                Dim Matrikelstro As New StringFormat()
                                Matrikelstro.Alignment = StringAlignment.Center
                                Matrikelstro.LineAlignment = StringAlignment.Center

                                ' Centred both ways on the centroid pixel.
                                gEjer.DrawString(Ejendom(i).Jordstykke(j).Matrikelnr, Matrikelfont, Brushes.Black, cp.X, cp.Y, Matrikelstro)

                                Matrikelstro.Dispose()
                                Dim sizeText As New SizeF
                                ' The measured label size is needed below to find the label's
                                ' edges for the leader line.
                                sizeText = gEjer.MeasureString(Ejendom(i).Jordstykke(j).Matrikelnr, Matrikelfont)
                                Matrikelfont.Dispose()

                                ' A second point, used when the label should point to a place
                                ' elsewhere in the parcel. It is skipped under the same zero rule
                                ' as the centroid.
                                If CInt(Ejendom(i).Jordstykke(j).Centroidehenvisning.E) <> 0 And CInt(Ejendom(i).Jordstykke(j).Centroidehenvisning.N) <> 0 Then
                                    Dim cp2 As New Point With {
                                    .X = (Kvalitetsfaktor * FormPrint.papirBredde / 2) + (Ejendom(i).Jordstykke(j).Centroidehenvisning.E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint),
                                    .Y = (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (Ejendom(i).Jordstykke(j).Centroidehenvisning.N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint)}

                                    ' Picks the closest of four anchors placed 2 px outside the
                                    ' middle of the label's left, right, top and bottom edges. For
                                    ' a label 60 × 20 at (500, 500) and a target at (700, 510),
                                    ' the right anchor (532, 500) at about 168 px beats the bottom
                                    ' anchor (500, 512) at about 200 px. 99999 only serves as a
                                    ' starting value.
                                    Dim dist As Double = 99999
                                    Dim linjeStartPoint As New Point
                                    For lp As Integer = -1 To 1 Step 2
                                        Dim tmpDist As Double = Math.Sqrt((cp2.X - (cp.X + (lp * (sizeText.Width / 2 + 2)))) ^ 2 + (cp2.Y - cp.Y) ^ 2)
                                        If tmpDist < dist Then
                                            linjeStartPoint.X = cp.X + (lp * (sizeText.Width / 2 + 2))
                                            linjeStartPoint.Y = cp.Y
                                            dist = tmpDist
                                        End If
                                        tmpDist = Math.Sqrt((cp2.X - cp.X) ^ 2 + (cp2.Y - (cp.Y + (lp * (sizeText.Height / 2 + 2)))) ^ 2)
                                        If tmpDist < dist Then
                                            linjeStartPoint.X = cp.X
                                            linjeStartPoint.Y = cp.Y + (lp * (sizeText.Height / 2 + 2))
                                            dist = tmpDist
                                        End If
                                    Next
                                    ' The leader line runs from the chosen anchor to the reference
                                    ' point with the outline pen.
                                    gEjer.DrawLine(pFremKant, linjeStartPoint.X, linjeStartPoint.Y, cp2.X, cp2.Y)
                                End If
                            End If
                        End If

                    Next
                End If
            Next

            If bygning Is Nothing = False Then
                Dim bPen As New Pen(Color.Black, 4)
                For b As Integer = 0 To bygning.Length - 1
                    ' A 40-pixel circle centred on the building point, using the same coordinate
                    ' mapping as the parcels.
                    Dim cp As New Rectangle((Kvalitetsfaktor * FormPrint.papirBredde / 2) + (bygning(b).E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint) - 20, (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (bygning(b).N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint) - 20, 40, 40)
                    gEjer.DrawEllipse(bPen, cp)
                Next
            End If

            If vejnavn Is Nothing = False Then
                For v As Integer = 0 To vejnavn.Length - 1
                    Dim cp As New Point With {
                        .X = (Kvalitetsfaktor * FormPrint.papirBredde / 2) + (vejnavn(v).Punkt.E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint),
                        .Y = (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (vejnavn(v).Punkt.N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint)}
                    ' At quality 100 the font is 20, scaled like the parcel labels.
                    Dim vejnavnfont As New Font("Arial", Convert.ToSingle((FormPrint.nupUdskriftskvalitet.Value * 20) / 100), FontStyle.Regular)
                    Dim vejStro As New StringFormat()
                    vejStro.Alignment = StringAlignment.Center
                    vejStro.LineAlignment = StringAlignment.Center
                    ' Moves the origin to the name point so the rotation below turns the text
                    ' around its own centre.
                    gEjer.TranslateTransform(cp.X, cp.Y)
                    ' Retning is in radians, measured counter-clockwise. GDI+ rotates clockwise
                    ' for positive angles, so 360 minus degrees is used. Retning = π/2 gives 270,
                    ' which makes the text read upward.
                    gEjer.RotateTransform(360 - (180 * vejnavn(v).Retning / Math.PI))
                    gEjer.DrawString(vejnavn(v).Navn, vejnavnfont, Brushes.Black, 0, 0, vejStro)
                    vejnavnfont.Dispose()
                    ' Transforms add up, so they must be reset before the next label is
                    ' positioned.
                    gEjer.ResetTransform()
                    vejStro.Dispose()
                Next
            End If

            If fritekst Is Nothing = False Then
                For v As Integer = 0 To fritekst.Length - 1
                    Dim cp As New Point With {
                        .X = (Kvalitetsfaktor * FormPrint.papirBredde / 2) + (fritekst(v).Punkt.E - papircenterNE.E) * ((Kvalitetsfaktor * 1000) / scalePrint),
                        .Y = (Kvalitetsfaktor * FormPrint.papirHoejde / 2) - (fritekst(v).Punkt.N - papircenterNE.N) * ((Kvalitetsfaktor * 1000) / scalePrint)}
                    ' The size scales with the item's FontStr relative to 8 and with quality.
                    ' FontStr 8 at quality 100 gives 20, and FontStr 12 gives 30.
                    Dim fritekstfont As New Font("Arial", Convert.ToSingle(fritekst(v).FontStr / 8 * Convert.ToDouble(FormPrint.nupUdskriftskvalitet.Value) * 20 / 100), FontStyle.Regular)
                    Dim vejStro As New StringFormat
                    ' Near/Far places the text's bottom-left corner on the point, so the text sits
                    ' above and to the right of it.
                    vejStro.Alignment = StringAlignment.Near
                    vejStro.LineAlignment = StringAlignment.Far
                    gEjer.TranslateTransform(cp.X, cp.Y)
                    gEjer.DrawString(fritekst(v).Tekst, fritekstfont, Brushes.Black, 0, 0, vejStro)
                    fritekstfont.Dispose()
                    gEjer.ResetTransform()
                    vejStro.Dispose()
                Next
            End If

            ' The transparency matrix is applied only now, so the overlay is blended into the
            ' background as a whole.
            ia.SetColorMatrix(ColorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
            ' The overlay is placed over the WMS image in g, so this single bitmap now holds the
            ' complete map.
            g.DrawImage(bmpEjer, rect, 0, 0, FormPrint.papirBredde * Kvalitetsfaktor, FormPrint.papirHoejde * Kvalitetsfaktor, GraphicsUnit.Pixel, ia)

            Dim bilagdest As New Rectangle(0, 0, FormPrint.papirBredde * unitsPerMM, FormPrint.papirHoejde * unitsPerMM)
            ' The whole work bitmap is scaled to the paper size in page units. Higher quality
            ' changes the pixel density, not the printed size.
            e.Graphics.DrawImage(bmpWMS, bilagdest, 0, 0, FormPrint.papirBredde * Kvalitetsfaktor, FormPrint.papirHoejde * Kvalitetsfaktor, GraphicsUnit.Pixel)

            ' Kortets hoved
            Dim stY As Integer
            ' Vertical start of the header block in millimetres. Everything below is placed
            ' downward from it.
            stY = BeregnHovedStartY()

            Dim stX As Integer = 0

            ' With the header on the right, stX = paper width − 210. A 420-wide sheet gives 210,
            ' so the 210-wide header block ends at the right edge.
            If FormPrint.cbKorthovedHoejreSide.Checked = True Then
                stX = FormPrint.papirBredde - 210
            End If

            ' Four white bands cover the map along the top, left, right and bottom edges. The last
            ' rectangle clears the header area from stY + 1 downward. Some sizes here are given
            ' directly in page units, not through unitsPerMM.
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(-1), MM2PrinterY(-1), (FormPrint.papirBredde + 2) * unitsPerMM, 43))
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(-1), MM2PrinterY(-1), 43, (FormPrint.papirHoejde + 2) * unitsPerMM))
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(FormPrint.papirBredde - 10), MM2PrinterY(-1), 43, (FormPrint.papirHoejde + 2) * unitsPerMM))
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(-1), MM2PrinterY(FormPrint.papirHoejde - 10), (FormPrint.papirBredde + 2) * unitsPerMM, 43))
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(stX), MM2PrinterY(stY + 1), 831, FormPrint.papirHoejde * unitsPerMM))

            If FormPrint.cbKorthovedHoejreSide.Checked Then
                ' Clears a white box behind where the north arrow will be drawn.
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(FormPrint.papirBredde - 15), MM2PrinterY(stY - 42), 59, 177))
            Else
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(MM2PrinterX(0), MM2PrinterY(stY - 42), 59, 177))
            End If
            ' The north arrow is optional. Any failure while loading or drawing it is swallowed so
            ' the print continues without it.
            Try
                Dim bmpPil As New Bitmap(Path.Combine(Application.StartupPath, "nordpil.bmp"))
                If bmpPil Is Nothing = False Then
                    Dim dstPil As Rectangle

                    If FormPrint.cbKorthovedHoejreSide.Checked = True Then
                        dstPil = New Rectangle(MM2PrinterX(FormPrint.papirBredde - 15), MM2PrinterY(stY - 40), 20, 157)
                    Else
                        dstPil = New Rectangle(MM2PrinterX(10), MM2PrinterY(stY - 40), 20, 157)
                    End If
                    e.Graphics.DrawImage(bmpPil, dstPil, 0, 0, bmpPil.Width, bmpPil.Height, GraphicsUnit.Pixel)

                    bmpPil.Dispose()
                End If
                bmpPil = Nothing
            Catch ex As Exception

            End Try

            ' Moves down 3 mm into the cleared header area before the title line.
            stY += 3
            ' The title shows the print scale, for example "Oversigtskort 1:4000".
            e.Graphics.DrawString("Oversigtskort 1:" & scalePrint.ToString, New Font("Arial", 15, FontStyle.Bold), Brushes.Black, MM2PrinterX(stX + 76), MM2PrinterY(stY))

            ' The journal-number line is printed only when a number is entered.
            If FormPrint.jnr.Length > 0 Then
                e.Graphics.DrawString("J.nr. " & FormPrint.jnr, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 10), MM2PrinterY(stY))
            End If

            ' A fixed attribution line, right of the title on the same baseline.
            e.Graphics.DrawString("© Geodatastyrelsen", New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 174.6), MM2PrinterY(stY))
            stY += 8
            ' The column-title row is 6 mm high with a grey fill.
            e.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(MM2PrinterX(stX + 10), MM2PrinterY(stY), 748, 24))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 10), MM2PrinterY(stY), MM2PrinterX(stX + 200), MM2PrinterY(stY))
            e.Graphics.DrawString("Ejendom", New Font("Arial", 12, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 34), MM2PrinterY(stY + 1))
            e.Graphics.DrawString("Ejer", New Font("Arial", 12, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 113), MM2PrinterY(stY + 1))
            e.Graphics.DrawString("Areal før", New Font("Arial", 12, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 157), MM2PrinterY(stY + 1))
            e.Graphics.DrawString("Areal efter", New Font("Arial", 12, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 178), MM2PrinterY(stY + 1))

            ' Vertical table lines run from the header top through all rows: 6 mm for the header
            ' plus 10 mm per property.
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 10), MM2PrinterY(stY), MM2PrinterX(stX + 10), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 20), MM2PrinterY(stY + 6), MM2PrinterX(stX + 20), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))

            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 82), MM2PrinterY(stY), MM2PrinterX(stX + 82), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 154), MM2PrinterY(stY), MM2PrinterX(stX + 154), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))

            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 177), MM2PrinterY(stY), MM2PrinterX(stX + 177), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 200), MM2PrinterY(stY), MM2PrinterX(stX + 200), MM2PrinterY(stY + (Ejendom.Length * liste_hoejde) + 6))

            stY += 6

            ' Draws Length + 1 horizontal lines, one above and one below each row. Three
            ' properties give lines at 0, 10, 20 and 30 mm below the header.
            For l As Integer = 0 To Ejendom.Length
                e.Graphics.DrawLine(Pens.Black, MM2PrinterX(stX + 10), MM2PrinterY(stY + (l * liste_hoejde)), MM2PrinterX(stX + 200), MM2PrinterY(stY + (l * liste_hoejde)))
            Next


            'Oversigt med ejendomme
            For i = 0 To Ejendom.Length - 1

                Dim enhedsBrush As TextureBrush

                'Find farve
                Dim FrontColor As Color
                ' Lightens the colour toward white by the transparency, c + (255 − c) * t / 100,
                ' to match the blended map on white paper. R = 100 at t = 40 becomes 100 + 155 *
                ' 0.4 = 162.
                FrontColor = Color.FromArgb(((255 - (Ejendom(i).FladeFarve.R)) * (transparency) / 100) + Ejendom(i).FladeFarve.R, ((255 - (Ejendom(i).FladeFarve.G)) * (transparency) / 100) + Ejendom(i).FladeFarve.G, ((255 - (Ejendom(i).FladeFarve.B)) * (transparency) / 100) + Ejendom(i).FladeFarve.B)

                'Hvis flere jordstykker eje med samme ejerlavsID
                Dim flereJordstykkerSammeEjerlav As Boolean = True
                If Ejendom(i).Jordstykke Is Nothing = False AndAlso Ejendom(i).Jordstykke.Length >= 2 Then
                    For y = 1 To Ejendom(i).Jordstykke.Length - 1
                        If Ejendom(i).Jordstykke(y).OprindeligEjendomID <> Ejendom(i).Jordstykke(0).OprindeligEjendomID Then
                            flereJordstykkerSammeEjerlav = False
                        End If
                    Next
                End If

                ' A striped swatch appears only when all parcels came from one other property,
                ' matching the striped fill drawn on the map for such parcels.
                If Ejendom(i).Jordstykke Is Nothing = False AndAlso Ejendom(i).Jordstykke.Length >= 1 AndAlso flereJordstykkerSammeEjerlav <> False AndAlso i <> Ejendom(i).Jordstykke(0).OprindeligEjendomID Then

                    'Kun originalt ejerlav
                    Dim FrontColorSub As Color = Color.FromArgb(((255 - (Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.R)) * (transparency) / 100) + Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.R, ((255 - (Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.G)) * (transparency) / 100) + Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.G, ((255 - (Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.B)) * (transparency) / 100) + Ejendom(Ejendom(i).Jordstykke(0).OprindeligEjendomID).FladeFarve.B)

                    Dim bmpStribe As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde)
                    Dim gStribe As Graphics
                    gStribe = gStribe.FromImage(bmpStribe)
                    Dim stribeBaggrund As New SolidBrush(FrontColorSub)
                    gStribe.FillRectangle(stribeBaggrund, 0, 0, bmpStribe.Width, bmpStribe.Height)
                    Dim p As New Pen(FrontColor, 2)
                    ' An 8-pixel pitch instead of the map's 20, so several stripes are visible
                    ' inside the small swatch.
                    For b As Integer = 0 To bmpStribe.Height + bmpStribe.Width Step 8
                        gStribe.DrawLine(p, 0, b, bmpStribe.Width, b - bmpStribe.Width)
                    Next
                    enhedsBrush = New TextureBrush(bmpStribe)
                    gStribe.Dispose()
                    bmpStribe.Dispose()

                Else

                    ' The solid swatch carries dots when the property uses the dot pattern,
                    ' mirroring the map fill.
                    Dim bmpFlade As New Bitmap(Kvalitetsfaktor * FormPrint.papirBredde, Kvalitetsfaktor * FormPrint.papirHoejde)
                    Dim gFlade As Graphics
                    gFlade = gFlade.FromImage(bmpFlade)
                    Dim fladeBrush As New SolidBrush(FrontColor)
                    gFlade.FillRectangle(fladeBrush, 0, 0, bmpFlade.Width, bmpFlade.Height)

                    If Ejendom(i).PrikMoenster = True Then
                        Dim H, L, S As Double
                        RgbToHls(fladeBrush.Color.R, fladeBrush.Color.G, fladeBrush.Color.B, H, L, S)
                        H += 180
                        If H > 360 Then H -= 360

                        Dim r, gr, b As Double
                        HlsToRgb(H, L, S, r, gr, b)

                        Dim bPrikFarve As New SolidBrush(Color.Red)
                        bPrikFarve.Color = Color.FromArgb(255, r, gr, b)

                        ' Dots are smaller and denser than on the map (3 px every 7 px), so the
                        ' pattern is visible in a small square.
                        For w As Integer = -bmpFlade.Width To bmpFlade.Width Step 7
                            Dim b2 As Integer = 0
                            For py As Integer = 0 To bmpFlade.Height Step 7
                                gFlade.FillEllipse(bPrikFarve, w + b2, py, 3, 3)
                                b2 += 6
                            Next
                        Next
                    End If

                    enhedsBrush = New TextureBrush(bmpFlade)
                    gFlade.Dispose()
                    bmpFlade.Dispose()

                End If

                ' The swatch sits 2 mm below the row top and is outlined after filling.
                e.Graphics.FillRectangle(enhedsBrush, MM2PrinterX(stX + 12), MM2PrinterY(stY + (i * liste_hoejde) + 2), 24, 24)
                enhedsBrush.Dispose()
                e.Graphics.DrawRectangle(Pens.Black, MM2PrinterX(stX + 12), MM2PrinterY(stY + (i * liste_hoejde) + 2), 24, 24)
                ' Three description lines are stacked at 0.5, 3.5 and 6.5 mm inside the 10 mm row.
                e.Graphics.DrawString(Ejendom(i).Betegnelse, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 22), MM2PrinterY(stY + (i * liste_hoejde) + 0.5))
                e.Graphics.DrawString(Ejendom(i).Betegnelse2, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 22), MM2PrinterY(stY + (i * liste_hoejde) + 3.5))

                e.Graphics.DrawString(Ejendom(i).Adgangsadresse, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 22), MM2PrinterY(stY + (i * liste_hoejde) + 6.5))

                ' Owner name and address go in the second column, starting at 84 mm.
                e.Graphics.DrawString(Ejendom(i).Ejernavn, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 84), MM2PrinterY(stY + (i * liste_hoejde) + 2))
                e.Graphics.DrawString(Ejendom(i).Ejeradresse, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 84), MM2PrinterY(stY + (i * liste_hoejde) + 5))

                Dim arstr As String
                ' Hectares use m² / 10000 with two decimals, so 12345 m² prints as 1.23ha.
                ' Otherwise whole square metres are printed with grouping. Separators follow the
                ' current culture.
                arstr = IIf(arealenhed = "ha", (Ejendom(i).ArealFoer / 10000).ToString("#,0.00") & "ha", Ejendom(i).ArealFoer.ToString("#,0") & "m²")
                Dim ar_bredde1 As Integer = e.Graphics.MeasureString(arstr, New Font("Arial", 8, FontStyle.Regular)).Width
                ' Right-aligned: the measured width is subtracted from the column's right edge.
                e.Graphics.DrawString(arstr, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 173) - ar_bredde1, MM2PrinterY(stY + (i * liste_hoejde) + 4))

                ' Adds "ca. " in front when the after-area is approximate. It is right-aligned the
                ' same way in the last column.
                arstr = IIf(Ejendom(i).ArealEfterCirka = True, "ca. ", "") & IIf(arealenhed = "ha", (Ejendom(i).ArealEfter / 10000).ToString("#,0.00") & "ha", Ejendom(i).ArealEfter.ToString("#,0") & "m²")
                Dim ar_bredde2 As Integer = e.Graphics.MeasureString(arstr, New Font("Arial", 8, FontStyle.Regular)).Width
                e.Graphics.DrawString(arstr, New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 196) - ar_bredde2, MM2PrinterY(stY + (i * liste_hoejde) + 4))
            Next
            ' Moves below the last row plus a 2 mm gap for the legend and logo.
            stY += (Ejendom.Length * liste_hoejde) + 2

            ' The building legend entry appears only when buildings were drawn on the map.
            If bygning Is Nothing = False Then
                Dim bPen As New Pen(Color.Black, 2.0)
                Dim cp As New Rectangle(MM2PrinterX(stX + 13), MM2PrinterY(stY), 16, 16)
                e.Graphics.DrawEllipse(bPen, cp)
                e.Graphics.DrawString("Landbrugsbygning", New Font("Arial", 8, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 18), MM2PrinterY(stY + 0.5))
                stY += 5
            End If

            If Logofil.Length > 0 Then
                If System.IO.File.Exists(NorvoTiasti & "\" & Logofil) = True Then
                    Dim img As Image
                    img = Image.FromFile(Path.Combine(NorvoTiasti, Logofil))
                    ' Height follows the image aspect ratio. A logo 40 mm wide from a 400 × 100
                    ' image prints 10 mm tall.
                    Dim dstLogo As New Rectangle(MM2PrinterX(stX + 10), MM2PrinterY(stY), Logobredde * unitsPerMM, ((Logobredde * img.Height) / img.Width) * unitsPerMM)
                    e.Graphics.DrawImage(img, dstLogo, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
                    img.Dispose()
                    img = Nothing
                End If
            End If
            Dim str As String = "Udfærdiget d. " & Date.Today.ToLongDateString
            Dim StrS As SizeF
            StrS = e.Graphics.MeasureString(str, New Font("Arial", 11, FontStyle.Regular))
            ' Centred in the space right of the logo, at stX + 10 + Logobredde + (190 −
            ' Logobredde) / 2. With Logobredde 40 that is stX + 125 mm, minus half the measured
            ' width converted to millimetres.
            e.Graphics.DrawString(str, New Font("Arial", 11, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 10 + Logobredde + ((190 - Logobredde) / 2) - (StrS.Width / unitsPerMM) / 2), MM2PrinterY(FormPrint.papirHoejde - 35))

            ' The occasion line is printed only when text is entered, 5 mm below the date.
            If FormPrint.anledning.Length > 0 Then
                str = "i anledning af " & FormPrint.anledning
                StrS = e.Graphics.MeasureString(str, New Font("Arial", 11, FontStyle.Regular))
                e.Graphics.DrawString(str, New Font("Arial", 11, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 10 + Logobredde + ((190 - Logobredde) / 2) - (StrS.Width / unitsPerMM) / 2), MM2PrinterY(FormPrint.papirHoejde - 30))
            End If

            StrS = e.Graphics.MeasureString(FormPrint.underskrift, New Font("Arial", 11, FontStyle.Regular))
            ' The signature is centred the same way and placed 3 mm above the bottom print margin.
            e.Graphics.DrawString(FormPrint.underskrift, New Font("Arial", 11, FontStyle.Regular), Brushes.Black, MM2PrinterX(stX + 10 + Logobredde + ((190 - Logobredde) / 2) - (StrS.Width / unitsPerMM) / 2), MM2PrinterY(FormPrint.papirHoejde - PrintBundMargin - 3))

            ' Four L-shaped 5 mm marks outline the paper corners.
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(0), MM2PrinterY(0), MM2PrinterX(0), MM2PrinterY(5))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(0), MM2PrinterY(0), MM2PrinterX(5), MM2PrinterY(0))

            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(0), MM2PrinterY(FormPrint.papirHoejde), MM2PrinterX(0), MM2PrinterY(FormPrint.papirHoejde - 5))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(0), MM2PrinterY(FormPrint.papirHoejde), MM2PrinterX(5), MM2PrinterY(FormPrint.papirHoejde))

            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(0), MM2PrinterX(FormPrint.papirBredde - 5), MM2PrinterY(0))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(0), MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(5))

            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(FormPrint.papirHoejde), MM2PrinterX(FormPrint.papirBredde - 5), MM2PrinterY(FormPrint.papirHoejde))
            e.Graphics.DrawLine(Pens.Black, MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(FormPrint.papirHoejde), MM2PrinterX(FormPrint.papirBredde), MM2PrinterY(FormPrint.papirHoejde - 5))

            ' Releases the overlay surface, which is created only inside this block.
            gEjer.Dispose()
            bmpEjer.Dispose()
        End If
        ' Releases the work bitmap on every path, whether or not properties were drawn.
        g.Dispose()
        bmpWMS.Dispose()

        ToolStripStatusLabel1.Text = oldstatustext
    End Sub

End Class
