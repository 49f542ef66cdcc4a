''' <summary>
''' Shows the progress of a reprojection in the plug-in's status bar panel; errors go to the error
''' log.
''' </summary>
Public Class ReprojectProgressCallback
    Implements MapWinGIS.ICallback

    Private m_MainPlugin As clsODPMWInterface

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        m_MainPlugin = MainPlugin
    End Sub

    Public Sub Progress(ByVal KeyOfSender As String, ByVal Percent As Integer, ByVal Message As String) Implements MapWinGIS.ICallback.Progress
        If m_MainPlugin.m_StatusBar Is Nothing Then Exit Sub
        If Percent >= 100 Then
            m_MainPlugin.m_StatusBar.Text = ""
        Else
            m_MainPlugin.m_StatusBar.Text = "Reprojecting: " & Percent.ToString & "% " & Message
        End If
    End Sub

    Public Sub [Error](ByVal KeyOfSender As String, ByVal ErrorMsg As String) Implements MapWinGIS.ICallback.Error
        clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Exception(ErrorMsg))
    End Sub
End Class
