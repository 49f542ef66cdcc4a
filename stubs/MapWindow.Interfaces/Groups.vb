' Stand-in for the host's layer groups and the other members of its object model that
' 009_OnlineDataPlugin calls. stubs/Host implements them.
Namespace MapWindow.Interfaces
    Public Interface Groups
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As LegendControl.Group
        Function ItemByHandle(ByVal Handle As Integer) As LegendControl.Group
        Function Add(ByVal Name As String) As Integer
        Function Remove(ByVal Handle As Integer) As Boolean
    End Interface

    Partial Public Interface IMapWin
        Function GetOCX() As Object
        Sub RefreshDynamicVisibility()
    End Interface

    Partial Public Interface StatusBar
        Function AddPanel(ByVal Text As String, ByVal Position As Integer, ByVal Width As Integer, ByVal AutoSize As System.Windows.Forms.StatusBarPanelAutoSize) As System.Windows.Forms.StatusBarPanel
        Function RemovePanel(ByVal Panel As System.Windows.Forms.StatusBarPanel) As Boolean
    End Interface

    Partial Public Interface Project
        Property ProjectProjection() As String
    End Interface

    Partial Public Interface View
        Sub LockMap()
        Sub UnlockMap()
        Sub LockLegend()
        Sub UnlockLegend()
        ReadOnly Property ExtentHistory() As List(Of MapWinGIS.Extents)
    End Interface

    Partial Public Class SelectedShape
        ''' <summary>The selected shape's extents.</summary>
        Public Extents As MapWinGIS.Extents
    End Class

    Partial Public Interface Layers
        ReadOnly Property Groups() As Groups
    End Interface

    Partial Public Interface Layer
        ReadOnly Property Extents() As MapWinGIS.Extents
        ReadOnly Property GlobalPosition() As Integer
        ReadOnly Property GroupHandle() As Integer
        ReadOnly Property GroupPosition() As Integer
        Sub MoveTo(ByVal NewPosition As Integer, ByVal TargetGroup As Integer)
        ReadOnly Property Projection() As String
        Sub ReloadLabels(ByVal LabelFile As String)
        Property HideFromLegend() As Boolean
        Property UseDynamicVisibility() As Boolean
        Property DynamicVisibilityExtents() As MapWinGIS.Extents
        Property UseTransparentColor() As Boolean
        Property ImageTransparentColor() As System.Drawing.Color
        Property ColoringScheme() As Object
        Property Color() As System.Drawing.Color
        Property OutlineColor() As System.Drawing.Color
        Property DrawFill() As Boolean
        Property Expanded() As Boolean
        Property FillStipple() As Object
        Property LineStipple() As Object
        Property UserLineStipple() As Integer
        Property LineOrPointSize() As Single
        Property LineSeparationFactor() As Integer
        Property Icon() As Object
        Property LabelsOffset() As Integer
        Property LabelsScale() As Boolean
        Property LabelsShadow() As Boolean
        Property LabelsShadowColor() As System.Drawing.Color
        Property LabelsVisible() As Boolean
        Property UseLabelCollision() As Boolean
        Property UserPointType() As System.Drawing.Image
        ReadOnly Property UserPointImageListCount() As Integer
        Function UserPointImageListAdd(ByVal Picture As System.Drawing.Image) As Integer
        Function UserPointImageListItem(ByVal Index As Integer) As System.Drawing.Image
    End Interface
End Namespace
