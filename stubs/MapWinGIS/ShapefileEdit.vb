' Stand-in for the members of MapWinGIS.Shapefile that 004 and the host's selection tool call beside
' the editing in Shapefile.vb and ShapefileCreate.vb: the last error and the shapes in a box.
Namespace MapWinGIS
    Public Enum SelectMode
        INTERSECTION = 0
        INCLUSION = 1
    End Enum

    Partial Public Class Shapefile
        ''' <summary>The stand-in's members report failure by their result and keep no error code: 0.</summary>
        Public ReadOnly Property LastErrorCode() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property ErrorMsg(ByVal ErrorCode As Integer) As String
            Get
                Return If(ErrorCode = 0, "No error", "Error " & ErrorCode)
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
