<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDBConnection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents btnOpenShapefile As System.Windows.Forms.Button
    Friend WithEvents gbShapefile As System.Windows.Forms.GroupBox
    Friend WithEvents lblConnString As System.Windows.Forms.Label
    Friend WithEvents tboxConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents lblSFPath As System.Windows.Forms.Label
    Friend WithEvents lblDBPath As System.Windows.Forms.Label
    Friend WithEvents tboxDBName As System.Windows.Forms.TextBox
    Friend WithEvents btnDBSelect As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBuildConnection As System.Windows.Forms.Button
    Friend WithEvents tboxShapefilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblDBType As System.Windows.Forms.Label
    Friend WithEvents cboxDBType As System.Windows.Forms.ComboBox
    Friend WithEvents rbtnStreamBased As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnLocationBased As System.Windows.Forms.RadioButton
    Friend WithEvents gbDBConn As System.Windows.Forms.GroupBox
    Friend WithEvents gbImageInfo As System.Windows.Forms.GroupBox
    Friend WithEvents cboxUnitField As System.Windows.Forms.ComboBox
    Friend WithEvents cboxPhotoField As System.Windows.Forms.ComboBox
    Friend WithEvents lblPhotoField As System.Windows.Forms.Label
    Friend WithEvents lblUnitField As System.Windows.Forms.Label
    Friend WithEvents lblSegmentField As System.Windows.Forms.Label
    Friend WithEvents cboxSegmentField As System.Windows.Forms.ComboBox
    Friend WithEvents cboxStreamField As System.Windows.Forms.ComboBox
    Friend WithEvents lblStreamField As System.Windows.Forms.Label
    Friend WithEvents lblWatershedField As System.Windows.Forms.Label
    Friend WithEvents cboxWatershedField As System.Windows.Forms.ComboBox
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents lblXCoordField As System.Windows.Forms.Label
    Friend WithEvents lblYCoordField As System.Windows.Forms.Label
    Friend WithEvents cboxXCoordField As System.Windows.Forms.ComboBox
    Friend WithEvents cboxYCoordField As System.Windows.Forms.ComboBox
    Friend WithEvents lblImageLoc As System.Windows.Forms.Label
    Friend WithEvents btnImageLocBrowse As System.Windows.Forms.Button
    Friend WithEvents tboxImageLoc As System.Windows.Forms.TextBox
    Friend WithEvents gboxPhotoLocation As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBConnection))
        Me.gbDBConn = New System.Windows.Forms.GroupBox
        Me.cboxDBType = New System.Windows.Forms.ComboBox
        Me.btnBuildConnection = New System.Windows.Forms.Button
        Me.btnDBSelect = New System.Windows.Forms.Button
        Me.tboxDBName = New System.Windows.Forms.TextBox
        Me.lblDBPath = New System.Windows.Forms.Label
        Me.btnTestConnection = New System.Windows.Forms.Button
        Me.lblDBType = New System.Windows.Forms.Label
        Me.lblConnString = New System.Windows.Forms.Label
        Me.tboxConnectionString = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.gbShapefile = New System.Windows.Forms.GroupBox
        Me.rbtnLocationBased = New System.Windows.Forms.RadioButton
        Me.rbtnStreamBased = New System.Windows.Forms.RadioButton
        Me.lblSFPath = New System.Windows.Forms.Label
        Me.btnOpenShapefile = New System.Windows.Forms.Button
        Me.tboxShapefilePath = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.gbImageInfo = New System.Windows.Forms.GroupBox
        Me.cboxYCoordField = New System.Windows.Forms.ComboBox
        Me.cboxXCoordField = New System.Windows.Forms.ComboBox
        Me.lblYCoordField = New System.Windows.Forms.Label
        Me.lblXCoordField = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.cboxUnitField = New System.Windows.Forms.ComboBox
        Me.cboxPhotoField = New System.Windows.Forms.ComboBox
        Me.lblPhotoField = New System.Windows.Forms.Label
        Me.lblUnitField = New System.Windows.Forms.Label
        Me.lblSegmentField = New System.Windows.Forms.Label
        Me.cboxSegmentField = New System.Windows.Forms.ComboBox
        Me.cboxStreamField = New System.Windows.Forms.ComboBox
        Me.lblStreamField = New System.Windows.Forms.Label
        Me.lblWatershedField = New System.Windows.Forms.Label
        Me.cboxWatershedField = New System.Windows.Forms.ComboBox
        Me.gboxPhotoLocation = New System.Windows.Forms.GroupBox
        Me.btnImageLocBrowse = New System.Windows.Forms.Button
        Me.tboxImageLoc = New System.Windows.Forms.TextBox
        Me.lblImageLoc = New System.Windows.Forms.Label
        Me.gbDBConn.SuspendLayout()
        Me.gbShapefile.SuspendLayout()
        Me.gbImageInfo.SuspendLayout()
        Me.gboxPhotoLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDBConn
        '
        Me.gbDBConn.Controls.Add(Me.cboxDBType)
        Me.gbDBConn.Controls.Add(Me.btnBuildConnection)
        Me.gbDBConn.Controls.Add(Me.btnDBSelect)
        Me.gbDBConn.Controls.Add(Me.tboxDBName)
        Me.gbDBConn.Controls.Add(Me.lblDBPath)
        Me.gbDBConn.Controls.Add(Me.btnTestConnection)
        Me.gbDBConn.Controls.Add(Me.lblDBType)
        Me.gbDBConn.Controls.Add(Me.lblConnString)
        Me.gbDBConn.Controls.Add(Me.tboxConnectionString)
        Me.gbDBConn.Location = New System.Drawing.Point(8, 216)
        Me.gbDBConn.Name = "gbDBConn"
        Me.gbDBConn.Size = New System.Drawing.Size(616, 112)
        Me.gbDBConn.TabIndex = 1
        Me.gbDBConn.TabStop = False
        Me.gbDBConn.Text = "Database Connection"
        '
        'cboxDBType
        '
        Me.cboxDBType.Items.AddRange(New Object() {"Access", "SQL"})
        Me.cboxDBType.Location = New System.Drawing.Point(96, 16)
        Me.cboxDBType.Name = "cboxDBType"
        Me.cboxDBType.Size = New System.Drawing.Size(136, 21)
        Me.cboxDBType.TabIndex = 1
        '
        'btnBuildConnection
        '
        Me.btnBuildConnection.Location = New System.Drawing.Point(400, 80)
        Me.btnBuildConnection.Name = "btnBuildConnection"
        Me.btnBuildConnection.Size = New System.Drawing.Size(104, 24)
        Me.btnBuildConnection.TabIndex = 5
        Me.btnBuildConnection.Text = "Build Connection"
        '
        'btnDBSelect
        '
        Me.btnDBSelect.Image = CType(resources.GetObject("btnDBSelect.Image"), System.Drawing.Image)
        Me.btnDBSelect.Location = New System.Drawing.Point(576, 16)
        Me.btnDBSelect.Name = "btnDBSelect"
        Me.btnDBSelect.Size = New System.Drawing.Size(32, 24)
        Me.btnDBSelect.TabIndex = 3
        '
        'tboxDBName
        '
        Me.tboxDBName.Location = New System.Drawing.Point(312, 16)
        Me.tboxDBName.Name = "tboxDBName"
        Me.tboxDBName.Size = New System.Drawing.Size(256, 20)
        Me.tboxDBName.TabIndex = 2
        '
        'lblDBPath
        '
        Me.lblDBPath.Location = New System.Drawing.Point(248, 16)
        Me.lblDBPath.Name = "lblDBPath"
        Me.lblDBPath.Size = New System.Drawing.Size(64, 16)
        Me.lblDBPath.TabIndex = 5
        Me.lblDBPath.Text = "Database :"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Location = New System.Drawing.Point(512, 80)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(96, 24)
        Me.btnTestConnection.TabIndex = 6
        Me.btnTestConnection.Text = "Test Connection"
        '
        'lblDBType
        '
        Me.lblDBType.Location = New System.Drawing.Point(8, 16)
        Me.lblDBType.Name = "lblDBType"
        Me.lblDBType.Size = New System.Drawing.Size(96, 16)
        Me.lblDBType.TabIndex = 3
        Me.lblDBType.Text = "Database Type:"
        '
        'lblConnString
        '
        Me.lblConnString.Location = New System.Drawing.Point(8, 40)
        Me.lblConnString.Name = "lblConnString"
        Me.lblConnString.Size = New System.Drawing.Size(128, 16)
        Me.lblConnString.TabIndex = 1
        Me.lblConnString.Text = "Connection String:"
        '
        'tboxConnectionString
        '
        Me.tboxConnectionString.Location = New System.Drawing.Point(8, 56)
        Me.tboxConnectionString.Name = "tboxConnectionString"
        Me.tboxConnectionString.Size = New System.Drawing.Size(600, 20)
        Me.tboxConnectionString.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(464, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'gbShapefile
        '
        Me.gbShapefile.Controls.Add(Me.rbtnLocationBased)
        Me.gbShapefile.Controls.Add(Me.rbtnStreamBased)
        Me.gbShapefile.Controls.Add(Me.lblSFPath)
        Me.gbShapefile.Controls.Add(Me.btnOpenShapefile)
        Me.gbShapefile.Controls.Add(Me.tboxShapefilePath)
        Me.gbShapefile.Location = New System.Drawing.Point(8, 8)
        Me.gbShapefile.Name = "gbShapefile"
        Me.gbShapefile.Size = New System.Drawing.Size(342, 128)
        Me.gbShapefile.TabIndex = 0
        Me.gbShapefile.TabStop = False
        Me.gbShapefile.Text = "Shapefile "
        '
        'rbtnLocationBased
        '
        Me.rbtnLocationBased.Checked = True
        Me.rbtnLocationBased.Location = New System.Drawing.Point(8, 64)
        Me.rbtnLocationBased.Name = "rbtnLocationBased"
        Me.rbtnLocationBased.Size = New System.Drawing.Size(248, 24)
        Me.rbtnLocationBased.TabIndex = 3
        Me.rbtnLocationBased.TabStop = True
        Me.rbtnLocationBased.Text = "Location,Photo Delimited"
        '
        'rbtnStreamBased
        '
        Me.rbtnStreamBased.Location = New System.Drawing.Point(8, 88)
        Me.rbtnStreamBased.Name = "rbtnStreamBased"
        Me.rbtnStreamBased.Size = New System.Drawing.Size(248, 32)
        Me.rbtnStreamBased.TabIndex = 4
        Me.rbtnStreamBased.Text = "Watershed,Stream,Segment,Unit Delimited"
        '
        'lblSFPath
        '
        Me.lblSFPath.Location = New System.Drawing.Point(8, 16)
        Me.lblSFPath.Name = "lblSFPath"
        Me.lblSFPath.Size = New System.Drawing.Size(112, 16)
        Me.lblSFPath.TabIndex = 4
        Me.lblSFPath.Text = "Shapefile Location :"
        Me.lblSFPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOpenShapefile
        '
        Me.btnOpenShapefile.Image = CType(resources.GetObject("btnOpenShapefile.Image"), System.Drawing.Image)
        Me.btnOpenShapefile.Location = New System.Drawing.Point(304, 30)
        Me.btnOpenShapefile.Name = "btnOpenShapefile"
        Me.btnOpenShapefile.Size = New System.Drawing.Size(32, 24)
        Me.btnOpenShapefile.TabIndex = 2
        '
        'tboxShapefilePath
        '
        Me.tboxShapefilePath.BackColor = System.Drawing.SystemColors.Window
        Me.tboxShapefilePath.Location = New System.Drawing.Point(8, 32)
        Me.tboxShapefilePath.Name = "tboxShapefilePath"
        Me.tboxShapefilePath.ReadOnly = True
        Me.tboxShapefilePath.Size = New System.Drawing.Size(288, 20)
        Me.tboxShapefilePath.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(544, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'gbImageInfo
        '
        Me.gbImageInfo.Controls.Add(Me.cboxYCoordField)
        Me.gbImageInfo.Controls.Add(Me.cboxXCoordField)
        Me.gbImageInfo.Controls.Add(Me.lblYCoordField)
        Me.gbImageInfo.Controls.Add(Me.lblXCoordField)
        Me.gbImageInfo.Controls.Add(Me.lblFields)
        Me.gbImageInfo.Controls.Add(Me.cboxUnitField)
        Me.gbImageInfo.Controls.Add(Me.cboxPhotoField)
        Me.gbImageInfo.Controls.Add(Me.lblPhotoField)
        Me.gbImageInfo.Controls.Add(Me.lblUnitField)
        Me.gbImageInfo.Controls.Add(Me.lblSegmentField)
        Me.gbImageInfo.Controls.Add(Me.cboxSegmentField)
        Me.gbImageInfo.Controls.Add(Me.cboxStreamField)
        Me.gbImageInfo.Controls.Add(Me.lblStreamField)
        Me.gbImageInfo.Controls.Add(Me.lblWatershedField)
        Me.gbImageInfo.Controls.Add(Me.cboxWatershedField)
        Me.gbImageInfo.Location = New System.Drawing.Point(352, 8)
        Me.gbImageInfo.Name = "gbImageInfo"
        Me.gbImageInfo.Size = New System.Drawing.Size(272, 208)
        Me.gbImageInfo.TabIndex = 2
        Me.gbImageInfo.TabStop = False
        '
        'cboxYCoordField
        '
        Me.cboxYCoordField.Location = New System.Drawing.Point(104, 182)
        Me.cboxYCoordField.Name = "cboxYCoordField"
        Me.cboxYCoordField.Size = New System.Drawing.Size(164, 21)
        Me.cboxYCoordField.TabIndex = 8
        '
        'cboxXCoordField
        '
        Me.cboxXCoordField.Location = New System.Drawing.Point(104, 158)
        Me.cboxXCoordField.Name = "cboxXCoordField"
        Me.cboxXCoordField.Size = New System.Drawing.Size(164, 21)
        Me.cboxXCoordField.TabIndex = 7
        '
        'lblYCoordField
        '
        Me.lblYCoordField.Location = New System.Drawing.Point(24, 184)
        Me.lblYCoordField.Name = "lblYCoordField"
        Me.lblYCoordField.Size = New System.Drawing.Size(72, 16)
        Me.lblYCoordField.TabIndex = 26
        Me.lblYCoordField.Text = "Y-Coordinate"
        Me.lblYCoordField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblXCoordField
        '
        Me.lblXCoordField.Location = New System.Drawing.Point(24, 160)
        Me.lblXCoordField.Name = "lblXCoordField"
        Me.lblXCoordField.Size = New System.Drawing.Size(72, 16)
        Me.lblXCoordField.TabIndex = 25
        Me.lblXCoordField.Text = "X-Coordinate"
        Me.lblXCoordField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFields
        '
        Me.lblFields.Location = New System.Drawing.Point(8, 16)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(168, 16)
        Me.lblFields.TabIndex = 24
        Me.lblFields.Text = "Select the fields in the shapefile:"
        '
        'cboxUnitField
        '
        Me.cboxUnitField.Location = New System.Drawing.Point(104, 110)
        Me.cboxUnitField.Name = "cboxUnitField"
        Me.cboxUnitField.Size = New System.Drawing.Size(164, 21)
        Me.cboxUnitField.TabIndex = 5
        '
        'cboxPhotoField
        '
        Me.cboxPhotoField.Location = New System.Drawing.Point(104, 134)
        Me.cboxPhotoField.Name = "cboxPhotoField"
        Me.cboxPhotoField.Size = New System.Drawing.Size(164, 21)
        Me.cboxPhotoField.TabIndex = 6
        '
        'lblPhotoField
        '
        Me.lblPhotoField.Location = New System.Drawing.Point(24, 136)
        Me.lblPhotoField.Name = "lblPhotoField"
        Me.lblPhotoField.Size = New System.Drawing.Size(72, 16)
        Me.lblPhotoField.TabIndex = 18
        Me.lblPhotoField.Text = "Photo_ID"
        Me.lblPhotoField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUnitField
        '
        Me.lblUnitField.Location = New System.Drawing.Point(24, 112)
        Me.lblUnitField.Name = "lblUnitField"
        Me.lblUnitField.Size = New System.Drawing.Size(72, 16)
        Me.lblUnitField.TabIndex = 17
        Me.lblUnitField.Text = "Unit_ID"
        Me.lblUnitField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSegmentField
        '
        Me.lblSegmentField.Location = New System.Drawing.Point(8, 88)
        Me.lblSegmentField.Name = "lblSegmentField"
        Me.lblSegmentField.Size = New System.Drawing.Size(88, 16)
        Me.lblSegmentField.TabIndex = 16
        Me.lblSegmentField.Text = "Segment_Name"
        Me.lblSegmentField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboxSegmentField
        '
        Me.cboxSegmentField.Location = New System.Drawing.Point(104, 86)
        Me.cboxSegmentField.Name = "cboxSegmentField"
        Me.cboxSegmentField.Size = New System.Drawing.Size(164, 21)
        Me.cboxSegmentField.TabIndex = 4
        '
        'cboxStreamField
        '
        Me.cboxStreamField.Location = New System.Drawing.Point(104, 62)
        Me.cboxStreamField.Name = "cboxStreamField"
        Me.cboxStreamField.Size = New System.Drawing.Size(164, 21)
        Me.cboxStreamField.TabIndex = 3
        '
        'lblStreamField
        '
        Me.lblStreamField.Location = New System.Drawing.Point(16, 64)
        Me.lblStreamField.Name = "lblStreamField"
        Me.lblStreamField.Size = New System.Drawing.Size(80, 16)
        Me.lblStreamField.TabIndex = 13
        Me.lblStreamField.Text = "Stream_Name"
        Me.lblStreamField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWatershedField
        '
        Me.lblWatershedField.Location = New System.Drawing.Point(8, 40)
        Me.lblWatershedField.Name = "lblWatershedField"
        Me.lblWatershedField.Size = New System.Drawing.Size(95, 16)
        Me.lblWatershedField.TabIndex = 12
        Me.lblWatershedField.Text = "Watershed_Name"
        Me.lblWatershedField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboxWatershedField
        '
        Me.cboxWatershedField.Location = New System.Drawing.Point(104, 38)
        Me.cboxWatershedField.Name = "cboxWatershedField"
        Me.cboxWatershedField.Size = New System.Drawing.Size(164, 21)
        Me.cboxWatershedField.TabIndex = 2
        '
        'gboxPhotoLocation
        '
        Me.gboxPhotoLocation.Controls.Add(Me.btnImageLocBrowse)
        Me.gboxPhotoLocation.Controls.Add(Me.tboxImageLoc)
        Me.gboxPhotoLocation.Controls.Add(Me.lblImageLoc)
        Me.gboxPhotoLocation.Location = New System.Drawing.Point(8, 144)
        Me.gboxPhotoLocation.Name = "gboxPhotoLocation"
        Me.gboxPhotoLocation.Size = New System.Drawing.Size(342, 64)
        Me.gboxPhotoLocation.TabIndex = 5
        Me.gboxPhotoLocation.TabStop = False
        Me.gboxPhotoLocation.Text = "Photos"
        '
        'btnImageLocBrowse
        '
        Me.btnImageLocBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImageLocBrowse.Image = CType(resources.GetObject("btnImageLocBrowse.Image"), System.Drawing.Image)
        Me.btnImageLocBrowse.Location = New System.Drawing.Point(304, 32)
        Me.btnImageLocBrowse.Name = "btnImageLocBrowse"
        Me.btnImageLocBrowse.Size = New System.Drawing.Size(32, 24)
        Me.btnImageLocBrowse.TabIndex = 24
        '
        'tboxImageLoc
        '
        Me.tboxImageLoc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxImageLoc.BackColor = System.Drawing.SystemColors.Window
        Me.tboxImageLoc.Location = New System.Drawing.Point(8, 32)
        Me.tboxImageLoc.Name = "tboxImageLoc"
        Me.tboxImageLoc.ReadOnly = True
        Me.tboxImageLoc.Size = New System.Drawing.Size(288, 20)
        Me.tboxImageLoc.TabIndex = 23
        '
        'lblImageLoc
        '
        Me.lblImageLoc.Location = New System.Drawing.Point(8, 16)
        Me.lblImageLoc.Name = "lblImageLoc"
        Me.lblImageLoc.Size = New System.Drawing.Size(120, 16)
        Me.lblImageLoc.TabIndex = 22
        Me.lblImageLoc.Text = "Photos Location :"
        Me.lblImageLoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmDBConnection
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(634, 368)
        Me.Controls.Add(Me.gboxPhotoLocation)
        Me.Controls.Add(Me.gbImageInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbShapefile)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbDBConn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBConnection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PhotoViewer : Shapefile and Database Connection"
        Me.gbDBConn.ResumeLayout(False)
        Me.gbDBConn.PerformLayout()
        Me.gbShapefile.ResumeLayout(False)
        Me.gbShapefile.PerformLayout()
        Me.gbImageInfo.ResumeLayout(False)
        Me.gboxPhotoLocation.ResumeLayout(False)
        Me.gboxPhotoLocation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
