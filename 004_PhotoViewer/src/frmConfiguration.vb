''' <summary>
''' The SQL Server settings: address, database, and a trusted connection or a user and password.
''' OK sets mySQLInfo and connString.
''' </summary>
Partial Public Class frmConfiguration
    Public Sub New()
        InitializeComponent()
        ' mySQLInfo is shared; when it is still Nothing, every box stays blank. Setting
        ' ckboxTrusted.Checked here raises CheckedChanged, which disables the user boxes for a
        ' trusted connection.
        If mySQLInfo IsNot Nothing Then
            tboxAddress.Text = mySQLInfo.Address
            tboxDatabase.Text = mySQLInfo.database
            ckboxTrusted.Checked = mySQLInfo.TrustedConn
            tboxUserID.Text = mySQLInfo.UserID
            tboxPassword.Text = mySQLInfo.Password
        End If
    End Sub

    Private Sub ckboxTrusted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckboxTrusted.CheckedChanged
        tboxUserID.Enabled = Not ckboxTrusted.Checked
        tboxPassword.Enabled = Not ckboxTrusted.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A new SQLInfo is made on each OK, so with a trusted connection UserID and Password keep
        ' their defaults rather than older values.
        mySQLInfo = New SQLInfo
        mySQLInfo.Address = tboxAddress.Text
        mySQLInfo.database = tboxDatabase.Text
        mySQLInfo.TrustedConn = ckboxTrusted.Checked
        If Not ckboxTrusted.Checked Then
            mySQLInfo.UserID = tboxUserID.Text
            mySQLInfo.Password = tboxPassword.Text
        End If
        ' Built only after mySQLInfo holds all the new values.
        connString = BuildSQLConnString()
        ' Setting DialogResult closes a form shown with ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
