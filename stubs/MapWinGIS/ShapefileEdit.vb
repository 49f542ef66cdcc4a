' Stand-in for MapWinGIS.Shapefile's editing members, MapWinGIS.Shape and MapWinGIS.Point: cell values
' read and edited in the attribute table, shapes inserted and selected by a box, and the edits written
' back to the files when editing stops.
Namespace MapWinGIS
    Public Class Point
        Public x, y, Z, M As Double
    End Class

    Public Class Shape
        Friend ReadOnly Rec As New ShpShape
        Public Function Create(ByVal ShpType As ShpfileType) As Boolean
            Rec.ShapeType = ShpType
            Return True
        End Function
        Public Function InsertPoint(ByVal NewPoint As Point, ByRef PointIndex As Integer) As Boolean
            PointIndex = Math.Max(0, Math.Min(PointIndex, Rec.X.Count))
            Rec.X.Insert(PointIndex, NewPoint.x) : Rec.Y.Insert(PointIndex, NewPoint.y)
            Rec.Z.Insert(PointIndex, NewPoint.Z) : Rec.M.Insert(PointIndex, NewPoint.M)
            Return True
        End Function
    End Class

    Public Enum SelectMode
        INTERSECTION = 0
        INCLUSION = 1
    End Enum

    Partial Public Class Shapefile
        Private m_LastError As Integer

        ''' <summary>The indexes (an Integer array in Result) of the shapes with a point (INTERSECTION)
        ''' or all points (INCLUSION) in the box grown by Tolerance; False when none.</summary>
        Public Function SelectShapes(ByVal BoundBox As Extents, ByVal Tolerance As Double, ByVal SelectMode As SelectMode, ByRef Result As Object) As Boolean
            Dim found As New List(Of Integer)
            For k As Integer = 0 To Shapes.Count - 1
                Dim s As ShpShape = Shapes(k)
                Dim n As Integer = Enumerable.Range(0, s.X.Count).Count(Function(i) s.X(i) >= BoundBox.xMin - Tolerance AndAlso s.X(i) <= BoundBox.xMax + Tolerance AndAlso s.Y(i) >= BoundBox.yMin - Tolerance AndAlso s.Y(i) <= BoundBox.yMax + Tolerance)
                If n > 0 AndAlso (SelectMode = SelectMode.INTERSECTION OrElse n = s.X.Count) Then found.Add(k)
            Next
            Result = found.ToArray()
            Return found.Count > 0
        End Function

        ''' <summary>The value of a field of a shape's row; Nothing outside the table.</summary>
        Public ReadOnly Property CellValue(ByVal FieldIndex As Integer, ByVal ShapeIndex As Integer) As Object
            Get
                If ShapeIndex < 0 OrElse ShapeIndex >= Table.Rows.Count OrElse FieldIndex < 0 OrElse FieldIndex >= Table.Fields.Count Then Return Nothing
                Dim row As Object() = Table.Rows(ShapeIndex)
                Return If(FieldIndex < row.Length, row(FieldIndex), Nothing)
            End Get
        End Property

        Public Function StartEditingShapes(Optional ByVal StartEditTable As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            Return m_Filename <> ""
        End Function

        Public Function StartEditingTable(Optional ByVal cBack As ICallback = Nothing) As Boolean
            Return m_Filename <> ""
        End Function

        ''' <summary>Inserts a shape (and its empty table row) at ShapeIndex.</summary>
        Public Function EditInsertShape(ByVal NewShape As Shape, ByRef ShapeIndex As Integer) As Boolean
            If m_Filename = "" OrElse NewShape Is Nothing Then m_LastError = 1 : Return False
            ShapeIndex = Math.Max(0, Math.Min(ShapeIndex, Shapes.Count))
            Shapes.Insert(ShapeIndex, NewShape.Rec)
            Table.Rows.Insert(Math.Min(ShapeIndex, Table.Rows.Count), New Object(Table.Fields.Count - 1) {})
            Return True
        End Function

        Public Function EditCellValue(ByVal FieldIndex As Integer, ByVal ShapeIndex As Integer, ByVal NewVal As Object) As Boolean
            If ShapeIndex < 0 OrElse ShapeIndex >= Table.Rows.Count OrElse FieldIndex < 0 OrElse FieldIndex >= Table.Fields.Count Then m_LastError = 2 : Return False
            Table.Rows(ShapeIndex)(FieldIndex) = NewVal
            Return True
        End Function

        ''' <summary>Writes the shapes and the table to the files when ApplyChanges.</summary>
        Public Function StopEditingShapes(Optional ByVal ApplyChanges As Boolean = True, Optional ByVal StopEditTable As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If m_Filename = "" Then m_LastError = 1 : Return False
            If ApplyChanges Then Write(m_Filename)
            Return True
        End Function

        Public Function StopEditingTable(Optional ByVal ApplyChanges As Boolean = True, Optional ByVal cBack As ICallback = Nothing) As Boolean
            If m_Filename = "" Then m_LastError = 1 : Return False
            If ApplyChanges Then Table.Write(IO.Path.ChangeExtension(m_Filename, ".dbf"))
            Return True
        End Function

        Public ReadOnly Property LastErrorCode() As Integer
            Get
                Return m_LastError
            End Get
        End Property

        Public ReadOnly Property ErrorMsg(ByVal ErrorCode As Integer) As String
            Get
                Select Case ErrorCode
                    Case 0 : Return "No error"
                    Case 1 : Return "The shapefile is not open"
                    Case Else : Return "Index out of range"
                End Select
            End Get
        End Property
    End Class
End Namespace
