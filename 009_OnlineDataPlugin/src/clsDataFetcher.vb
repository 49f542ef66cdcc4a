''' <summary>
''' Fetches one online layer's data in the background. Completed in issue (2/3); until then it holds
''' only the members that clsODPMWInterface calls.
''' </summary>
Public Class clsDataFetcher
    Public Sub New(ByVal MainPlugin As clsODPMWInterface, ByVal Item As clsLoadedItem)
    End Sub

    Public Sub StartFetchThread()
    End Sub

    Public Sub Halt(ByVal Reason As String)
    End Sub

    Public Sub IncreasePrioritiesByInteractingExtents(ByVal ext As MapWinGIS.Extents)
    End Sub
End Class
