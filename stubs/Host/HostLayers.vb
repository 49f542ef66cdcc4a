' Stand-in for the host application's layers: each file added becomes a MapWinGIS object on the
' map control stand-in, listed with a check box (checked when visible) in the main window's layer
' list unless it is hidden from the legend.
Imports MapWindow.Interfaces

Partial Public Class HostLayer
    Implements Layer
    Private ReadOnly m_Handle As Integer
    Private ReadOnly m_FileName As String
    Private ReadOnly m_Object As Object
    Private ReadOnly m_Type As eLayerType
    Private m_Name As String
    Private m_Visible As Boolean = True

    Public Sub New(ByVal Handle As Integer, ByVal FileName As String, ByVal Name As String, ByVal Obj As Object, ByVal LayerType As eLayerType)
        m_Handle = Handle : m_FileName = FileName : m_Name = Name : m_Object = Obj : m_Type = LayerType
    End Sub
    Public ReadOnly Property Handle() As Integer Implements Layer.Handle
        Get
            Return m_Handle
        End Get
    End Property
    Public Property Name() As String Implements Layer.Name
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property
    Public ReadOnly Property FileName() As String Implements Layer.FileName
        Get
            Return m_FileName
        End Get
    End Property
    Public ReadOnly Property LayerType() As eLayerType Implements Layer.LayerType
        Get
            Return m_Type
        End Get
    End Property
    Public Property Visible() As Boolean Implements Layer.Visible
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            Owner.ShowVisible(Me)
        End Set
    End Property
    Public Function GetObject() As Object Implements Layer.GetObject
        Return m_Object
    End Function
    Public ReadOnly Property GetGridObject() As MapWinGIS.Grid Implements Layer.GetGridObject
        Get
            Return TryCast(m_Object, MapWinGIS.Grid)
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
End Class

Partial Friend Class HostLayers
    Implements Layers
    Private ReadOnly m_Host As MainForm
    Private m_Current As Integer = -1
    Private ReadOnly m_All As New List(Of HostLayer)

    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub

    Private ReadOnly Property All() As IEnumerable(Of HostLayer)
        Get
            Return m_All
        End Get
    End Property

    Public Function Add(ByVal Filename As String) As Layer Implements Layers.Add
        Return Add(Filename, IO.Path.GetFileNameWithoutExtension(Filename))
    End Function

    ''' <summary>Opens the file by its extension (.shp, .asc or an image), adds it to the map and tells the plug-ins.</summary>
    Public Function Add(ByVal Filename As String, ByVal LayerName As String) As Layer Implements Layers.Add
        Dim obj As Object = Nothing, scheme As Object = Nothing
        Dim lt As eLayerType = eLayerType.Invalid
        Select Case IO.Path.GetExtension(Filename).ToLowerInvariant()
            Case ".shp"
                Dim sf As New MapWinGIS.Shapefile()
                If Not sf.Open(Filename) Then Return Nothing
                obj = sf
                Select Case sf.ShapefileType
                    Case MapWinGIS.ShpfileType.SHP_POINT, MapWinGIS.ShpfileType.SHP_POINTM, MapWinGIS.ShpfileType.SHP_POINTZ, MapWinGIS.ShpfileType.SHP_MULTIPOINT, MapWinGIS.ShpfileType.SHP_MULTIPOINTM, MapWinGIS.ShpfileType.SHP_MULTIPOINTZ
                        lt = eLayerType.PointShapefile
                    Case MapWinGIS.ShpfileType.SHP_POLYLINE, MapWinGIS.ShpfileType.SHP_POLYLINEM, MapWinGIS.ShpfileType.SHP_POLYLINEZ
                        lt = eLayerType.LineShapefile
                    Case MapWinGIS.ShpfileType.SHP_POLYGON, MapWinGIS.ShpfileType.SHP_POLYGONM, MapWinGIS.ShpfileType.SHP_POLYGONZ
                        lt = eLayerType.PolygonShapefile
                End Select
            Case ".asc"
                Dim g As New MapWinGIS.Grid()
                If Not g.Open(Filename) Then Return Nothing
                obj = g : lt = eLayerType.Grid
                scheme = EqualClasses(g)
            Case ".bmp", ".jpg", ".jpeg", ".png", ".gif", ".tif", ".tiff"
                Dim im As New MapWinGIS.Image()
                If Not im.Open(Filename) Then Return Nothing
                obj = im : lt = eLayerType.Image
            ' Any other extension, such as a .bgd binary grid, gives Nothing in this stub, whereas
            ' MapWindow's Layers.Add opens further grid and image formats.
            Case Else
                Return Nothing
        End Select
        Dim h As Integer = m_Host.Map.AddLayer(obj, True)
        Dim l As New HostLayer(h, Filename, LayerName, obj, lt) With {.Owner = Me, .ColoringScheme = scheme}
        m_Groups.Place(h, Integer.MaxValue, -1)
        m_All.Add(l)
        Relist()
        If m_All.Count = 1 Then ZoomTo(obj)
        m_Host.Project.Modified = True
        CurrentLayer = h
        For Each p As IPlugin In m_Host.PluginList.ToArray()
            p.LayersAdded(New Layer() {l})
        Next
        Return l
    End Function

    ''' <summary>A plain colour scheme of a grid: five equal classes from its minimum to its maximum, dark to light.</summary>
    Private Shared Function EqualClasses(ByVal g As MapWinGIS.Grid) As MapWinGIS.GridColorScheme
        Dim s As New MapWinGIS.GridColorScheme, lo As Double = g.Minimum, w As Double = (g.Maximum - g.Minimum) / 5
        For i As Integer = 0 To 4
            Dim c1 As Integer = 40 + 38 * i, c2 As Integer = c1 + 38
            s.InsertBreak(New MapWinGIS.GridColorBreak With {.LowValue = lo + i * w, .HighValue = If(i = 4, g.Maximum, lo + (i + 1) * w),
                .LowColor = CUInt(ColorTranslator.ToOle(Color.FromArgb(c1, c1, c1))), .HighColor = CUInt(ColorTranslator.ToOle(Color.FromArgb(c2, c2, c2)))})
        Next
        Return s
    End Function

    ''' <summary>Sets the view to the extents of a shapefile, grid or placed image, with a small margin.</summary>
    Private Sub ZoomTo(ByVal Obj As Object)
        Dim ext As MapWinGIS.Extents = Obj.Extents
        If ext Is Nothing Then Return
        Dim dx As Double = (ext.xMax - ext.xMin) * 0.05, dy As Double = (ext.yMax - ext.yMin) * 0.05
        If dx = 0 Then dx = 1
        If dy = 0 Then dy = 1
        Dim padded As New MapWinGIS.Extents()
        padded.SetBounds(ext.xMin - dx, ext.yMin - dy, 0, ext.xMax + dx, ext.yMax + dy, 0)
        m_Host.View.Extents = padded
    End Sub

    Public Function Remove(ByVal LayerHandle As Integer) As Boolean Implements Layers.Remove
        Dim l As HostLayer = Item(LayerHandle)
        If l Is Nothing Then Return False
        m_All.Remove(l)
        m_Host.LayerList.Items.Remove(l)
        m_Groups.Drop(LayerHandle)
        m_Host.Map.RemoveLayer(LayerHandle)
        If m_Current = LayerHandle Then m_Current = If(m_All.Count > 0, All.Last().Handle, -1)
        m_Host.Project.Modified = True
        For Each p As IPlugin In m_Host.PluginList.ToArray()
            p.LayerRemoved(LayerHandle)
        Next
        Return True
    End Function

    Public Sub Clear() Implements Layers.Clear
        m_All.Clear()
        m_Host.LayerList.Items.Clear()
        m_Groups.Empty()
        m_Host.Map.RemoveAllLayers()
        m_Current = -1
        For Each p As IPlugin In m_Host.PluginList.ToArray()
            p.LayersCleared()
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal LayerHandle As Integer) As Layer Implements Layers.Item
        Get
            Return All.FirstOrDefault(Function(l) l.Handle = LayerHandle)
        End Get
    End Property

    ''' <summary>The selected layer's handle; setting it selects the layer in the list and calls LayerSelected.</summary>
    Public Property CurrentLayer() As Integer Implements Layers.CurrentLayer
        Get
            Return m_Current
        End Get
        Set(ByVal value As Integer)
            m_Current = value
            Dim l As HostLayer = Item(value)
            If l IsNot Nothing AndAlso m_Host.LayerList.SelectedItem IsNot l Then m_Host.LayerList.SelectedItem = l
            For Each p As IPlugin In m_Host.PluginList.ToArray()
                p.LayerSelected(value)
            Next
        End Set
    End Property

    Public ReadOnly Property NumLayers() As Integer Implements Layers.NumLayers
        Get
            Return m_All.Count
        End Get
    End Property

    Public Function GetHandle(ByVal GlobalPosition As Integer) As Integer Implements Layers.GetHandle
        If GlobalPosition < 0 OrElse GlobalPosition >= NumLayers Then Return -1
        Return m_All(GlobalPosition).Handle
    End Function

    Public Function IsValidHandle(ByVal LayerHandle As Integer) As Boolean Implements Layers.IsValidHandle
        Return Item(LayerHandle) IsNot Nothing
    End Function

    ''' <summary>
    ''' Lists the layers that are not hidden from the legend in its order, each checked when visible,
    ''' has the map draw every layer in that order and selects the current one.
    ''' </summary>
    Friend Sub Relist()
        m_Host.LayerList.Items.Clear()
        Dim legend As List(Of Integer) = m_Groups.Order()
        Dim order As List(Of HostLayer) = m_All.OrderBy(Function(l) legend.IndexOf(l.Handle)).ToList()
        For i As Integer = 0 To order.Count - 1
            m_Host.Map.MoveLayer(m_Host.Map.LayerPosition(order(i).Handle), i)
            If Not order(i).HideFromLegend Then m_Host.LayerList.Items.Add(order(i), order(i).Visible)
        Next
        m_Host.LayerList.SelectedItem = Item(m_Current)
    End Sub

    ''' <summary>Shows or hides the layer on the map and checks or clears its box in the legend.</summary>
    Friend Sub ShowVisible(ByVal l As HostLayer)
        m_Host.Map.LayerVisible(l.Handle) = l.Visible
        Dim i As Integer = m_Host.LayerList.Items.IndexOf(l)
        If i >= 0 AndAlso m_Host.LayerList.GetItemChecked(i) <> l.Visible Then m_Host.LayerList.SetItemChecked(i, l.Visible)
    End Sub
End Class
