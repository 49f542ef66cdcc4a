' Stand-in for the members of MapWinGIS.Shapefile and MapWinGIS.Shape that 004 and the host's
' selection tool call beside the editing in Shapefile.vb: shapes made from points and inserted, the
' last error, and the shapes in a box.
Namespace MapWinGIS
    Public Enum SelectMode
        INTERSECTION = 0
        INCLUSION = 1
    End Enum

    Partial Public Class Shape
        Public Function Create(ByVal ShpType As ShpfileType) As Boolean
            S = New ShpShape With {.ShapeType = ShpType}
            Return True
        End Function

        Public Function InsertPoint(ByVal NewPoint As Point, ByRef PointIndex As Integer) As Boolean
            PointIndex = Math.Max(0, Math.Min(PointIndex, S.X.Count))
            S.X.Insert(PointIndex, NewPoint.x) : S.Y.Insert(PointIndex, NewPoint.y)
            S.Z.Insert(PointIndex, NewPoint.Z) : S.M.Insert(PointIndex, NewPoint.M)
            Return True
        End Function
    End Class

    Partial Public Class Shapefile
        Private m_LastError As Integer

        ''' <summary>Inserts a shape, with an empty row of the table, at ShapeIndex.</summary>
        Public Function EditInsertShape(ByVal NewShape As Shape, ByRef ShapeIndex As Integer) As Boolean
            If m_Filename = "" OrElse NewShape Is Nothing Then m_LastError = 1 : Return False
            ShapeIndex = Math.Max(0, Math.Min(ShapeIndex, Shapes.Count))
            Shapes.Insert(ShapeIndex, NewShape.S)
            If Table.Rows.Count >= ShapeIndex Then Table.Rows.Insert(ShapeIndex, New Object(Table.Fields.Count - 1) {})
            Return True
        End Function

        Public ReadOnly Property LastErrorCode() As Integer
            Get
                Return m_LastError
            End Get
        End Property

        Public ReadOnly Property ErrorMsg(ByVal ErrorCode As Integer) As String
            Get
                Return If(ErrorCode = 0, "No error", "The shapefile is not open")
            End Get
        End Property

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
    End Class
End Namespace
