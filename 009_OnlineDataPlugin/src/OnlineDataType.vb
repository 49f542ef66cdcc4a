''' <summary>
''' Standard default service (URL).
''' </summary>
Public Enum OnlineDataType
    ''' <summary>
    ''' Explicit numbers; keep them unchanged if values are stored as integers.
    ''' </summary>
    ArcXMLFeature = 0
    ArcXMLImage = 1
    OGCWMS = 2
    OGCWFS = 3
    OGCWCS = 4
End Enum
