''' <summary>
''' Downloads the EROS imagery for the view. Completed in issue (3/3); until then it holds only the
''' members that clsODPMWInterface calls.
''' </summary>
Public Class frmEROSDownloader
    Inherits System.Windows.Forms.Form

    Public m_Item As clsLoadedItem
    Public downloadthread As Threading.Thread

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
    End Sub

    Public Sub ResetTimers()
    End Sub

    Public Sub Halt()
    End Sub

    Public Sub UpdateEROSImagery()
    End Sub
End Class
