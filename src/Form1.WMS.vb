' Fetches a rectangular WMS map area as a grid of tiles of at most 1200 by 1200 units, working row
' by row from the top edge and left to right within each row. Each tile's URL is built by filling
' the credential, size and bounding-box placeholders in the given template. Decoded tiles are
' appended to the returned array in that row-major order. The cursor and the status text are
' restored before returning.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function HentWMS(URL As String, center As Punkt, scaleMPerUnit As Double, widthInUnits As Integer, heightInUnits As Integer) As Image()
        Me.Cursor = Cursors.WaitCursor
        Dim res As Image() = Nothing
        Dim OK As Boolean = True
        Dim maxY As Double = center.N + scaleMPerUnit * heightInUnits / 2
        Dim restheight As Integer = heightInUnits
        Dim i As Integer = 0
        Dim tmp As String = ToolStripStatusLabel1.Text
        Do
            Dim minX As Double = center.E - scaleMPerUnit * widthInUnits / 2
            Dim restwidth As Integer = widthInUnits
            ' Each row is 1200 units high except the last, which takes the remainder but never
            ' less than 10; for example, a height of 2500 gives rows of 1200, 1200 and 100.
            Dim height As Integer = System.Math.Min(1200, System.Math.Max(restheight, 10))
            Do
                ToolStripStatusLabel1.Text = "Henter WMS-udsnit nr. " & (i + 1).ToString()
                Application.DoEvents()
                Dim width As Integer = System.Math.Min(1200, System.Math.Max(restwidth, 10))
                Dim myWebRequest As Net.HttpWebRequest
                Dim myWebResponse As Net.HttpWebResponse = Nothing
                Dim url2 As String = URL
                url2 = url2.Replace("%USER%", KMSKortforsyningBrugernavn)
                url2 = url2.Replace("%PASSWD%", KMSKortforsyningPassword)
                url2 = url2.Replace("%DFUSER%", DatafordelerBrugernavn)
                url2 = url2.Replace("%DFPASSWD%", DatafordelerPassword)
                url2 = url2.Replace("%WIDTH%", width.ToString())
                url2 = url2.Replace("%HEIGHT%", height.ToString())
                ' The bounding box is minX,minY,maxX,maxY, and commas from the local number format
                ' become dots so that the server reads them as decimal points.
                Dim bbox As String = minX.ToString().Replace(",", ".") & "," & (maxY - scaleMPerUnit * height).ToString().Replace(",", ".") & ","
                bbox &= (minX + scaleMPerUnit * width).ToString().Replace(",", ".") & "," & maxY.ToString().Replace(",", ".")
                url2 = url2.Replace("%BBOX%", bbox)
                myWebRequest = CType(Net.WebRequest.Create(url2), Net.HttpWebRequest)
                myWebRequest.Proxy = Nothing
                Try
                    ' After one connection failure, no further requests are sent, though both
                    ' loops still run to their end.
                    If OK Then myWebResponse = CType(myWebRequest.GetResponse(), Net.HttpWebResponse)
                Catch ex As Exception
                    OK = False
                End Try

                If OK Then
                    Dim s As IO.Stream = myWebResponse.GetResponseStream()
                    Try
                        ' The array grows by one slot for each decoded tile.
                        ReDim Preserve res(i)
                        res(i) = Image.FromStream(s)
                        i = i + 1
                    Catch ex As Exception
                        MsgBox("Kunne ikke hente WMS-billedet!")
                        res = Nothing
                        ' No later tile is fetched, as the set would have a hole.
                        restwidth = 0 : restheight = 0
                    End Try
                    myWebResponse.Close()
                End If

                ' Steps one full tile to the right, so the last, narrower tile ends the row.
                restwidth = restwidth - 1200
                minX = minX + scaleMPerUnit * 1200
            Loop While restwidth > 0
            restheight = restheight - 1200
            maxY = maxY - scaleMPerUnit * 1200
        Loop While restheight > 0
        If Not OK Then MsgBox("Kunne ikke forbinde til WMS-server!")
        ToolStripStatusLabel1.Text = tmp
        Me.Cursor = Cursors.Default
        Return res
    End Function

End Class
