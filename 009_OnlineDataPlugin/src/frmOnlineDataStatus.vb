''' <summary>
''' Lists the online layers (the plug-in's data items and screen-based items) with their type, the
''' state of their fetching and their source, brought up to date every second while it shows.
''' </summary>
Partial Public Class frmOnlineDataStatus
    Private m_MainPlugin As clsODPMWInterface

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        InitializeComponent()
        m_MainPlugin = MainPlugin
    End Sub

    ''' <summary>Lists each online layer with its state.</summary>
    Public Sub RefreshList()
        lvStatus.BeginUpdate()
        lvStatus.Items.Clear()
        For Each item As clsLoadedItem In m_MainPlugin.AddedItems
            AddRow(item, If(item.DataFetcher Is Nothing, "", item.DataFetcher.Status))
        Next
        For Each item As clsLoadedItem In m_MainPlugin.AddedItemsSB.Items
            AddRow(item, CStr(m_MainPlugin.AddedItemsSB.Status(item)))
        Next
        lvStatus.EndUpdate()
    End Sub

    Private Sub AddRow(ByVal Item As clsLoadedItem, ByVal Status As String)
        lvStatus.Items.Add(New ListViewItem(New String() {Item.FriendlyName, Item.CatalogItem.DataType.ToString, Status, Item.CatalogItem.ResourceLink}))
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        If Me.Visible Then RefreshList()
    End Sub

    ''' <summary>
    ''' The extents, centred on the view, that the map shows at the scale hint: the ground size of a
    ''' pixel's diagonal, so each side of a pixel is ScaleHint / Sqrt(2) map units.
    ''' </summary>
    Public Function ScaleHintToExtents(ByVal ScaleHint As Double, ByVal ViewExtents As MapWinGIS.Extents, ByVal Width As Integer, ByVal Height As Integer) As MapWinGIS.Extents
        Dim side As Double = ScaleHint / Math.Sqrt(2)
        Dim cx As Double = (ViewExtents.xMin + ViewExtents.xMax) / 2, cy As Double = (ViewExtents.yMin + ViewExtents.yMax) / 2
        Dim ext As New MapWinGIS.Extents
        ext.SetBounds(cx - side * Width / 2, cy - side * Height / 2, ViewExtents.zMin, cx + side * Width / 2, cy + side * Height / 2, ViewExtents.zMax)
        Return ext
    End Function
End Class
