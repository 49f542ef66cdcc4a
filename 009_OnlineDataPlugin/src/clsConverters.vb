Imports System.Xml

''' <summary>
''' Moves what the host keeps in map coordinates from one coordinate system to another (proj4
''' strings) when the map changes coordinate system.
''' </summary>
Public Class clsConverters
    ''' <summary>
    ''' Writes the label file SourceFile to TargetFile with each label's X and Y attributes
    ''' projected. Nothing is written when SourceFile does not exist.
    ''' </summary>
    Public Shared Sub ReprojectLabels(ByVal SourceFile As String, ByVal TargetFile As String, ByVal FromProj4 As String, ByVal ToProj4 As String)
        If Not IO.File.Exists(SourceFile) Then Exit Sub
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(SourceFile)
        For Each el As XmlElement In doc.GetElementsByTagName("*")
            If el.HasAttribute("X") AndAlso el.HasAttribute("Y") Then
                Dim x As Double = Double.Parse(el.GetAttribute("X"), Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(el.GetAttribute("Y"), Globalization.CultureInfo.InvariantCulture)
                MapWinGeoProc.SpatialReference.ProjectPoint(x, y, FromProj4, ToProj4)
                el.SetAttribute("X", x.ToString("R", Globalization.CultureInfo.InvariantCulture))
                el.SetAttribute("Y", y.ToString("R", Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        doc.Save(TargetFile)
    End Sub

    ''' <summary>Projects each of the host's earlier view extents.</summary>
    Public Shared Sub ReprojectExtentHistory(ByVal FromProj4 As String, ByVal ToProj4 As String, ByVal MapWin As MapWindow.Interfaces.IMapWin)
        For Each ext As MapWinGIS.Extents In MapWin.View.ExtentHistory
            Dim xMin As Double = ext.xMin, yMin As Double = ext.yMin, xMax As Double = ext.xMax, yMax As Double = ext.yMax
            MapWinGeoProc.SpatialReference.ProjectPoint(xMin, yMin, FromProj4, ToProj4)
            MapWinGeoProc.SpatialReference.ProjectPoint(xMax, yMax, FromProj4, ToProj4)
            ext.SetBounds(xMin, yMin, ext.zMin, xMax, yMax, ext.zMax)
        Next
    End Sub

    ''' <summary>Gives the project the coordinate system Proj4.</summary>
    Public Shared Sub ResetProject(ByVal Project As MapWindow.Interfaces.Project, ByVal Proj4 As String)
        Project.ProjectProjection = Proj4
        Project.Modified = True
    End Sub
End Class
