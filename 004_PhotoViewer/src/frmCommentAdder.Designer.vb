<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommentAdder
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCommentAdder))
        Me.tboxComment = New System.Windows.Forms.TextBox
        Me.cbtnAddComment = New System.Windows.Forms.Button
        Me.cbtnCancelComment = New System.Windows.Forms.Button
        Me.tboxDate = New System.Windows.Forms.TextBox
        Me.tboxOrganization = New System.Windows.Forms.TextBox
        Me.tboxAuthor = New System.Windows.Forms.TextBox
        Me.cboxPhotoName = New System.Windows.Forms.ComboBox
        Me.lblComment = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblOrganization = New System.Windows.Forms.Label
        Me.lblAuthor = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblPhoto = New System.Windows.Forms.Label
        Me.lblLocationName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tboxComment
        '
        Me.tboxComment.AcceptsReturn = True
        Me.tboxComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tboxComment.AutoSize = False
        Me.tboxComment.BackColor = System.Drawing.SystemColors.Window
        Me.tboxComment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxComment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxComment.Location = New System.Drawing.Point(95, 178)
        Me.tboxComment.MaxLength = 0
        Me.tboxComment.Multiline = True
        Me.tboxComment.Name = "tboxComment"
        Me.tboxComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tboxComment.Size = New System.Drawing.Size(361, 73)
        Me.tboxComment.TabIndex = 4
        Me.tboxComment.Text = ""
        '
        'cbtnAddComment
        '
        Me.cbtnAddComment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbtnAddComment.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnAddComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnAddComment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnAddComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnAddComment.Location = New System.Drawing.Point(168, 264)
        Me.cbtnAddComment.Name = "cbtnAddComment"
        Me.cbtnAddComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnAddComment.Size = New System.Drawing.Size(65, 25)
        Me.cbtnAddComment.TabIndex = 5
        Me.cbtnAddComment.Text = "Add"
        '
        'cbtnCancelComment
        '
        Me.cbtnCancelComment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbtnCancelComment.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnCancelComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnCancelComment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnCancelComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnCancelComment.Location = New System.Drawing.Point(296, 264)
        Me.cbtnCancelComment.Name = "cbtnCancelComment"
        Me.cbtnCancelComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnCancelComment.Size = New System.Drawing.Size(65, 25)
        Me.cbtnCancelComment.TabIndex = 6
        Me.cbtnCancelComment.Text = "Cancel"
        '
        'tboxDate
        '
        Me.tboxDate.AcceptsReturn = True
        Me.tboxDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxDate.AutoSize = False
        Me.tboxDate.BackColor = System.Drawing.SystemColors.Window
        Me.tboxDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxDate.Location = New System.Drawing.Point(96, 144)
        Me.tboxDate.MaxLength = 0
        Me.tboxDate.Name = "tboxDate"
        Me.tboxDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxDate.Size = New System.Drawing.Size(361, 19)
        Me.tboxDate.TabIndex = 3
        Me.tboxDate.Text = ""
        '
        'tboxOrganization
        '
        Me.tboxOrganization.AcceptsReturn = True
        Me.tboxOrganization.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxOrganization.AutoSize = False
        Me.tboxOrganization.BackColor = System.Drawing.SystemColors.Window
        Me.tboxOrganization.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxOrganization.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxOrganization.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxOrganization.Location = New System.Drawing.Point(96, 114)
        Me.tboxOrganization.MaxLength = 0
        Me.tboxOrganization.Name = "tboxOrganization"
        Me.tboxOrganization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxOrganization.Size = New System.Drawing.Size(359, 19)
        Me.tboxOrganization.TabIndex = 2
        Me.tboxOrganization.Text = ""
        '
        'tboxAuthor
        '
        Me.tboxAuthor.AcceptsReturn = True
        Me.tboxAuthor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxAuthor.AutoSize = False
        Me.tboxAuthor.BackColor = System.Drawing.SystemColors.Window
        Me.tboxAuthor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxAuthor.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAuthor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxAuthor.Location = New System.Drawing.Point(96, 80)
        Me.tboxAuthor.MaxLength = 0
        Me.tboxAuthor.Name = "tboxAuthor"
        Me.tboxAuthor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxAuthor.Size = New System.Drawing.Size(361, 19)
        Me.tboxAuthor.TabIndex = 1
        Me.tboxAuthor.Text = ""
        '
        'cboxPhotoName
        '
        Me.cboxPhotoName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboxPhotoName.BackColor = System.Drawing.SystemColors.Window
        Me.cboxPhotoName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboxPhotoName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPhotoName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboxPhotoName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboxPhotoName.Location = New System.Drawing.Point(96, 40)
        Me.cboxPhotoName.Name = "cboxPhotoName"
        Me.cboxPhotoName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboxPhotoName.Size = New System.Drawing.Size(360, 22)
        Me.cboxPhotoName.TabIndex = 0
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(7, 178)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(85, 17)
        Me.lblComment.TabIndex = 27
        Me.lblComment.Text = "Your Comment:"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(7, 146)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(80, 17)
        Me.lblDate.TabIndex = 26
        Me.lblDate.Text = "Date:"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOrganization
        '
        Me.lblOrganization.BackColor = System.Drawing.SystemColors.Control
        Me.lblOrganization.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrganization.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrganization.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrganization.Location = New System.Drawing.Point(7, 114)
        Me.lblOrganization.Name = "lblOrganization"
        Me.lblOrganization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOrganization.Size = New System.Drawing.Size(80, 17)
        Me.lblOrganization.TabIndex = 25
        Me.lblOrganization.Text = "Organization:"
        Me.lblOrganization.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAuthor
        '
        Me.lblAuthor.BackColor = System.Drawing.SystemColors.Control
        Me.lblAuthor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAuthor.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAuthor.Location = New System.Drawing.Point(7, 82)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAuthor.Size = New System.Drawing.Size(80, 17)
        Me.lblAuthor.TabIndex = 24
        Me.lblAuthor.Text = "Author:"
        Me.lblAuthor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocation
        '
        Me.lblLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocation.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocation.Location = New System.Drawing.Point(7, 10)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocation.Size = New System.Drawing.Size(80, 17)
        Me.lblLocation.TabIndex = 21
        Me.lblLocation.Text = "Location:"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPhoto
        '
        Me.lblPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.lblPhoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPhoto.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhoto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPhoto.Location = New System.Drawing.Point(7, 42)
        Me.lblPhoto.Name = "lblPhoto"
        Me.lblPhoto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPhoto.Size = New System.Drawing.Size(80, 17)
        Me.lblPhoto.TabIndex = 23
        Me.lblPhoto.Text = "Photo:"
        Me.lblPhoto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocationName
        '
        Me.lblLocationName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocationName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocationName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocationName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocationName.Location = New System.Drawing.Point(96, 10)
        Me.lblLocationName.Name = "lblLocationName"
        Me.lblLocationName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocationName.Size = New System.Drawing.Size(360, 16)
        Me.lblLocationName.TabIndex = 22
        '
        'frmCommentAdder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(462, 301)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbtnAddComment, Me.cbtnCancelComment, Me.tboxDate, Me.tboxOrganization, Me.tboxAuthor, Me.cboxPhotoName, Me.lblComment, Me.lblDate, Me.lblOrganization, Me.lblAuthor, Me.lblLocation, Me.lblPhoto, Me.lblLocationName, Me.tboxComment})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(470, 335)
        Me.Name = "frmCommentAdder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PhotoViewer: Add A Comment"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents tboxComment As System.Windows.Forms.TextBox
    Public WithEvents cbtnAddComment As System.Windows.Forms.Button
    Public WithEvents cbtnCancelComment As System.Windows.Forms.Button
    Public WithEvents tboxDate As System.Windows.Forms.TextBox
    Public WithEvents tboxOrganization As System.Windows.Forms.TextBox
    Public WithEvents tboxAuthor As System.Windows.Forms.TextBox
    Public WithEvents cboxPhotoName As System.Windows.Forms.ComboBox
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
    Public WithEvents lblOrganization As System.Windows.Forms.Label
    Public WithEvents lblAuthor As System.Windows.Forms.Label
    Public WithEvents lblLocation As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblPhoto As System.Windows.Forms.Label
    Public WithEvents lblLocationName As System.Windows.Forms.Label
#End Region 
End Class
