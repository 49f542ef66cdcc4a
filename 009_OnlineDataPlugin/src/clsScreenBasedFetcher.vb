Imports System.Xml

''' <summary>
''' Fetches the screen-based layers (WMS and ArcXML image layers): each has a legend layer on the map
''' (a 1x1 placeholder bitmap, mwLayerHandle) and one hidden image layer (InvisibleLayersList) that
''' holds the image of the current view. Refresh asks for a new image of every visible layer when the
''' view changes; the requests run one after another on rqThread, the newest request of a layer
''' replacing one that has not started, and each image replaces the layer's previous one.
''' </summary>
Public Class clsScreenBasedFetcher
    Public Items As New ArrayList
    Public rqThread As Threading.Thread
    ''' <summary>The state of each item's fetching, as frmOnlineDataStatus shows it.</summary>
    Public Status As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private m_MainPlugin As clsODPMWInterface
    Private m_Pending As New List(Of KeyValuePair(Of clsLoadedItem, String()))

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        m_MainPlugin = MainPlugin
    End Sub

    ''' <summary>
    ''' Lists the item and puts its legend layer on the map, visible when StartVisible; the image is
    ''' asked for at once unless StartDelay or the layer starts hidden.
    ''' </summary>
    Public Sub Add(ByVal Item As clsLoadedItem, ByVal StartVisible As Boolean, ByVal StartDelay As Boolean)
        Items.Add(Item)
        Status(Item) = "Waiting"
        If Item.mwLayerHandle = -1 Then AddPlaceholderLayer(m_MainPlugin, Item)
        m_MainPlugin.m_MapWin.Layers.Item(Item.mwLayerHandle).Visible = StartVisible
        If StartVisible AndAlso Not StartDelay Then Refresh2(Item)
    End Sub

    ''' <summary>Adds a 1x1 bitmap (no place on the map) as the legend layer of an online item: its mwLayerHandle and PlaceholderFile.</summary>
    Public Shared Sub AddPlaceholderLayer(ByVal MainPlugin As clsODPMWInterface, ByVal Item As clsLoadedItem)
        Item.PlaceholderFile = IO.Path.ChangeExtension(clsODPMWInterface.GetTempFile(), ".bmp")
        Using myBitmap As New Bitmap(1, 1)
            myBitmap.Save(Item.PlaceholderFile, System.Drawing.Imaging.ImageFormat.Bmp)
        End Using
        Item.mwLayerHandle = MainPlugin.m_MapWin.Layers.Add(Item.PlaceholderFile, Item.FriendlyName).Handle
    End Sub

    ''' <summary>Asks for a new image of each item whose legend layer is visible.</summary>
    Public Sub Refresh()
        For Each Item As clsLoadedItem In Items.ToArray()
            If m_MainPlugin.m_MapWin.Layers.IsValidHandle(Item.mwLayerHandle) AndAlso m_MainPlugin.m_MapWin.Layers.Item(Item.mwLayerHandle).Visible Then Refresh2(Item)
        Next
    End Sub

    ''' <summary>Asks for a new image of the item, when it is one of this fetcher's, for the view as the map control shows it.</summary>
    Public Sub Refresh2(ByVal Item As clsLoadedItem)
        If Not Items.Contains(Item) Then Exit Sub
        Dim request() As String = ViewRequest(m_MainPlugin).Concat({PreferredSRS(m_MainPlugin, Item.CatalogItem)}).ToArray()
        SyncLock m_Pending
            m_Pending.RemoveAll(Function(p) p.Key Is Item)
            m_Pending.Add(New KeyValuePair(Of clsLoadedItem, String())(Item, request))
            Status(Item) = "Requested"
            If rqThread Is Nothing OrElse Not rqThread.IsAlive Then
                rqThread = New Threading.Thread(AddressOf FetchPending) With {.IsBackground = True}
                rqThread.Start()
            End If
        End SyncLock
    End Sub

    ''' <summary>The view as the map control shows it: minx, miny, maxx, maxy, width and height (in pixels).</summary>
    Public Shared Function ViewRequest(ByVal MainPlugin As clsODPMWInterface) As String()
        Dim size As Size = MainPlugin.GetRQSize()
        Dim x0, y0, x1, y1 As Double
        MainPlugin.m_MapWin.View.PixelToProj(0, 0, x0, y1)
        MainPlugin.m_MapWin.View.PixelToProj(size.Width, size.Height, x1, y0)
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Return {x0.ToString("R", ic), y0.ToString("R", ic), x1.ToString("R", ic), y1.ToString("R", ic), size.Width.ToString, size.Height.ToString}
    End Function

    ''' <summary>
    ''' The coordinate system to ask the service for: the item's one whose proj4 is the project's,
    ''' else its first, else EPSG:4326.
    ''' </summary>
    Public Shared Function PreferredSRS(ByVal MainPlugin As clsODPMWInterface, ByVal CatalogItem As clsCatalogItem) As String
        For Each srs As String In CatalogItem.SupportedSRSes
            If MainPlugin.Comm.FindProj4(srs) <> "" AndAlso MainPlugin.Comm.FindProj4(srs) = MainPlugin.m_MapWin.Project.ProjectProjection Then Return srs
        Next
        Return If(CatalogItem.SupportedSRSes.Count > 0, CStr(CatalogItem.SupportedSRSes(0)), "EPSG:4326")
    End Function

    Private Sub FetchPending()
        Do
            Dim job As KeyValuePair(Of clsLoadedItem, String())
            SyncLock m_Pending
                If m_Pending.Count = 0 Then Exit Do
                job = m_Pending(0)
                m_Pending.RemoveAt(0)
            End SyncLock
            Dim Item As clsLoadedItem = job.Key, r() As String = job.Value
            Try
                Status(Item) = "Fetching"
                Dim file As String = clsODPMWInterface.GetTempFile() & ".png"
                IO.File.WriteAllBytes(file, DownloadImage(Item, r))
                WriteWorldFile(file, r)
                m_MainPlugin.m_MWForm.Invoke(New Action(Sub() ShowImage(Item, file)))
            Catch ex As Exception
                Status(Item) = "Error: " & ex.Message
                clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
            End Try
        Loop
    End Sub

    ''' <summary>Writes the world file (.pgw) that places the PNG image File over the box r (minx, miny, maxx, maxy, width, height).</summary>
    Public Shared Sub WriteWorldFile(ByVal File As String, ByVal r() As String)
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim dx As Double = (Double.Parse(r(2), ic) - Double.Parse(r(0), ic)) / CInt(r(4)), dy As Double = (Double.Parse(r(3), ic) - Double.Parse(r(1), ic)) / CInt(r(5))
        IO.File.WriteAllLines(IO.Path.ChangeExtension(File, ".pgw"), {dx.ToString("R", ic), "0", "0", (-dy).ToString("R", ic), (Double.Parse(r(0), ic) + dx / 2).ToString("R", ic), (Double.Parse(r(3), ic) - dy / 2).ToString("R", ic)})
    End Sub

    ''' <summary>The image of the box r (minx, miny, maxx, maxy, width, height, SRS) from the item's service.</summary>
    Private Function DownloadImage(ByVal Item As clsLoadedItem, ByVal r() As String) As Byte()
        Dim link As String = Item.CatalogItem.ResourceLink, url As String
        If Item.CatalogItem.DataType = OnlineDataType.OGCWMS Then
            url = link & If(link.Contains("?"), "&", "?") & "VERSION=1.1.1&SERVICE=WMS&REQUEST=getmap&LAYERS=" & Uri.EscapeDataString(Item.CatalogItem.Name) & "&STYLES=&SRS=" & r(6) & _
                "&BBOX=" & String.Join(",", r, 0, 4) & "&WIDTH=" & r(4) & "&HEIGHT=" & r(5) & "&FORMAT=image/png&TRANSPARENT=TRUE"
            Item.GetMapRequest = url
        Else
            Dim layers As String = If(Item.CatalogItem.ArcXMLFeatID Is Nothing, "", "<LAYERLIST><LAYERDEF id=""" & Item.CatalogItem.ArcXMLFeatID.ToString & """ visible=""true""/></LAYERLIST>")
            Dim reply As New XmlDocument
            reply.XmlResolver = Nothing
            reply.LoadXml(m_MainPlugin.Comm.ExecuteUrlTextNoPrg(link, "<?xml version=""1.0"" encoding=""UTF-8""?><ARCXML version=""1.1""><REQUEST><GET_IMAGE><PROPERTIES>" & _
                String.Format("<ENVELOPE minx=""{0}"" miny=""{1}"" maxx=""{2}"" maxy=""{3}""/><IMAGESIZE width=""{4}"" height=""{5}""/>", r) & layers & "</PROPERTIES></GET_IMAGE></REQUEST></ARCXML>", True))
            Dim output As XmlElement = CType(reply.GetElementsByTagName("OUTPUT")(0), XmlElement)
            If output Is Nothing Then Throw New Exception("The service sent no image: " & reply.OuterXml)
            url = output.GetAttribute("url")
        End If
        Dim bytes() As Byte = m_MainPlugin.Comm.DownloadFileBytesNoPrg(url)
        If bytes.Length > 0 AndAlso bytes(0) = AscW("<"c) Then Throw New Exception("Error Returned by Server: " & System.Text.Encoding.UTF8.GetString(bytes))
        Return bytes
    End Function

    ''' <summary>On the map's thread: the new image takes the place of the item's previous one.</summary>
    Private Sub ShowImage(ByVal Item As clsLoadedItem, ByVal File As String)
        If Not Items.Contains(Item) OrElse Not m_MainPlugin.m_MapWin.Layers.IsValidHandle(Item.mwLayerHandle) Then
            DeleteImage(File)
            Exit Sub
        End If
        ReplaceHiddenLayers(m_MainPlugin, Item, File)
        Status(Item) = "Loaded"
    End Sub

    ''' <summary>
    ''' Puts File on the map as the item's one hidden layer, below its legend layer, removes the hidden
    ''' layers it had and deletes their files when they are temporary.
    ''' </summary>
    Public Shared Sub ReplaceHiddenLayers(ByVal MainPlugin As clsODPMWInterface, ByVal Item As clsLoadedItem, ByVal File As String)
        Dim layers As MapWindow.Interfaces.Layers = MainPlugin.m_MapWin.Layers
        Dim legend As MapWindow.Interfaces.Layer = layers.Item(Item.mwLayerHandle)
        Dim current As Integer = layers.CurrentLayer
        MainPlugin.IgnoreRemovalEvents = True
        Dim lyr As MapWindow.Interfaces.Layer = layers.Add(File, Item.FriendlyName)
        lyr.HideFromLegend = True
        lyr.Visible = legend.Visible
        lyr.MoveTo(legend.GroupPosition, legend.GroupHandle)
        ' The display settings LegendEditorClosed gives image layers, as the legend layer keeps them.
        lyr.UseTransparentColor = legend.UseTransparentColor
        lyr.ImageTransparentColor = legend.ImageTransparentColor
        lyr.UseDynamicVisibility = legend.UseDynamicVisibility
        lyr.DynamicVisibilityExtents = legend.DynamicVisibilityExtents
        For Each h As Integer In Item.InvisibleLayersList
            If layers.IsValidHandle(h) Then layers.Remove(h)
        Next
        MainPlugin.IgnoreRemovalEvents = False
        If layers.IsValidHandle(current) Then layers.CurrentLayer = current
        Item.InvisibleLayersList.Clear()
        Item.InvisibleLayersList.Add(lyr.Handle)
        If Item.LoadedTempFile <> "" AndAlso Item.DataLoadOpt <> DataLoadOption.LocalCopy AndAlso IO.Path.GetFileName(Item.LoadedTempFile).StartsWith("MWODP-") Then DeleteImage(Item.LoadedTempFile)
        Item.LoadedTempFile = File
        MainPlugin.m_MapWin.Refresh()
    End Sub

    ''' <summary>Deletes a temporary file and the files beside it with the same name (world file, .shx, .dbf).</summary>
    Private Shared Sub DeleteImage(ByVal File As String)
        For Each f As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(File), IO.Path.GetFileNameWithoutExtension(File) & ".*")
            Try
                IO.File.Delete(f)
            Catch
            End Try
        Next
    End Sub
End Class
