' Stand-in for the host application's object model (MapWindow.Interfaces.IMapWin and its parts),
' with the members that the plug-ins call. stubs/Host implements it.
Namespace MapWindow.Interfaces
    Partial Public Interface IMapWin
        ReadOnly Property Menus() As Menus
        ReadOnly Property Toolbar() As Toolbar
        ReadOnly Property StatusBar() As StatusBar
        ReadOnly Property Layers() As Layers
        ReadOnly Property View() As View
        ReadOnly Property Plugins() As Plugins
        ReadOnly Property Project() As Project
        Sub Refresh()
    End Interface

    Public Interface MenuItem
        Property Text() As String
        Property Enabled() As Boolean
        Property Checked() As Boolean
        Property Visible() As Boolean
        ReadOnly Property Name() As String
    End Interface

    Public Interface Menus
        Function AddMenu(ByVal Name As String) As MenuItem
        Function AddMenu(ByVal Name As String, ByVal ParentMenu As String) As MenuItem
        Function AddMenu(ByVal Name As String, ByVal ParentMenu As String, ByVal Picture As Object, ByVal Text As String) As MenuItem
        Default ReadOnly Property Item(ByVal MenuName As String) As MenuItem
        Function Remove(ByVal Name As String) As Boolean
    End Interface

    Public Interface ToolbarButton
        Property Text() As String
        Property Tooltip() As String
        Property Picture() As Object
        Property Enabled() As Boolean
        Property Visible() As Boolean
        ReadOnly Property Name() As String
    End Interface

    Public Interface Toolbar
        Function AddButton(ByVal Name As String) As ToolbarButton
        Function ButtonItem(ByVal Name As String) As ToolbarButton
        Function RemoveButton(ByVal Name As String) As Boolean
    End Interface

    Partial Public Interface StatusBar
        Property ShowProgressBar() As Boolean
        Property ProgressBarValue() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As System.Windows.Forms.StatusBarPanel
        ReadOnly Property NumPanels() As Integer
    End Interface

    Public Interface Plugins
        Sub BroadcastMessage(ByVal Message As String)
    End Interface

    Partial Public Interface Project
        Property FileName() As String
        Property Modified() As Boolean
    End Interface

    Partial Public Interface View
        Property Extents() As MapWinGIS.Extents
        Sub PixelToProj(ByVal PixelX As Double, ByVal PixelY As Double, ByRef ProjX As Double, ByRef ProjY As Double)
        Sub ProjToPixel(ByVal ProjX As Double, ByVal ProjY As Double, ByRef PixelX As Double, ByRef PixelY As Double)
    End Interface

    Public Enum eLayerType
        Invalid = -1
        Image = 0
        LineShapefile = 1
        PointShapefile = 2
        PolygonShapefile = 3
        Grid = 4
    End Enum

    Partial Public Interface Layer
        ReadOnly Property Handle() As Integer
        Property Name() As String
        ReadOnly Property FileName() As String
        ReadOnly Property LayerType() As eLayerType
        Property Visible() As Boolean
        Function GetObject() As Object
        ReadOnly Property GetGridObject() As MapWinGIS.Grid
    End Interface

    Partial Public Interface Layers
        Function Add(ByVal Filename As String) As Layer
        Function Add(ByVal Filename As String, ByVal LayerName As String) As Layer
        Function Remove(ByVal LayerHandle As Integer) As Boolean
        Sub Clear()
        Default ReadOnly Property Item(ByVal LayerHandle As Integer) As Layer
        Property CurrentLayer() As Integer
        ReadOnly Property NumLayers() As Integer
        Function GetHandle(ByVal GlobalPosition As Integer) As Integer
        Function IsValidHandle(ByVal LayerHandle As Integer) As Boolean
    End Interface

    Public Class SelectInfo
        Public ReadOnly Selected As New List(Of SelectedShape)
        Public LayerHandle As Integer
        Public ReadOnly Property NumSelected() As Integer
            Get
                Return Selected.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As SelectedShape
            Get
                Return Selected(Index)
            End Get
        End Property
    End Class

    Partial Public Class SelectedShape
        Public ShapeIndex As Integer
        Public Sub New(ByVal Index As Integer)
            ShapeIndex = Index
        End Sub
    End Class
End Namespace
