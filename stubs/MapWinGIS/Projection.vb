' Stand-in for MapWinGIS: a shapefile's coordinate system. The stand-in keeps it as a proj4 string in
' the .prj file beside the shapefile. The geoprocessing stand-in (stubs/MapWinGeoProc) reads and
' writes the shapes directly.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MapWinGeoProc")>

Namespace MapWinGIS
    Partial Public Class Shapefile
        ''' <summary>The proj4 string in the .prj file beside the open shapefile ("" when none).</summary>
        Public Property Projection() As String
            Get
                Dim prj As String = IO.Path.ChangeExtension(Filename, ".prj")
                If Filename = "" OrElse Not IO.File.Exists(prj) Then Return ""
                Return IO.File.ReadAllText(prj).Trim()
            End Get
            Set(ByVal value As String)
                IO.File.WriteAllText(IO.Path.ChangeExtension(Filename, ".prj"), value)
            End Set
        End Property
    End Class
End Namespace
