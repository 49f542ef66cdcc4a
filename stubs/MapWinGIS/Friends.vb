' Stand-in for MapWinGIS: the geoprocessing stand-in (stubs/MapWinGeoProc) reads and writes a
' shapefile's shapes directly.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MapWinGeoProc")>
