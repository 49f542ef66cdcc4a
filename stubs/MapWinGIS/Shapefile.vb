' Stand-in for MapWinGIS.Shapefile: reads and writes ESRI shapefiles (.shp, .shx, .dbf) of points,
' multipoints, polylines and polygons, with Z and M. The shapes stay in memory as ShpShape records,
' the attribute table as a DbfTable (Dbf.vb).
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

    Public Enum FieldType
        STRING_FIELD = 0
        INTEGER_FIELD = 1
        DOUBLE_FIELD = 2
    End Enum

    ''' <summary>One attribute column; it shares its definition with the shapefile's table.</summary>
    Public Class Field
        Friend Def As New DbfField("", "C"c, 10, 0)

        Public Property Name() As String
            Get
                Return Def.Name
            End Get
            Set(ByVal value As String)
                Def.Name = value
            End Set
        End Property

        ''' <summary>C, L and D read as text, N without decimals as integer, other N and F as double.
        ''' Setting it makes the column C for text, else N.</summary>
        Public Property Type() As FieldType
            Get
                If Def.Type = "N"c AndAlso Def.Decimals = 0 Then Return FieldType.INTEGER_FIELD
                If Def.Type = "N"c OrElse Def.Type = "F"c Then Return FieldType.DOUBLE_FIELD
                Return FieldType.STRING_FIELD
            End Get
            Set(ByVal value As FieldType)
                Def.Type = If(value = FieldType.STRING_FIELD, "C"c, "N"c)
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return Def.Length
            End Get
            Set(ByVal value As Integer)
                Def.Length = value
            End Set
        End Property

        Public Property Precision() As Integer
            Get
                Return Def.Decimals
            End Get
            Set(ByVal value As Integer)
                Def.Decimals = value
            End Set
        End Property
    End Class

    ''' <summary>One shape record: Parts holds the index of each part's first point (empty for points).</summary>
    Friend Class ShpShape
        Public ShapeType As ShpfileType
        Public ReadOnly Parts As New List(Of Integer)
        Public ReadOnly X, Y, Z, M As New List(Of Double)
    End Class

    Partial Public Class Shapefile
        Private m_Filename As String = ""
        Private m_Type As ShpfileType = ShpfileType.SHP_NULLSHAPE
        Friend ReadOnly Shapes As New List(Of ShpShape)
        Friend Table As New DbfTable

        Public Function Open(ByVal ShapefileName As String, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not IO.File.Exists(ShapefileName) Then Return False
            Shapes.Clear()
            Try
                Using r As New IO.BinaryReader(IO.File.OpenRead(ShapefileName))
                    r.BaseStream.Position = 24
                    Dim fileEnd As Long = Math.Min(2L * BE(r.ReadInt32()), r.BaseStream.Length)
                    r.BaseStream.Position = 32
                    m_Type = CType(r.ReadInt32(), ShpfileType)
                    r.BaseStream.Position = 100
                    Do While r.BaseStream.Position + 8 <= fileEnd
                        r.ReadInt32()
                        Dim len As Long = 2L * BE(r.ReadInt32())
                        Dim recEnd As Long = r.BaseStream.Position + len
                        Shapes.Add(ReadShape(r, recEnd))
                        r.BaseStream.Position = recEnd
                    Loop
                End Using
                Dim dbf As String = IO.Path.ChangeExtension(ShapefileName, ".dbf")
                Table = If(IO.File.Exists(dbf), DbfTable.Read(dbf), New DbfTable)
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is ArgumentException
                Return False
            End Try
            m_Filename = ShapefileName
            Return True
        End Function

        Public Function Close() As Boolean
            Shapes.Clear()
            Table = New DbfTable
            m_Filename = ""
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

        Public ReadOnly Property NumShapes() As Integer
            Get
                Return Shapes.Count
            End Get
        End Property

        Public ReadOnly Property NumFields() As Integer
            Get
                Return Table.Fields.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal FieldIndex As Integer) As Field
            Get
                If FieldIndex < 0 OrElse FieldIndex >= Table.Fields.Count Then Return Nothing
                Return New Field With {.Def = Table.Fields(FieldIndex)}
            End Get
        End Property

        Public ReadOnly Property Extents() As Extents
            Get
                Return ExtentsOf(Shapes)
            End Get
        End Property

        ''' <summary>The box of the shapes' points, with their Z range (zeros when there are none).</summary>
        Friend Shared Function ExtentsOf(ByVal list As IEnumerable(Of ShpShape)) As Extents
            Dim b As Double() = Bounds(list)
            Dim e As New Extents
            e.SetBounds(b(0), b(1), b(4), b(2), b(3), b(5))
            Return e
        End Function

        ''' <summary>Writes the shapes to ShapefileName and its .shx, and the table to its .dbf.</summary>
        Friend Sub Write(ByVal ShapefileName As String)
            Dim recs As List(Of Byte()) = Shapes.Select(AddressOf ShapeBytes).ToList()
            Using shp As New IO.BinaryWriter(IO.File.Create(ShapefileName)),
                  shx As New IO.BinaryWriter(IO.File.Create(IO.Path.ChangeExtension(ShapefileName, ".shx")))
                WriteHeader(shp, 100 + recs.Sum(Function(r) 8 + r.Length))
                WriteHeader(shx, 100 + 8 * recs.Count)
                Dim offset As Integer = 100
                For i As Integer = 0 To recs.Count - 1
                    shx.Write(BE(offset \ 2)) : shx.Write(BE(recs(i).Length \ 2))
                    shp.Write(BE(i + 1)) : shp.Write(BE(recs(i).Length \ 2)) : shp.Write(recs(i))
                    offset += 8 + recs(i).Length
                Next
            End Using
            Table.Write(IO.Path.ChangeExtension(ShapefileName, ".dbf"))
        End Sub

        Private Sub WriteHeader(ByVal w As IO.BinaryWriter, ByVal Length As Integer)
            w.Write(BE(9994)) : w.Write(New Byte(19) {}) : w.Write(BE(Length \ 2))
            w.Write(1000) : w.Write(CInt(m_Type))
            Dim b As Double() = Bounds(Shapes)
            For Each k As Integer In {0, 1, 2, 3, 4, 5, 6, 7}
                w.Write(b(k))
            Next
        End Sub

        Private Shared Function BE(ByVal v As Integer) As Integer
            Return Net.IPAddress.HostToNetworkOrder(v)
        End Function

        Private Shared Function HasZ(ByVal t As ShpfileType) As Boolean
            Return t > 10 AndAlso t < 20
        End Function

        ''' <summary>The Z and M lists a record of this type carries, in file order.</summary>
        Private Shared Function Measures(ByVal s As ShpShape) As List(Of Double)()
            If HasZ(s.ShapeType) Then Return {s.Z, s.M}
            If s.ShapeType > 20 Then Return {s.M}
            Return {}
        End Function

        Private Shared Function ReadShape(ByVal r As IO.BinaryReader, ByVal recEnd As Long) As ShpShape
            Dim s As New ShpShape With {.ShapeType = CType(r.ReadInt32(), ShpfileType)}
            Dim kind As Integer = s.ShapeType Mod 10, n As Integer = 1
            If s.ShapeType = ShpfileType.SHP_NULLSHAPE Then Return s
            If kind <> 1 Then
                r.ReadBytes(32)
                Dim nParts As Integer = If(kind = 8, 0, r.ReadInt32())
                n = r.ReadInt32()
                For i As Integer = 1 To nParts
                    s.Parts.Add(r.ReadInt32())
                Next
            End If
            For i As Integer = 1 To n
                s.X.Add(r.ReadDouble()) : s.Y.Add(r.ReadDouble())
            Next
            ' Z types may leave out their M values; the missing ones read as 0.
            For Each lst As List(Of Double) In Measures(s)
                If recEnd - r.BaseStream.Position >= If(kind = 1, 0, 16) + 8 * n Then
                    If kind <> 1 Then r.ReadBytes(16)
                    For i As Integer = 1 To n
                        lst.Add(r.ReadDouble())
                    Next
                Else
                    lst.AddRange(New Double(n - 1) {})
                End If
            Next
            Return s
        End Function

        Private Shared Function ShapeBytes(ByVal s As ShpShape) As Byte()
            Using ms As New IO.MemoryStream, w As New IO.BinaryWriter(ms)
                w.Write(CInt(s.ShapeType))
                Dim kind As Integer = s.ShapeType Mod 10, n As Integer = s.X.Count
                If s.ShapeType <> ShpfileType.SHP_NULLSHAPE Then
                    Dim b As Double() = Bounds({s})
                    If kind <> 1 Then
                        For k As Integer = 0 To 3
                            w.Write(b(k))
                        Next
                        If kind <> 8 Then w.Write(s.Parts.Count)
                        w.Write(n)
                        s.Parts.ForEach(AddressOf w.Write)
                    End If
                    For i As Integer = 0 To n - 1
                        w.Write(s.X(i)) : w.Write(s.Y(i))
                    Next
                    For Each lst As List(Of Double) In Measures(s)
                        Dim k As Integer = If(lst Is s.Z, 4, 6)
                        If kind <> 1 Then w.Write(b(k)) : w.Write(b(k + 1))
                        For i As Integer = 0 To n - 1
                            w.Write(If(i < lst.Count, lst(i), 0.0))
                        Next
                    Next
                End If
                w.Flush()
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>xMin, yMin, xMax, yMax, zMin, zMax, mMin, mMax of the shapes' points (zeros when none).</summary>
        Private Shared Function Bounds(ByVal list As IEnumerable(Of ShpShape)) As Double()
            Dim b As Double() = {Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Double.MinValue}
            For Each s As ShpShape In list
                For Each v As Tuple(Of List(Of Double), Integer, Integer) In {Tuple.Create(s.X, 0, 2), Tuple.Create(s.Y, 1, 3), Tuple.Create(s.Z, 4, 5), Tuple.Create(s.M, 6, 7)}
                    For Each d As Double In v.Item1
                        b(v.Item2) = Math.Min(b(v.Item2), d) : b(v.Item3) = Math.Max(b(v.Item3), d)
                    Next
                Next
            Next
            Return b.Select(Function(d) If(Math.Abs(d) = Double.MaxValue, 0.0, d)).ToArray()
        End Function

#Region "Editing the table, shapes and projection (008)"
        Private m_EditingTable As Boolean

        Public Function StartEditingTable(Optional ByVal cBack As ICallback = Nothing) As Boolean
            m_EditingTable = m_Filename <> ""
            Return m_EditingTable
        End Function

        ''' <summary>Inserts the field at FieldIndex (at the end when out of range) and returns that index in FieldIndex.</summary>
        Public Function EditInsertField(ByVal NewField As Field, ByRef FieldIndex As Integer, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not m_EditingTable Then Return False
            If FieldIndex < 0 OrElse FieldIndex > Table.Fields.Count Then FieldIndex = Table.Fields.Count
            Table.Fields.Insert(FieldIndex, NewField.Def)
            For r As Integer = 0 To Table.Rows.Count - 1
                Dim row As List(Of Object) = Table.Rows(r).ToList()
                row.Insert(Math.Min(FieldIndex, row.Count), Nothing)
                Table.Rows(r) = row.ToArray()
            Next
            Return True
        End Function

        Public Function EditCellValue(ByVal FieldIndex As Integer, ByVal ShapeIndex As Integer, ByVal NewVal As Object) As Boolean
            If Not m_EditingTable OrElse FieldIndex < 0 OrElse FieldIndex >= Table.Fields.Count OrElse ShapeIndex < 0 OrElse ShapeIndex >= Shapes.Count Then Return False
            Do While Table.Rows.Count <= ShapeIndex
                Table.Rows.Add(New Object(Table.Fields.Count - 1) {})
            Loop
            Dim row As Object() = Table.Rows(ShapeIndex)
            If row.Length < Table.Fields.Count Then ReDim Preserve row(Table.Fields.Count - 1)
            row(FieldIndex) = NewVal
            Table.Rows(ShapeIndex) = row
            Return True
        End Function

        ''' <summary>Writes the table to the .dbf, or reads it back from there when ApplyChanges is False.</summary>
        Public Function StopEditingTable(Optional ByVal ApplyChanges As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If Not m_EditingTable Then Return False
            m_EditingTable = False
            Dim dbf As String = IO.Path.ChangeExtension(m_Filename, ".dbf")
            If ApplyChanges Then
                Table.Write(dbf)
            Else
                Table = If(IO.File.Exists(dbf), DbfTable.Read(dbf), New DbfTable)
            End If
            Return True
        End Function

        Public ReadOnly Property Shape(ByVal ShapeIndex As Integer) As Shape
            Get
                If ShapeIndex < 0 OrElse ShapeIndex >= Shapes.Count Then Return Nothing
                Return New Shape With {.S = Shapes(ShapeIndex)}
            End Get
        End Property

        ''' <summary>The value of a field of a shape's row; Nothing outside the table.</summary>
        Public ReadOnly Property CellValue(ByVal FieldIndex As Integer, ByVal ShapeIndex As Integer) As Object
            Get
                If ShapeIndex < 0 OrElse ShapeIndex >= Table.Rows.Count OrElse FieldIndex < 0 OrElse FieldIndex >= Table.Fields.Count Then Return Nothing
                Dim row As Object() = Table.Rows(ShapeIndex)
                Return If(FieldIndex < row.Length, row(FieldIndex), Nothing)
            End Get
        End Property

        ''' <summary>The text of the .prj file beside the shapefile (its WKT); "" when there is none.</summary>
        Public ReadOnly Property Projection() As String
            Get
                ' This returns the .prj text exactly as it is stored, whereas the library's
                ' Projection gives the shapefile's projection as a proj4 string.
                Dim prj As String = IO.Path.ChangeExtension(m_Filename, ".prj")
                Return If(m_Filename <> "" AndAlso IO.File.Exists(prj), IO.File.ReadAllText(prj), "")
            End Get
        End Property
#End Region

        ' For 007: shape editing, which here edits the table too and writes everything back.
        Public Function StartEditingShapes(Optional ByVal StartEditTable As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If StartEditTable Then StartEditingTable()
            Return m_Filename <> ""
        End Function

        ''' <summary>Writes the shapes, the .shx and the table when ApplyChanges; StopEditTable ends table editing.</summary>
        Public Function StopEditingShapes(Optional ByVal ApplyChanges As Boolean = True, Optional ByVal StopEditTable As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If m_Filename = "" Then Return False
            ' When ApplyChanges is False, this stub keeps the edited shapes and table in memory,
            ' whereas the library discards the edits and goes back to the file's contents.
            If ApplyChanges Then Write(m_Filename)
            If StopEditTable Then m_EditingTable = False
            Return True
        End Function
    End Class

    ''' <summary>One shape of a shapefile: its parts and points.</summary>
    Partial Public Class Shape
        Friend S As New ShpShape

        Public ReadOnly Property numPoints() As Integer
            Get
                Return S.X.Count
            End Get
        End Property

        Public ReadOnly Property NumParts() As Integer
            Get
                Return S.Parts.Count
            End Get
        End Property

        ''' <summary>The index of the part's first point.</summary>
        Public ReadOnly Property Part(ByVal PartIndex As Integer) As Integer
            Get
                Return S.Parts(PartIndex)
            End Get
        End Property

        Public ReadOnly Property Point(ByVal PointIndex As Integer) As Point
            Get
                Return New Point With {.x = S.X(PointIndex), .y = S.Y(PointIndex),
                    .Z = If(PointIndex < S.Z.Count, S.Z(PointIndex), 0.0), .M = If(PointIndex < S.M.Count, S.M(PointIndex), 0.0)}
            End Get
        End Property

        ''' <summary>The bounding box of the shape's points (zeros when it has none).</summary>
        Public ReadOnly Property Extents() As Extents
            Get
                Return Shapefile.ExtentsOf({S})
            End Get
        End Property
    End Class

    Public Class Point
        Public Property x() As Double
        Public Property y() As Double
        Public Property Z() As Double
        Public Property M() As Double
    End Class

    ''' <summary>The creatable class of the shapefile, as the parts name it.</summary>
    Public Class ShapefileClass
        Inherits Shapefile
    End Class
End Namespace
