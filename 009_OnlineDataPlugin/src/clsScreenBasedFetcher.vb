''' <summary>
''' Fetches the screen-based (image) layers for the current view. Completed in issue (2/3); until
''' then it holds only the members that clsODPMWInterface calls.
''' </summary>
Public Class clsScreenBasedFetcher
    Public Items As New ArrayList
    Public rqThread As Threading.Thread

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
    End Sub

    Public Sub Add(ByVal Item As clsLoadedItem, ByVal StartVisible As Boolean, ByVal StartDelay As Boolean)
        Items.Add(Item)
    End Sub

    Public Sub Refresh()
    End Sub

    Public Sub Refresh2(ByVal Item As clsLoadedItem)
    End Sub
End Class
