' Stand-in for the outside services that NorvoTia calls, which can't be had here: the register and
' WFS of datafordeler.dk (SamletFastEjendom, Jordstykke_Gaeldende, Ejendomsbeliggenhed), DAWA's street
' names and addresses, the district autocomplete of api.dataforsyningen.dk, the owner service, the
' update server's two text files and a WMS that draws a coordinate grid for the box asked for.
' It serves HTTP on 127.0.0.1 from the data in its folder (tjenester.xml and norvotia/*.txt).
' Use: Tjenester.exe <port> [data folder]
Imports System.IO
Imports System.Drawing.Imaging
Imports Newtonsoft.Json

Module Tjenester
    Private data As XmlDocument
    Private folder As String
    Private Const Mat As String = "http://data.gov.dk/schemas/matrikel/1"
    Private Const Gml As String = "http://www.opengis.net/gml/3.2"

    Sub Main(args As String())
        folder = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        data = New XmlDocument()
        data.Load(Path.Combine(folder, "tjenester.xml"))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Tjenester on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim context = listener.GetContext()
            Try
                Svar(context)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        Loop
    End Sub

    Private Sub Svar(context As HttpListenerContext)
        Dim q = context.Request.QueryString
        Dim sti = context.Request.Url.AbsolutePath.ToLowerInvariant()
        Console.WriteLine(context.Request.RawUrl)
        Dim answer As Object
        If sti.StartsWith("/norvotia/") Then
            Dim file = Path.Combine(folder, "norvotia", Path.GetFileName(sti))
            If Not IO.File.Exists(file) Then context.Response.StatusCode = 404 : Return
            Send(context, IO.File.ReadAllBytes(file), "text/plain")
            Return
        ElseIf String.Equals(q("request"), "GetMap", StringComparison.OrdinalIgnoreCase) Then
            ' Every GetMap request gets a grid drawn by Kort, always as PNG, whatever its LAYERS,
            ' CRS, STYLES or FORMAT parameters ask for, unlike a WMS server, which draws the named
            ' layers in the format asked for; only bbox, width and height are read.
            Send(context, Kort(q("bbox"), CInt(q("width")), CInt(q("height"))), "image/png")
            Return
        ElseIf sti = "/vejnavne" Then
            Dim prefix = q("q").TrimEnd("*"c)
            answer = Adresser().Where(Function(a) a.GetAttribute("postnr") = q("postnr") AndAlso a.GetAttribute("vej").StartsWith(prefix, StringComparison.CurrentCultureIgnoreCase)).
                Select(Function(a) a.GetAttribute("vej")).Distinct().Select(Function(v) New With {.navn = v})
        ElseIf sti = "/adresser" Then
            answer = Adresser().Where(Function(a) a.GetAttribute("postnr") = q("postnr") AndAlso a.GetAttribute("vej") = q("vejnavn") AndAlso a.GetAttribute("husnr") = q("husnr")).
                Select(Function(a)
                           Dim j = CType(a.ParentNode.SelectSingleNode("Jordstykke"), XmlElement)
                           Return New With {.adressebetegnelse = a.GetAttribute("betegnelse"), .adgangsadresse = New With {.matrikelnr = j.GetAttribute("matrikelnr"), .ejerlav = New With {.kode = CInt(j.GetAttribute("ejerlav")), .navn = Ejerlavsnavn(j)}}}
                       End Function)
        ElseIf sti = "/ejerlav/autocomplete" Then
            answer = data.SelectNodes("//Ejerlav").Cast(Of XmlElement).Where(Function(e) e.GetAttribute("navn").StartsWith(q("q"), StringComparison.CurrentCultureIgnoreCase)).
                Select(Function(e) New With {.tekst = e.GetAttribute("navn"), .ejerlav = New With {.kode = CInt(e.GetAttribute("kode")), .navn = e.GetAttribute("navn")}})
        ElseIf sti.StartsWith("/getejeroplysninger/") Then
            Dim ejendom = EjendomMedBfe(sti.Substring(sti.LastIndexOf("/") + 1))
            If ejendom Is Nothing Then context.Response.StatusCode = 404 : Return
            answer = ejendom.SelectNodes("Ejer").Cast(Of XmlElement).Select(Function(e) New With {.navn = e.GetAttribute("navn"), .adresse = e.GetAttribute("adresse")})
        Else
            ' The register: refused without the service user's name and password.
            Dim bruger = CType(data.SelectSingleNode("//Tjenestebruger"), XmlElement)
            If q("username") <> bruger.GetAttribute("brugernavn") OrElse q("password") <> bruger.GetAttribute("password") Then
                context.Response.StatusCode = 401
                Return
            End If
            Send(context, Text.Encoding.UTF8.GetBytes(Register(sti, q)), "application/xml")
            Return
        End If
        Send(context, Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(answer)), "application/json")
    End Sub

    Private Function Register(sti As String, q As Specialized.NameValueCollection) As String
        Dim x As New Text.StringBuilder()
        If sti.EndsWith("/samletfastejendom") Then
            ' The property that holds the parcel, with all its parcels: district name and centroid.
            Dim ejendom = Jordstykker().FirstOrDefault(Function(j) j.GetAttribute("matrikelnr") = q("Matrikelnr") AndAlso j.GetAttribute("ejerlav") = q("Ejerlavskode"))?.ParentNode
            x.Append("<FeatureCollection><features>")
            If ejendom IsNot Nothing Then
                x.Append("<features_item><properties><BFEnummer>" & CType(ejendom, XmlElement).GetAttribute("bfe") & "</BFEnummer><jordstykke>")
                For Each j As XmlElement In ejendom.SelectNodes("Jordstykke")
                    x.Append("<jordstykke_item><properties><matrikelnummer>" & j.GetAttribute("matrikelnr") & "</matrikelnummer><ejerlavskode>" & j.GetAttribute("ejerlav") &
                             "</ejerlavskode><ejerlavsnavn>" & Security.SecurityElement.Escape(Ejerlavsnavn(j)) & "</ejerlavsnavn><centroide><centroide_item><geometri>POINT(" &
                             j.GetAttribute("centroide") & ")</geometri></centroide_item></centroide></properties></jordstykke_item>")
                Next
                x.Append("</jordstykke></properties></features_item>")
            End If
            x.Append("</features></FeatureCollection>")
        ElseIf sti.EndsWith("/ejendomsbeliggenhed") Then
            Dim ejendom = EjendomMedBfe(q("BFEnr"))
            x.Append("<FeatureCollection><features>")
            If ejendom IsNot Nothing Then
                x.Append("<features_item><properties><husnummer><husnummer_item><adgangsadressebetegnelse>" & Security.SecurityElement.Escape(CType(ejendom.SelectSingleNode("Adresse"), XmlElement).GetAttribute("betegnelse")) &
                         "</adgangsadressebetegnelse></husnummer_item></husnummer></properties></features_item>")
            End If
            x.Append("</features></FeatureCollection>")
        ElseIf sti.EndsWith("/wfs") Then
            ' Jordstykke_Gaeldende by parcel number and district, or by samletFastEjendomLokalId,
            ' as the Filter parameter names them.
            Dim filter As New XmlDocument()
            filter.LoadXml(q("Filter"))
            Dim lig = filter.SelectNodes("//PropertyIsEqualTo").Cast(Of XmlNode).ToDictionary(Function(p) p.SelectSingleNode("PropertyName").InnerText, Function(p) p.SelectSingleNode("Literal").InnerText)
            Dim valgt = Jordstykker().Where(Function(j) If(lig.ContainsKey("samletFastEjendomLokalId"),
                                                         CType(j.ParentNode, XmlElement).GetAttribute("bfe") = lig("samletFastEjendomLokalId"),
                                                         j.GetAttribute("matrikelnr") = lig("matrikelnummer") AndAlso j.GetAttribute("ejerlav") = lig("ejerlavskode")))
            x.Append("<wfs:FeatureCollection xmlns:wfs=""http://www.opengis.net/wfs/2.0"" xmlns:gml=""" & Gml & """ xmlns:mat=""" & Mat & """>")
            For Each j In valgt
                x.Append("<wfs:member><mat:Jordstykke_Gaeldende><mat:matrikelnummer>" & j.GetAttribute("matrikelnr") & "</mat:matrikelnummer><mat:ejerlavskode>" & j.GetAttribute("ejerlav") &
                         "</mat:ejerlavskode><mat:registreretAreal>" & j.GetAttribute("areal") & "</mat:registreretAreal><mat:faelleslod>" & If(j.GetAttribute("faelleslod") = "true", "true", "false") &
                         "</mat:faelleslod><mat:samletFastEjendomLokalId>" & CType(j.ParentNode, XmlElement).GetAttribute("bfe") & "</mat:samletFastEjendomLokalId><mat:geometri><gml:Polygon>")
                For Each ring As XmlElement In j.SelectNodes("Ydre|Indre")
                    Dim side = If(ring.Name = "Ydre", "gml:exterior", "gml:interior")
                    x.Append("<" & side & "><gml:LinearRing><gml:posList>" & ring.InnerText & "</gml:posList></gml:LinearRing></" & side & ">")
                Next
                x.Append("</gml:Polygon></mat:geometri></mat:Jordstykke_Gaeldende></wfs:member>")
            Next
            x.Append("</wfs:FeatureCollection>")
        End If
        Return x.ToString()
    End Function

    ''' <summary>A PNG of the size asked for, with a grid line every 100 m of the box (minX,minY,maxX,maxY).</summary>
    Private Function Kort(bbox As String, width As Integer, height As Integer) As Byte()
        Dim b = bbox.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
        Dim mPerPixelX = (b(2) - b(0)) / width, mPerPixelY = (b(3) - b(1)) / height
        Using bmp As New Bitmap(width, height), g = Graphics.FromImage(bmp), pen As New Pen(Color.SteelBlue, 1), font As New Font("Arial", 8)
            g.Clear(Color.FromArgb(236, 244, 228))
            For e = Math.Ceiling(b(0) / 100) * 100 To b(2) Step 100
                Dim px = CSng((e - b(0)) / mPerPixelX)
                g.DrawLine(pen, px, 0, px, height)
                g.DrawString(e.ToString("0"), font, Brushes.SteelBlue, px + 2, 2)
            Next
            For n = Math.Ceiling(b(1) / 100) * 100 To b(3) Step 100
                Dim py = CSng(height - (n - b(1)) / mPerPixelY)
                g.DrawLine(pen, 0, py, width, py)
                g.DrawString(n.ToString("0"), font, Brushes.SteelBlue, 2, py + 2)
            Next
            Using ms As New MemoryStream()
                bmp.Save(ms, ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Private Function Adresser() As IEnumerable(Of XmlElement)
        Return data.SelectNodes("//Adresse").Cast(Of XmlElement)
    End Function

    Private Function Jordstykker() As IEnumerable(Of XmlElement)
        Return data.SelectNodes("//Jordstykke").Cast(Of XmlElement)
    End Function

    Private Function EjendomMedBfe(bfe As String) As XmlElement
        Return data.SelectNodes("//Ejendom").Cast(Of XmlElement).FirstOrDefault(Function(e) e.GetAttribute("bfe") = bfe)
    End Function

    Private Function Ejerlavsnavn(j As XmlElement) As String
        Return CType(data.SelectSingleNode("//Ejerlav[@kode='" & j.GetAttribute("ejerlav") & "']"), XmlElement).GetAttribute("navn")
    End Function

    Private Sub Send(context As HttpListenerContext, body As Byte(), type As String)
        context.Response.ContentType = type & If(type.StartsWith("image"), "", "; charset=utf-8")
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
    End Sub
End Module
