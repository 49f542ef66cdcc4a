<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOnlineDataStatus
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
        Me.components = New System.ComponentModel.Container
        Me.lvStatus = New System.Windows.Forms.ListView
        Me.colLayer = New System.Windows.Forms.ColumnHeader
        Me.colType = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.colSource = New System.Windows.Forms.ColumnHeader
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lvStatus
        '
        Me.lvStatus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colLayer, Me.colType, Me.colStatus, Me.colSource})
        Me.lvStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvStatus.FullRowSelect = True
        Me.lvStatus.Name = "lvStatus"
        Me.lvStatus.View = System.Windows.Forms.View.Details
        Me.colLayer.Text = "Layer"
        Me.colLayer.Width = 140
        Me.colType.Text = "Type"
        Me.colType.Width = 90
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 150
        Me.colSource.Text = "Source"
        Me.colSource.Width = 220
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'frmOnlineDataStatus
        '
        Me.ClientSize = New System.Drawing.Size(610, 200)
        Me.Controls.Add(Me.lvStatus)
        Me.Name = "frmOnlineDataStatus"
        Me.ShowInTaskbar = False
        Me.Text = "Online Data Status"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents lvStatus As System.Windows.Forms.ListView
    Friend WithEvents colLayer As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
