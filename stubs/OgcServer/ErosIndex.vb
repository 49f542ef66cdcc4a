' Stand-in for the EROS index service that 009_OnlineDataPlugin's frmEROSDownloader asks through
' its generated SOAP proxy (Index_Service_SOAP): SOAP 1.1, document/literal, namespace
' http://gov.usgs.eros/, posted to an address ending in .asmx. It answers return_WMS_URLs with the
' products of data/eros_products.txt whose bounding box meets the box asked for (EPSG:4326 only),
' each with a WMS GetMap address of this server's own WMS for the product's layers; the caller adds
' SRS, BBOX, WIDTH and HEIGHT. Other operations get a SOAP fault.
Imports System.Text
Imports System.Xml

Partial Public Class OgcServer
    Private Const ErosNs As String = "http://gov.usgs.eros/"
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    ''' <summary>Each product: weight, zoom-out scale, zoom-in scale, box (minx miny maxx maxy), WMS layers.</summary>
    Private ReadOnly m_Products As New List(Of String())

    Private Sub LoadProducts(ByVal DataFolder As String)
        Dim file As String = IO.Path.Combine(DataFolder, "eros_products.txt")
        If Not IO.File.Exists(file) Then Exit Sub
        For Each line As String In IO.File.ReadAllLines(file)
            If line.Trim <> "" AndAlso Not line.StartsWith("#") Then m_Products.Add(line.Split("|"c))
        Next
    End Sub

    ''' <summary>Answers a SOAP request; a fault sets Status to 500.</summary>
    Private Function Soap(ByVal Text As String, ByRef Status As String) As Byte()
        Dim envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNs & """><soap:Body>"
        Dim x As New StringBuilder(envelope)
        Try
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            doc.LoadXml(Text)
            Dim op As XmlElement = doc.GetElementsByTagName("Body", SoapNs)(0).ChildNodes.OfType(Of XmlElement).First()
            If op.NamespaceURI <> ErosNs OrElse op.LocalName <> "return_WMS_URLs" Then Throw New ArgumentException("Operation not supported: " & op.LocalName)
            Dim arg As Func(Of String, Double) = Function(n) Double.Parse(op(n, ErosNs).InnerText, IC)
            If arg("EPSG") <> 4326 Then Throw New ArgumentException("EPSG " & arg("EPSG") & " is not supported; ask in EPSG 4326.")
            Dim b() As Double = {arg("XMin"), arg("YMin"), arg("XMax"), arg("YMax")}
            x.Append("<return_WMS_URLsResponse xmlns=""" & ErosNs & """><return_WMS_URLsResult>")
            For Each p As String() In m_Products
                Dim pb() As Double = p(3).Split(" "c).Select(Function(s) Double.Parse(s, IC)).ToArray()
                If pb(0) > b(2) OrElse pb(2) < b(0) OrElse pb(1) > b(3) OrElse pb(3) < b(1) Then Continue For
                Dim url As String = "http://127.0.0.1:" & Port & "/ows?SERVICE=WMS&VERSION=1.1.1&REQUEST=GetMap&LAYERS=" & p(4) & "&STYLES=&FORMAT=image/png&TRANSPARENT=TRUE"
                x.AppendFormat("<WMSAttributes><weight>{0}</weight><zo_scale>{1}</zo_scale><zi_scale>{2}</zi_scale><wms_url>{3}</wms_url></WMSAttributes>", p(0), p(1), p(2), System.Security.SecurityElement.Escape(url))
            Next
            x.Append("</return_WMS_URLsResult></return_WMS_URLsResponse>")
        Catch ex As Exception
            Status = "500 Internal Server Error"
            x = New StringBuilder(envelope & "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & System.Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>")
        End Try
        Return Encoding.UTF8.GetBytes(x.Append("</soap:Body></soap:Envelope>").ToString())
    End Function
End Class
