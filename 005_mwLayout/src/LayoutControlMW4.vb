''' <summary>
''' The layout control for the MapWindow 4 map: a LayoutControl whose map elements are LayoutMapMW4,
''' given the host (plug-in use) or a map, legend and map units (stand-alone use).
''' </summary>
Public Class LayoutControlMW4
    Inherits MapWindow.Layout.LayoutControl

    Private m_MapWin As MapWindow.Interfaces.IMapWin
    Private m_Legend As LegendControl.Legend
    Private m_MapUnits As String = ""

    Public Sub Initialize(ByVal MapWin As MapWindow.Interfaces.IMapWin)
        m_MapWin = MapWin
    End Sub

    Public Sub Initialize(ByVal axMap As AxMapWinGIS.AxMap, ByVal legendControl As LegendControl.Legend, ByVal mapUnits As String)
        MapControl = axMap
        m_Legend = legendControl
        m_MapUnits = mapUnits
    End Sub

    Protected Overrides Function CreateMap() As MapWindow.Layout.Elements.LayoutMap
        Return New LayoutMapMW4()
    End Function
End Class
