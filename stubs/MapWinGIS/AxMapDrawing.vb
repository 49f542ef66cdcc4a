' Stand-in for the map control's point symbols and drawing layers (AxMapWinGIS.AxMap), and the
' MapWinGIS enums of cursors, point types and drawing lists: points of shapefile layers in a colour
' and size of their own, and drawing layers of points in map coordinates, drawn over the layers.
Namespace MapWinGIS
    Public Enum tkCursorMode
        cmZoomIn = 0
        cmZoomOut = 1
        cmPan = 2
        cmSelection = 3
        cmNone = 4
    End Enum

    Public Enum tkCursor
        crsrMapDefault = 0
        crsrAppStarting = 1
        crsrArrow = 2
        crsrCross = 3
        crsrHelp = 4
        crsrIBeam = 5
        crsrNo = 6
        crsrSizeAll = 7
        crsrSizeNESW = 8
        crsrSizeNS = 9
        crsrSizeNWSE = 10
        crsrSizeWE = 11
        crsrUpArrow = 12
        crsrWait = 13
        crsrUserDefined = 14
    End Enum

    Public Enum tkPointType
        ptSquare = 0
        ptCircle = 1
        ptDiamond = 2
        ptTriangleUp = 3
        ptTriangleDown = 4
        ptTriangleLeft = 5
        ptTriangleRight = 6
        ptUserDefined = 7
        ptImageList = 8
        ptFontChar = 9
    End Enum

    Public Enum tkDrawReferenceList
        dlScreenReferencedList = 0
        dlSpatiallyReferencedList = 1
    End Enum
End Namespace

Namespace AxMapWinGIS
    Partial Public Class AxMap
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>The saved state of the control; the stand-in keeps none.</summary>
        Public Property OcxState() As System.Windows.Forms.AxHost.State

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private ReadOnly m_PointColor As New Dictionary(Of Integer, UInteger)
        Private ReadOnly m_PointSize As New Dictionary(Of Integer, Single)
        ' Each drawing layer: its points as x, y, size and RGB colour.
        Private ReadOnly m_Drawings As New Dictionary(Of Integer, List(Of Double()))
        Private m_CurrentDrawing As Integer = -1

        ''' <summary>The colour (an RGB value) of a shapefile layer's points.</summary>
        Public Property ShapeLayerPointColor(ByVal LayerHandle As Integer) As UInteger
            Get
                Dim c As UInteger = 0
                m_PointColor.TryGetValue(LayerHandle, c)
                Return c
            End Get
            Set(ByVal value As UInteger)
                m_PointColor(LayerHandle) = value
                Invalidate()
            End Set
        End Property

        Public Property ShapeLayerPointSize(ByVal LayerHandle As Integer) As Single
            Get
                Dim s As Single = 4
                m_PointSize.TryGetValue(LayerHandle, s)
                Return s
            End Get
            Set(ByVal value As Single)
                m_PointSize(LayerHandle) = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Starts a drawing layer that the following Draw calls go to; returns its handle.</summary>
        Public Function NewDrawing(ByVal Projection As MapWinGIS.tkDrawReferenceList) As Integer
            m_CurrentDrawing = If(m_Drawings.Count = 0, 0, m_Drawings.Keys.Max() + 1)
            m_Drawings(m_CurrentDrawing) = New List(Of Double())
            Return m_CurrentDrawing
        End Function

        Public Sub DrawPoint(ByVal x As Double, ByVal y As Double, ByVal pixelSize As Integer, ByVal Color As UInteger)
            If Not m_Drawings.ContainsKey(m_CurrentDrawing) Then NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
            m_Drawings(m_CurrentDrawing).Add(New Double() {x, y, pixelSize, Color})
            Invalidate()
        End Sub

        Public Sub ClearDrawing(ByVal DrawHandle As Integer)
            m_Drawings.Remove(DrawHandle)
            Invalidate()
        End Sub

        Public Sub ClearDrawings()
            m_Drawings.Clear()
            Invalidate()
        End Sub

        Private Shared Function ToColor(ByVal c As UInteger) As System.Drawing.Color
            Return System.Drawing.Color.FromArgb(CInt(c And &HFF), CInt((c >> 8) And &HFF), CInt((c >> 16) And &HFF))
        End Function

        ''' <summary>Draws the points of layers that have a colour of their own, then the drawing layers.</summary>
        Private Sub PaintPoints(ByVal g As System.Drawing.Graphics)
            Dim px, py As Double
            For Each h As Integer In m_PointColor.Keys
                Dim sf As MapWinGIS.Shapefile = TryCast(GetObject(h), MapWinGIS.Shapefile)
                If sf Is Nothing OrElse Not LayerVisible(h) Then Continue For
                Dim s As Single = ShapeLayerPointSize(h)
                Using b As New System.Drawing.SolidBrush(ToColor(m_PointColor(h)))
                    For Each shp As MapWinGIS.ShpShape In sf.Shapes
                        For i As Integer = 0 To shp.X.Count - 1
                            ProjToPixel(shp.X(i), shp.Y(i), px, py)
                            g.FillEllipse(b, CSng(px) - s, CSng(py) - s, 2 * s, 2 * s)
                        Next
                    Next
                End Using
            Next
            For Each d As List(Of Double()) In m_Drawings.Values
                For Each p As Double() In d
                    ProjToPixel(p(0), p(1), px, py)
                    Using b As New System.Drawing.SolidBrush(ToColor(CUInt(p(3))))
                        g.FillEllipse(b, CSng(px - p(2)), CSng(py - p(2)), CSng(2 * p(2)), CSng(2 * p(2)))
                    End Using
                Next
            Next
        End Sub
    End Class
End Namespace
