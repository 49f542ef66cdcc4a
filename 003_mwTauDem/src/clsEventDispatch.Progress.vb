Partial Public Class clsEventDispatch
    ''' <summary>
    ''' Progress reports from the terrain analysis pass unchanged to the host's progress events.
    ''' </summary>
    Public Sub ItkCallback_Progress(ByVal Key As String, ByVal Percent As Integer, ByVal [Message] As String)
        g_MWEvents.Progress(Key, Percent, [Message])
    End Sub
End Class
