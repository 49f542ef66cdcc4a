''' <summary>
''' Shows the state of the online layers. Completed in issue (2/3); until then it holds only the
''' members that clsODPMWInterface calls.
''' </summary>
Public Class frmOnlineDataStatus
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
    End Sub

    Public Function ScaleHintToExtents(ByVal ScaleHint As Double, ByVal ViewExtents As MapWinGIS.Extents, ByVal Width As Integer, ByVal Height As Integer) As MapWinGIS.Extents
        Return Nothing
    End Function
End Class
