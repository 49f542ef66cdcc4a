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
    End Class
End Namespace
