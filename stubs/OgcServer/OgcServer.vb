' Stand-in for the online map services that 009_OnlineDataPlugin browses: a small HTTP server on
' 127.0.0.1 that serves every shapefile (a feature layer) and ESRI ASCII grid (a coverage) in the
' folder data/ beside it, in geographic coordinates (EPSG:4326), as
' - OGC WMS 1.1.1: GetCapabilities, GetMap (a PNG of the requested box and size), GetFeatureInfo
'   (a FeatureInfoResponse with the attributes of the features at the pixel);
' - OGC WFS 1.0.0: GetCapabilities, GetFeature (GML 2, optionally within BBOX and MAXFEATURES);
' - OGC WCS 1.0.0: GetCapabilities, GetCoverage (an ASCII grid of the requested box and size);
' - the EROS index service (SOAP 1.1, posted to an address ending in .asmx; ErosIndex.vb);
' - ArcXML, posted to any other address: GET_SERVICE_INFO, GET_IMAGE (its OUTPUT url draws the image) and
'   GET_FEATURES.
' A GET request picks the service by its SERVICE parameter (WMS when there is none). Usage:
' mono OgcServer.exe [PORT [DATAFOLDER]]; port 0 (the default) picks a free one, and the port is
' printed on the first line.
Imports System.Collections.Specialized
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Partial Public Class OgcServer
    Private Shared ReadOnly IC As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Shapes As New SortedDictionary(Of String, MapWinGIS.Shapefile)
    Private ReadOnly m_Grids As New SortedDictionary(Of String, MapWinGIS.Grid)

    ''' <summary>The value of the grid's cell holding (x, y); nodata outside the grid.</summary>
    Private Shared Function At(ByVal g As MapWinGIS.Grid, ByVal x As Double, ByVal y As Double) As Double
        Dim h As MapWinGIS.GridHeader = g.Header
        Dim xMin As Double = h.XllCenter - h.dX / 2, yMax As Double = h.YllCenter + (h.NumberRows - 0.5) * h.dY
        Return g.Value(CInt(Math.Floor((x - xMin) / h.dX)), CInt(Math.Floor((yMax - y) / h.dY)))
    End Function

    Public Sub New(ByVal Port As Integer, ByVal DataFolder As String)
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        For Each f As String In IO.Directory.GetFiles(DataFolder, "*.shp")
            Dim sf As New MapWinGIS.Shapefile
            If sf.Open(f) Then m_Shapes(IO.Path.GetFileNameWithoutExtension(f)) = sf
        Next
        For Each f As String In IO.Directory.GetFiles(DataFolder, "*.asc")
            Dim g As New MapWinGIS.Grid
            If g.Open(f) Then m_Grids(IO.Path.GetFileNameWithoutExtension(f)) = g
        Next
        LoadProducts(DataFolder)
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        m_Listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
    End Sub

    Private Sub Serve()
        Do
            Dim client As TcpClient
            Try
                client = m_Listener.AcceptTcpClient()
            Catch ex As Exception
                Return ' stopped
            End Try
            Dim t As New Threading.Thread(Sub() Answer(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Answer(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim r As HttpRequest = HttpRequest.Read(stream)
            Dim request() As String = r.Line, body() As Byte = r.Body
            Dim url As New Uri(New Uri("http://127.0.0.1:" & Port & "/"), If(request.Length > 1, request(1), "/"))
            Dim type As String = "text/xml", reply() As Byte, status As String = "200 OK"
            Try
                ' Only the method and the path choose the service. A POST to a path ending in
                ' .asmx is read as an EROS SOAP call, and any other POST as ArcXML, whatever its
                ' content type. Any method other than POST goes to the query-string branch as a
                ' GET would.
                If request(0) = "POST" AndAlso url.AbsolutePath.EndsWith(".asmx") Then
                    reply = Soap(Encoding.UTF8.GetString(body), status)
                ElseIf request(0) = "POST" Then
                    Dim text As String = Encoding.UTF8.GetString(body)
                    If text.StartsWith("ArcXMLRequest=") OrElse Not text.StartsWith("<") Then text = Web.HttpUtility.ParseQueryString(text)(0)
                    reply = Encoding.UTF8.GetBytes(ArcXml(text, url))
                Else
                    Dim q As NameValueCollection = Web.HttpUtility.ParseQueryString(url.Query)
                    If url.AbsolutePath.EndsWith("/arcxml/output") Then
                        reply = Png(Draw(q("layers").Split(","c), Box(q("bbox")), CInt(q("width")), CInt(q("height")), True)) : type = "image/png"
                    Else
                        reply = Ogc(q, url, type)
                    End If
                End If
            Catch ex As Exception
                ' Every failure outside the SOAP branch comes back as a WMS 1.1.1
                ' ServiceExceptionReport with status 200 and no code attribute, ArcXML requests
                ' included. An ArcIMS server answers ArcXML errors with an ERROR element inside
                ' ARCXML. A WMS marks errors such as an unknown layer with a code like
                ' LayerNotDefined.
                reply = Encoding.UTF8.GetBytes("<?xml version=""1.0""?><ServiceExceptionReport version=""1.1.1""><ServiceException>" & System.Security.SecurityElement.Escape(ex.Message) & "</ServiceException></ServiceExceptionReport>")
                type = "application/vnd.ogc.se_xml"
            End Try
            Dim h() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & type & vbCrLf & "Content-Length: " & reply.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            stream.Write(h, 0, h.Length)
            stream.Write(reply, 0, reply.Length)
        End Using
    End Sub

    Private Shared Function Box(ByVal Text As String) As Double()
        Return Text.Split(","c).Select(Function(s) Double.Parse(s, IC)).ToArray()
    End Function

    Private Shared Function N(ByVal d As Double) As String
        Return d.ToString("R", IC)
    End Function

    Private Function LayerBox(ByVal Name As String) As Double()
        Dim e As MapWinGIS.Extents = If(m_Grids.ContainsKey(Name), m_Grids(Name).Extents, m_Shapes(Name).Extents)
        Return {e.xMin, e.yMin, e.xMax, e.yMax}
    End Function

    Private Function Names() As IEnumerable(Of String)
        Return m_Shapes.Keys.Concat(m_Grids.Keys)
    End Function

    Private Function Ogc(ByVal q As NameValueCollection, ByVal url As Uri, ByRef Type As String) As Byte()
        ' Only SERVICE and REQUEST choose the answer, and VERSION is never read. Each capabilities
        ' document is written for the one version served here (WMS 1.1.1, WFS 1.0.0, WCS 1.0.0),
        ' while an OGC server negotiates the version from the request. GetMap, GetFeatureInfo,
        ' GetFeature and GetCoverage are matched by REQUEST alone, whatever SERVICE says.
        Dim service As String = If(q("service"), "WMS").ToUpperInvariant(), req As String = If(q("request"), "").ToLowerInvariant()
        Dim online As String = System.Security.SecurityElement.Escape(url.GetLeftPart(UriPartial.Path))
        Dim x As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?>")
        If req = "getcapabilities" AndAlso service = "WMS" Then
            x.Append("<WMT_MS_Capabilities version=""1.1.1""><Service><Name>OGC:WMS</Name><Title>Local map service</Title><OnlineResource xmlns:xlink=""http://www.w3.org/1999/xlink"" xlink:href=""" & online & """/></Service>")
            x.Append("<Capability><Request><GetMap><Format>image/png</Format></GetMap><GetFeatureInfo><Format>application/vnd.ogc.gml</Format></GetFeatureInfo></Request><Layer><Title>Local map service</Title><SRS>EPSG:4326</SRS>")
            For Each name As String In Names()
                Dim b() As Double = LayerBox(name)
                x.AppendFormat("<Layer queryable=""1""><Name>{0}</Name><Title>{1}</Title><Abstract>{2}</Abstract><SRS>EPSG:4326</SRS>", name, Title(name), Abstract(name))
                x.AppendFormat("<LatLonBoundingBox minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/><BoundingBox SRS=""EPSG:4326"" minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/>", N(b(0)), N(b(1)), N(b(2)), N(b(3)))
                ' The scale hints are the ground size of a pixel's diagonal: a coverage is shown from a
                ' tenth of its cell size to a hundred cells a pixel.
                If m_Grids.ContainsKey(name) Then x.AppendFormat("<ScaleHint min=""{0}"" max=""{1}""/>", N(m_Grids(name).Header.dX / 10), N(m_Grids(name).Header.dX * 100))
                x.Append("</Layer>")
            Next
            x.Append("</Layer></Capability></WMT_MS_Capabilities>")
        ElseIf req = "getmap" Then
            Type = "image/png"
            ' GetMap reads only LAYERS, BBOX, WIDTH, HEIGHT and TRANSPARENT; SRS, STYLES, FORMAT
            ' and BGCOLOR are ignored. The box is always taken in EPSG:4326 degrees and the answer
            ' is always a PNG. A WMS 1.1.1 server draws in the requested SRS and format and
            ' reports an unsupported one as an exception.
            Return Png(Draw(q("layers").Split(","c), Box(q("bbox")), CInt(q("width")), CInt(q("height")), String.Equals(q("transparent"), "true", StringComparison.OrdinalIgnoreCase)))
        ElseIf req = "getfeatureinfo" Then
            Dim b() As Double = Box(q("bbox")), w As Integer = CInt(q("width")), h As Integer = CInt(q("height"))
            ' INFO_FORMAT and FEATURE_COUNT are ignored. The answer is always a
            ' FeatureInfoResponse listing every feature hit at the pixel's centre, where WMS 1.1.1
            ' lets the client choose the format and caps the list at FEATURE_COUNT, one by
            ' default.
            Dim px As Double = b(0) + (CInt(q("x")) + 0.5) * (b(2) - b(0)) / w, py As Double = b(3) - (CInt(q("y")) + 0.5) * (b(3) - b(1)) / h
            x.Append("<FeatureInfoResponse>")
            For Each name As String In q("query_layers").Split(","c)
                If m_Grids.ContainsKey(name) Then
                    Dim v As Double = At(m_Grids(name), px, py)
                    If v <> m_Grids(name).Header.NodataValue Then x.AppendFormat("<FIELDS value=""{0}""/>", N(v))
                Else
                    Dim sf As MapWinGIS.Shapefile = m_Shapes(name)
                    For i As Integer = 0 To sf.NumShapes - 1
                        If Hits(sf.Shape(i), px, py, 3 * (b(2) - b(0)) / w) Then x.Append("<FIELDS" & Attributes(sf, i, " {0}=""{1}""") & "/>")
                    Next
                End If
            Next
            x.Append("</FeatureInfoResponse>")
        ElseIf req = "getcapabilities" AndAlso service = "WFS" Then
            x.Append("<WFS_Capabilities version=""1.0.0""><Service><Name>WFS</Name><Title>Local feature service</Title><OnlineResource>" & online & "</OnlineResource></Service><FeatureTypeList>")
            For Each name As String In m_Shapes.Keys
                Dim b() As Double = LayerBox(name)
                x.AppendFormat("<FeatureType><Name>{0}</Name><Title>{1}</Title><Abstract>{2}</Abstract><SRS>EPSG:4326</SRS>", name, Title(name), Abstract(name))
                x.AppendFormat("<LatLongBoundingBox minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/></FeatureType>", N(b(0)), N(b(1)), N(b(2)), N(b(3)))
            Next
            x.Append("</FeatureTypeList></WFS_Capabilities>")
        ElseIf req = "getfeature" Then
            Dim name As String = q("typename"), sf As MapWinGIS.Shapefile = m_Shapes(name)
            ' GetFeature reads only TYPENAME, BBOX and MAXFEATURES. FILTER, PROPERTYNAME and
            ' SRSNAME are ignored, so each returned feature carries all its fields and EPSG:4326
            ' coordinates, unlike a WFS 1.0.0 server, which applies them.
            Dim b() As Double = If(q("bbox") Is Nothing, Nothing, Box(q("bbox"))), max As Integer = If(q("maxfeatures") Is Nothing, Integer.MaxValue, CInt(q("maxfeatures")))
            x.Append("<wfs:FeatureCollection xmlns:wfs=""http://www.opengis.net/wfs"" xmlns:gml=""http://www.opengis.net/gml"" xmlns:app=""http://127.0.0.1/app"">")
            For i As Integer = 0 To sf.NumShapes - 1
                If max = 0 Then Exit For
                If b IsNot Nothing AndAlso Not Meets(sf.Shape(i), b) Then Continue For
                max -= 1
                x.AppendFormat("<gml:featureMember><app:{0} fid=""{0}.{1}"">", name, i + 1)
                x.Append(Attributes(sf, i, "<app:{0}>{1}</app:{0}>"))
                x.Append("<app:the_geom>" & Gml(sf.Shape(i), sf.ShapefileType) & "</app:the_geom></app:" & name & "></gml:featureMember>")
            Next
            x.Append("</wfs:FeatureCollection>")
        ElseIf req = "getcapabilities" AndAlso service = "WCS" Then
            x.Append("<WCS_Capabilities version=""1.0.0"" xmlns:gml=""http://www.opengis.net/gml""><Service><name>WCS</name><label>Local coverage service</label></Service><ContentMetadata>")
            For Each name As String In m_Grids.Keys
                Dim b() As Double = LayerBox(name)
                x.AppendFormat("<CoverageOfferingBrief><name>{0}</name><label>{1}</label><description>{2}</description>", name, Title(name), Abstract(name))
                x.AppendFormat("<lonLatEnvelope srsName=""urn:ogc:def:crs:OGC:1.3:CRS84""><gml:pos>{0} {1}</gml:pos><gml:pos>{2} {3}</gml:pos></lonLatEnvelope></CoverageOfferingBrief>", N(b(0)), N(b(1)), N(b(2)), N(b(3)))
            Next
            x.Append("</ContentMetadata></WCS_Capabilities>")
        ElseIf req = "getcoverage" Then
            Type = "text/plain"
            Dim g As MapWinGIS.Grid = m_Grids(q("coverage")), b() As Double = Box(q("bbox"))
            ' GetCoverage reads only COVERAGE, BBOX, WIDTH and HEIGHT, and always answers with an
            ' ESRI ASCII grid. CRS, RESPONSE_CRS, FORMAT, RESX and RESY are ignored, though WCS
            ' 1.0.0 requires CRS and FORMAT. Cells stay square at the larger of the two
            ' resolutions, so the grid can reach past the box, where WCS covers exactly the BBOX.
            ' For example, a 10 by 5 degree box at 100 by 100 gets cellsize 0.1 and reaches 5
            ' degrees below it.
            Dim w As Integer = If(q("width") Is Nothing, CInt(Math.Ceiling((b(2) - b(0)) / g.Header.dX)), CInt(q("width")))
            Dim h As Integer = If(q("height") Is Nothing, CInt(Math.Ceiling((b(3) - b(1)) / g.Header.dX)), CInt(q("height")))
            Dim cell As Double = Math.Max((b(2) - b(0)) / w, (b(3) - b(1)) / h)
            Dim t As New StringBuilder(String.Format(IC, "ncols {0}{6}nrows {1}{6}xllcorner {2}{6}yllcorner {3}{6}cellsize {4}{6}NODATA_value {5}{6}", w, h, N(b(0)), N(b(3) - h * cell), N(cell), N(g.Header.NodataValue), vbLf))
            For r As Integer = 0 To h - 1
                t.AppendLine(String.Join(" ", Enumerable.Range(0, w).Select(Function(c) N(At(g, b(0) + (c + 0.5) * cell, b(3) - (r + 0.5) * cell)))))
            Next
            Return Encoding.ASCII.GetBytes(t.ToString())
        Else
            Throw New ArgumentException("Request not supported: " & service & " " & req)
        End If
        Return Encoding.UTF8.GetBytes(x.ToString())
    End Function

    Private Function Title(ByVal Name As String) As String
        Return StrConv(Name.Replace("_", " "), VbStrConv.ProperCase)
    End Function

    Private Function Abstract(ByVal Name As String) As String
        If m_Grids.ContainsKey(Name) Then Return String.Format(IC, "A grid of {0} by {1} cells of {2} degrees.", m_Grids(Name).Header.NumberCols, m_Grids(Name).Header.NumberRows, N(m_Grids(Name).Header.dX))
        Return String.Format("{0} shapes with the fields {1}.", m_Shapes(Name).NumShapes, String.Join(", ", Enumerable.Range(0, m_Shapes(Name).NumFields).Select(Function(i) m_Shapes(Name).Field(i).Name)))
    End Function

    ''' <summary>The shape's attributes, each written by Format({0} the field's name, {1} its value).</summary>
    Private Shared Function Attributes(ByVal sf As MapWinGIS.Shapefile, ByVal i As Integer, ByVal Format As String) As String
        Dim s As New StringBuilder()
        For f As Integer = 0 To sf.NumFields - 1
            s.AppendFormat(Format, sf.Field(f).Name, System.Security.SecurityElement.Escape(Convert.ToString(sf.CellValue(f, i), IC).Trim()))
        Next
        Return s.ToString()
    End Function

    Private Structure Pt
        Public X, Y As Double
    End Structure

    Private Shared Function Parts(ByVal s As MapWinGIS.Shape) As List(Of List(Of Pt))
        Dim all As New List(Of List(Of Pt))
        Dim starts As List(Of Integer) = Enumerable.Range(0, s.NumParts).Select(Function(k) s.Part(k)).ToList()
        If starts.Count = 0 Then starts.Add(0)
        For k As Integer = 0 To starts.Count - 1
            Dim last As Integer = If(k + 1 < starts.Count, starts(k + 1), s.numPoints)
            all.Add(Enumerable.Range(starts(k), last - starts(k)).Select(Function(p) New Pt With {.X = s.Point(p).x, .Y = s.Point(p).y}).ToList())
        Next
        Return all
    End Function

    ''' <summary>Whether a point lies in a polygon shape, or within Tolerance of a point or line shape.</summary>
    Private Shared Function Hits(ByVal s As MapWinGIS.Shape, ByVal x As Double, ByVal y As Double, ByVal Tolerance As Double) As Boolean
        Dim inside As Boolean = False, near As Boolean = False
        For Each part As List(Of Pt) In Parts(s)
            For i As Integer = 0 To part.Count - 1
                Dim a As Pt = part(i), b As Pt = part(If(i = 0, part.Count - 1, i - 1))
                If (a.Y > y) <> (b.Y > y) AndAlso x < (b.X - a.X) * (y - a.Y) / (b.Y - a.Y) + a.X Then inside = Not inside
                Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y, len As Double = dx * dx + dy * dy
                Dim t As Double = If(len = 0 OrElse i = 0, 0, Math.Max(0, Math.Min(1, ((x - a.X) * dx + (y - a.Y) * dy) / len)))
                If Math.Abs(a.X + t * dx - x) <= Tolerance AndAlso Math.Abs(a.Y + t * dy - y) <= Tolerance Then near = True
            Next
        Next
        Return near OrElse (inside AndAlso s.NumParts > 0 AndAlso Parts(s)(0).First().Equals(Parts(s)(0).Last()))
    End Function

    ''' <summary>Whether a shape's box meets the box b (minx, miny, maxx, maxy).</summary>
    Private Shared Function Meets(ByVal s As MapWinGIS.Shape, ByVal b() As Double) As Boolean
        Dim pts As List(Of Pt) = Parts(s).SelectMany(Function(p) p).ToList()
        Return pts.Max(Function(p) p.X) >= b(0) AndAlso pts.Min(Function(p) p.X) <= b(2) AndAlso pts.Max(Function(p) p.Y) >= b(1) AndAlso pts.Min(Function(p) p.Y) <= b(3)
    End Function

    Private Shared Function Coords(ByVal Part As List(Of Pt), ByVal Format As String, ByVal Sep As String) As String
        Return String.Join(Sep, Part.Select(Function(p) String.Format(IC, Format, N(p.X), N(p.Y))))
    End Function

    Private Shared Function Gml(ByVal s As MapWinGIS.Shape, ByVal Type As MapWinGIS.ShpfileType) As String
        Dim ps As List(Of List(Of Pt)) = Parts(s)
        Select Case Type
            Case MapWinGIS.ShpfileType.SHP_POLYGON, MapWinGIS.ShpfileType.SHP_POLYGONZ, MapWinGIS.ShpfileType.SHP_POLYGONM
                Return "<gml:Polygon srsName=""EPSG:4326"">" & String.Join("", ps.Select(Function(p, k) String.Format("<gml:{0}><gml:LinearRing><gml:coordinates>{1}</gml:coordinates></gml:LinearRing></gml:{0}>", If(k = 0, "outerBoundaryIs", "innerBoundaryIs"), Coords(p, "{0},{1}", " ")))) & "</gml:Polygon>"
            Case MapWinGIS.ShpfileType.SHP_POLYLINE, MapWinGIS.ShpfileType.SHP_POLYLINEZ, MapWinGIS.ShpfileType.SHP_POLYLINEM
                ' A polyline is written as one LineString from its first part only, and any other
                ' non-polygon shape as a Point at its first point. The rest of a multi-part line
                ' or a multipoint is left out of the GML, where a WFS writes MultiLineString or
                ' MultiPoint.
                Return "<gml:LineString srsName=""EPSG:4326""><gml:coordinates>" & Coords(ps(0), "{0},{1}", " ") & "</gml:coordinates></gml:LineString>"
        End Select
        Return "<gml:Point srsName=""EPSG:4326""><gml:coordinates>" & Coords(ps(0).Take(1).ToList(), "{0},{1}", " ") & "</gml:coordinates></gml:Point>"
    End Function

    ''' <summary>Draws the layers in the box b (minx, miny, maxx, maxy) on a Width x Height picture.</summary>
    Private Function Draw(ByVal Layers() As String, ByVal b() As Double, ByVal Width As Integer, ByVal Height As Integer, ByVal Transparent As Boolean) As Bitmap
        Dim bmp As New Bitmap(Width, Height)
        Dim sx As Double = Width / (b(2) - b(0)), sy As Double = Height / (b(3) - b(1))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(If(Transparent, Color.Transparent, Color.White))
            For Each name As String In Layers
                If m_Grids.ContainsKey(name) Then
                    Dim grd As MapWinGIS.Grid = m_Grids(name)
                    Dim lo As Double = grd.Minimum, span As Double = grd.Maximum - lo
                    For px As Integer = 0 To Width - 1
                        For py As Integer = 0 To Height - 1
                            Dim v As Double = At(grd, b(0) + (px + 0.5) / sx, b(3) - (py + 0.5) / sy)
                            Dim k As Integer = 60 + CInt(If(span > 0, 180 * (v - lo) / span, 0))
                            If v <> grd.Header.NodataValue Then bmp.SetPixel(px, py, Color.FromArgb(k, k, k))
                        Next
                    Next
                Else
                    Dim sf As MapWinGIS.Shapefile = m_Shapes(name)
                    For i As Integer = 0 To sf.NumShapes - 1
                        For Each part As List(Of Pt) In Parts(sf.Shape(i))
                            Dim pts() As PointF = part.Select(Function(p) New PointF(CSng((p.X - b(0)) * sx), CSng((b(3) - p.Y) * sy))).ToArray()
                            If pts.Length > 2 AndAlso pts(0) = pts(pts.Length - 1) Then g.FillPolygon(Brushes.LightGreen, pts)
                            If pts.Length > 1 Then g.DrawLines(Pens.DarkGreen, pts) Else g.FillRectangle(Brushes.DarkGreen, pts(0).X - 2, pts(0).Y - 2, 5, 5)
                        Next
                    Next
                End If
            Next
        End Using
        Return bmp
    End Function

    Private Shared Function Png(ByVal bmp As Bitmap) As Byte()
        Using m As New IO.MemoryStream()
            bmp.Save(m, ImageFormat.Png)
            bmp.Dispose()
            Return m.ToArray()
        End Using
    End Function

    ''' <summary>Answers an ArcXML request; each layer's id is its place in the list of layers.</summary>
    Private Function ArcXml(ByVal Text As String, ByVal url As Uri) As String
        Dim doc As New XmlDocument With {.XmlResolver = Nothing}
        doc.LoadXml(Text)
        Dim x As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><ARCXML version=""1.1""><RESPONSE>")
        Dim all() As Double = Names().Select(AddressOf LayerBox).Aggregate(Function(a, c) {Math.Min(a(0), c(0)), Math.Min(a(1), c(1)), Math.Max(a(2), c(2)), Math.Max(a(3), c(3))})
        Dim envelope As String = "<ENVELOPE minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/>"
        If doc.GetElementsByTagName("GET_SERVICE_INFO").Count > 0 Then
            x.Append("<SERVICEINFO>" & String.Format(envelope, N(all(0)), N(all(1)), N(all(2)), N(all(3))) & "<LAYERS>")
            For Each name As String In Names()
                Dim b() As Double = LayerBox(name)
                x.AppendFormat("<LAYERINFO type=""{0}"" name=""{1}"" id=""{2}"" visible=""true"">", If(m_Grids.ContainsKey(name), "image", "featureclass"), name, Names().ToList().IndexOf(name))
                x.Append(String.Format(envelope, N(b(0)), N(b(1)), N(b(2)), N(b(3))) & "</LAYERINFO>")
            Next
            x.Append("</LAYERS></SERVICEINFO>")
        ElseIf doc.GetElementsByTagName("GET_IMAGE").Count > 0 Then
            Dim env As XmlElement = CType(doc.GetElementsByTagName("ENVELOPE")(0), XmlElement), size As XmlElement = CType(doc.GetElementsByTagName("IMAGESIZE")(0), XmlElement)
            Dim layers As IEnumerable(Of String) = doc.GetElementsByTagName("LAYERDEF").Cast(Of XmlElement).Where(Function(l) l.GetAttribute("visible") <> "false").Select(Function(l) Names().ElementAt(CInt(l.GetAttribute("id"))))
            If Not layers.Any() Then layers = Names()
            Dim bbox As String = String.Join(",", {"minx", "miny", "maxx", "maxy"}.Select(Function(a) env.GetAttribute(a)))
            ' ArcIMS answers GET_IMAGE by writing the image to its output folder and returning
            ' that file's URL. Here the URL carries the layers, box and size in its query, and the
            ' image is drawn only when that URL is fetched.
            x.Append("<IMAGE>" & env.OuterXml & "<OUTPUT url=""" & System.Security.SecurityElement.Escape(url.GetLeftPart(UriPartial.Authority) & "/arcxml/output?layers=" & String.Join(",", layers) & "&bbox=" & bbox & "&width=" & size.GetAttribute("width") & "&height=" & size.GetAttribute("height")) & """/></IMAGE>")
        ElseIf doc.GetElementsByTagName("GET_FEATURES").Count > 0 Then
            ' GET_FEATURES reads only the LAYER id and the first ENVELOPE. Queries with a where
            ' clause, featurelimit and beginrecord are ignored. Every match is returned at once
            ' with hasmore false, where ArcIMS pages the results by featurelimit.
            Dim name As String = Names().ElementAt(CInt(CType(doc.GetElementsByTagName("LAYER")(0), XmlElement).GetAttribute("id"))), sf As MapWinGIS.Shapefile = m_Shapes(name)
            Dim env As XmlElement = CType(doc.GetElementsByTagName("ENVELOPE")(0), XmlElement), count As Integer = 0
            Dim b() As Double = If(env Is Nothing, Nothing, {"minx", "miny", "maxx", "maxy"}.Select(Function(a) Double.Parse(env.GetAttribute(a), IC)).ToArray())
            x.Append("<FEATURES>")
            For i As Integer = 0 To sf.NumShapes - 1
                If b IsNot Nothing AndAlso Not Meets(sf.Shape(i), b) Then Continue For
                count += 1
                Dim ps As List(Of List(Of Pt)) = Parts(sf.Shape(i))
                Dim geom As String = String.Join("", ps.Select(Function(p) "<COORDS>" & Coords(p, "{0} {1}", ";") & "</COORDS>"))
                Select Case sf.ShapefileType
                    Case MapWinGIS.ShpfileType.SHP_POLYGON, MapWinGIS.ShpfileType.SHP_POLYGONZ, MapWinGIS.ShpfileType.SHP_POLYGONM
                        geom = "<POLYGON>" & String.Join("", ps.Select(Function(p) "<RING><COORDS>" & Coords(p, "{0} {1}", ";") & "</COORDS></RING>")) & "</POLYGON>"
                    Case MapWinGIS.ShpfileType.SHP_POLYLINE, MapWinGIS.ShpfileType.SHP_POLYLINEZ, MapWinGIS.ShpfileType.SHP_POLYLINEM
                        geom = "<POLYLINE><PATH>" & geom.Replace("</COORDS><COORDS>", "</COORDS></PATH><PATH><COORDS>") & "</PATH></POLYLINE>"
                    Case Else
                        geom = "<MULTIPOINT>" & geom & "</MULTIPOINT>"
                End Select
                x.Append("<FEATURE><FIELDS" & Attributes(sf, i, " {0}=""{1}""") & "/>" & geom & "</FEATURE>")
            Next
            x.AppendFormat("<FEATURECOUNT count=""{0}"" hasmore=""false""/></FEATURES>", count)
        Else
            Throw New ArgumentException("ArcXML request not supported")
        End If
        Return x.Append("</RESPONSE></ARCXML>").ToString()
    End Function

    Public Shared Sub Main(ByVal args() As String)
        Dim folder As String = If(args.Length > 1, args(1), IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "data"))
        Dim s As New OgcServer(If(args.Length > 0, Integer.Parse(args(0)), 0), folder)
        s.Start()
        Console.WriteLine(s.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
