<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmAbout
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Public cdlgOpen As System.Windows.Forms.OpenFileDialog
    Public cdlgSave As System.Windows.Forms.SaveFileDialog
    Public cdlgFont As System.Windows.Forms.FontDialog
    Public cdlgColor As System.Windows.Forms.ColorDialog
    Public cdlgPrint As System.Windows.Forms.PrintDialog
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.HelpIcon = New System.Windows.Forms.PictureBox
        Me.cdlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.cdlgSave = New System.Windows.Forms.SaveFileDialog
        Me.cdlgFont = New System.Windows.Forms.FontDialog
        Me.cdlgColor = New System.Windows.Forms.ColorDialog
        Me.cdlgPrint = New System.Windows.Forms.PrintDialog
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "About TauDEM"
        Me.ClientSize = New System.Drawing.Size(383, 122)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmAbout.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmAbout"
        Me.Frame1.Size = New System.Drawing.Size(374, 112)
        Me.Frame1.Location = New System.Drawing.Point(4, 5)
        Me.Frame1.TabIndex = 0
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me.HelpIcon.Size = New System.Drawing.Size(20, 20)
        Me.HelpIcon.Location = New System.Drawing.Point(60, 28)
        Me.HelpIcon.Image = CType(resources.GetObject("HelpIcon.Image"), System.Drawing.Image)
        Me.HelpIcon.TabIndex = 3
        Me.HelpIcon.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpIcon.Dock = System.Windows.Forms.DockStyle.None
        Me.HelpIcon.BackColor = System.Drawing.SystemColors.Control
        Me.HelpIcon.CausesValidation = True
        Me.HelpIcon.Enabled = True
        Me.HelpIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.HelpIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpIcon.TabStop = True
        Me.HelpIcon.Visible = True
        Me.HelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.HelpIcon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HelpIcon.Name = "HelpIcon"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.Text = "Close"
        Me.btnClose.Size = New System.Drawing.Size(65, 26)
        Me.btnClose.Location = New System.Drawing.Point(297, 81)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.CausesValidation = True
        Me.btnClose.Enabled = True
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.TabStop = True
        Me.btnClose.Name = "btnClose"
        Me.lblVersion.Text = "Version"
        Me.lblVersion.Size = New System.Drawing.Size(35, 13)
        Me.lblVersion.Location = New System.Drawing.Point(6, 92)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Enabled = True
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.UseMnemonic = True
        Me.lblVersion.Visible = True
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblVersion.Name = "lblVersion"
        Me.Image1.Size = New System.Drawing.Size(32, 32)
        Me.Image1.Location = New System.Drawing.Point(6, 12)
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Enabled = True
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.Image1.Visible = True
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Image1.Name = "Image1"
        Me.Controls.Add(Frame1)
        Me.Frame1.Controls.Add(HelpIcon)
        Me.Frame1.Controls.Add(btnClose)
        Me.Frame1.Controls.Add(lblVersion)
        Me.Frame1.Controls.Add(Image1)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
