' Renders the map panel and handles the buttons that change its view or tool mode. danGrafik
' rebuilds panelTegningImage in layers: WMS base tiles, WMS overlay tiles, then the property
' parcels with their labels, buildings, road names and free text, faded onto the background. It
' also refills bmpJordstykkerIndividuelleFarver, in which each parcel is painted in a colour made
' from its property and parcel indexes. Map and screen positions are linked through panelcenterNE
' and SkalaMPerUnit, which zoomExtents, the zoom buttons, indlaesWMS and the
' BeregnXYfraNE/BeregnNEfraXY pair all share. Most view changes follow the same order: adjust
' scale or centre, discard tiles with fjernWMS, redraw with danGrafik, then Invalidate the panel.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything is drawn into fresh bitmaps sized to panelTegning, so the panel must have a
    ''' positive width and height when this runs, since a Bitmap cannot be created with a zero size.
    ''' </summary>
    Public Sub danGrafik()
        'Tegner alt der vises i panelTegning

        If Not panelTegningImage Is Nothing Then panelTegningImage.Dispose()
        ' The previous image is disposed before being replaced, so only one full-panel image is
        ' held at a time.
        panelTegningImage = New Bitmap(panelTegning.Width, panelTegning.Height)

        'einstanciering af Bitmap og Graphics
        Dim baggrundGraphics As Graphics = Graphics.FromImage(panelTegningImage)

        'en bitmap opbygges fra tiles fra forskellige WMS-kald (der kan være flere, f.eks. når der indsættes baggrunde i forskellige tabs)
        Dim transparensMatrix()() As Single = {New Single() {1, 0, 0, 0, 0}, _
                                              New Single() {0, 1, 0, 0, 0}, _
                                              New Single() {0, 0, 1, 0, 0}, _
                                              New Single() {0, 0, 0, (100 - transparency) / 100, 0}, _
                                              New Single() {0, 0, 0, 0, 1}}
        ' The matrix leaves red, green and blue as they are and scales alpha by (100 -
        ' transparency)/100; with transparency 20 the parcel layer is drawn at 0.8 opacity.
        Dim transparensColorMatrix As New System.Drawing.Imaging.ColorMatrix(transparensMatrix)
        ' These attributes are shared: the white colour key is set while parcels are copied, and
        ' the fading matrix is added only before the final composite, so only that last draw is
        ' faded.
        Dim ImageBaggrund As New Imaging.ImageAttributes


        'først tegnes basis WMS hvis den findes
        If Not imgWMSBasis Is Nothing Then
            Dim w As Integer = panelTegning.Width
            Dim h As Integer = panelTegning.Height

            Dim y As Integer = 0
            Dim imgIndex As Integer = 0
            Dim Pixeldivisor As Integer = 1 'hvis der zoomes så langt ud at der bruges lavere opløsning end to gange, der er sat op i WMS'erne så vil pixeldivisoren blive sat til 2
            ' The -1 offset maps the combo index onto WMSKald, because indlaesWMS fills the tile
            ' arrays only when SelectedIndex is above 0. The divisor test matches
            ' pixelAntalPerPixel in indlaesWMS: tiles fetched at double resolution are drawn at
            ' half size.
            If SkalaMPerUnit > WMSKald(cbWMSValg.SelectedIndex - 1).MaksPixelStr Then Pixeldivisor = 2
            ' Tiles are placed row by row on a grid stepped by 1200 pixels, halved when the
            ' divisor is 2. For example, a 2000x1000 panel at divisor 1 gives columns at x 0 and
            ' 1200 and one row at y 0, so two tiles are drawn.
            Do
                Dim x As Integer = 0
                Do
                    ' Each tile is scaled into a rectangle of its own size divided by the divisor,
                    ' so a 1200-pixel tile covers 600 screen pixels at divisor 2.
                    Dim r As New Rectangle(x, y, imgWMSBasis(imgIndex).Width / Pixeldivisor, imgWMSBasis(imgIndex).Height / Pixeldivisor)
                    baggrundGraphics.DrawImage(imgWMSBasis(imgIndex), r, 0, 0, imgWMSBasis(imgIndex).Width, imgWMSBasis(imgIndex).Height, GraphicsUnit.Pixel)
                    ' Once the last tile has been used, the index stops advancing and any
                    ' remaining grid cells reuse that last tile.
                    If imgWMSBasis.Length > imgIndex + 1 Then imgIndex += 1
                    x += 1200 / Pixeldivisor
                Loop While x < w
                y += 1200 / Pixeldivisor
            Loop While y < h

        End If

        ' The overlay tiles are drawn after the base tiles using the same grid, so they cover the
        ' base where they are opaque.
        If Not imgWMS Is Nothing Then
            Dim w As Integer = panelTegning.Width
            Dim h As Integer = panelTegning.Height

            Dim y As Integer = 0
            Dim imgIndex As Integer = 0
            Dim Pixeldivisor As Integer = 1 'hvis der zoomes så langt ud at der bruges lavere opløsning end to gange, der er sat op i WMS'erne så vil pixeldivisoren blive sat til 2
            If SkalaMPerUnit > WMSKald(cbWMSValg.SelectedIndex - 1).MaksPixelStr Then Pixeldivisor = 2
            Do
                Dim x As Integer = 0
                Do
                    Dim r As New Rectangle(x, y, imgWMS(imgIndex).Width / Pixeldivisor, imgWMS(imgIndex).Height / Pixeldivisor)
                    baggrundGraphics.DrawImage(imgWMS(imgIndex), r, 0, 0, imgWMS(imgIndex).Width, imgWMS(imgIndex).Height, GraphicsUnit.Pixel)
                    If imgWMS.Length > imgIndex + 1 Then imgIndex += 1
                    x += 1200 / Pixeldivisor
                Loop While x < w
                y += 1200 / Pixeldivisor
            Loop While y < h

        End If

        ' Parcels are built up on jdks, which starts transparent and is composited onto the
        ' background once at the end. Buildings, road names and free text are also drawn on jdks,
        ' so they share the same fade.
        If Not Ejendom Is Nothing Then
            Dim omridsPen As New Pen(Color.Black, 1)
            Dim jdks As New Bitmap(panelTegning.Width, panelTegning.Height)
            Dim jdksgraphics As Graphics = Graphics.FromImage(jdks)

            ' This colour map is kept in a field after the method returns. It has a white
            ' background, and each parcel polygon is painted in its own index-based colour.
            If Not bmpJordstykkerIndividuelleFarver Is Nothing Then bmpJordstykkerIndividuelleFarver.Dispose()
            bmpJordstykkerIndividuelleFarver = New Bitmap(panelTegning.Width, panelTegning.Height)
            Dim jdkstypeindividuelfarveBitmapgraphics As Graphics = Graphics.FromImage(bmpJordstykkerIndividuelleFarver)
            Dim jdkstypeindividuelfarverrect As New Rectangle(0, 0, jdks.Width, jdks.Height)

            Dim whiteBrush As New SolidBrush(Color.White)
            jdkstypeindividuelfarveBitmapgraphics.FillRectangle(whiteBrush, 0, 0, bmpJordstykkerIndividuelleFarver.Width, bmpJordstykkerIndividuelleFarver.Height)




            ' Both scratch bitmaps are cleared to white for every parcel and then copied with
            ' white as the colour key. Only the parcel's own pixels are transferred: its pattern
            ' and outline onto jdks, and its index colour onto the colour map.
            Dim jdkBitmap As New Bitmap(panelTegning.Width, panelTegning.Height)
            Dim jdkBitmapClone As New Bitmap(panelTegning.Width, panelTegning.Height)
            Dim jdkBitmapGraphics As Graphics = Graphics.FromImage(jdkBitmap)
            Dim jdkBitmapClonegraphics As Graphics = Graphics.FromImage(jdkBitmapClone)


            ' The property index e serves three purposes: it forms the index colour, it is
            ' compared with OprindeligEjendomID, and through FladeFarve it gives the stripe
            ' colour.
            For e As Integer = 0 To Ejendom.Length - 1

                If Not Ejendom(e).Jordstykke Is Nothing Then
                    For j As Integer = 0 To Ejendom(e).Jordstykke.Length - 1
                        jdkBitmapGraphics.FillRectangle(whiteBrush, 0, 0, jdkBitmap.Width, jdkBitmap.Height)
                        jdkBitmapClonegraphics.FillRectangle(whiteBrush, 0, 0, jdkBitmapClone.Width, jdkBitmapClone.Height)
                        For f As Integer = 0 To Ejendom(e).Jordstykke(j).Polygon.Length - 1
                            ' The colour is RGB(0, e mod 256, j mod 256); property 3, parcel 5
                            ' gives RGB(0,3,5). Indexes of 256 or more wrap around.
                            Dim individuelFarve As New SolidBrush(Color.FromArgb(0, e Mod 256, j Mod 256))

                            Dim punkter(Ejendom(e).Jordstykke(j).Polygon(f).Punkter.Length - 1) As Point
                            For i As Integer = 0 To Ejendom(e).Jordstykke(j).Polygon(f).Punkter.Length - 1
                                ' This is the same mapping as BeregnXYfraNE. With an 800x600
                                ' panel, centre E 1000 N 2000 and 0.5 m per pixel, point E 1010 N
                                ' 2020 becomes x 400+20=420 and y 300-40=260, since screen y grows
                                ' downwards while N grows upwards.
                                punkter(i) = New Point(panelTegning.Width / 2 + (Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).E - panelcenterNE.E) / SkalaMPerUnit, panelTegning.Height / 2 - (Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).N - panelcenterNE.N) / SkalaMPerUnit)
                            Next

                            If Not punkter Is Nothing Then
                                ' Polygons are processed in array order, so a hole ring only cuts
                                ' out an outer ring that was filled before it.
                                If Not Ejendom(e).Jordstykke(j).Polygon(f).Indrering Then
                                    ' The pattern covers the whole panel and is used as a texture
                                    ' brush, so the fill pattern lines up with the panel origin
                                    ' for every polygon.
                                    Dim flademønstertBmp As New Bitmap(panelTegning.Width, panelTegning.Height)
                                    Dim flademønstertgraphics As Graphics = Graphics.FromImage(flademønstertBmp)

                                    'Fladeudfyldning
                                    Dim flademønsterFarve As New SolidBrush(Ejendom(Ejendom(e).Jordstykke(j).OprindeligEjendomID).FladeFarve)
                                    ' The base colour comes from the property at index
                                    ' OprindeligEjendomID, so a transferred parcel keeps the
                                    ' colour of the property it came from.
                                    flademønstertgraphics.FillRectangle(flademønsterFarve, 0, 0, flademønstertBmp.Width, flademønstertBmp.Height)

                                    ' The dot colour is the fill colour's opposite hue: the hue is
                                    ' turned by 180 and wrapped, so 30 becomes 210 and 270 becomes
                                    ' 450-360=90, while lightness and saturation are kept.
                                    If Ejendom(Ejendom(e).Jordstykke(j).OprindeligEjendomID).PrikMoenster Then
                                        Dim H As Double
                                        Dim L As Double
                                        Dim S As Double
                                        RgbToHls(flademønsterFarve.Color.R, flademønsterFarve.Color.G, flademønsterFarve.Color.B, H, L, S)
                                        H = H + 180.0
                                        If H > 360 Then H -= 360.0
                                        Dim r As Double
                                        Dim g As Double
                                        Dim b As Double
                                        HlsToRgb(H, L, S, r, g, b)

                                        Dim flademønsterPrik As New SolidBrush(Color.Red)
                                        flademønsterPrik.Color = Color.FromArgb(255, CInt(r), CInt(g), CInt(b))

                                        ' Dot columns are 15 pixels apart and start at minus the
                                        ' width. Within a column each row is 15 pixels lower and 6
                                        ' pixels further right, giving a slanted grid; column 0
                                        ' has dots at (0,0), (6,15) and (12,30). The negative
                                        ' start keeps the left edge covered after the drift.
                                        For xx As Integer = -flademønstertBmp.Width To flademønstertBmp.Width Step 15
                                            Dim yy As Integer = 0
                                            For yyyy As Integer = 0 To flademønstertBmp.Height Step 15

                                                flademønstertgraphics.FillEllipse(flademønsterPrik, xx + yy, yyyy, 4, 4)
                                                yy += 6
                                            Next
                                        Next
                                        flademønsterPrik.Dispose()
                                    End If
                                    'diagonalstreg markerer at ejendommen er gået tabt
                                    If Not e = Ejendom(e).Jordstykke(j).OprindeligEjendomID Then
                                        Dim stregfarve As New Pen(Ejendom(e).FladeFarve, 3)
                                        ' Each stripe runs from (0,xy) up to (width, xy-width), a
                                        ' 45-degree line. xy continues to height plus width so the
                                        ' stripes also reach the lower right corner.
                                        For xy As Integer = 0 To flademønstertBmp.Height + flademønstertBmp.Width Step 15
                                            flademønstertgraphics.DrawLine(stregfarve, 0, xy, flademønstertBmp.Width, xy - flademønstertBmp.Width)
                                        Next
                                        stregfarve.Dispose()
                                    End If
                                    Dim flademønster = New TextureBrush(flademønstertBmp)

                                    flademønstertgraphics.Dispose()
                                    flademønstertBmp.Dispose()
                                    flademønsterFarve.Dispose()

                                    'udfyldning af polygon fladefarve

                                    jdkBitmapGraphics.FillPolygon(flademønster, punkter)
                                    ' The same polygon is filled in the index colour on the clone,
                                    ' with no pattern or outline, so the colour map holds clean
                                    ' index values.
                                    jdkBitmapClonegraphics.FillPolygon(individuelFarve, punkter)

                                    flademønster.Dispose()
                                Else
                                    ' Holes are painted white in both scratch bitmaps. The colour
                                    ' key then drops those pixels, so whatever lies beneath the
                                    ' hole remains visible.
                                    jdkBitmapGraphics.FillPolygon(whiteBrush, punkter)
                                    jdkBitmapClonegraphics.FillPolygon(whiteBrush, punkter)
                                End If
                                'udfyldning af polygon stregfarve

                                jdkBitmapGraphics.DrawPolygon(omridsPen, punkter)
                            End If
                            individuelFarve.Dispose()
                        Next
                        'each jordstykke need to be drawn individually, otherwise some elements won't show if FillPolygon is drawn individually
                        ImageBaggrund.SetColorKey(Color.White, Color.White)

                        ' At this point only the colour key is active on the attributes, so each
                        ' parcel is copied at full opacity. The fade comes later, with the single
                        ' composite of jdks.
                        jdksgraphics.DrawImage(jdkBitmap, jdkstypeindividuelfarverrect, 0, 0, jdkBitmap.Width, jdkBitmap.Height, GraphicsUnit.Pixel, ImageBaggrund)
                        jdkstypeindividuelfarveBitmapgraphics.DrawImage(jdkBitmapClone, jdkstypeindividuelfarverrect, 0, 0, jdkBitmapClone.Width, jdkBitmapClone.Height, GraphicsUnit.Pixel, ImageBaggrund)


                        'tegning af jordstykkenummer
                        If CInt(Ejendom(e).Jordstykke(j).Centroide.E) <> 0 And CInt(Ejendom(e).Jordstykke(j).Centroide.N) <> 0 Then
                            Dim centroidexy As Point = BeregnXYfraNE(Ejendom(e).Jordstykke(j).Centroide.E, Ejendom(e).Jordstykke(j).Centroide.N)
                            Dim matrikelnrFont As New Font("MatrikArial", 10, FontStyle.Italic)
                            Dim matrikelnrStringFormat As New StringFormat
                            matrikelnrStringFormat.Alignment = StringAlignment.Center
                            matrikelnrStringFormat.LineAlignment = StringAlignment.Center

                            ' The number is centred on the centroid, and its measured size is used
                            ' below to place the leader line.
                            jdksgraphics.DrawString(Ejendom(e).Jordstykke(j).Matrikelnr, matrikelnrFont, Brushes.Black, centroidexy.X, centroidexy.Y, matrikelnrStringFormat)
                            matrikelnrStringFormat.Dispose()
                            Dim matrikelnrBoksstr As New SizeF
                            matrikelnrBoksstr = jdksgraphics.MeasureString(Ejendom(e).Jordstykke(j).Matrikelnr, matrikelnrFont)
                            matrikelnrFont.Dispose()
                            'tegning af jordstykkenummer-henvisning
                            If CInt(Ejendom(e).Jordstykke(j).Centroidehenvisning.E) <> 0 And CInt(Ejendom(e).Jordstykke(j).Centroidehenvisning.N) <> 0 Then
                                Dim henvisningxy As Point = BeregnXYfraNE(Ejendom(e).Jordstykke(j).Centroidehenvisning.E, Ejendom(e).Jordstykke(j).Centroidehenvisning.N)
                                ' The starting distance is larger than any candidate distance on a
                                ' normal panel, so the first candidate is always taken.
                                Dim henvisningsAfstand As Double = 99999
                                Dim henvisningPunkt As New Point
                                ' Four anchors are tested, at the midpoints of the left, right,
                                ' top and bottom sides of the label box padded by 2 pixels, and
                                ' the nearest to the reference point wins. For a 40x14 label at
                                ' (100,100) and reference (100,150): left and right are about 54.6
                                ' away, top 59 and bottom (100,109) 41, so the bottom is chosen.
                                For xy As Integer = -1 To 1 Step 2
                                    'punkt på midten af siderne af firkanten der omslutter matrikelnr
                                    Dim afstand As Double = Math.Sqrt((henvisningxy.X - (centroidexy.X + xy * (matrikelnrBoksstr.Width / 2 + 2))) ^ 2 + (henvisningxy.Y - centroidexy.Y) ^ 2)
                                    If afstand < henvisningsAfstand Then
                                        henvisningPunkt.X = centroidexy.X + xy * (matrikelnrBoksstr.Width / 2 + 2)
                                        henvisningPunkt.Y = centroidexy.Y
                                        henvisningsAfstand = afstand
                                    End If
                                    afstand = Math.Sqrt((henvisningxy.X - centroidexy.X) ^ 2 + (henvisningxy.Y - (centroidexy.Y + xy * (matrikelnrBoksstr.Height / 2 + 2))) ^ 2)
                                    If afstand < henvisningsAfstand Then
                                        henvisningPunkt.X = centroidexy.X
                                        henvisningPunkt.Y = centroidexy.Y + xy * (matrikelnrBoksstr.Height / 2 + 2)
                                        henvisningsAfstand = afstand
                                    End If
                                Next
                                ' On a tie the strict comparison keeps the anchor found first.
                                jdksgraphics.DrawLine(Pens.Black, henvisningPunkt.X, henvisningPunkt.Y, henvisningxy.X, henvisningxy.Y)
                            End If
                        End If
                    Next
                End If
            Next


            ' The scratch bitmaps are released after all parcels are done, while jdksgraphics
            ' stays open for the buildings and text that follow.
            jdkBitmapGraphics.Dispose()
            jdkBitmap.Dispose()
            jdkBitmapClonegraphics.Dispose()
            jdkBitmapClone.Dispose()
            whiteBrush.Dispose()
            omridsPen.Dispose()

            ' Each building is marked by a 16-pixel circle centred on its converted position.
            If Not bygning Is Nothing Then
                Dim bgpen As New Pen(Color.Black, 2)
                For i As Integer = 0 To bygning.Length - 1
                    Dim p As Point = BeregnXYfraNE(bygning(i).E, bygning(i).N)
                    Dim r As New Rectangle(p.X - 8, p.Y - 8, 16, 16)
                    jdksgraphics.DrawEllipse(bgpen, r)
                Next
                bgpen.Dispose()
            End If

            'tegning af vejnavn
            If Not vejnavn Is Nothing Then
                For i As Integer = 0 To vejnavn.Length - 1
                    Dim p As Point = BeregnXYfraNE(vejnavn(i).Punkt.E, vejnavn(i).Punkt.N)
                    Dim vejnavnFont As New Font("Arial", 9, FontStyle.Regular)
                    Dim vejnavnStringFormat As New StringFormat
                    vejnavnStringFormat.Alignment = StringAlignment.Center
                    vejnavnStringFormat.LineAlignment = StringAlignment.Center
                    ' The text is placed by moving the origin to the point, then rotating by the
                    ' direction converted from radians to degrees. Because GDI+ turns clockwise on
                    ' a y-down screen, the 360 minus the angle turns it the mathematical way; a
                    ' Retning of pi/2 gives 270.
                    jdksgraphics.TranslateTransform(p.X, p.Y)
                    jdksgraphics.RotateTransform(360 - 180 * vejnavn(i).Retning / Math.PI)
                    jdksgraphics.DrawString(vejnavn(i).Navn, vejnavnFont, Brushes.Black, 0, 0, vejnavnStringFormat)
                    ' The transform is reset so the next name starts again from the untransformed
                    ' origin.
                    jdksgraphics.ResetTransform()
                    vejnavnStringFormat.Dispose()
                    vejnavnFont.Dispose()
                Next
            End If

            'tegning af fritekst
            If Not fritekst Is Nothing Then
                For i As Integer = 0 To fritekst.Length - 1
                    Dim p As Point = BeregnXYfraNE(fritekst(i).Punkt.E, fritekst(i).Punkt.N)
                    Dim fritekstFont As New Font("Arial", fritekst(i).FontStr, FontStyle.Regular)
                    Dim fritekstStringFormat As New StringFormat
                    fritekstStringFormat.Alignment = StringAlignment.Near
                    ' Near/Far alignment puts the anchor point at the lower left of the text, and
                    ' FontStr sets the font size.
                    fritekstStringFormat.LineAlignment = StringAlignment.Far
                    jdksgraphics.TranslateTransform(p.X, p.Y)
                    jdksgraphics.DrawString(fritekst(i).Tekst, fritekstFont, Brushes.Black, 0, 0, fritekstStringFormat)
                    jdksgraphics.ResetTransform()
                    ' While ordre is "fritekst1", each text anchor is also marked with a red
                    ' circle.
                    If ordre = "fritekst1" Then jdksgraphics.DrawEllipse(Pens.Red, p.X - 5, p.Y - 5, 10, 10)
                    fritekstStringFormat.Dispose()
                    fritekstFont.Dispose()
                Next
            End If
            ' The fade matrix is added only now, and the white colour key set in the loop still
            ' applies to this composite.
            ImageBaggrund.SetColorMatrix(transparensColorMatrix, System.Drawing.Imaging.ColorMatrixFlag.Default, System.Drawing.Imaging.ColorAdjustType.Bitmap)

            ' This single draw puts the whole parcel and text layer over the WMS tiles at reduced
            ' opacity.
            baggrundGraphics.DrawImage(jdks, jdkstypeindividuelfarverrect, 0, 0, jdks.Width, jdks.Height, GraphicsUnit.Pixel, ImageBaggrund)
            jdksgraphics.Dispose()
            jdks.Dispose()
            ' Only the Graphics is released here; bmpJordstykkerIndividuelleFarver itself stays in
            ' its field for later use.
            jdkstypeindividuelfarveBitmapgraphics.Dispose()

            ' The cut line is drawn straight onto the background after the composite, so it is not
            ' faded. It is drawn only inside the parcel block, and only when there are at least
            ' two screen points.
            If ordre = "delflade3" Then
                If Not punkterXY Is Nothing Then
                    If punkterXY.Length > 1 Then
                        For punktID = 0 To punkterXY.Length - 2
                            baggrundGraphics.DrawLine(Pens.Black, punkterXY(punktID), punkterXY(punktID + 1))
                        Next
                    End If

                End If
            End If

            ' For the road-name modes, each road's point chain is drawn as red segments between
            ' consecutive points. This is also unfaded and also happens only when parcels exist.
            If ordre = "vejnavn1" Or ordre = "vejnavn2" Then
                If Not vejnavneliste Is Nothing Then
                    For i As Integer = 0 To vejnavneliste.Length - 1
                        If Not vejnavneliste(i).Punkter Is Nothing Then
                            For j As Integer = 0 To vejnavneliste(i).Punkter.Length - 2
                                Dim p1 As Point = BeregnXYfraNE(vejnavneliste(i).Punkter(j).E, vejnavneliste(i).Punkter(j).N)
                                Dim p2 As Point = BeregnXYfraNE(vejnavneliste(i).Punkter(j + 1).E, vejnavneliste(i).Punkter(j + 1).N)
                                baggrundGraphics.DrawLine(Pens.Red, p1, p2)
                            Next
                        End If
                    Next
                End If
            End If
        End If
        baggrundGraphics.Dispose()
        ImageBaggrund.Dispose()
    End Sub
    ''' <summary>
    ''' The centre and scale are set to fit the bounding box of every polygon point, but nothing is
    ''' redrawn here; callers follow up with fjernWMS and danGrafik.
    ''' </summary>
    Public Sub zoomExtents()

        Dim yMin As Double = 9999999999999.0
        Dim xMin As Double = 9999999999999.0
        Dim yMax As Double = -9999999999999.0
        Dim xMax As Double = -9999999999999.0

        If Not Ejendom Is Nothing Then
            For e As Integer = 0 To Ejendom.Length - 1
                If Not Ejendom(e).Jordstykke Is Nothing Then
                    For j As Integer = 0 To Ejendom(e).Jordstykke.Length - 1
                        For f As Integer = 0 To Ejendom(e).Jordstykke(j).Polygon.Length - 1
                            For i As Integer = 0 To Ejendom(e).Jordstykke(j).Polygon(f).Punkter.Length - 1
                                yMin = Math.Min(yMin, Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).N)
                                xMin = Math.Min(xMin, Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).E)
                                yMax = Math.Max(yMax, Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).N)
                                xMax = Math.Max(xMax, Ejendom(e).Jordstykke(j).Polygon(f).Punkter(i).E)
                            Next
                        Next
                    Next
                End If
            Next

            panelcenterNE.N = (yMax - yMin) / 2 + yMin
            panelcenterNE.E = (xMax - xMin) / 2 + xMin
            ' The larger of the two metres-per-pixel ratios is used so the whole box fits, and the
            ' 1.1 factor adds a margin. For example, a 500 m wide, 200 m tall box on a 1000x800
            ' panel gives max(0.25, 0.5) * 1.1 = 0.55.
            SkalaMPerUnit = Math.Max((yMax - yMin) / panelTegning.Height, (xMax - xMin) / panelTegning.Width) * 1.1
        End If

    End Sub

    Private Sub panelTegning_Resize(sender As Object, e As System.EventArgs) Handles panelTegning.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            'minimere formen giver også anledning til, at panelTegning bliver ændret, men så må der ikke re-zoomes
            'og trækker ikke WMS'er

            fjernWMS()
            danGrafik()
            ' The repaint is requested only after the new image has been built.
            panelTegning.Invalidate()
        End If
    End Sub

    Private Sub btnZoomInd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomInd.Click
        ' A factor of 0.8 here and 1.25 for zoom out cancel each other, since 0.8*1.25=1. The
        ' centre is not changed, and the tiles are dropped because they no longer match the scale.
        SkalaMPerUnit *= 0.8
        SkiftOrdre("")
        fjernWMS()
        danGrafik()
        panelTegning.Invalidate()
    End Sub

    Private Sub btnZoomUd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomUd.Click
        SkalaMPerUnit *= 1.25
        SkiftOrdre("")
        fjernWMS()
        danGrafik()
        panelTegning.Invalidate()
    End Sub


    ''' <summary>
    ''' This only switches the tool mode; the panning itself happens elsewhere, driven by ordre.
    ''' </summary>
    Private Sub btnPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPan.Click
        SkiftOrdre("pan")
    End Sub

    Private Sub btnIndstillinger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndstillinger.Click
        SkiftOrdre("")
        ' The settings are read back from the registry only when the dialog returns OK; the
        ' defaults are used if a value is missing. Line feeds are trimmed from both ends of each
        ' signer name, and the redraw applies the new transparency.
        If FormIndstillinger.ShowDialog() = DialogResult.OK Then
            Logofil = My.Computer.Registry.GetValue(registryKey, "AktuelLogo", "")
            transparency = My.Computer.Registry.GetValue(registryKey, "Transparens", "20")
            PrintBundMargin = My.Computer.Registry.GetValue(registryKey, "PrintBundMargin", "9")
            If Not Underskriver Is Nothing Then
                For u As Integer = 0 To Underskriver.Length - 1
                    Underskriver(u) = Underskriver(u).Trim(CChar(vbLf))
                Next
            End If


            danGrafik()
            panelTegning.Invalidate()
        End If
    End Sub

    Private Sub btnRedigerEjendom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedigerEjendom.Click
        SkiftOrdre("redigerejendom")
    End Sub

    Private Sub btnOverfoerflade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOverfoerflade.Click
        SkiftOrdre("overfoerfladefra")
    End Sub

    Private Sub btnAdminEjendomme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminEjendomme.Click
        ' Once the dialog closes, the tool mode is cleared and the button states are refreshed,
        ' whatever the dialog's result.
        FormAdminEjendomme.ShowDialog()
        SkiftOrdre("")
        OpdaterKnapStatus()

    End Sub

    ''' <summary>
    ''' The ground area always matches the panel: at factor 2 a 1000x800 panel at 4 m per pixel is
    ''' requested as 2000x1600 at 2 m per pixel, covering the same 4000x3200 m. danGrafik draws
    ''' these tiles at half size, and it must be called afterwards to show them.
    ''' </summary>
    Public Sub indlaesWMS()
        fjernWMS()
        If cbWMSValg.SelectedIndex > 0 Then
            Dim pixelAntalPerPixel As Integer = 1 'antal pixels der bruges til at aftage data i en pixel
            If SkalaMPerUnit > WMSKald(cbWMSValg.SelectedIndex - 1).MaksPixelStr Then pixelAntalPerPixel = 2
            'SkalaMPerUnit er m/unit. Forholdet SkalaMPerUnit / pixelAntalPerPixel definerer efter brug af WMS x enheder pr. pixel

            imgWMS = HentWMS(WMSKald(cbWMSValg.SelectedIndex - 1).URL, panelcenterNE, SkalaMPerUnit / pixelAntalPerPixel, pixelAntalPerPixel * panelTegning.Width, pixelAntalPerPixel * panelTegning.Height)
            If Not WMSKald(cbWMSValg.SelectedIndex - 1).URLBasis Is Nothing Then
                'tab med baggrundskort
                imgWMSBasis = HentWMS(WMSKald(cbWMSValg.SelectedIndex - 1).URLBasis, panelcenterNE, SkalaMPerUnit / pixelAntalPerPixel, pixelAntalPerPixel * panelTegning.Width, pixelAntalPerPixel * panelTegning.Height)
            Else
                ' An entry without a base URL clears any base tiles, so only the overlay is drawn.
                imgWMSBasis = Nothing
            End If
        Else
            imgWMS = Nothing
            imgWMSBasis = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every tile is disposed and both arrays are set to Nothing, so danGrafik skips both WMS
    ''' layers until indlaesWMS runs again. If the arrays are already Nothing, it does nothing.
    ''' </summary>
    Public Sub fjernWMS()
        If Not imgWMS Is Nothing Then
            For i As Integer = 0 To imgWMS.Length - 1
                imgWMS(i).Dispose()
            Next
        End If
        imgWMS = Nothing
        If Not imgWMSBasis Is Nothing Then
            For i As Integer = 0 To imgWMSBasis.Length - 1
                imgWMSBasis(i).Dispose()
            Next
        End If
        imgWMSBasis = Nothing

    End Sub

    Private Sub btnOpretSelvstaendigEjendom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpretSelvstaendigEjendom.Click
        SkiftOrdre("opretejendom")
    End Sub

    ''' <summary>
    ''' The two segments are intersected as lines N = r*E + y. The result is (0,0) when the slopes
    ''' are equal or when the crossing lies outside either segment's box, so callers must read (0,0)
    ''' as no intersection.
    ''' </summary>
    Private Function beregnSkaering(ByVal linie1Punkt1 As Punkt, ByVal linie1Punkt2 As Punkt, ByVal linie2Punkt1 As Punkt, ByVal linie2Punkt2 As Punkt) As Punkt
        Dim skaeringsPunkt As Punkt 'skæring hvis den eksisterer, ellers er skaeringsPunkt.N og skaeringsPunkt.E 0
        skaeringsPunkt.N = 0
        skaeringsPunkt.E = 0
        Dim r1 As Double
        If (linie1Punkt2.E - linie1Punkt1.E) <> 0 Then
            r1 = (linie1Punkt2.N - linie1Punkt1.N) / (linie1Punkt2.E - linie1Punkt1.E)
        Else
            ' A vertical segment gets a very large slope in place of a division by zero. Its E is
            ' then replaced by the exact value below, and N is taken from the other segment.
            r1 = 1.0E+18
        End If
        Dim r2 As Double
        If (linie2Punkt2.E - linie2Punkt1.E) <> 0 Then
            r2 = (linie2Punkt2.N - linie2Punkt1.N) / (linie2Punkt2.E - linie2Punkt1.E)
        Else
            r2 = 1.0E+18
        End If
        ' These are the N-axis intercepts of each line, derived from its first point and slope.
        Dim y1 As Double = linie1Punkt1.N - r1 * linie1Punkt1.E
        Dim y2 As Double = linie2Punkt1.N - r2 * linie2Punkt1.E
        If (r1 - r2) <> 0 Then
            ' For (0,0)-(10,10) and (0,10)-(10,0): r1=1, y1=0, r2=-1, y2=10, so e = -(0-10)/2 = 5
            ' and n = 5. That point is inside both boxes, so (5,5) is returned.
            Dim e As Double = -(y1 - y2) / (r1 - r2)
            Dim n As Double = y1 + r1 * e
            If (linie1Punkt1.E - linie1Punkt2.E = 0) Then
                e = linie1Punkt1.E
                n = y2 + r2 * e
            End If
            If (linie2Punkt1.E - linie2Punkt2.E = 0) Then
                e = linie2Punkt1.E
            End If
            ' The box tests are inclusive, so a crossing exactly at an endpoint counts. Two
            ' vertical segments get equal slopes and never reach this test.
            If e <= Math.Max(linie1Punkt1.E, linie1Punkt2.E) And e >= Math.Min(linie1Punkt1.E, linie1Punkt2.E) And _
                    n <= Math.Max(linie1Punkt1.N, linie1Punkt2.N) And n >= Math.Min(linie1Punkt1.N, linie1Punkt2.N) And _
                    e <= Math.Max(linie2Punkt1.E, linie2Punkt2.E) And e >= Math.Min(linie2Punkt1.E, linie2Punkt2.E) And _
                    n <= Math.Max(linie2Punkt1.N, linie2Punkt2.N) And n >= Math.Min(linie2Punkt1.N, linie2Punkt2.N) Then
                skaeringsPunkt.E = e
                skaeringsPunkt.N = n
            End If
        End If
        Return skaeringsPunkt
    End Function

    Private Sub btnDelFlade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelFlade.Click
        SkiftOrdre("delflade1")
    End Sub

    ''' <summary>
    ''' This is the inverse of BeregnXYfraNE: pixel offsets from the panel centre are scaled to
    ''' metres, and Y is negated because N grows upwards.
    ''' </summary>
    Private Function BeregnNEfraXY(ByVal X As Integer, ByVal Y As Integer) As Punkt
        Dim p As Punkt
        p.E = (X - panelTegning.Width / 2) * SkalaMPerUnit + panelcenterNE.E
        p.N = -(Y - panelTegning.Height / 2) * SkalaMPerUnit + panelcenterNE.N
        Return p
    End Function
    ''' <summary>
    ''' The result is rounded to whole pixels, so converting there and back loses any sub-pixel
    ''' position.
    ''' </summary>
    Private Function BeregnXYfraNE(ByVal Easting As Double, ByVal Northing As Double) As Point
        Dim p As Point
        p = New Point(panelTegning.Width / 2 + (Easting - panelcenterNE.E) / SkalaMPerUnit, panelTegning.Height / 2 - (Northing - panelcenterNE.N) / SkalaMPerUnit)
        Return p

    End Function

    ''' <summary>
    ''' The result is the direction in degrees, counter-clockwise from east, in the range 0 to under
    ''' 360. Here y holds the E difference and x the N difference. For dE=1, dN=1 it gives 45; for
    ''' dE=-1, dN=1, atan(-1)+pi gives 135; for dE=1, dN=-1, it gives -45+360=315. Identical points
    ''' give 0.
    ''' </summary>
    Private Function BeregnRetning(ByVal fraPunkt As Punkt, ByVal tilPunkt As Punkt) As Double
        Dim retning As Double
        Dim y As Double = tilPunkt.E - fraPunkt.E
        Dim x As Double = (tilPunkt.N - fraPunkt.N)
        retning = 0
        If y > 0 And x = 0 Then retning = 0
        If y = 0 And x > 0 Then retning = Math.PI / 2
        If y < 0 And x = 0 Then retning = Math.PI 'Pi/2*2
        If y = 0 And x < 0 Then retning = Math.PI / 2 * 3
        If y > 0 And x > 0 Then retning = Math.Atan(x / y)
        If y < 0 And x > 0 Then retning = Math.Atan(x / y) + Math.PI
        If y < 0 And x < 0 Then retning = Math.Atan(x / y) + Math.PI
        If y > 0 And x < 0 Then retning = Math.Atan(x / y) + 2 * Math.PI

        retning *= 180 / Math.PI
        Return retning

    End Function

    Private Function BeregnVinkel(ByVal punkt1 As Punkt, ByVal punkt2 As Punkt, ByVal punkt3 As Punkt) As Double
        'beregning af vinkel begyndende med punkt1 - punkt3 i nævnte rækkefølge. Der beregnes 'vinklen til venstre'
        Dim vinkel As Double
        Dim retning1 As Double = BeregnRetning(punkt1, punkt2)
        Dim retning2 As Double = BeregnRetning(punkt2, punkt3)
        ' The angle comes from the two directions plus 180 and is wrapped into 0 to 360, so a
        ' straight continuation (both directions equal) gives 180.
        vinkel = retning2 - retning1 + 180
        If vinkel < 0 Then vinkel += 360.0
        If vinkel > 360 Then vinkel -= 360.0
        Return vinkel
    End Function
    ''' <summary>
    ''' The zoom fit is applied first, then the mode is cleared and the view is redrawn without
    ''' tiles.
    ''' </summary>
    Private Sub BtnZoomExtents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZoomExtents.Click
        zoomExtents()
        SkiftOrdre("")

        fjernWMS()
        danGrafik()
        panelTegning.Invalidate()

    End Sub

    Private Sub cbWMSValg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbWMSValg.TextChanged
        ' The tiles are fetched before drawing because danGrafik only draws tiles that are already
        ' loaded.
        indlaesWMS()
        danGrafik()
        panelTegning.Invalidate()
    End Sub

    Private Sub btnPlacerBygning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlacerBygning.Click
        SkiftOrdre("placerbygning")

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        Dim direktePrint As Boolean = False
        ' A papircenterNE.N above 0.1 is taken to mean that an earlier print has set the paper
        ' centre, so the user is offered a direct reprint with the previous choices.
        If papircenterNE.N > 0.1 Then
            'der er udskrevet tidligere
            If MsgBox("Vil du udskrive direkte med tidligere valg?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then direktePrint = True
        End If
        If direktePrint Then
            PrintEfterValg()
        Else

            ' On OK, the signer and the area unit ("ha" or "m2") are saved to the registry before
            ' the print mode starts.
            If FormPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
                My.Computer.Registry.SetValue(registryKey, "AktuelUnderskriver", FormPrint.cbUnderskriver.Text)
                If FormPrint.rbArealHA.Checked Then
                    My.Computer.Registry.SetValue(registryKey, "Arealenhed", "ha")
                Else
                    My.Computer.Registry.SetValue(registryKey, "Arealenhed", "m2")
                End If
                SkiftOrdre("print")
            End If
        End If
    End Sub

End Class
