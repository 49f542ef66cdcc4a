Partial Public Class frmPluginKey
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtDataKey As System.Windows.Forms.TextBox
    Friend WithEvents lbAlteDor As System.Windows.Forms.LinkLabel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPluginKey))
        Me.txtDataKey = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lbAlteDor = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'txtDataKey
        '
        Me.txtDataKey.Location = New System.Drawing.Point(8, 24)
        Me.txtDataKey.Name = "txtDataKey"
        Me.txtDataKey.Size = New System.Drawing.Size(360, 20)
        Me.txtDataKey.TabIndex = 0
        Me.txtDataKey.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(212, 108)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(292, 108)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(44, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(324, 48)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "In order to modify the database and shapefile connections for this plug-in, you m" & _
        "ust have a valid plug-in key.  To acquire a valid plug-in key go to:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Enter plug-in Key:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 56)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'lbAlteDor
        '
        Me.lbAlteDor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lbAlteDor.Location = New System.Drawing.Point(41, 94)
        Me.lbAlteDor.Name = "lbAlteDor"
        Me.lbAlteDor.Size = New System.Drawing.Size(146, 16)
        Me.lbAlteDor.TabIndex = 8
        Me.lbAlteDor.TabStop = True
        Me.lbAlteDor.Text = "www.plugin-vendor.example"
        '
        'frmPluginKey
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(376, 136)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbAlteDor, Me.PictureBox1, Me.Label2, Me.Label1, Me.btnCancel, Me.btnOK, Me.txtDataKey})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmPluginKey"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmKeyGen"
        Me.ResumeLayout(False)

    End Sub

End Class
