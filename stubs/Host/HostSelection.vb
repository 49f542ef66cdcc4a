' Stand-in for the host map application's selection tool, cursor and layer symbols: in the
' selection cursor mode a click (or a dragged box) on the map selects the current shapefile layer's
' shapes there and hands them to the plug-ins' ShapesSelected.
Imports MapWindow.Interfaces

Partial Public Class MainForm
    Friend MapCursorMode As MapWinGIS.tkCursorMode = MapWinGIS.tkCursorMode.cmPan
    Friend MapCursorKind As MapWinGIS.tkCursor = MapWinGIS.tkCursor.crsrMapDefault
    Private m_SelectStart As System.Drawing.Point

    Private Sub Map_SelectDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        m_SelectStart = e.Location
    End Sub

    ''' <summary>Selects the shapes within 3 pixels of the click, or in the dragged box.</summary>
    Private Sub Map_SelectUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If MapCursorMode <> MapWinGIS.tkCursorMode.cmSelection OrElse e.Button <> MouseButtons.Left Then Return
        Dim sf As MapWinGIS.Shapefile = TryCast(Map.GetObject(m_Layers.CurrentLayer), MapWinGIS.Shapefile)
        If sf Is Nothing Then Return
        Dim x1, y1, x2, y2 As Double
        Map.PixelToProj(Math.Min(e.X, m_SelectStart.X) - 3, Math.Max(e.Y, m_SelectStart.Y) + 3, x1, y1)
        Map.PixelToProj(Math.Max(e.X, m_SelectStart.X) + 3, Math.Min(e.Y, m_SelectStart.Y) - 3, x2, y2)
        Dim box As New MapWinGIS.Extents
        box.SetBounds(x1, y1, 0, x2, y2, 0)
        Dim found As Object = Nothing
        sf.SelectShapes(box, 0, MapWinGIS.SelectMode.INTERSECTION, found)
        SelectShapes(m_Layers.CurrentLayer, CType(found, Integer()))
    End Sub

    ''' <summary>Makes these shapes of a layer the selection and tells the plug-ins.</summary>
    Public Sub SelectShapes(ByVal LayerHandle As Integer, ByVal ShapeIndexes As IEnumerable(Of Integer))
        ' The shapes are only reported to the plug-ins and counted in the status bar. Nothing is
        ' drawn as selected here, whereas MapWindow also highlights the selection on the map.
        Dim info As New SelectInfo With {.LayerHandle = LayerHandle}
        For Each i As Integer In ShapeIndexes
            info.Selected.Add(New SelectedShape(i))
        Next
        Status.Panels(0).Text = info.NumSelected & " shape(s) selected"
        ForEachPlugin(Sub(p, ByRef h) p.ShapesSelected(LayerHandle, info))
    End Sub
End Class

Partial Friend Class HostView
    Public Property CursorMode() As MapWinGIS.tkCursorMode Implements View.CursorMode
        Get
            Return m_Host.MapCursorMode
        End Get
        Set(ByVal value As MapWinGIS.tkCursorMode)
            m_Host.MapCursorMode = value
        End Set
    End Property
    Public Property MapCursor() As MapWinGIS.tkCursor Implements View.MapCursor
        Get
            Return m_Host.MapCursorKind
        End Get
        Set(ByVal value As MapWinGIS.tkCursor)
            m_Host.MapCursorKind = value
            m_Host.Map.Cursor = If(value = MapWinGIS.tkCursor.crsrCross, Cursors.Cross, If(value = MapWinGIS.tkCursor.crsrWait, Cursors.WaitCursor, Cursors.Default))
        End Set
    End Property
    ''' <summary>
    ''' Only the status text is emptied, because this stub holds no shape selection. MapWindow's
    ''' view clears the selected shapes on the map.
    ''' </summary>
    Public Sub ClearSelectedShapes() Implements View.ClearSelectedShapes
        m_Host.Status.Panels(0).Text = ""
    End Sub
End Class

Partial Friend Class HostToolbar
    Public Function AddButton(ByVal Name As String, ByVal Picture As System.Drawing.Bitmap) As ToolbarButton Implements Toolbar.AddButton
        Dim b As ToolbarButton = AddButton(Name)
        b.Picture = Picture
        Return b
    End Function
End Class

Partial Public Class HostLayer
    Public Property PointType() As MapWinGIS.tkPointType Implements Layer.PointType
    Public Property Tag() As String = "" Implements Layer.Tag

    Public Sub ZoomTo() Implements Layer.ZoomTo
        Owner.ZoomToLayer(Me)
    End Sub
End Class

Partial Friend Class HostLayers
    Friend Sub ZoomToLayer(ByVal l As HostLayer)
        ZoomTo(l.GetObject())
    End Sub
End Class
