<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowseCatalog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAddress = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.btnGetLayers = New System.Windows.Forms.Button
        Me.lstLayers = New System.Windows.Forms.ListBox
        Me.txtDetails = New System.Windows.Forms.TextBox
        Me.lblLoadOption = New System.Windows.Forms.Label
        Me.cmbLoadOption = New System.Windows.Forms.ComboBox
        Me.btnAddLayer = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(10, 12)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(95, 18)
        Me.lblAddress.Text = "Service address:"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(110, 9)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(490, 20)
        Me.txtAddress.TabIndex = 0
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(10, 41)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(95, 18)
        Me.lblType.Text = "Service type:"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Location = New System.Drawing.Point(110, 38)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(120, 21)
        Me.cmbType.TabIndex = 1
        '
        'btnGetLayers
        '
        Me.btnGetLayers.Location = New System.Drawing.Point(240, 36)
        Me.btnGetLayers.Name = "btnGetLayers"
        Me.btnGetLayers.Size = New System.Drawing.Size(100, 24)
        Me.btnGetLayers.TabIndex = 2
        Me.btnGetLayers.Text = "Get Layers"
        '
        'lstLayers
        '
        Me.lstLayers.Location = New System.Drawing.Point(10, 70)
        Me.lstLayers.Name = "lstLayers"
        Me.lstLayers.Size = New System.Drawing.Size(230, 220)
        Me.lstLayers.TabIndex = 3
        '
        'txtDetails
        '
        Me.txtDetails.Location = New System.Drawing.Point(250, 70)
        Me.txtDetails.Multiline = True
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ReadOnly = True
        Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDetails.Size = New System.Drawing.Size(350, 220)
        Me.txtDetails.TabIndex = 4
        '
        'lblLoadOption
        '
        Me.lblLoadOption.Location = New System.Drawing.Point(10, 304)
        Me.lblLoadOption.Name = "lblLoadOption"
        Me.lblLoadOption.Size = New System.Drawing.Size(95, 18)
        Me.lblLoadOption.Text = "Load option:"
        '
        'cmbLoadOption
        '
        Me.cmbLoadOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLoadOption.Location = New System.Drawing.Point(110, 301)
        Me.cmbLoadOption.Name = "cmbLoadOption"
        Me.cmbLoadOption.Size = New System.Drawing.Size(200, 21)
        Me.cmbLoadOption.TabIndex = 5
        '
        'btnAddLayer
        '
        Me.btnAddLayer.Location = New System.Drawing.Point(400, 299)
        Me.btnAddLayer.Name = "btnAddLayer"
        Me.btnAddLayer.Size = New System.Drawing.Size(95, 24)
        Me.btnAddLayer.TabIndex = 6
        Me.btnAddLayer.Text = "Add Layer"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(505, 299)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 24)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        '
        'frmBrowseCatalog
        '
        Me.AcceptButton = Me.btnGetLayers
        Me.ClientSize = New System.Drawing.Size(610, 335)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblAddress, Me.txtAddress, Me.lblType, Me.cmbType, Me.btnGetLayers, Me.lstLayers, Me.txtDetails, Me.lblLoadOption, Me.cmbLoadOption, Me.btnAddLayer, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmBrowseCatalog"
        Me.ShowInTaskbar = False
        Me.Text = "Browse Catalog"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents btnGetLayers As System.Windows.Forms.Button
    Friend WithEvents lstLayers As System.Windows.Forms.ListBox
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents lblLoadOption As System.Windows.Forms.Label
    Friend WithEvents cmbLoadOption As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddLayer As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
