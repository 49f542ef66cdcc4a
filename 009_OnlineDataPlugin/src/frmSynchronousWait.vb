''' <summary>
''' A small window that tells what a long task is doing while the task runs on the calling thread.
''' </summary>
Public Class frmSynchronousWait
    Inherits System.Windows.Forms.Form

    Public lblMainLabel As New Label With {.Location = New Point(10, 10), .Size = New Size(370, 20), .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    Public lblSubMessage As New Label With {.Location = New Point(10, 35), .Size = New Size(370, 45)}
    Public lblCurrentTask As New Label With {.Location = New Point(10, 85), .Size = New Size(370, 20)}
    Public PbaReprojectionStatus As New ProgressBar With {.Location = New Point(10, 110), .Size = New Size(370, 20)}

    ''' <summary>InitialProgress is where the progress bar starts.</summary>
    Public Sub New(ByVal InitialProgress As Integer)
        Me.Text = "Please Wait"
        Me.ClientSize = New Size(390, 140)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ControlBox = False
        Me.Controls.AddRange(New Control() {lblMainLabel, lblSubMessage, lblCurrentTask, PbaReprojectionStatus})
        PbaReprojectionStatus.Value = InitialProgress
    End Sub
End Class
