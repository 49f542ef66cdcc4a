''' <summary>
''' About dialog that shows its assembly's version when loaded and closes when the close button is
''' clicked.
''' </summary>
Friend Class frmAbout

    Private Sub btnClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        lblVersion.Text = "Version " & Me.GetType().Assembly.GetName().Version.Major & "." & Me.GetType().Assembly.GetName().Version.Minor & "." & Me.GetType().Assembly.GetName().Version.Revision
    End Sub
End Class
