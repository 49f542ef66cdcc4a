' Stand-in for the host application's layer groups, layer display settings and the other members
' of its object model that 009_OnlineDataPlugin calls. Every layer belongs to one group; the first
' layer added makes the group "Data Layers" when there is none.
Imports MapWindow.Interfaces

Friend Class HostGroups
    Implements Groups
    Private ReadOnly m_Groups As New List(Of LegendControl.Group)
    Private m_NextHandle As Integer = 0

    Public ReadOnly Property Count() As Integer Implements Groups.Count
        Get
            Return m_Groups.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As LegendControl.Group Implements Groups.Item
        Get
            Return m_Groups(Index)
        End Get
    End Property
    Public Function ItemByHandle(ByVal Handle As Integer) As LegendControl.Group Implements Groups.ItemByHandle
        Return m_Groups.FirstOrDefault(Function(g) g.Handle = Handle)
    End Function
    Public Function Add(ByVal Name As String) As Integer Implements Groups.Add
        m_Groups.Add(New LegendControl.Group(m_NextHandle, Name))
        m_NextHandle += 1
        Return m_NextHandle - 1
    End Function
    ''' <summary>Removes a group with its layers' places in it.</summary>
    Public Function Remove(ByVal Handle As Integer) As Boolean Implements Groups.Remove
        Return m_Groups.Remove(ItemByHandle(Handle))
    End Function

    ''' <summary>The group that holds the layer, or Nothing.</summary>
    Public Function Holding(ByVal LayerHandle As Integer) As LegendControl.Group
        Return m_Groups.FirstOrDefault(Function(g) g.Layers.Contains(LayerHandle))
    End Function

    ''' <summary>Takes the layer out of its group.</summary>
    Public Sub Drop(ByVal LayerHandle As Integer)
        Dim g As LegendControl.Group = Holding(LayerHandle)
        If g IsNot Nothing Then g.Layers.Remove(LayerHandle)
    End Sub

    ''' <summary>Takes every layer out of the groups; the groups stay.</summary>
    Public Sub Empty()
        m_Groups.ForEach(Sub(g) g.Layers.Clear())
    End Sub

    ''' <summary>The layers' handles in the legend's order, and so the drawing's: the groups in their order, each group's layers by position.</summary>
    Public Function Order() As List(Of Integer)
        Return m_Groups.SelectMany(Function(g) g.Layers).ToList()
    End Function

    ''' <summary>Moves the layer to Position (clamped) in the group TargetGroup, else in the first group.</summary>
    Public Sub Place(ByVal LayerHandle As Integer, ByVal Position As Integer, ByVal TargetGroup As Integer)
        Drop(LayerHandle)
        If m_Groups.Count = 0 Then Add("Data Layers")
        Dim g As LegendControl.Group = If(ItemByHandle(TargetGroup), m_Groups(0))
        g.Layers.Insert(Math.Max(0, Math.Min(Position, g.Layers.Count)), LayerHandle)
    End Sub
End Class

Partial Friend Class HostLayers
    Private ReadOnly m_Groups As New HostGroups()
    Public ReadOnly Property Groups() As Groups Implements Layers.Groups
        Get
            Return m_Groups
        End Get
    End Property
    Friend Function GlobalPosition(ByVal l As HostLayer) As Integer
        Return m_All.IndexOf(l)
    End Function
End Class

Partial Public Class HostLayer
    Friend Owner As HostLayers
    Private ReadOnly m_Points As New List(Of Image)

    Private ReadOnly Property OwnerGroups() As HostGroups
        Get
            Return CType(Owner.Groups, HostGroups)
        End Get
    End Property
    Public ReadOnly Property Extents() As MapWinGIS.Extents Implements Layer.Extents
        Get
            Dim sf As MapWinGIS.Shapefile = TryCast(m_Object, MapWinGIS.Shapefile)
            If TypeOf m_Object Is MapWinGIS.Grid Then Return CType(m_Object, MapWinGIS.Grid).Extents
            Return If(sf Is Nothing, New MapWinGIS.Extents, sf.Extents)
        End Get
    End Property
    Public ReadOnly Property GlobalPosition() As Integer Implements Layer.GlobalPosition
        Get
            Return Owner.GlobalPosition(Me)
        End Get
    End Property
    Public ReadOnly Property GroupHandle() As Integer Implements Layer.GroupHandle
        Get
            Dim g As LegendControl.Group = OwnerGroups.Holding(m_Handle)
            Return If(g Is Nothing, -1, g.Handle)
        End Get
    End Property
    Public ReadOnly Property GroupPosition() As Integer Implements Layer.GroupPosition
        Get
            Dim g As LegendControl.Group = OwnerGroups.Holding(m_Handle)
            Return If(g Is Nothing, -1, g.Layers.IndexOf(m_Handle))
        End Get
    End Property
    Public Sub MoveTo(ByVal NewPosition As Integer, ByVal TargetGroup As Integer) Implements Layer.MoveTo
        OwnerGroups.Place(m_Handle, NewPosition, TargetGroup)
        Owner.Relist()
    End Sub
    ''' <summary>The proj4 string of a shapefile layer ("" for others).</summary>
    Public ReadOnly Property Projection() As String Implements Layer.Projection
        Get
            Dim sf As MapWinGIS.Shapefile = TryCast(m_Object, MapWinGIS.Shapefile)
            Return If(sf Is Nothing, "", sf.Projection)
        End Get
    End Property
    ''' <summary>Labels are not drawn by the map control stand-in: only the file name is kept.</summary>
    Public Sub ReloadLabels(ByVal LabelFile As String) Implements Layer.ReloadLabels
        LabelsFile = LabelFile
    End Sub
    Public Property LabelsFile As String
    Private m_HideFromLegend, m_UseTransparentColor As Boolean
    Private m_TransparentColor As Color
    ''' <summary>A layer hidden from the legend is not listed; it is still drawn when visible.</summary>
    Public Property HideFromLegend As Boolean Implements Layer.HideFromLegend
        Get
            Return m_HideFromLegend
        End Get
        Set(ByVal value As Boolean)
            m_HideFromLegend = value
            Owner.Relist()
        End Set
    End Property
    ' The display settings that File > Layer Properties shows (those of the category Display).
    <ComponentModel.Category("Display")> Public Property UseDynamicVisibility As Boolean Implements Layer.UseDynamicVisibility
    Public Property DynamicVisibilityExtents As MapWinGIS.Extents Implements Layer.DynamicVisibilityExtents
    ''' <summary>An image layer's transparent colour and its use are its image's, which the map control draws with.</summary>
    <ComponentModel.Category("Display")> Public Property UseTransparentColor As Boolean Implements Layer.UseTransparentColor
        Get
            Return m_UseTransparentColor
        End Get
        Set(ByVal value As Boolean)
            m_UseTransparentColor = value
            If TypeOf m_Object Is MapWinGIS.Image Then CType(m_Object, MapWinGIS.Image).UseTransparencyColor = value
        End Set
    End Property
    <ComponentModel.Category("Display")> Public Property ImageTransparentColor As Color Implements Layer.ImageTransparentColor
        Get
            Return m_TransparentColor
        End Get
        Set(ByVal value As Color)
            m_TransparentColor = value
            If TypeOf m_Object Is MapWinGIS.Image Then CType(m_Object, MapWinGIS.Image).TransparencyColor = CUInt(ColorTranslator.ToWin32(value))
        End Set
    End Property
    Public Property ColoringScheme As Object Implements Layer.ColoringScheme
    <ComponentModel.Category("Display")> Public Property Color As Color = Color.Black Implements Layer.Color
    Public Property OutlineColor As Color = Color.Black Implements Layer.OutlineColor
    <ComponentModel.Category("Display")> Public Property DrawFill As Boolean Implements Layer.DrawFill
    Public Property Expanded As Boolean Implements Layer.Expanded
    Public Property FillStipple As Object Implements Layer.FillStipple
    Public Property LineStipple As Object Implements Layer.LineStipple
    Public Property UserLineStipple As Integer Implements Layer.UserLineStipple
    Public Property LineOrPointSize As Single = 1 Implements Layer.LineOrPointSize
    Public Property LineSeparationFactor As Integer Implements Layer.LineSeparationFactor
    Public Property Icon As Object Implements Layer.Icon
    Public Property LabelsOffset As Integer Implements Layer.LabelsOffset
    Public Property LabelsScale As Boolean Implements Layer.LabelsScale
    Public Property LabelsShadow As Boolean Implements Layer.LabelsShadow
    Public Property LabelsShadowColor As Color Implements Layer.LabelsShadowColor
    Public Property LabelsVisible As Boolean Implements Layer.LabelsVisible
    Public Property UseLabelCollision As Boolean Implements Layer.UseLabelCollision
    Public Property UserPointType As Image Implements Layer.UserPointType
    Public ReadOnly Property UserPointImageListCount() As Integer Implements Layer.UserPointImageListCount
        Get
            Return m_Points.Count
        End Get
    End Property
    Public Function UserPointImageListAdd(ByVal Picture As Image) As Integer Implements Layer.UserPointImageListAdd
        m_Points.Add(Picture)
        Return m_Points.Count - 1
    End Function
    Public Function UserPointImageListItem(ByVal Index As Integer) As Image Implements Layer.UserPointImageListItem
        Return m_Points(Index)
    End Function
End Class

Partial Friend Class HostView
    Private m_MapLocks, m_LegendLocks As Integer
    Private ReadOnly m_History As New List(Of MapWinGIS.Extents)
    ''' <summary>The view's earlier extents, oldest first.</summary>
    Public ReadOnly Property ExtentHistory() As List(Of MapWinGIS.Extents) Implements View.ExtentHistory
        Get
            Return m_History
        End Get
    End Property
    Private Sub RecordExtents()
        Dim e As MapWinGIS.Extents = m_Host.Map.Extents, copy As New MapWinGIS.Extents
        copy.SetBounds(e.xMin, e.yMin, e.zMin, e.xMax, e.yMax, e.zMax)
        m_History.Add(copy)
    End Sub
    ''' <summary>While the map is locked, it is not redrawn.</summary>
    Public Sub LockMap() Implements View.LockMap
        m_MapLocks += 1
        m_Host.Map.SuspendLayout()
    End Sub
    Public Sub UnlockMap() Implements View.UnlockMap
        If m_MapLocks > 0 Then m_MapLocks -= 1
        If m_MapLocks = 0 Then m_Host.Map.ResumeLayout() : m_Host.Map.Invalidate()
    End Sub
    ''' <summary>While the legend is locked, the layer list is not redrawn.</summary>
    Public Sub LockLegend() Implements View.LockLegend
        If m_LegendLocks = 0 Then m_Host.LayerList.BeginUpdate()
        m_LegendLocks += 1
    End Sub
    Public Sub UnlockLegend() Implements View.UnlockLegend
        If m_LegendLocks = 0 Then Exit Sub
        m_LegendLocks -= 1
        If m_LegendLocks = 0 Then m_Host.LayerList.EndUpdate()
    End Sub
End Class

Partial Friend Class HostStatusBar
    ''' <summary>Inserts a panel at Position (clamped to the panels there are).</summary>
    Public Function AddPanel(ByVal Text As String, ByVal Position As Integer, ByVal Width As Integer, ByVal AutoSize As StatusBarPanelAutoSize) As StatusBarPanel Implements MapWindow.Interfaces.StatusBar.AddPanel
        Dim p As New StatusBarPanel() With {.Text = Text, .Width = Width, .AutoSize = AutoSize}
        m_Host.Status.Panels.Insert(Math.Max(0, Math.Min(Position, m_Host.Status.Panels.Count)), p)
        Return p
    End Function
    Public Function RemovePanel(ByVal Panel As StatusBarPanel) As Boolean Implements MapWindow.Interfaces.StatusBar.RemovePanel
        If Not m_Host.Status.Panels.Contains(Panel) Then Return False
        m_Host.Status.Panels.Remove(Panel)
        Return True
    End Function
End Class

Partial Friend Class HostProject
    Public Property ProjectProjection As String = "" Implements Project.ProjectProjection
End Class

Partial Public Class MainForm
    Public Function GetOCX() As Object Implements IMapWin.GetOCX
        Return Map
    End Function
    ''' <summary>The map control stand-in keeps no dynamic visibility, so this only redraws the map.</summary>
    Public Sub RefreshDynamicVisibility() Implements IMapWin.RefreshDynamicVisibility
        Map.Invalidate()
    End Sub
End Class
