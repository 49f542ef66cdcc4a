''' <summary>
''' One layer of an online service as the catalog lists it.
''' </summary>
Public Class clsCatalogItem
    Public Abstract As String
    Public ArcXMLFeatID As Integer?
    Public DataType As OnlineDataType
    Public Name As String = ""
    Public ResourceLink As String = ""
    Public Title As String = ""
    Public ScaleHintMin As Double
    Public ScaleHintMax As Double
    Public BoundingBox As Extents
    Public SupportedSRSes As New ArrayList
End Class

''' <summary>
''' A bounding box as the services give it.
''' </summary>
Public Class Extents
    Public MinX As Double
    Public MinY As Double
    Public MaxX As Double
    Public MaxY As Double
End Class
