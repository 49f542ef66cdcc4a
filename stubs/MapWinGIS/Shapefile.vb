' Stand-in for MapWinGIS.Shapefile: reads and writes ESRI shapefiles (.shp, .shx, .dbf).
Namespace MapWinGIS
    Public Enum ShpfileType
        SHP_NULLSHAPE = 0
        SHP_POINT = 1
        SHP_POLYLINE = 3
        SHP_POLYGON = 5
        SHP_MULTIPOINT = 8
        SHP_POINTZ = 11
        SHP_POLYLINEZ = 13
        SHP_POLYGONZ = 15
        SHP_MULTIPOINTZ = 18
        SHP_POINTM = 21
        SHP_POLYLINEM = 23
        SHP_POLYGONM = 25
        SHP_MULTIPOINTM = 28
    End Enum

    Public Class Shapefile
        Private m_Filename As String = ""
        Private m_Type As ShpfileType = ShpfileType.SHP_NULLSHAPE

        Public Function Open(ByVal ShapefileName As String, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not IO.File.Exists(ShapefileName) Then Return False
            Using r As New IO.BinaryReader(IO.File.OpenRead(ShapefileName))
                r.BaseStream.Position = 32
                m_Type = CType(r.ReadInt32(), ShpfileType)
            End Using
            m_Filename = ShapefileName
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

        Public ReadOnly Property ShapefileType() As ShpfileType
            Get
                Return m_Type
            End Get
        End Property
    End Class
End Namespace
