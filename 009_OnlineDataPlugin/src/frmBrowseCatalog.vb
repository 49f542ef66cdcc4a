Imports System.Xml

''' <summary>
''' Browses an online service: the user gives its address and type (WMS, WFS, WCS or ArcXML), Get
''' Layers reads the service's description (the OGC capabilities, or the ArcXML service information,
''' whose bounding box clsAXLRetrieveBoundBox fetches in the background) and lists its layers as
''' catalog items, and Add Layer adds the chosen one to the map with the chosen load option. For the
''' type EROSSOAP, Get Layers adds the EROS layer (frmEROSDownloader) instead.
''' </summary>
Partial Public Class frmBrowseCatalog
    Private m_MainPlugin As clsODPMWInterface
    ''' <summary>The layers of the service read last, in the order of the list.</summary>
    Public CatalogItems As New List(Of clsCatalogItem)

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        InitializeComponent()
        m_MainPlugin = MainPlugin
        cmbType.Items.AddRange(New Object() {DataSourceType.WMS, DataSourceType.WFS, DataSourceType.WCS, DataSourceType.ArcXML, DataSourceType.EROSSOAP})
        cmbType.SelectedIndex = 0
        For Each opt As DataLoadOption In [Enum].GetValues(GetType(DataLoadOption))
            cmbLoadOption.Items.Add(opt)
        Next
        cmbLoadOption.SelectedIndex = 0
    End Sub

    Private Sub btnGetLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetLayers.Click
        CatalogItems.Clear()
        lstLayers.Items.Clear()
        txtDetails.Text = ""
        Try
            Dim type As DataSourceType = CType(cmbType.SelectedItem, DataSourceType)
            Dim link As String = txtAddress.Text.Trim
            ' An address that asks for the capabilities itself is kept without its query.
            If link.ToLower.Contains("request=getcapabilities") Then link = link.Substring(0, link.IndexOf("?"))
            If type = DataSourceType.EROSSOAP Then
                ' The EROS layer needs no address: the index service's is in the settings.
                If m_MainPlugin.EROSItem Is Nothing Then m_MainPlugin.EROSItem = New frmEROSDownloader(m_MainPlugin)
                m_MainPlugin.EROSItem.UpdateEROSImagery()
                txtDetails.Text = "Added " & m_MainPlugin.EROSItem.m_Item.FriendlyName & "; it shows the imagery of the view."
                Exit Sub
            ElseIf type = DataSourceType.ArcXML Then
                CatalogItems.AddRange(ReadServiceInfo(m_MainPlugin.Comm.ExecuteUrlTextNoPrg(link, "<?xml version=""1.0"" encoding=""UTF-8""?><ARCXML version=""1.1""><REQUEST>" & _
                    "<GET_SERVICE_INFO fields=""false"" envelope=""false"" renderer=""false"" extensions=""false"" /></REQUEST></ARCXML>", True), link))
                Dim retriever As New clsAXLRetrieveBoundBox(Me, link, m_MainPlugin)
                Dim t As New Threading.Thread(AddressOf retriever.ArcXMLRetrieveBoundingBox) With {.IsBackground = True}
                t.Start()
            Else
                CatalogItems.AddRange(ReadCapabilities(m_MainPlugin.Comm.DownloadFileTextNoPrg(link & If(link.Contains("?"), "&", "?") & "SERVICE=" & type.ToString & "&REQUEST=GetCapabilities"), type, link))
            End If
            For Each item As clsCatalogItem In CatalogItems
                lstLayers.Items.Add(If(item.Title <> "", item.Title, item.Name))
            Next
            If CatalogItems.Count = 0 Then txtDetails.Text = "The service lists no layers."
        Catch ex As Exception
            txtDetails.Text = "The service could not be read: " & ex.Message
            clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub

    Private Shared Function Child(ByVal e As XmlNode, ByVal LocalName As String) As XmlElement
        Return e.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(c) c.LocalName = LocalName)
    End Function

    Private Shared Function ChildText(ByVal e As XmlNode, ByVal LocalName As String) As String
        Dim c As XmlElement = Child(e, LocalName)
        Return If(c Is Nothing, "", c.InnerText.Trim)
    End Function

    Private Shared Function Number(ByVal s As String) As Double
        Return Double.Parse(s, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A box from an element's minx, miny, maxx and maxy attributes; Nothing without the element.</summary>
    Private Shared Function BoxOf(ByVal e As XmlElement) As Extents
        If e Is Nothing Then Return Nothing
        Return New Extents With {.MinX = Number(e.GetAttribute("minx")), .MinY = Number(e.GetAttribute("miny")), .MaxX = Number(e.GetAttribute("maxx")), .MaxY = Number(e.GetAttribute("maxy"))}
    End Function

    ''' <summary>A box from two corners, each "x y".</summary>
    Private Shared Function BoxOf(ByVal Lower As String, ByVal Upper As String) As Extents
        Dim lo() As String = Lower.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries), hi() As String = Upper.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return New Extents With {.MinX = Number(lo(0)), .MinY = Number(lo(1)), .MaxX = Number(hi(0)), .MaxY = Number(hi(1))}
    End Function

    Private Shared Sub AddSRS(ByVal Item As clsCatalogItem, ByVal Codes As String)
        For Each srs As String In Codes.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Not Item.SupportedSRSes.Contains(srs) Then Item.SupportedSRSes.Add(srs)
        Next
    End Sub

    ''' <summary>
    ''' The layers of a WMS, WFS or WCS capabilities document as catalog items of the service at
    ''' Link. A WMS layer takes the coordinate systems of the layers that hold it, and their scale
    ''' hint and bounding box when it has none.
    ''' </summary>
    Public Shared Function ReadCapabilities(ByVal Xml As String, ByVal Type As DataSourceType, ByVal Link As String) As List(Of clsCatalogItem)
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(Xml)
        If doc.DocumentElement.LocalName.Contains("Exception") Then Throw New Exception("Error Returned by Server: " & doc.DocumentElement.InnerText)
        Dim result As New List(Of clsCatalogItem)
        Select Case Type
            Case DataSourceType.WMS
                For Each layer As XmlElement In doc.GetElementsByTagName("Layer")
                    If ChildText(layer, "Name") = "" Then Continue For
                    Dim ci As New clsCatalogItem With {.DataType = OnlineDataType.OGCWMS, .ResourceLink = Link, .Name = ChildText(layer, "Name"), .Title = ChildText(layer, "Title"), .Abstract = ChildText(layer, "Abstract")}
                    Dim l As XmlNode = layer, hint As XmlElement = Nothing
                    Do While l IsNot Nothing AndAlso l.LocalName = "Layer"
                        For Each srs As XmlElement In l.ChildNodes.OfType(Of XmlElement).Where(Function(c) c.LocalName = "SRS" OrElse c.LocalName = "CRS")
                            AddSRS(ci, srs.InnerText)
                        Next
                        If hint Is Nothing Then hint = Child(l, "ScaleHint")
                        If ci.BoundingBox Is Nothing Then ci.BoundingBox = BoxOf(If(Child(l, "LatLonBoundingBox"), Child(l, "BoundingBox")))
                        l = l.ParentNode
                    Loop
                    If hint IsNot Nothing Then
                        ci.ScaleHintMin = Number(hint.GetAttribute("min"))
                        ci.ScaleHintMax = Number(hint.GetAttribute("max"))
                    End If
                    result.Add(ci)
                Next
            Case DataSourceType.WFS
                For Each ft As XmlElement In doc.GetElementsByTagName("FeatureType")
                    Dim ci As New clsCatalogItem With {.DataType = OnlineDataType.OGCWFS, .ResourceLink = Link, .Name = ChildText(ft, "Name"), .Title = ChildText(ft, "Title"), .Abstract = ChildText(ft, "Abstract")}
                    AddSRS(ci, ChildText(ft, "SRS") & " " & ChildText(ft, "DefaultSRS"))
                    Dim wgs84 As XmlElement = Child(ft, "WGS84BoundingBox")
                    ci.BoundingBox = If(wgs84 Is Nothing, BoxOf(Child(ft, "LatLongBoundingBox")), BoxOf(ChildText(wgs84, "LowerCorner"), ChildText(wgs84, "UpperCorner")))
                    result.Add(ci)
                Next
            Case DataSourceType.WCS
                For Each cov As XmlElement In doc.GetElementsByTagName("CoverageOfferingBrief")
                    Dim ci As New clsCatalogItem With {.DataType = OnlineDataType.OGCWCS, .ResourceLink = Link, .Name = ChildText(cov, "name"), .Title = ChildText(cov, "label"), .Abstract = ChildText(cov, "description")}
                    ci.SupportedSRSes.Add("EPSG:4326")
                    Dim env As XmlElement = Child(cov, "lonLatEnvelope")
                    If env IsNot Nothing Then
                        Dim pos As List(Of XmlElement) = env.ChildNodes.OfType(Of XmlElement).Where(Function(c) c.LocalName = "pos").ToList()
                        ci.BoundingBox = BoxOf(pos(0).InnerText, pos(1).InnerText)
                    End If
                    result.Add(ci)
                Next
        End Select
        Return result
    End Function

    ''' <summary>
    ''' The layers of an ArcXML service information reply: feature classes as feature items, the
    ''' others as image items, with their layer id. Their bounding box comes from boundboxRetrieved.
    ''' </summary>
    Public Shared Function ReadServiceInfo(ByVal Xml As String, ByVal Link As String) As List(Of clsCatalogItem)
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(Xml)
        Dim result As New List(Of clsCatalogItem)
        For Each layer As XmlElement In doc.GetElementsByTagName("LAYERINFO")
            Dim ci As New clsCatalogItem With {.ResourceLink = Link, .Name = layer.GetAttribute("name"), .Title = layer.GetAttribute("name")}
            ci.DataType = If(layer.GetAttribute("type") = "featureclass", OnlineDataType.ArcXMLFeature, OnlineDataType.ArcXMLImage)
            Dim id As Integer
            If Integer.TryParse(layer.GetAttribute("id"), id) Then ci.ArcXMLFeatID = id
            result.Add(ci)
        Next
        Return result
    End Function

    ''' <summary>Called by clsAXLRetrieveBoundBox: the service at Resource has the box Ext.</summary>
    Public Sub boundboxRetrieved(ByVal Resource As String, ByVal Ext As MapWinGIS.Extents)
        For Each ci As clsCatalogItem In CatalogItems
            If ci.ResourceLink = Resource AndAlso ci.BoundingBox Is Nothing Then ci.BoundingBox = New Extents With {.MinX = Ext.xMin, .MinY = Ext.yMin, .MaxX = Ext.xMax, .MaxY = Ext.yMax}
        Next
        If lstLayers.SelectedIndex >= 0 Then ShowDetails(CatalogItems(lstLayers.SelectedIndex))
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLayers.SelectedIndexChanged
        If lstLayers.SelectedIndex >= 0 Then ShowDetails(CatalogItems(lstLayers.SelectedIndex))
    End Sub

    Private Sub ShowDetails(ByVal ci As clsCatalogItem)
        Dim bb As String = "(being retrieved)"
        If ci.BoundingBox IsNot Nothing Then bb = String.Join(", ", New Double() {ci.BoundingBox.MinX, ci.BoundingBox.MinY, ci.BoundingBox.MaxX, ci.BoundingBox.MaxY})
        txtDetails.Text = "Name: " & ci.Name & vbCrLf & "Title: " & ci.Title & vbCrLf & "Type: " & ci.DataType.ToString & vbCrLf & "Abstract: " & ci.Abstract & vbCrLf & _
            "Coordinate systems: " & String.Join(" ", ci.SupportedSRSes.ToArray()) & vbCrLf & "Scale hints: " & ci.ScaleHintMin & " to " & ci.ScaleHintMax & vbCrLf & "Bounding box: " & bb
    End Sub

    Private Sub btnAddLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddLayer.Click
        If lstLayers.SelectedIndex < 0 Then Exit Sub
        Try
            Dim li As clsLoadedItem = AddLayer(CatalogItems(lstLayers.SelectedIndex), CType(cmbLoadOption.SelectedItem, DataLoadOption))
            txtDetails.Text = "Added " & li.FriendlyName & "; the Online Layer Status window shows its loading."
        Catch ex As Exception
            clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub

    ''' <summary>
    ''' Adds the catalog item as an online layer in the group "Online Data". The first layer on an
    ''' empty map brings the view to its bounding box, and a project without a coordinate system takes
    ''' the one the layer is asked for in.
    ''' </summary>
    Public Function AddLayer(ByVal ci As clsCatalogItem, ByVal LoadOption As DataLoadOption) As clsLoadedItem
        Dim mapWin As MapWindow.Interfaces.IMapWin = m_MainPlugin.m_MapWin
        Dim li As New clsLoadedItem With {.FriendlyName = If(ci.Title <> "", ci.Title, ci.Name), .CatalogItem = ci, .DataLoadOpt = LoadOption, .TargetGroup = "Online Data"}
        If mapWin.Layers.NumLayers = 0 AndAlso ci.BoundingBox IsNot Nothing Then
            Dim ext As New MapWinGIS.Extents
            ext.SetBounds(ci.BoundingBox.MinX, ci.BoundingBox.MinY, 0, ci.BoundingBox.MaxX, ci.BoundingBox.MaxY, 0)
            mapWin.View.Extents = ext
        End If
        If mapWin.Project.ProjectProjection = "" Then mapWin.Project.ProjectProjection = m_MainPlugin.Comm.FindProj4(clsScreenBasedFetcher.PreferredSRS(m_MainPlugin, ci))
        m_MainPlugin.AddAndStartLoadedItem(li, True, False)
        Dim lyr As MapWindow.Interfaces.Layer = mapWin.Layers.Item(li.mwLayerHandle)
        ' The new layer goes on top of the group, as the host's own new layers do.
        Dim group As Integer = m_MainPlugin.FindOrAddGroup(li.TargetGroup)
        lyr.MoveTo(mapWin.Layers.Groups.ItemByHandle(group).LayerCount, group)
        ' As for a layer loaded with a project: no scale hint (0 and 0) or one of 9999999 and up sets no limit.
        If Not (ci.ScaleHintMin = 0 And ci.ScaleHintMax = 0) And ci.ScaleHintMax < 9999999 Then
            Dim map As AxMapWinGIS.AxMap = CType(mapWin.GetOCX, AxMapWinGIS.AxMap)
            lyr.DynamicVisibilityExtents = m_MainPlugin.form_OnlineStatus.ScaleHintToExtents(ci.ScaleHintMax, mapWin.View.Extents, map.Width, map.Height)
            lyr.UseDynamicVisibility = True
        End If
        m_MainPlugin.form_OnlineStatus.RefreshList()
        Return li
    End Function

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
