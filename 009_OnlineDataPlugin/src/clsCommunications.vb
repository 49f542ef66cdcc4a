Imports System.Net
Imports System.Xml

''' <summary>
''' The plug-in's access to the web. Requests wait at most the options' ACTIONTIMEOUT and go
''' through the options' proxy server when one is set, else through the default proxy.
''' </summary>
Public Class clsCommunications
    Private m_MainPlugin As clsODPMWInterface

    ''' <summary>MainPlugin may be Nothing (the error log has none): the default options then serve.</summary>
    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        m_MainPlugin = MainPlugin
    End Sub

    Private Function Options() As ConfigurableOptions
        If m_MainPlugin Is Nothing OrElse m_MainPlugin.ConfigOpts Is Nothing Then Return New ConfigurableOptions
        Return m_MainPlugin.ConfigOpts
    End Function

    Private Function NewRequest(ByVal URL As String) As HttpWebRequest
        Dim opts As ConfigurableOptions = Options()
        Dim rq As HttpWebRequest = CType(WebRequest.Create(URL), HttpWebRequest)
        rq.Timeout = opts.ACTIONTIMEOUT
        rq.ReadWriteTimeout = opts.ACTIONTIMEOUT
        If opts.PROXYSERVER <> "" Then rq.Proxy = Proxy()
        clsUnhandledExceptionHandler.m_LastServerUsed = rq.RequestUri.Host
        Return rq
    End Function

    ''' <summary>The options' proxy server; Nothing when none is set (the default proxy then serves).</summary>
    Public Function Proxy() As IWebProxy
        Dim opts As ConfigurableOptions = Options()
        If opts.PROXYSERVER = "" Then Return Nothing
        Dim p As New WebProxy(opts.PROXYSERVER, opts.PROXYPORT)
        If opts.PROXYUSERNAME <> "" Then p.Credentials = New NetworkCredential(opts.PROXYUSERNAME, opts.PROXYPASSWORD)
        Return p
    End Function

    Private Shared Function ReadResponse(ByVal rq As HttpWebRequest) As String
        Using resp As WebResponse = rq.GetResponse(), reader As New IO.StreamReader(resp.GetResponseStream())
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>Returns the text at URL.</summary>
    Public Function DownloadFileTextNoPrg(ByVal URL As String) As String
        Return ReadResponse(NewRequest(URL))
    End Function

    ''' <summary>Returns the bytes at URL (an image).</summary>
    Public Function DownloadFileBytesNoPrg(ByVal URL As String) As Byte()
        Using resp As WebResponse = NewRequest(URL).GetResponse(), m As New IO.MemoryStream()
            resp.GetResponseStream().CopyTo(m)
            Return m.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Sends Data to URL, as a form POST when Post is True, else appended to the query string, and
    ''' returns the reply.
    ''' </summary>
    Public Function ExecuteUrlTextNoPrg(ByVal URL As String, ByVal Data As String, ByVal Post As Boolean) As String
        If Not Post Then Return DownloadFileTextNoPrg(URL & If(URL.Contains("?"), "&", "?") & Data)
        Dim rq As HttpWebRequest = NewRequest(URL)
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(Data)
        rq.Method = "POST"
        rq.ContentType = "application/x-www-form-urlencoded"
        rq.ContentLength = bytes.Length
        Using s As IO.Stream = rq.GetRequestStream()
            s.Write(bytes, 0, bytes.Length)
        End Using
        Return ReadResponse(rq)
    End Function

    ''' <summary>
    ''' The proj4 string of a coordinate system named "EPSG:n": geographic WGS84 and NAD83, the
    ''' spherical web Mercator and the UTM zones of WGS84 and NAD83. Others give "".
    ''' </summary>
    Public Function FindProj4(ByVal SRS As String) As String
        Dim code As Integer
        If Not SRS.ToUpper.StartsWith("EPSG:") OrElse Not Integer.TryParse(SRS.Substring(5), code) Then Return ""
        Select Case code
            Case 4326
                Return "+proj=longlat +ellps=WGS84 +datum=WGS84 +no_defs"
            Case 4269
                Return "+proj=longlat +ellps=GRS80 +datum=NAD83 +no_defs"
            Case 3857, 3785, 900913, 102100, 102113
                Return "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
            Case 32601 To 32660, 32701 To 32760
                Return "+proj=utm +zone=" & (code Mod 100).ToString & If(code > 32700, " +south", "") & " +ellps=WGS84 +datum=WGS84 +units=m +no_defs"
            Case 26901 To 26923
                Return "+proj=utm +zone=" & (code Mod 100).ToString & " +ellps=GRS80 +datum=NAD83 +units=m +no_defs"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Asks an ArcXML (ArcIMS) service for its service information and returns the first envelope
    ''' of the reply as MapWinGIS.Extents.
    ''' </summary>
    Public Function GetESRIBoundingBoxFromResourceLink(ByVal ResourceLink As String) As Object
        Dim request As String = "<?xml version=""1.0"" encoding=""UTF-8""?><ARCXML version=""1.1""><REQUEST>" & _
            "<GET_SERVICE_INFO fields=""false"" envelope=""true"" renderer=""false"" extensions=""false"" /></REQUEST></ARCXML>"
        Dim reply As New XmlDocument
        reply.XmlResolver = Nothing
        reply.LoadXml(ExecuteUrlTextNoPrg(ResourceLink, request, True))
        Dim env As XmlElement = CType(reply.GetElementsByTagName("ENVELOPE")(0), XmlElement)
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim ext As New MapWinGIS.Extents
        ext.SetBounds(Double.Parse(env.GetAttribute("minx"), ic), Double.Parse(env.GetAttribute("miny"), ic), 0, _
                      Double.Parse(env.GetAttribute("maxx"), ic), Double.Parse(env.GetAttribute("maxy"), ic), 0)
        Return ext
    End Function
End Class
