Imports System.Xml

''' <summary>
''' An online layer on the map: its catalog item, how it is loaded, the map layer (mwLayerHandle,
''' -1 while it has none) and the hidden layers that hold its data.
''' </summary>
Public Class clsLoadedItem
    Public FriendlyName As String = ""
    Public CatalogItem As New clsCatalogItem
    Public DataLoadOpt As DataLoadOption = DataLoadOption.OptimalView
    Public FeatureSimplification As Boolean
    Public FeatureSimplificationThreshold As Double
    Public mwLayerHandle As Integer = -1
    Public InvisibleLayersList As New ArrayList
    Public LoadedTempFile As String = ""
    Public NewestTempFile As String = ""
    ''' <summary>The temporary 1x1 bitmap of the legend layer, deleted with the item.</summary>
    Public PlaceholderFile As String = ""
    Public TargetGroup As String = ""
    Public DataFetcher As clsDataFetcher
    Public GetMapRequest As String = ""
    Public ScaleErrorPause As Boolean
    Public StartVisible As Boolean
    Public StartDelay As Boolean
    ' Read from the project's settings string while it loads.
    Public ProjectLoading_NewAbsLayerPosition As Integer
    Public ProjectLoading_GroupPosition As Integer
    Public ProjectLoading_CustomizationsNode As XmlNode
    Public ProjectLoading_StartVisible As Boolean
End Class
