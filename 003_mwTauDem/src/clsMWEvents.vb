''' <summary>
''' Shows the part's progress reports in the host's status bar.
''' </summary>
Public Class clsMWEvents
    Private m_MapWin As MapWindow.Interfaces.IMapWin

    Public Sub New(ByVal MapWin As MapWindow.Interfaces.IMapWin)
        m_MapWin = MapWin
    End Sub

    Public Sub Progress(ByVal Key As String, ByVal Percent As Integer, ByVal [Message] As String)
        m_MapWin.StatusBar.ShowProgressBar = Percent > 0 And Percent < 100
        m_MapWin.StatusBar.ProgressBarValue = Percent
        m_MapWin.StatusBar(0).Text = [Message]
    End Sub
End Class

Public Module modGlobals
    Public g_MWEvents As clsMWEvents
End Module
