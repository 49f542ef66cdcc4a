' Hands each thread exception to a new error log form, first making the shared last-server string
' non-null.
Imports System.Threading
Public Class clsUnhandledExceptionHandler
    Public Shared m_LastServerUsed As String = ""
    Public Sub OnThreadException(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
        If m_LastServerUsed Is Nothing Then m_LastServerUsed = ""
        Dim objErr As New frmErrorLog
        objErr.Add(t.Exception)
    End Sub
End Class
