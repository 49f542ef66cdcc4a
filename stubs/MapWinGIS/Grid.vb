' Stand-in for MapWinGIS.Grid: raster grids stored as ESRI ASCII grids (.asc).
Namespace MapWinGIS
    Public Class Grid
        Private m_Filename As String = ""
        Public Function Open(ByVal Filename As String, Optional ByVal DataType As Object = Nothing, Optional ByVal InRam As Boolean = True, Optional ByVal FileType As Object = Nothing, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not IO.File.Exists(Filename) Then Return False
            m_Filename = Filename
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
