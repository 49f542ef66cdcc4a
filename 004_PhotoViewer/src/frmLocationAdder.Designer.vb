Partial Class frmLocationAdder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cbtnCancel As System.Windows.Forms.Button
    Public WithEvents cbtnGISFromMap As System.Windows.Forms.Button
    Public WithEvents cbtnAddLocation As System.Windows.Forms.Button
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ckboxLocExists As System.Windows.Forms.CheckBox
    Public WithEvents frameGISCoordinates As System.Windows.Forms.GroupBox
    Public WithEvents tboxYCoordinate As System.Windows.Forms.TextBox
    Public WithEvents tboxXCoordinate As System.Windows.Forms.TextBox
    Public WithEvents lblYCoordinate As System.Windows.Forms.Label
    Public WithEvents lblXCoordinate As System.Windows.Forms.Label
    Public WithEvents tboxLocDescription As System.Windows.Forms.TextBox
    Public WithEvents lblLocDescription As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLocationAdder))
        Me.cbtnCancel = New System.Windows.Forms.Button
        Me.cbtnGISFromMap = New System.Windows.Forms.Button
        Me.cbtnAddLocation = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ckboxLocExists = New System.Windows.Forms.CheckBox
        Me.frameGISCoordinates = New System.Windows.Forms.GroupBox
        Me.tboxYCoordinate = New System.Windows.Forms.TextBox
        Me.tboxXCoordinate = New System.Windows.Forms.TextBox
        Me.lblYCoordinate = New System.Windows.Forms.Label
        Me.lblXCoordinate = New System.Windows.Forms.Label
        Me.tboxLocDescription = New System.Windows.Forms.TextBox
        Me.lblLocDescription = New System.Windows.Forms.Label
        Me.frameGISCoordinates.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbtnCancel
        '
        Me.cbtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnCancel.Location = New System.Drawing.Point(352, 152)
        Me.cbtnCancel.Name = "cbtnCancel"
        Me.cbtnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnCancel.Size = New System.Drawing.Size(65, 25)
        Me.cbtnCancel.TabIndex = 4
        Me.cbtnCancel.Text = "Cancel"
        '
        'cbtnGISFromMap
        '
        Me.cbtnGISFromMap.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnGISFromMap.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnGISFromMap.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnGISFromMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnGISFromMap.Location = New System.Drawing.Point(336, 56)
        Me.cbtnGISFromMap.Name = "cbtnGISFromMap"
        Me.cbtnGISFromMap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnGISFromMap.Size = New System.Drawing.Size(105, 32)
        Me.cbtnGISFromMap.TabIndex = 1
        Me.cbtnGISFromMap.Text = "Get Coordinates from Map"
        '
        'cbtnAddLocation
        '
        Me.cbtnAddLocation.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnAddLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnAddLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnAddLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnAddLocation.Location = New System.Drawing.Point(352, 112)
        Me.cbtnAddLocation.Name = "cbtnAddLocation"
        Me.cbtnAddLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnAddLocation.Size = New System.Drawing.Size(65, 25)
        Me.cbtnAddLocation.TabIndex = 3
        Me.cbtnAddLocation.Text = "Add"
        '
        'ckboxLocExists
        '
        Me.ckboxLocExists.BackColor = System.Drawing.SystemColors.Control
        Me.ckboxLocExists.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckboxLocExists.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckboxLocExists.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckboxLocExists.Location = New System.Drawing.Point(24, 160)
        Me.ckboxLocExists.Name = "ckboxLocExists"
        Me.ckboxLocExists.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckboxLocExists.Size = New System.Drawing.Size(288, 17)
        Me.ckboxLocExists.TabIndex = 17
        Me.ckboxLocExists.TabStop = False
        Me.ckboxLocExists.Text = "Location already Exists in associated Database File"
        '
        'frameGISCoordinates
        '
        Me.frameGISCoordinates.BackColor = System.Drawing.SystemColors.Control
        Me.frameGISCoordinates.Controls.AddRange(New System.Windows.Forms.Control() {Me.tboxYCoordinate, Me.tboxXCoordinate, Me.lblYCoordinate, Me.lblXCoordinate})
        Me.frameGISCoordinates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameGISCoordinates.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameGISCoordinates.Location = New System.Drawing.Point(8, 48)
        Me.frameGISCoordinates.Name = "frameGISCoordinates"
        Me.frameGISCoordinates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameGISCoordinates.Size = New System.Drawing.Size(305, 89)
        Me.frameGISCoordinates.TabIndex = 2
        Me.frameGISCoordinates.TabStop = False
        Me.frameGISCoordinates.Text = "GIS Coordinates"
        '
        'tboxYCoordinate
        '
        Me.tboxYCoordinate.AcceptsReturn = True
        Me.tboxYCoordinate.AutoSize = False
        Me.tboxYCoordinate.BackColor = System.Drawing.SystemColors.Window
        Me.tboxYCoordinate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxYCoordinate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxYCoordinate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxYCoordinate.Location = New System.Drawing.Point(192, 40)
        Me.tboxYCoordinate.MaxLength = 0
        Me.tboxYCoordinate.Name = "tboxYCoordinate"
        Me.tboxYCoordinate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxYCoordinate.Size = New System.Drawing.Size(97, 19)
        Me.tboxYCoordinate.TabIndex = 1
        Me.tboxYCoordinate.Text = ""
        '
        'tboxXCoordinate
        '
        Me.tboxXCoordinate.AcceptsReturn = True
        Me.tboxXCoordinate.AutoSize = False
        Me.tboxXCoordinate.BackColor = System.Drawing.SystemColors.Window
        Me.tboxXCoordinate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxXCoordinate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxXCoordinate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxXCoordinate.Location = New System.Drawing.Point(40, 40)
        Me.tboxXCoordinate.MaxLength = 0
        Me.tboxXCoordinate.Name = "tboxXCoordinate"
        Me.tboxXCoordinate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxXCoordinate.Size = New System.Drawing.Size(97, 19)
        Me.tboxXCoordinate.TabIndex = 0
        Me.tboxXCoordinate.Text = ""
        '
        'lblYCoordinate
        '
        Me.lblYCoordinate.BackColor = System.Drawing.SystemColors.Control
        Me.lblYCoordinate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblYCoordinate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYCoordinate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblYCoordinate.Location = New System.Drawing.Point(168, 40)
        Me.lblYCoordinate.Name = "lblYCoordinate"
        Me.lblYCoordinate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblYCoordinate.Size = New System.Drawing.Size(17, 17)
        Me.lblYCoordinate.TabIndex = 9
        Me.lblYCoordinate.Text = "Y"
        Me.lblYCoordinate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblXCoordinate
        '
        Me.lblXCoordinate.BackColor = System.Drawing.SystemColors.Control
        Me.lblXCoordinate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXCoordinate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXCoordinate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXCoordinate.Location = New System.Drawing.Point(16, 40)
        Me.lblXCoordinate.Name = "lblXCoordinate"
        Me.lblXCoordinate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXCoordinate.Size = New System.Drawing.Size(17, 17)
        Me.lblXCoordinate.TabIndex = 8
        Me.lblXCoordinate.Text = "X"
        Me.lblXCoordinate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tboxLocDescription
        '
        Me.tboxLocDescription.AcceptsReturn = True
        Me.tboxLocDescription.AutoSize = False
        Me.tboxLocDescription.BackColor = System.Drawing.SystemColors.Window
        Me.tboxLocDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxLocDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxLocDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxLocDescription.Location = New System.Drawing.Point(96, 16)
        Me.tboxLocDescription.MaxLength = 0
        Me.tboxLocDescription.Name = "tboxLocDescription"
        Me.tboxLocDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxLocDescription.Size = New System.Drawing.Size(344, 19)
        Me.tboxLocDescription.TabIndex = 0
        Me.tboxLocDescription.Text = ""
        '
        'lblLocDescription
        '
        Me.lblLocDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocDescription.Location = New System.Drawing.Point(8, 16)
        Me.lblLocDescription.Name = "lblLocDescription"
        Me.lblLocDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocDescription.Size = New System.Drawing.Size(88, 17)
        Me.lblLocDescription.TabIndex = 15
        Me.lblLocDescription.Text = "Location Name:"
        Me.lblLocDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmLocationAdder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(452, 196)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbtnGISFromMap, Me.cbtnAddLocation, Me.ckboxLocExists, Me.frameGISCoordinates, Me.tboxLocDescription, Me.lblLocDescription, Me.cbtnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLocationAdder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PhotoViewer: Add A Location To The Shapefile"
        Me.frameGISCoordinates.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
