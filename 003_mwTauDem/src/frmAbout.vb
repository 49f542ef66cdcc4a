Friend Class frmAbout

    Private Sub btnClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        lblVersion.Text = "Version " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Sub
End Class
