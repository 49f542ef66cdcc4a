' Stand-in for MapWinGIS.Image: an image file shown as a map layer.
Namespace MapWinGIS
    Partial Public Class Image
        Private m_Filename As String = ""
        Public Function Open(ByVal ImageFileName As String, Optional ByVal FileType As Object = Nothing, Optional ByVal InRam As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not IO.File.Exists(ImageFileName) Then Return False
            m_Filename = ImageFileName
            Return True
        End Function
        Public Function Close() As Boolean
            Return True
        End Function
        Public ReadOnly Property Filename() As String
            Get
                Return m_Filename
            End Get
        End Property

        ' A picture used as a point symbol; the transparent colour (an RGB value as VB's RGB gives) of
        ' the picture or of the image drawn as a layer.
        Public Picture As System.Drawing.Image
        Public TransparencyColor As UInteger
        Public UseTransparencyColor As Boolean
        ''' <summary>The RGB value of the picture's pixel at (Row, Column).</summary>
        Public ReadOnly Property Value(ByVal Row As Integer, ByVal Column As Integer) As Integer
            Get
                Dim c As System.Drawing.Color = CType(Picture, System.Drawing.Bitmap).GetPixel(Column, Row)
                Return RGB(c.R, c.G, c.B)
            End Get
        End Property
        ''' <summary>As a layer's point symbol the image is its picture.</summary>
        Public Shared Widening Operator CType(ByVal Image As Image) As System.Drawing.Image
            Return If(Image Is Nothing, Nothing, Image.Picture)
        End Operator
    End Class
End Namespace
