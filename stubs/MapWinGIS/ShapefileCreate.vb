' Stand-in for MapWinGIS.Shapefile's creation members, for 009: a new shapefile of one type, its
' shapes built point by point and part by part and inserted (StopEditingShapes writes them).
Namespace MapWinGIS
    Partial Public Class Shapefile
        ''' <summary>Starts an empty shapefile of the type, in editing mode (shapes and table).</summary>
        Public Function CreateNew(ByVal ShapefileName As String, ByVal ShapefileType As ShpfileType) As Boolean
            Shapes.Clear()
            Table = New DbfTable
            m_Type = ShapefileType
            m_Filename = ShapefileName
            m_EditingTable = True
            Return True
        End Function

        ''' <summary>Inserts the shape and its empty table row at ShapeIndex (at the end when out of range).</summary>
        Public Function EditInsertShape(ByVal NewShape As Shape, ByRef ShapeIndex As Integer) As Boolean
            If ShapeIndex < 0 OrElse ShapeIndex > Shapes.Count Then ShapeIndex = Shapes.Count
            Shapes.Insert(ShapeIndex, NewShape.S)
            Table.Rows.Insert(Math.Min(ShapeIndex, Table.Rows.Count), New Object(Table.Fields.Count - 1) {})
            Return True
        End Function
    End Class

    Partial Public Class Shape
        Public Function Create(ByVal ShpType As ShpfileType) As Boolean
            S = New ShpShape With {.ShapeType = ShpType}
            Return True
        End Function

        Public Function InsertPoint(ByVal NewPoint As Point, ByRef PointIndex As Integer) As Boolean
            If PointIndex < 0 OrElse PointIndex > S.X.Count Then PointIndex = S.X.Count
            S.X.Insert(PointIndex, NewPoint.x) : S.Y.Insert(PointIndex, NewPoint.y)
            S.Z.Insert(PointIndex, NewPoint.Z) : S.M.Insert(PointIndex, NewPoint.M)
            Return True
        End Function

        ''' <summary>Starts a part at the point PointIndex.</summary>
        Public Function InsertPart(ByVal PointIndex As Integer, ByRef PartIndex As Integer) As Boolean
            If PartIndex < 0 OrElse PartIndex > S.Parts.Count Then PartIndex = S.Parts.Count
            S.Parts.Insert(PartIndex, PointIndex)
            Return True
        End Function
    End Class
End Namespace
