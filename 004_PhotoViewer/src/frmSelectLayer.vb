''' <summary>
''' Lets the user pick one of the map's layers of a given type.
''' </summary>
Partial Public Class frmSelectLayer
    Public Enum LayerType
        Image = MapWindow.Interfaces.eLayerType.Image
        LineShapefile = MapWindow.Interfaces.eLayerType.LineShapefile
        PointShapefile = MapWindow.Interfaces.eLayerType.PointShapefile
        PolygonShapefile = MapWindow.Interfaces.eLayerType.PolygonShapefile
        Grid = MapWindow.Interfaces.eLayerType.Grid
    End Enum

    Private ReadOnly m_MapWin As MapWindow.Interfaces.IMapWin

    Public Sub New(ByVal MapWin As MapWindow.Interfaces.IMapWin)
        InitializeComponent()
        m_MapWin = MapWin
    End Sub

    ''' <summary>Lists the layers of that type and returns the one chosen, Nothing on cancel.</summary>
    Public Function SelectLayer(ByVal Type As LayerType, ByVal Title As String) As MapWindow.Interfaces.Layer
        Me.Text = Title
        lstLayers.Items.Clear()
        ' Positions run from 0 to NumLayers - 1; GetHandle turns a position into the handle by
        ' which Layers is indexed.
        For i As Integer = 0 To m_MapWin.Layers.NumLayers - 1
            Dim l As MapWindow.Interfaces.Layer = m_MapWin.Layers(m_MapWin.Layers.GetHandle(i))
            If l IsNot Nothing AndAlso l.LayerType = CType(Type, MapWindow.Interfaces.eLayerType) Then lstLayers.Items.Add(l)
        Next
        ' Preselecting the first layer lets OK return it without a click; with no matching layers,
        ' SelectedItem stays Nothing and Nothing is returned even after OK.
        If lstLayers.Items.Count > 0 Then lstLayers.SelectedIndex = 0
        If ShowDialog() <> DialogResult.OK Then Return Nothing
        Return CType(lstLayers.SelectedItem, MapWindow.Interfaces.Layer)
    End Function

    Private Sub lstLayers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLayers.DoubleClick
        ' A double-click on a layer accepts it, exactly like OK; a double-click on empty space
        ' does nothing.
        If lstLayers.SelectedItem IsNot Nothing Then DialogResult = DialogResult.OK
    End Sub
End Class
