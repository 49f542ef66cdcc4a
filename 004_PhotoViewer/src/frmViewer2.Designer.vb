Partial Class frmViewer2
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

    Public WithEvents pboxPhotoAttributes As System.Windows.Forms.Panel
    Friend WithEvents pnlPboxScroll As System.Windows.Forms.Panel
    Friend WithEvents pboxViewer As System.Windows.Forms.PictureBox
    Friend WithEvents lblWatershed As System.Windows.Forms.Label
    Friend WithEvents lblStream As System.Windows.Forms.Label
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Public WithEvents frmPhotoAttributes As System.Windows.Forms.GroupBox
    Public WithEvents tboxDateAtt As System.Windows.Forms.TextBox
    Public WithEvents lblDate As System.Windows.Forms.Label
    Public WithEvents lblNotes As System.Windows.Forms.Label
    Public WithEvents ckboxChangePhotoView As System.Windows.Forms.CheckBox
    Public WithEvents cbtnClipboard As System.Windows.Forms.Button
    Public WithEvents cbtnClosePV As System.Windows.Forms.Button
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents lblPhoto As System.Windows.Forms.Label
    Friend WithEvents lblCurrentUnit As System.Windows.Forms.Label
    Friend WithEvents lblTotalUnit As System.Windows.Forms.Label
    Friend WithEvents lblCurrentPhoto As System.Windows.Forms.Label
    Friend WithEvents lblTotalPhoto As System.Windows.Forms.Label
    Friend WithEvents lblOfUnit As System.Windows.Forms.Label
    Friend WithEvents lblOfPhoto As System.Windows.Forms.Label
    Friend WithEvents btnUnitStart As System.Windows.Forms.Button
    Friend WithEvents btnPhotoEnd As System.Windows.Forms.Button
    Friend WithEvents btnPhotoNext As System.Windows.Forms.Button
    Friend WithEvents btnPhotoPrevious As System.Windows.Forms.Button
    Friend WithEvents btnPhotoStart As System.Windows.Forms.Button
    Friend WithEvents btnUnitEnd As System.Windows.Forms.Button
    Friend WithEvents btnUnitNext As System.Windows.Forms.Button
    Friend WithEvents btnUnitPrevious As System.Windows.Forms.Button
    Public WithEvents tboxDescAtt As System.Windows.Forms.TextBox
    Public WithEvents tboxNotesAtt As System.Windows.Forms.TextBox
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cboxSegments As System.Windows.Forms.ComboBox
    Friend WithEvents cboxStreams As System.Windows.Forms.ComboBox
    Friend WithEvents cboxWatersheds As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnitIDVal As System.Windows.Forms.Label
    Friend WithEvents lblPhotoIDVal As System.Windows.Forms.Label
    Friend WithEvents lblUnitID As System.Windows.Forms.Label
    Friend WithEvents lblPhotoID As System.Windows.Forms.Label
    Public WithEvents lblFilename As System.Windows.Forms.Label
    Public WithEvents tboxFNameAtt As System.Windows.Forms.TextBox
    Friend WithEvents ttipWatersheds As System.Windows.Forms.ToolTip
    Friend WithEvents ttipStreams As System.Windows.Forms.ToolTip
    Friend WithEvents ttipSegments As System.Windows.Forms.ToolTip
    Friend WithEvents pnlOverview As System.Windows.Forms.Panel
    Friend WithEvents mapOverview As AxMapWinGIS.AxMap
    Friend WithEvents ckboxViewOVMap As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewer2))
        Me.pboxPhotoAttributes = New System.Windows.Forms.Panel
        Me.lblPhotoID = New System.Windows.Forms.Label
        Me.lblUnitID = New System.Windows.Forms.Label
        Me.lblPhotoIDVal = New System.Windows.Forms.Label
        Me.lblUnitIDVal = New System.Windows.Forms.Label
        Me.btnPhotoEnd = New System.Windows.Forms.Button
        Me.btnPhotoNext = New System.Windows.Forms.Button
        Me.btnPhotoPrevious = New System.Windows.Forms.Button
        Me.btnPhotoStart = New System.Windows.Forms.Button
        Me.btnUnitEnd = New System.Windows.Forms.Button
        Me.btnUnitNext = New System.Windows.Forms.Button
        Me.btnUnitPrevious = New System.Windows.Forms.Button
        Me.btnUnitStart = New System.Windows.Forms.Button
        Me.lblOfPhoto = New System.Windows.Forms.Label
        Me.lblOfUnit = New System.Windows.Forms.Label
        Me.lblTotalPhoto = New System.Windows.Forms.Label
        Me.lblCurrentPhoto = New System.Windows.Forms.Label
        Me.lblTotalUnit = New System.Windows.Forms.Label
        Me.lblCurrentUnit = New System.Windows.Forms.Label
        Me.lblPhoto = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.cboxSegments = New System.Windows.Forms.ComboBox
        Me.cboxStreams = New System.Windows.Forms.ComboBox
        Me.lblSegment = New System.Windows.Forms.Label
        Me.lblStream = New System.Windows.Forms.Label
        Me.lblWatershed = New System.Windows.Forms.Label
        Me.cboxWatersheds = New System.Windows.Forms.ComboBox
        Me.ckboxChangePhotoView = New System.Windows.Forms.CheckBox
        Me.pnlPboxScroll = New System.Windows.Forms.Panel
        Me.pboxViewer = New System.Windows.Forms.PictureBox
        Me.frmPhotoAttributes = New System.Windows.Forms.GroupBox
        Me.tboxFNameAtt = New System.Windows.Forms.TextBox
        Me.lblFilename = New System.Windows.Forms.Label
        Me.tboxNotesAtt = New System.Windows.Forms.TextBox
        Me.tboxDateAtt = New System.Windows.Forms.TextBox
        Me.tboxDescAtt = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblNotes = New System.Windows.Forms.Label
        Me.cbtnClipboard = New System.Windows.Forms.Button
        Me.cbtnClosePV = New System.Windows.Forms.Button
        Me.ttipWatersheds = New System.Windows.Forms.ToolTip(Me.components)
        Me.ttipStreams = New System.Windows.Forms.ToolTip(Me.components)
        Me.ttipSegments = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlOverview = New System.Windows.Forms.Panel
        Me.mapOverview = New AxMapWinGIS.AxMap
        Me.ckboxViewOVMap = New System.Windows.Forms.CheckBox
        Me.pboxPhotoAttributes.SuspendLayout()
        Me.pnlPboxScroll.SuspendLayout()
        CType(Me.pboxViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmPhotoAttributes.SuspendLayout()
        Me.pnlOverview.SuspendLayout()
        CType(Me.mapOverview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pboxPhotoAttributes
        '
        Me.pboxPhotoAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pboxPhotoAttributes.BackColor = System.Drawing.SystemColors.Control
        Me.pboxPhotoAttributes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pboxPhotoAttributes.Controls.Add(Me.lblPhotoID)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblUnitID)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblPhotoIDVal)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblUnitIDVal)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnPhotoEnd)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnPhotoNext)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnPhotoPrevious)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnPhotoStart)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnUnitEnd)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnUnitNext)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnUnitPrevious)
        Me.pboxPhotoAttributes.Controls.Add(Me.btnUnitStart)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblOfPhoto)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblOfUnit)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblTotalPhoto)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblCurrentPhoto)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblTotalUnit)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblCurrentUnit)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblPhoto)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblUnit)
        Me.pboxPhotoAttributes.Controls.Add(Me.cboxSegments)
        Me.pboxPhotoAttributes.Controls.Add(Me.cboxStreams)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblSegment)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblStream)
        Me.pboxPhotoAttributes.Controls.Add(Me.lblWatershed)
        Me.pboxPhotoAttributes.Controls.Add(Me.cboxWatersheds)
        Me.pboxPhotoAttributes.Controls.Add(Me.ckboxChangePhotoView)
        Me.pboxPhotoAttributes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.pboxPhotoAttributes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pboxPhotoAttributes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pboxPhotoAttributes.Location = New System.Drawing.Point(8, 464)
        Me.pboxPhotoAttributes.Name = "pboxPhotoAttributes"
        Me.pboxPhotoAttributes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pboxPhotoAttributes.Size = New System.Drawing.Size(400, 176)
        Me.pboxPhotoAttributes.TabIndex = 11
        Me.pboxPhotoAttributes.TabStop = True
        '
        'lblPhotoID
        '
        Me.lblPhotoID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPhotoID.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPhotoID.Location = New System.Drawing.Point(312, 128)
        Me.lblPhotoID.Name = "lblPhotoID"
        Me.lblPhotoID.Size = New System.Drawing.Size(32, 16)
        Me.lblPhotoID.TabIndex = 67
        Me.lblPhotoID.Text = "ID = "
        Me.lblPhotoID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUnitID
        '
        Me.lblUnitID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnitID.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblUnitID.Location = New System.Drawing.Point(312, 96)
        Me.lblUnitID.Name = "lblUnitID"
        Me.lblUnitID.Size = New System.Drawing.Size(32, 16)
        Me.lblUnitID.TabIndex = 66
        Me.lblUnitID.Text = "ID = "
        Me.lblUnitID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPhotoIDVal
        '
        Me.lblPhotoIDVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPhotoIDVal.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblPhotoIDVal.Location = New System.Drawing.Point(344, 128)
        Me.lblPhotoIDVal.Name = "lblPhotoIDVal"
        Me.lblPhotoIDVal.Size = New System.Drawing.Size(48, 16)
        Me.lblPhotoIDVal.TabIndex = 65
        Me.lblPhotoIDVal.Text = "1"
        Me.lblPhotoIDVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitIDVal
        '
        Me.lblUnitIDVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnitIDVal.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblUnitIDVal.Location = New System.Drawing.Point(344, 96)
        Me.lblUnitIDVal.Name = "lblUnitIDVal"
        Me.lblUnitIDVal.Size = New System.Drawing.Size(48, 16)
        Me.lblUnitIDVal.TabIndex = 64
        Me.lblUnitIDVal.Text = "1"
        Me.lblUnitIDVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnPhotoEnd
        '
        Me.btnPhotoEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPhotoEnd.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnPhotoEnd.Location = New System.Drawing.Point(272, 120)
        Me.btnPhotoEnd.Name = "btnPhotoEnd"
        Me.btnPhotoEnd.Size = New System.Drawing.Size(32, 24)
        Me.btnPhotoEnd.TabIndex = 63
        Me.btnPhotoEnd.Text = ">>"
        '
        'btnPhotoNext
        '
        Me.btnPhotoNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPhotoNext.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnPhotoNext.Location = New System.Drawing.Point(232, 120)
        Me.btnPhotoNext.Name = "btnPhotoNext"
        Me.btnPhotoNext.Size = New System.Drawing.Size(32, 24)
        Me.btnPhotoNext.TabIndex = 62
        Me.btnPhotoNext.Text = ">"
        '
        'btnPhotoPrevious
        '
        Me.btnPhotoPrevious.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnPhotoPrevious.Location = New System.Drawing.Point(88, 120)
        Me.btnPhotoPrevious.Name = "btnPhotoPrevious"
        Me.btnPhotoPrevious.Size = New System.Drawing.Size(32, 24)
        Me.btnPhotoPrevious.TabIndex = 61
        Me.btnPhotoPrevious.Text = "<"
        '
        'btnPhotoStart
        '
        Me.btnPhotoStart.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnPhotoStart.Location = New System.Drawing.Point(48, 120)
        Me.btnPhotoStart.Name = "btnPhotoStart"
        Me.btnPhotoStart.Size = New System.Drawing.Size(32, 24)
        Me.btnPhotoStart.TabIndex = 60
        Me.btnPhotoStart.Text = "<<"
        '
        'btnUnitEnd
        '
        Me.btnUnitEnd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnitEnd.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnUnitEnd.Location = New System.Drawing.Point(272, 88)
        Me.btnUnitEnd.Name = "btnUnitEnd"
        Me.btnUnitEnd.Size = New System.Drawing.Size(32, 24)
        Me.btnUnitEnd.TabIndex = 59
        Me.btnUnitEnd.Text = ">>"
        '
        'btnUnitNext
        '
        Me.btnUnitNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnitNext.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnUnitNext.Location = New System.Drawing.Point(232, 88)
        Me.btnUnitNext.Name = "btnUnitNext"
        Me.btnUnitNext.Size = New System.Drawing.Size(32, 24)
        Me.btnUnitNext.TabIndex = 58
        Me.btnUnitNext.Text = "  >"
        '
        'btnUnitPrevious
        '
        Me.btnUnitPrevious.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnUnitPrevious.Location = New System.Drawing.Point(88, 88)
        Me.btnUnitPrevious.Name = "btnUnitPrevious"
        Me.btnUnitPrevious.Size = New System.Drawing.Size(32, 24)
        Me.btnUnitPrevious.TabIndex = 57
        Me.btnUnitPrevious.Text = "<"
        '
        'btnUnitStart
        '
        Me.btnUnitStart.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnUnitStart.Location = New System.Drawing.Point(48, 88)
        Me.btnUnitStart.Name = "btnUnitStart"
        Me.btnUnitStart.Size = New System.Drawing.Size(32, 24)
        Me.btnUnitStart.TabIndex = 49
        Me.btnUnitStart.Text = "<<"
        '
        'lblOfPhoto
        '
        Me.lblOfPhoto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOfPhoto.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblOfPhoto.Location = New System.Drawing.Point(160, 128)
        Me.lblOfPhoto.Name = "lblOfPhoto"
        Me.lblOfPhoto.Size = New System.Drawing.Size(32, 16)
        Me.lblOfPhoto.TabIndex = 48
        Me.lblOfPhoto.Text = "OF"
        Me.lblOfPhoto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOfUnit
        '
        Me.lblOfUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOfUnit.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblOfUnit.Location = New System.Drawing.Point(160, 96)
        Me.lblOfUnit.Name = "lblOfUnit"
        Me.lblOfUnit.Size = New System.Drawing.Size(32, 16)
        Me.lblOfUnit.TabIndex = 47
        Me.lblOfUnit.Text = "OF"
        Me.lblOfUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTotalPhoto
        '
        Me.lblTotalPhoto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalPhoto.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblTotalPhoto.Location = New System.Drawing.Point(192, 128)
        Me.lblTotalPhoto.Name = "lblTotalPhoto"
        Me.lblTotalPhoto.Size = New System.Drawing.Size(32, 16)
        Me.lblTotalPhoto.TabIndex = 46
        Me.lblTotalPhoto.Text = "1"
        Me.lblTotalPhoto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentPhoto
        '
        Me.lblCurrentPhoto.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblCurrentPhoto.Location = New System.Drawing.Point(128, 128)
        Me.lblCurrentPhoto.Name = "lblCurrentPhoto"
        Me.lblCurrentPhoto.Size = New System.Drawing.Size(32, 16)
        Me.lblCurrentPhoto.TabIndex = 45
        Me.lblCurrentPhoto.Text = "1"
        Me.lblCurrentPhoto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalUnit
        '
        Me.lblTotalUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalUnit.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblTotalUnit.Location = New System.Drawing.Point(192, 96)
        Me.lblTotalUnit.Name = "lblTotalUnit"
        Me.lblTotalUnit.Size = New System.Drawing.Size(32, 16)
        Me.lblTotalUnit.TabIndex = 44
        Me.lblTotalUnit.Text = "1"
        Me.lblTotalUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentUnit
        '
        Me.lblCurrentUnit.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lblCurrentUnit.Location = New System.Drawing.Point(128, 96)
        Me.lblCurrentUnit.Name = "lblCurrentUnit"
        Me.lblCurrentUnit.Size = New System.Drawing.Size(32, 16)
        Me.lblCurrentUnit.TabIndex = 43
        Me.lblCurrentUnit.Text = "1"
        Me.lblCurrentUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPhoto
        '
        Me.lblPhoto.Location = New System.Drawing.Point(8, 128)
        Me.lblPhoto.Name = "lblPhoto"
        Me.lblPhoto.Size = New System.Drawing.Size(40, 16)
        Me.lblPhoto.TabIndex = 41
        Me.lblPhoto.Text = "Photo : "
        Me.lblPhoto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUnit
        '
        Me.lblUnit.Location = New System.Drawing.Point(8, 96)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(32, 16)
        Me.lblUnit.TabIndex = 40
        Me.lblUnit.Text = "Unit : "
        Me.lblUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboxSegments
        '
        Me.cboxSegments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxSegments.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cboxSegments.Location = New System.Drawing.Point(72, 56)
        Me.cboxSegments.Name = "cboxSegments"
        Me.cboxSegments.Size = New System.Drawing.Size(320, 22)
        Me.cboxSegments.TabIndex = 37
        '
        'cboxStreams
        '
        Me.cboxStreams.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxStreams.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cboxStreams.Location = New System.Drawing.Point(72, 32)
        Me.cboxStreams.Name = "cboxStreams"
        Me.cboxStreams.Size = New System.Drawing.Size(320, 22)
        Me.cboxStreams.TabIndex = 36
        '
        'lblSegment
        '
        Me.lblSegment.Location = New System.Drawing.Point(8, 56)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(64, 16)
        Me.lblSegment.TabIndex = 33
        Me.lblSegment.Text = "Segment :"
        Me.lblSegment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStream
        '
        Me.lblStream.Location = New System.Drawing.Point(8, 32)
        Me.lblStream.Name = "lblStream"
        Me.lblStream.Size = New System.Drawing.Size(64, 16)
        Me.lblStream.TabIndex = 32
        Me.lblStream.Text = "Stream :"
        Me.lblStream.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWatershed
        '
        Me.lblWatershed.Location = New System.Drawing.Point(8, 8)
        Me.lblWatershed.Name = "lblWatershed"
        Me.lblWatershed.Size = New System.Drawing.Size(64, 16)
        Me.lblWatershed.TabIndex = 31
        Me.lblWatershed.Text = "Watershed :"
        Me.lblWatershed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboxWatersheds
        '
        Me.cboxWatersheds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxWatersheds.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cboxWatersheds.Location = New System.Drawing.Point(72, 8)
        Me.cboxWatersheds.Name = "cboxWatersheds"
        Me.cboxWatersheds.Size = New System.Drawing.Size(320, 22)
        Me.cboxWatersheds.TabIndex = 30
        '
        'ckboxChangePhotoView
        '
        Me.ckboxChangePhotoView.BackColor = System.Drawing.SystemColors.Control
        Me.ckboxChangePhotoView.Checked = True
        Me.ckboxChangePhotoView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckboxChangePhotoView.Cursor = System.Windows.Forms.Cursors.Default
        Me.ckboxChangePhotoView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckboxChangePhotoView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ckboxChangePhotoView.Location = New System.Drawing.Point(72, 152)
        Me.ckboxChangePhotoView.Name = "ckboxChangePhotoView"
        Me.ckboxChangePhotoView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ckboxChangePhotoView.Size = New System.Drawing.Size(260, 16)
        Me.ckboxChangePhotoView.TabIndex = 30
        Me.ckboxChangePhotoView.TabStop = False
        Me.ckboxChangePhotoView.Text = "View the entire photograph (without scroll-bars)"
        Me.ckboxChangePhotoView.UseVisualStyleBackColor = False
        '
        'pnlPboxScroll
        '
        Me.pnlPboxScroll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPboxScroll.AutoScroll = True
        Me.pnlPboxScroll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPboxScroll.Controls.Add(Me.pboxViewer)
        Me.pnlPboxScroll.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlPboxScroll.Location = New System.Drawing.Point(8, 8)
        Me.pnlPboxScroll.Name = "pnlPboxScroll"
        Me.pnlPboxScroll.Size = New System.Drawing.Size(576, 448)
        Me.pnlPboxScroll.TabIndex = 12
        '
        'pboxViewer
        '
        Me.pboxViewer.Location = New System.Drawing.Point(0, 0)
        Me.pboxViewer.Name = "pboxViewer"
        Me.pboxViewer.Size = New System.Drawing.Size(100, 50)
        Me.pboxViewer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pboxViewer.TabIndex = 0
        Me.pboxViewer.TabStop = False
        '
        'frmPhotoAttributes
        '
        Me.frmPhotoAttributes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmPhotoAttributes.BackColor = System.Drawing.SystemColors.Control
        Me.frmPhotoAttributes.Controls.Add(Me.tboxFNameAtt)
        Me.frmPhotoAttributes.Controls.Add(Me.lblFilename)
        Me.frmPhotoAttributes.Controls.Add(Me.tboxNotesAtt)
        Me.frmPhotoAttributes.Controls.Add(Me.tboxDateAtt)
        Me.frmPhotoAttributes.Controls.Add(Me.tboxDescAtt)
        Me.frmPhotoAttributes.Controls.Add(Me.lblDescription)
        Me.frmPhotoAttributes.Controls.Add(Me.lblDate)
        Me.frmPhotoAttributes.Controls.Add(Me.lblNotes)
        Me.frmPhotoAttributes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmPhotoAttributes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmPhotoAttributes.Location = New System.Drawing.Point(416, 464)
        Me.frmPhotoAttributes.Name = "frmPhotoAttributes"
        Me.frmPhotoAttributes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmPhotoAttributes.Size = New System.Drawing.Size(328, 152)
        Me.frmPhotoAttributes.TabIndex = 13
        Me.frmPhotoAttributes.TabStop = False
        Me.frmPhotoAttributes.Text = "Attributes of Current Photograph"
        '
        'tboxFNameAtt
        '
        Me.tboxFNameAtt.AcceptsReturn = True
        Me.tboxFNameAtt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxFNameAtt.BackColor = System.Drawing.SystemColors.Control
        Me.tboxFNameAtt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxFNameAtt.Cursor = System.Windows.Forms.Cursors.Default
        Me.tboxFNameAtt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxFNameAtt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxFNameAtt.Location = New System.Drawing.Point(64, 80)
        Me.tboxFNameAtt.MaxLength = 0
        Me.tboxFNameAtt.Name = "tboxFNameAtt"
        Me.tboxFNameAtt.ReadOnly = True
        Me.tboxFNameAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxFNameAtt.Size = New System.Drawing.Size(256, 19)
        Me.tboxFNameAtt.TabIndex = 23
        Me.tboxFNameAtt.TabStop = False
        '
        'lblFilename
        '
        Me.lblFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFilename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFilename.Location = New System.Drawing.Point(8, 80)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFilename.Size = New System.Drawing.Size(56, 17)
        Me.lblFilename.TabIndex = 22
        Me.lblFilename.Text = "Filename:"
        '
        'tboxNotesAtt
        '
        Me.tboxNotesAtt.AcceptsReturn = True
        Me.tboxNotesAtt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxNotesAtt.BackColor = System.Drawing.SystemColors.Control
        Me.tboxNotesAtt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxNotesAtt.Cursor = System.Windows.Forms.Cursors.Default
        Me.tboxNotesAtt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxNotesAtt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxNotesAtt.Location = New System.Drawing.Point(48, 128)
        Me.tboxNotesAtt.MaxLength = 0
        Me.tboxNotesAtt.Name = "tboxNotesAtt"
        Me.tboxNotesAtt.ReadOnly = True
        Me.tboxNotesAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxNotesAtt.Size = New System.Drawing.Size(272, 19)
        Me.tboxNotesAtt.TabIndex = 21
        Me.tboxNotesAtt.TabStop = False
        '
        'tboxDateAtt
        '
        Me.tboxDateAtt.AcceptsReturn = True
        Me.tboxDateAtt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxDateAtt.BackColor = System.Drawing.SystemColors.Control
        Me.tboxDateAtt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxDateAtt.Cursor = System.Windows.Forms.Cursors.Default
        Me.tboxDateAtt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDateAtt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDateAtt.Location = New System.Drawing.Point(40, 104)
        Me.tboxDateAtt.MaxLength = 0
        Me.tboxDateAtt.Name = "tboxDateAtt"
        Me.tboxDateAtt.ReadOnly = True
        Me.tboxDateAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDateAtt.Size = New System.Drawing.Size(280, 19)
        Me.tboxDateAtt.TabIndex = 20
        Me.tboxDateAtt.TabStop = False
        '
        'tboxDescAtt
        '
        Me.tboxDescAtt.AcceptsReturn = True
        Me.tboxDescAtt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxDescAtt.BackColor = System.Drawing.SystemColors.Control
        Me.tboxDescAtt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxDescAtt.Cursor = System.Windows.Forms.Cursors.Default
        Me.tboxDescAtt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDescAtt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDescAtt.Location = New System.Drawing.Point(8, 40)
        Me.tboxDescAtt.MaxLength = 0
        Me.tboxDescAtt.Multiline = True
        Me.tboxDescAtt.Name = "tboxDescAtt"
        Me.tboxDescAtt.ReadOnly = True
        Me.tboxDescAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDescAtt.Size = New System.Drawing.Size(312, 40)
        Me.tboxDescAtt.TabIndex = 19
        Me.tboxDescAtt.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(8, 16)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(72, 17)
        Me.lblDescription.TabIndex = 12
        Me.lblDescription.Text = "Description :"
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(8, 104)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(32, 17)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "Date:"
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes.Location = New System.Drawing.Point(8, 128)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNotes.Size = New System.Drawing.Size(40, 19)
        Me.lblNotes.TabIndex = 10
        Me.lblNotes.Text = "Notes:"
        '
        'cbtnClipboard
        '
        Me.cbtnClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbtnClipboard.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnClipboard.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnClipboard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnClipboard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnClipboard.Location = New System.Drawing.Point(544, 616)
        Me.cbtnClipboard.Name = "cbtnClipboard"
        Me.cbtnClipboard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnClipboard.Size = New System.Drawing.Size(105, 26)
        Me.cbtnClipboard.TabIndex = 31
        Me.cbtnClipboard.Text = "Copy to Clipboard"
        Me.cbtnClipboard.UseVisualStyleBackColor = False
        '
        'cbtnClosePV
        '
        Me.cbtnClosePV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbtnClosePV.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnClosePV.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnClosePV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnClosePV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnClosePV.Location = New System.Drawing.Point(656, 616)
        Me.cbtnClosePV.Name = "cbtnClosePV"
        Me.cbtnClosePV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnClosePV.Size = New System.Drawing.Size(88, 26)
        Me.cbtnClosePV.TabIndex = 32
        Me.cbtnClosePV.Text = "Close"
        Me.cbtnClosePV.UseVisualStyleBackColor = False
        '
        'ttipWatersheds
        '
        Me.ttipWatersheds.Active = False
        '
        'ttipStreams
        '
        Me.ttipStreams.Active = False
        '
        'ttipSegments
        '
        Me.ttipSegments.Active = False
        '
        'pnlOverview
        '
        Me.pnlOverview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOverview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOverview.Controls.Add(Me.mapOverview)
        Me.pnlOverview.Location = New System.Drawing.Point(588, 8)
        Me.pnlOverview.Name = "pnlOverview"
        Me.pnlOverview.Size = New System.Drawing.Size(160, 184)
        Me.pnlOverview.TabIndex = 33
        '
        'mapOverview
        '
        Me.mapOverview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mapOverview.Enabled = True
        Me.mapOverview.Location = New System.Drawing.Point(0, 0)
        Me.mapOverview.Name = "mapOverview"
        Me.mapOverview.OcxState = CType(resources.GetObject("mapOverview.OcxState"), System.Windows.Forms.AxHost.State)
        Me.mapOverview.Size = New System.Drawing.Size(158, 182)
        Me.mapOverview.TabIndex = 0
        '
        'ckboxViewOVMap
        '
        Me.ckboxViewOVMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckboxViewOVMap.Location = New System.Drawing.Point(592, 208)
        Me.ckboxViewOVMap.Name = "ckboxViewOVMap"
        Me.ckboxViewOVMap.Size = New System.Drawing.Size(152, 24)
        Me.ckboxViewOVMap.TabIndex = 34
        Me.ckboxViewOVMap.Text = "View Location on Map"
        '
        'frmViewer2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 646)
        Me.Controls.Add(Me.ckboxViewOVMap)
        Me.Controls.Add(Me.pnlOverview)
        Me.Controls.Add(Me.cbtnClosePV)
        Me.Controls.Add(Me.cbtnClipboard)
        Me.Controls.Add(Me.frmPhotoAttributes)
        Me.Controls.Add(Me.pboxPhotoAttributes)
        Me.Controls.Add(Me.pnlPboxScroll)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewer2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PhotoViewer : View Selected Photographs"
        Me.pboxPhotoAttributes.ResumeLayout(False)
        Me.pnlPboxScroll.ResumeLayout(False)
        Me.pnlPboxScroll.PerformLayout()
        CType(Me.pboxViewer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmPhotoAttributes.ResumeLayout(False)
        Me.pnlOverview.ResumeLayout(False)
        CType(Me.mapOverview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
