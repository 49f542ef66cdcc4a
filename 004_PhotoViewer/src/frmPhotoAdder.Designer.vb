<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPhotoAdder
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

    Public WithEvents cbtnBrowseAddPhoto As System.Windows.Forms.Button
    Public WithEvents tboxDescription As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents tboxFileName As System.Windows.Forms.TextBox
    Public WithEvents tboxNotes As System.Windows.Forms.TextBox
    Public WithEvents tboxDirection As System.Windows.Forms.TextBox
    Public WithEvents tboxDate As System.Windows.Forms.TextBox
    Public WithEvents cbtnAdd As System.Windows.Forms.Button
    Public WithEvents cbtnCancel As System.Windows.Forms.Button
    Public WithEvents lblDescription As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
    Public WithEvents lblLocationName As System.Windows.Forms.Label
    Public WithEvents lblLocation As System.Windows.Forms.Label
    Public WithEvents lblFileName As System.Windows.Forms.Label
    Public WithEvents lblNotes As System.Windows.Forms.Label
    Public WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents opendlgOpenAdder As System.Windows.Forms.OpenFileDialog
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPhotoAdder))
        Me.cbtnBrowseAddPhoto = New System.Windows.Forms.Button
        Me.tboxDescription = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tboxFileName = New System.Windows.Forms.TextBox
        Me.tboxNotes = New System.Windows.Forms.TextBox
        Me.tboxDirection = New System.Windows.Forms.TextBox
        Me.tboxDate = New System.Windows.Forms.TextBox
        Me.cbtnAdd = New System.Windows.Forms.Button
        Me.cbtnCancel = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblLocationName = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblFileName = New System.Windows.Forms.Label
        Me.lblNotes = New System.Windows.Forms.Label
        Me.lblDirection = New System.Windows.Forms.Label
        Me.opendlgOpenAdder = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'cbtnBrowseAddPhoto
        '
        Me.cbtnBrowseAddPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnBrowseAddPhoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnBrowseAddPhoto.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnBrowseAddPhoto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnBrowseAddPhoto.Image = CType(resources.GetObject("cbtnBrowseAddPhoto.Image"), System.Drawing.Image)
        Me.cbtnBrowseAddPhoto.Location = New System.Drawing.Point(405, 174)
        Me.cbtnBrowseAddPhoto.Name = "cbtnBrowseAddPhoto"
        Me.cbtnBrowseAddPhoto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnBrowseAddPhoto.Size = New System.Drawing.Size(33, 22)
        Me.cbtnBrowseAddPhoto.TabIndex = 5
        '
        'tboxDescription
        '
        Me.tboxDescription.AcceptsReturn = True
        Me.tboxDescription.AutoSize = False
        Me.tboxDescription.BackColor = System.Drawing.SystemColors.Window
        Me.tboxDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDescription.Location = New System.Drawing.Point(110, 46)
        Me.tboxDescription.MaxLength = 0
        Me.tboxDescription.Name = "tboxDescription"
        Me.tboxDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDescription.Size = New System.Drawing.Size(325, 19)
        Me.tboxDescription.TabIndex = 0
        Me.tboxDescription.Text = ""
        '
        'tboxFileName
        '
        Me.tboxFileName.AcceptsReturn = True
        Me.tboxFileName.AutoSize = False
        Me.tboxFileName.BackColor = System.Drawing.SystemColors.Window
        Me.tboxFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxFileName.Location = New System.Drawing.Point(110, 174)
        Me.tboxFileName.MaxLength = 0
        Me.tboxFileName.Name = "tboxFileName"
        Me.tboxFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxFileName.Size = New System.Drawing.Size(280, 19)
        Me.tboxFileName.TabIndex = 4
        Me.tboxFileName.Text = ""
        '
        'tboxNotes
        '
        Me.tboxNotes.AcceptsReturn = True
        Me.tboxNotes.AutoSize = False
        Me.tboxNotes.BackColor = System.Drawing.SystemColors.Window
        Me.tboxNotes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxNotes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxNotes.Location = New System.Drawing.Point(110, 142)
        Me.tboxNotes.MaxLength = 0
        Me.tboxNotes.Name = "tboxNotes"
        Me.tboxNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxNotes.Size = New System.Drawing.Size(325, 19)
        Me.tboxNotes.TabIndex = 3
        Me.tboxNotes.Text = ""
        '
        'tboxDirection
        '
        Me.tboxDirection.AcceptsReturn = True
        Me.tboxDirection.AutoSize = False
        Me.tboxDirection.BackColor = System.Drawing.SystemColors.Window
        Me.tboxDirection.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxDirection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDirection.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDirection.Location = New System.Drawing.Point(110, 110)
        Me.tboxDirection.MaxLength = 0
        Me.tboxDirection.Name = "tboxDirection"
        Me.tboxDirection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDirection.Size = New System.Drawing.Size(325, 19)
        Me.tboxDirection.TabIndex = 2
        Me.tboxDirection.Text = ""
        '
        'tboxDate
        '
        Me.tboxDate.AcceptsReturn = True
        Me.tboxDate.AutoSize = False
        Me.tboxDate.BackColor = System.Drawing.SystemColors.Window
        Me.tboxDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDate.Location = New System.Drawing.Point(110, 76)
        Me.tboxDate.MaxLength = 0
        Me.tboxDate.Name = "tboxDate"
        Me.tboxDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDate.Size = New System.Drawing.Size(325, 19)
        Me.tboxDate.TabIndex = 1
        Me.tboxDate.Text = ""
        '
        'cbtnAdd
        '
        Me.cbtnAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnAdd.Location = New System.Drawing.Point(168, 214)
        Me.cbtnAdd.Name = "cbtnAdd"
        Me.cbtnAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnAdd.Size = New System.Drawing.Size(60, 25)
        Me.cbtnAdd.TabIndex = 6
        Me.cbtnAdd.Text = "Add"
        '
        'cbtnCancel
        '
        Me.cbtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnCancel.Location = New System.Drawing.Point(261, 214)
        Me.cbtnCancel.Name = "cbtnCancel"
        Me.cbtnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnCancel.Size = New System.Drawing.Size(60, 25)
        Me.cbtnCancel.TabIndex = 7
        Me.cbtnCancel.Text = "Cancel"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(5, 48)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDescription.Size = New System.Drawing.Size(95, 17)
        Me.lblDescription.TabIndex = 26
        Me.lblDescription.Text = "Photo Description:"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(5, 78)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(95, 17)
        Me.lblDate.TabIndex = 25
        Me.lblDate.Text = "Date:"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocationName
        '
        Me.lblLocationName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocationName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocationName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocationName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocationName.Location = New System.Drawing.Point(110, 16)
        Me.lblLocationName.Name = "lblLocationName"
        Me.lblLocationName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocationName.Size = New System.Drawing.Size(320, 17)
        Me.lblLocationName.TabIndex = 28
        '
        'lblLocation
        '
        Me.lblLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocation.Location = New System.Drawing.Point(5, 14)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocation.Size = New System.Drawing.Size(95, 17)
        Me.lblLocation.TabIndex = 27
        Me.lblLocation.Text = "Location:"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileName.Location = New System.Drawing.Point(5, 174)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileName.Size = New System.Drawing.Size(95, 17)
        Me.lblFileName.TabIndex = 22
        Me.lblFileName.Text = "Photo Filename:"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNotes
        '
        Me.lblNotes.BackColor = System.Drawing.SystemColors.Control
        Me.lblNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNotes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNotes.Location = New System.Drawing.Point(5, 142)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNotes.Size = New System.Drawing.Size(95, 17)
        Me.lblNotes.TabIndex = 23
        Me.lblNotes.Text = "Notes:"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDirection
        '
        Me.lblDirection.BackColor = System.Drawing.SystemColors.Control
        Me.lblDirection.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDirection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDirection.Location = New System.Drawing.Point(5, 110)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDirection.Size = New System.Drawing.Size(95, 17)
        Me.lblDirection.TabIndex = 24
        Me.lblDirection.Text = "Direction:"
        Me.lblDirection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmPhotoAdder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 254)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tboxDescription, Me.tboxFileName, Me.tboxNotes, Me.tboxDirection, Me.tboxDate, Me.cbtnAdd, Me.cbtnCancel, Me.lblDescription, Me.lblDate, Me.lblLocationName, Me.lblLocation, Me.lblFileName, Me.lblNotes, Me.lblDirection, Me.cbtnBrowseAddPhoto})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPhotoAdder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PhotoViewer: Add a Photo to the Database"
        Me.ResumeLayout(False)

    End Sub
End Class
