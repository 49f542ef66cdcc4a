' Passes progress reports on: MapWinGIS progress callbacks go to g_MWEvents.Progress, the public
' Progress forwards to ItkCallback_Progress, and MapWinGIS error callbacks do nothing.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgIdAttribute("clsEventDispatch_NET.clsEventDispatch")> Partial Public Class clsEventDispatch
    Implements MapWinGIS.ICallback

    Public Sub Progress(ByVal Key As String, ByVal Percent As Integer, ByVal [Message] As String)
        ItkCallback_Progress(Key, Percent, [Message])
    End Sub
    Private Sub MapWinGIS_ICallback_Error(ByVal Key As String, ByVal ErrorMsg As String) Implements MapWinGIS.ICallback.Error

    End Sub
    Private Sub MapWinGIS_ICallback_Progress(ByVal Key As String, ByVal Percent As Integer, ByVal [Message] As String) Implements MapWinGIS.ICallback.Progress
        g_MWEvents.Progress(Key, Percent, [Message])
    End Sub

    ''' <summary>
    ''' Reports zero percent with an empty key and message, so it takes the same
    ''' ItkCallback_Progress path as Progress.
    ''' </summary>
    Public Sub ClearProgress()
        Progress("", 0, "")
    End Sub
End Class
