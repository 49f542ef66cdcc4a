' Stand-in for the host map application: starts the main window and loads the plug-in
' assemblies named on the command line.
Public Module Program
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim f As New MainForm()
        For Each a As String In args
            f.LoadPlugins(a)
        Next
        Application.Run(f)
    End Sub
End Module
