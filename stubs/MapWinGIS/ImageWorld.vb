' Stand-in for MapWinGIS.Image's place on the map, for 009: an image with a world file beside it
' (.pgw for .png, .bpw for .bmp, ...: six lines, the pixel's width, two rotations, its height and
' the map x and y of the upper left pixel's centre) has extents, and the map control stand-in draws
' it stretched over them, its transparent colour left clear when it is used. An image without one is
' not placed.
Namespace MapWinGIS
    Partial Public Class Image
        Public ReadOnly Property Extents() As Extents
            Get
                Dim ext As String = IO.Path.GetExtension(m_Filename)
                If ext.Length < 3 Then Return Nothing
                Dim world As String = IO.Path.ChangeExtension(m_Filename, "." & ext(1) & ext(ext.Length - 1) & "w")
                If Not IO.File.Exists(world) Then Return Nothing
                Dim w() As Double = IO.File.ReadAllLines(world).Where(Function(l) l.Trim() <> "").Select(Function(l) Double.Parse(l, Globalization.CultureInfo.InvariantCulture)).ToArray()
                Dim size As System.Drawing.Size
                Using b As New System.Drawing.Bitmap(m_Filename)
                    size = b.Size
                End Using
                Dim e As New Extents
                e.SetBounds(w(4) - w(0) / 2, w(5) - w(3) / 2 + w(3) * size.Height, 0, w(4) - w(0) / 2 + w(0) * size.Width, w(5) - w(3) / 2, 0)
                Return e
            End Get
        End Property
    End Class
End Namespace

Namespace AxMapWinGIS
    Partial Public Class AxMap
        Private Sub DrawImage(ByVal g As System.Drawing.Graphics, ByVal img As MapWinGIS.Image)
            Dim ext As MapWinGIS.Extents = img.Extents
            If ext Is Nothing Then Return
            Dim x0, y0, x1, y1 As Double
            ProjToPixel(ext.xMin, ext.yMax, x0, y0)
            ProjToPixel(ext.xMax, ext.yMin, x1, y1)
            Using b As New System.Drawing.Bitmap(img.Filename)
                If img.UseTransparencyColor Then b.MakeTransparent(ToColor(img.TransparencyColor))
                g.DrawImage(b, New System.Drawing.RectangleF(CSng(x0), CSng(y0), CSng(x1 - x0), CSng(y1 - y0)))
            End Using
        End Sub
    End Class
End Namespace
