<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguration
    Inherits System.Windows.Forms.Form

    Friend WithEvents tboxAddress As System.Windows.Forms.TextBox
    Friend WithEvents tboxDatabase As System.Windows.Forms.TextBox
    Friend WithEvents ckboxTrusted As System.Windows.Forms.CheckBox
    Friend WithEvents tboxUserID As System.Windows.Forms.TextBox
    Friend WithEvents tboxPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.tboxAddress = New System.Windows.Forms.TextBox
        Me.tboxDatabase = New System.Windows.Forms.TextBox
        Me.ckboxTrusted = New System.Windows.Forms.CheckBox
        Me.tboxUserID = New System.Windows.Forms.TextBox
        Me.tboxPassword = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Dim labels() As String = {"SQL Server address:", "Database:", "", "User ID:", "Password:"}
        Dim boxes() As System.Windows.Forms.Control = {Me.tboxAddress, Me.tboxDatabase, Me.ckboxTrusted, Me.tboxUserID, Me.tboxPassword}
        For i As Integer = 0 To boxes.Length - 1
            If labels(i) <> "" Then Me.Controls.Add(New System.Windows.Forms.Label With {.Text = labels(i), .Location = New System.Drawing.Point(8, 11 + 28 * i), .AutoSize = True})
            boxes(i).Location = New System.Drawing.Point(120, 8 + 28 * i)
            boxes(i).Size = New System.Drawing.Size(200, 20)
            boxes(i).TabIndex = i
            Me.Controls.Add(boxes(i))
        Next
        Me.ckboxTrusted.Text = "Trusted connection"
        Me.tboxPassword.UseSystemPasswordChar = True
        Me.btnOK.Location = New System.Drawing.Point(164, 148)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(245, 148)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(328, 180)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL Server Configuration"
        Me.ResumeLayout(False)
    End Sub
End Class
