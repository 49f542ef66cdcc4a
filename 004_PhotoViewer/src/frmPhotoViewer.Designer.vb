<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPhotoViewer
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cboxLocations As System.Windows.Forms.ComboBox
    Friend WithEvents lblLocationCount As System.Windows.Forms.Label
    Friend WithEvents lblNumLocations As System.Windows.Forms.Label
    Friend WithEvents lblPhoto As System.Windows.Forms.Label
    Friend WithEvents cboxPhotos As System.Windows.Forms.ComboBox
    Friend WithEvents pboxPhoto As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents tboxDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents tboxDate As System.Windows.Forms.TextBox
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents tboxDirection As System.Windows.Forms.TextBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents tboxNotes As System.Windows.Forms.TextBox
    Friend WithEvents cbtnAddLoc As System.Windows.Forms.Button
    Friend WithEvents cbtnAddPhoto As System.Windows.Forms.Button
    Friend WithEvents cbtnLocComments As System.Windows.Forms.Button
    Friend WithEvents cbtnPhotoComments As System.Windows.Forms.Button
    Friend WithEvents cbtnClose As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPhotoViewer))
        Me.lblLocation = New System.Windows.Forms.Label
        Me.cboxLocations = New System.Windows.Forms.ComboBox
        Me.lblLocationCount = New System.Windows.Forms.Label
        Me.lblNumLocations = New System.Windows.Forms.Label
        Me.lblPhoto = New System.Windows.Forms.Label
        Me.cboxPhotos = New System.Windows.Forms.ComboBox
        Me.pboxPhoto = New System.Windows.Forms.PictureBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.tboxDescription = New System.Windows.Forms.TextBox
        Me.lblDate = New System.Windows.Forms.Label
        Me.tboxDate = New System.Windows.Forms.TextBox
        Me.lblDirection = New System.Windows.Forms.Label
        Me.tboxDirection = New System.Windows.Forms.TextBox
        Me.lblNotes = New System.Windows.Forms.Label
        Me.tboxNotes = New System.Windows.Forms.TextBox
        Me.cbtnAddLoc = New System.Windows.Forms.Button
        Me.cbtnAddPhoto = New System.Windows.Forms.Button
        Me.cbtnLocComments = New System.Windows.Forms.Button
        Me.cbtnPhotoComments = New System.Windows.Forms.Button
        Me.cbtnClose = New System.Windows.Forms.Button
        CType(Me.pboxPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(8, 12)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(72, 17)
        Me.lblLocation.Text = "Location:"
        '
        'cboxLocations
        '
        Me.cboxLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxLocations.Location = New System.Drawing.Point(80, 9)
        Me.cboxLocations.Name = "cboxLocations"
        Me.cboxLocations.Size = New System.Drawing.Size(300, 21)
        Me.cboxLocations.TabIndex = 0
        '
        'lblLocationCount
        '
        Me.lblLocationCount.Location = New System.Drawing.Point(396, 12)
        Me.lblLocationCount.Name = "lblLocationCount"
        Me.lblLocationCount.Size = New System.Drawing.Size(72, 17)
        Me.lblLocationCount.Text = "Locations:"
        '
        'lblNumLocations
        '
        Me.lblNumLocations.Location = New System.Drawing.Point(468, 12)
        Me.lblNumLocations.Name = "lblNumLocations"
        Me.lblNumLocations.Size = New System.Drawing.Size(64, 17)
        Me.lblNumLocations.Text = "0"
        '
        'lblPhoto
        '
        Me.lblPhoto.Location = New System.Drawing.Point(8, 42)
        Me.lblPhoto.Name = "lblPhoto"
        Me.lblPhoto.Size = New System.Drawing.Size(72, 17)
        Me.lblPhoto.Text = "Photo:"
        '
        'cboxPhotos
        '
        Me.cboxPhotos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPhotos.Location = New System.Drawing.Point(80, 39)
        Me.cboxPhotos.Name = "cboxPhotos"
        Me.cboxPhotos.Size = New System.Drawing.Size(300, 21)
        Me.cboxPhotos.TabIndex = 1
        '
        'pboxPhoto
        '
        Me.pboxPhoto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pboxPhoto.Location = New System.Drawing.Point(8, 70)
        Me.pboxPhoto.Name = "pboxPhoto"
        Me.pboxPhoto.Size = New System.Drawing.Size(524, 300)
        Me.pboxPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pboxPhoto.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(8, 383)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(80, 17)
        Me.lblDescription.Text = "Description:"
        '
        'tboxDescription
        '
        Me.tboxDescription.Location = New System.Drawing.Point(90, 380)
        Me.tboxDescription.Name = "tboxDescription"
        Me.tboxDescription.ReadOnly = True
        Me.tboxDescription.Size = New System.Drawing.Size(442, 20)
        Me.tboxDescription.TabStop = False
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(8, 409)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(80, 17)
        Me.lblDate.Text = "Date:"
        '
        'tboxDate
        '
        Me.tboxDate.Location = New System.Drawing.Point(90, 406)
        Me.tboxDate.Name = "tboxDate"
        Me.tboxDate.ReadOnly = True
        Me.tboxDate.Size = New System.Drawing.Size(180, 20)
        Me.tboxDate.TabStop = False
        '
        'lblDirection
        '
        Me.lblDirection.Location = New System.Drawing.Point(288, 409)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(64, 17)
        Me.lblDirection.Text = "Direction:"
        '
        'tboxDirection
        '
        Me.tboxDirection.Location = New System.Drawing.Point(352, 406)
        Me.tboxDirection.Name = "tboxDirection"
        Me.tboxDirection.ReadOnly = True
        Me.tboxDirection.Size = New System.Drawing.Size(180, 20)
        Me.tboxDirection.TabStop = False
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(8, 435)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(80, 17)
        Me.lblNotes.Text = "Notes:"
        '
        'tboxNotes
        '
        Me.tboxNotes.Location = New System.Drawing.Point(90, 432)
        Me.tboxNotes.Multiline = True
        Me.tboxNotes.Name = "tboxNotes"
        Me.tboxNotes.ReadOnly = True
        Me.tboxNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tboxNotes.Size = New System.Drawing.Size(442, 50)
        Me.tboxNotes.TabStop = False
        '
        'cbtnAddLoc
        '
        Me.cbtnAddLoc.Location = New System.Drawing.Point(8, 494)
        Me.cbtnAddLoc.Name = "cbtnAddLoc"
        Me.cbtnAddLoc.Size = New System.Drawing.Size(100, 25)
        Me.cbtnAddLoc.TabIndex = 2
        Me.cbtnAddLoc.Text = "Add Location"
        '
        'cbtnAddPhoto
        '
        Me.cbtnAddPhoto.Location = New System.Drawing.Point(114, 494)
        Me.cbtnAddPhoto.Name = "cbtnAddPhoto"
        Me.cbtnAddPhoto.Size = New System.Drawing.Size(100, 25)
        Me.cbtnAddPhoto.TabIndex = 3
        Me.cbtnAddPhoto.Text = "Add Photo"
        '
        'cbtnLocComments
        '
        Me.cbtnLocComments.Location = New System.Drawing.Point(220, 494)
        Me.cbtnLocComments.Name = "cbtnLocComments"
        Me.cbtnLocComments.Size = New System.Drawing.Size(120, 25)
        Me.cbtnLocComments.TabIndex = 4
        Me.cbtnLocComments.Text = "Location Comments"
        '
        'cbtnPhotoComments
        '
        Me.cbtnPhotoComments.Location = New System.Drawing.Point(346, 494)
        Me.cbtnPhotoComments.Name = "cbtnPhotoComments"
        Me.cbtnPhotoComments.Size = New System.Drawing.Size(110, 25)
        Me.cbtnPhotoComments.TabIndex = 5
        Me.cbtnPhotoComments.Text = "Photo Comments"
        '
        'cbtnClose
        '
        Me.cbtnClose.Location = New System.Drawing.Point(462, 494)
        Me.cbtnClose.Name = "cbtnClose"
        Me.cbtnClose.Size = New System.Drawing.Size(70, 25)
        Me.cbtnClose.TabIndex = 6
        Me.cbtnClose.Text = "Close"
        '
        'frmPhotoViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(540, 528)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblLocation, Me.cboxLocations, Me.lblLocationCount, Me.lblNumLocations, Me.lblPhoto, Me.cboxPhotos, Me.pboxPhoto, Me.lblDescription, Me.tboxDescription, Me.lblDate, Me.tboxDate, Me.lblDirection, Me.tboxDirection, Me.lblNotes, Me.tboxNotes, Me.cbtnAddLoc, Me.cbtnAddPhoto, Me.cbtnLocComments, Me.cbtnPhotoComments, Me.cbtnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmPhotoViewer"
        Me.Text = "PhotoViewer"
        CType(Me.pboxPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
