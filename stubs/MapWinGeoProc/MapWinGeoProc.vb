' Stand-in for the host's geoprocessing library (MapWinGeoProc): points and shapefiles projected
' between coordinate systems given as proj4 strings, and shapefiles deleted. The projection work is
' handed on to ProjNET; the proj4 strings understood are longitude/latitude (+proj=longlat), the
' spherical web Mercator (+proj=merc with +a equal to +b, or +nadgrids=@null) and UTM (+proj=utm
' +zone=n [+south]), all on WGS84.
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace MapWinGeoProc
    Public Class SpatialReference
        ''' <summary>The coordinate system of a proj4 string, or Nothing when it is not understood.</summary>
        Private Shared Function FromProj4(ByVal Proj4 As String) As CoordinateSystem
            Dim prm As New Dictionary(Of String, String)
            For Each token As String In If(Proj4, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim kv() As String = token.TrimStart("+"c).Split(New Char() {"="c}, 2)
                prm(kv(0).ToLowerInvariant()) = If(kv.Length > 1, kv(1), "")
            Next
            If Not prm.ContainsKey("proj") Then Return Nothing
            Select Case prm("proj")
                Case "longlat", "latlong", "lonlat", "latlon"
                    Return GeographicCoordinateSystem.WGS84
                Case "merc"
                    If (prm.ContainsKey("a") AndAlso prm.ContainsKey("b") AndAlso prm("a") = prm("b")) OrElse prm.ContainsKey("nadgrids") Then Return ProjectedCoordinateSystem.WebMercator
                Case "utm"
                    Dim zone As Integer
                    If prm.ContainsKey("zone") AndAlso Integer.TryParse(prm("zone"), zone) Then Return ProjectedCoordinateSystem.WGS84_UTM(zone, Not prm.ContainsKey("south"))
            End Select
            Return Nothing
        End Function

        ''' <summary>The transformation between two proj4 strings, or Nothing when either is not understood.</summary>
        Private Shared Function Transformation(ByVal SourceProj4 As String, ByVal TargetProj4 As String) As MathTransform
            Dim src As CoordinateSystem = FromProj4(SourceProj4), dst As CoordinateSystem = FromProj4(TargetProj4)
            If src Is Nothing OrElse dst Is Nothing Then Return Nothing
            Return New CoordinateTransformationFactory().CreateFromCoordinateSystems(src, dst).MathTransform
        End Function

        ''' <summary>Projects the point (x, y) in place; False, with the point unchanged, when a proj4 string is not understood.</summary>
        Public Shared Function ProjectPoint(ByRef x As Double, ByRef y As Double, ByVal SourceProj4 As String, ByVal TargetProj4 As String) As Boolean
            Dim t As MathTransform = Transformation(SourceProj4, TargetProj4)
            If t Is Nothing Then Return False
            Dim p() As Double = t.Transform(New Double() {x, y})
            x = p(0) : y = p(1)
            Return True
        End Function

        ''' <summary>
        ''' Writes the shapefile SourceFile, projected, to ResultFile (with its .shx, .dbf and a .prj
        ''' holding TargetProj4); False when a proj4 string is not understood or SourceFile can't be read.
        ''' </summary>
        Public Shared Function ProjectShapefile(ByVal SourceProj4 As String, ByVal TargetProj4 As String, ByVal SourceFile As String, ByVal ResultFile As String, ByVal cBack As MapWinGIS.ICallback) As Boolean
            Dim t As MathTransform = Transformation(SourceProj4, TargetProj4)
            Dim sf As New MapWinGIS.Shapefile
            If t Is Nothing OrElse Not sf.Open(SourceFile) Then Return False
            For i As Integer = 0 To sf.Shapes.Count - 1
                Dim s As MapWinGIS.ShpShape = sf.Shapes(i)
                For j As Integer = 0 To s.X.Count - 1
                    Dim p() As Double = t.Transform(New Double() {s.X(j), s.Y(j)})
                    s.X(j) = p(0) : s.Y(j) = p(1)
                Next
                If cBack IsNot Nothing Then cBack.Progress("ProjectShapefile", CInt(100 * (i + 1) / sf.Shapes.Count), "Projecting " & IO.Path.GetFileName(SourceFile))
            Next
            sf.Write(ResultFile)
            IO.File.WriteAllText(IO.Path.ChangeExtension(ResultFile, ".prj"), TargetProj4)
            Return True
        End Function
    End Class

    Public Class DataManagement
        ''' <summary>Deletes a shapefile with its .shx, .dbf and .prj; True when nothing of it is left.</summary>
        Public Shared Function DeleteShapefile(ByVal ShapefileName As String) As Boolean
            Try
                For Each ext As String In New String() {".shp", ".shx", ".dbf", ".prj"}
                    IO.File.Delete(IO.Path.ChangeExtension(ShapefileName, ext))
                Next
                Return True
            Catch ex As IO.IOException
                Return False
            End Try
        End Function
    End Class
End Namespace
