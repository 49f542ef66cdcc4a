''' <summary>
''' The type of the datasource
''' </summary>
Public Enum DataSourceType
    ''' <summary>
    ''' Unknown is 0, the default for an unset DataSourceType field.
    ''' </summary>
    Unknown = 0
    WMS = 1
    WFS = 2
    WCS = 3
    ArcXML = 4
    ArcGISServer = 5
    EROSSOAP = 6
End Enum
