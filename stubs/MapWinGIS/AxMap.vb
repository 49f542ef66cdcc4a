' Stand-in for the map control (AxMapWinGIS.AxMap). A renderer is not rebuilt: the control keeps
' its layers and extents, draws each visible layer as plain outlines and points, and converts between
' pixels and map coordinates. It derives from Control because Mono's AxHost throws.
Namespace AxMapWinGIS
    Partial Public Class AxMap
        Inherits System.Windows.Forms.Control

        Private ReadOnly m_Layers As New Dictionary(Of Integer, Object)
        Private ReadOnly m_Order As New List(Of Integer)
        Private m_NextHandle As Integer = 0
        Private m_Extents As New MapWinGIS.Extents
        Private ReadOnly m_Hidden As New HashSet(Of Integer)

        Public Sub New()
            m_Extents.SetBounds(0, 0, 0, 100, 100, 0)
            Me.BackColor = System.Drawing.Color.White
            Me.DoubleBuffered = True
        End Sub

        Public Function AddLayer(ByVal Obj As Object, ByVal Visible As Boolean) As Integer
            Dim h As Integer = m_NextHandle
            m_NextHandle += 1
            m_Layers(h) = Obj
            m_Order.Add(h)
            LayerVisible(h) = Visible
            Return h
        End Function

        ''' <summary>Whether the layer is drawn.</summary>
        Public Property LayerVisible(ByVal LayerHandle As Integer) As Boolean
            Get
                Return Not m_Hidden.Contains(LayerHandle)
            End Get
            Set(ByVal value As Boolean)
                If value Then m_Hidden.Remove(LayerHandle) Else m_Hidden.Add(LayerHandle)
                Invalidate()
            End Set
        End Property

        Public Sub RemoveLayer(ByVal LayerHandle As Integer)
            m_Layers.Remove(LayerHandle)
            m_Order.Remove(LayerHandle)
            Invalidate()
        End Sub

        Public Sub RemoveAllLayers()
            m_Layers.Clear()
            m_Order.Clear()
            Invalidate()
        End Sub

        Public ReadOnly Property NumLayers() As Integer
            Get
                Return m_Order.Count
            End Get
        End Property

        Public Function LayerHandle(ByVal LayerPosition As Integer) As Integer
            Return m_Order(LayerPosition)
        End Function

        ''' <summary>The layer's place in the drawing order (0 is drawn first), or -1.</summary>
        Public Function LayerPosition(ByVal LayerHandle As Integer) As Integer
            Return m_Order.IndexOf(LayerHandle)
        End Function

        ''' <summary>Moves the layer at InitialPosition in the drawing order to TargetPosition.</summary>
        Public Function MoveLayer(ByVal InitialPosition As Integer, ByVal TargetPosition As Integer) As Boolean
            Dim h As Integer = m_Order(InitialPosition)
            m_Order.RemoveAt(InitialPosition)
            m_Order.Insert(TargetPosition, h)
            Invalidate()
            Return True
        End Function

        Public Function GetObject(ByVal LayerHandle As Integer) As Object
            Dim o As Object = Nothing
            m_Layers.TryGetValue(LayerHandle, o)
            Return o
        End Function

        Public Property Extents() As Object
            Get
                Return m_Extents
            End Get
            Set(ByVal value As Object)
                m_Extents = CType(value, MapWinGIS.Extents)
                Invalidate()
            End Set
        End Property

        ''' <summary>Map units per pixel, the same on both axes so that the extents fit the control.</summary>
        Private Function Scale() As Double
            Dim w As Double = Math.Max(1, ClientSize.Width), h As Double = Math.Max(1, ClientSize.Height)
            Dim sx As Double = (m_Extents.xMax - m_Extents.xMin) / w
            Dim sy As Double = (m_Extents.yMax - m_Extents.yMin) / h
            Dim s As Double = Math.Max(sx, sy)
            If s <= 0 Then s = 1
            Return s
        End Function

        Public Sub PixelToProj(ByVal PixelX As Double, ByVal PixelY As Double, ByRef ProjX As Double, ByRef ProjY As Double)
            Dim s As Double = Scale()
            ProjX = m_Extents.xMin + PixelX * s
            ProjY = m_Extents.yMax - PixelY * s
        End Sub

        Public Sub ProjToPixel(ByVal ProjX As Double, ByVal ProjY As Double, ByRef PixelX As Double, ByRef PixelY As Double)
            Dim s As Double = Scale()
            PixelX = (ProjX - m_Extents.xMin) / s
            PixelY = (m_Extents.yMax - ProjY) / s
        End Sub

        ''' <summary>Draws a grid layer plainly: each cell a grey from dark (minimum) to light (maximum), nodata cells left out.</summary>
        Private Sub DrawGrid(ByVal g As System.Drawing.Graphics, ByVal grd As MapWinGIS.Grid)
            If grd Is Nothing OrElse grd.Header.NumberCols < 1 OrElse grd.Header.NumberRows < 1 Then Return
            Dim h As MapWinGIS.GridHeader = grd.Header, lo As Double = grd.Minimum, span As Double = grd.Maximum - lo
            Using bmp As New System.Drawing.Bitmap(h.NumberCols, h.NumberRows)
                For r As Integer = 0 To h.NumberRows - 1
                    For c As Integer = 0 To h.NumberCols - 1
                        Dim v As Double = grd.Value(c, r)
                        Dim k As Integer = 40 + CInt(If(span > 0, 190 * (v - lo) / span, 0))
                        If v <> CSng(h.NodataValue) Then bmp.SetPixel(c, r, System.Drawing.Color.FromArgb(k, k, k))
                    Next
                Next
                Dim ext As MapWinGIS.Extents = grd.Extents, x0, y0, x1, y1 As Double
                ProjToPixel(ext.xMin, ext.yMax, x0, y0)
                ProjToPixel(ext.xMax, ext.yMin, x1, y1)
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor
                g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half
                g.DrawImage(bmp, New System.Drawing.RectangleF(CSng(x0), CSng(y0), CSng(x1 - x0), CSng(y1 - y0)))
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            Draw(e.Graphics)
        End Sub

        ''' <summary>Draws the visible layers and the drawings on g, in the control's pixels (a printer's page too).</summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics)
            For Each h As Integer In m_Order
                If LayerVisible(h) Then DrawLayer(g, m_Layers(h))
            Next
            PaintPoints(g)
        End Sub

        ''' <summary>Draws one layer: an image in place, a grid as grey cells, a shapefile's polylines and
        ''' polygons as outlines and its points and multipoints as small marks.</summary>
        Private Sub DrawLayer(ByVal g As System.Drawing.Graphics, ByVal Obj As Object)
            If TypeOf Obj Is MapWinGIS.Image Then DrawImage(g, CType(Obj, MapWinGIS.Image))
            If TypeOf Obj Is MapWinGIS.Grid Then DrawGrid(g, CType(Obj, MapWinGIS.Grid))
            Dim sf As MapWinGIS.Shapefile = TryCast(Obj, MapWinGIS.Shapefile)
            If sf Is Nothing Then Return
            For Each s As MapWinGIS.ShpShape In sf.Shapes
                Dim pts(s.X.Count - 1) As System.Drawing.PointF, px, py As Double
                For i As Integer = 0 To pts.Length - 1
                    ProjToPixel(s.X(i), s.Y(i), px, py)
                    pts(i) = New System.Drawing.PointF(CSng(px), CSng(py))
                Next
                If s.Parts.Count = 0 Then
                    For Each p As System.Drawing.PointF In pts
                        g.FillRectangle(System.Drawing.Brushes.Black, p.X - 2, p.Y - 2, 4, 4)
                    Next
                End If
                For k As Integer = 0 To s.Parts.Count - 1
                    Dim last As Integer = If(k + 1 < s.Parts.Count, s.Parts(k + 1), pts.Length)
                    If last - s.Parts(k) >= 2 Then g.DrawLines(System.Drawing.Pens.Black, pts.Skip(s.Parts(k)).Take(last - s.Parts(k)).ToArray())
                Next
            Next
        End Sub
    End Class
End Namespace
