<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommentViewer
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCommentViewer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbtnComAdd = New System.Windows.Forms.Button
        Me.tboxComment = New System.Windows.Forms.TextBox
        Me.cbtnCloseComments = New System.Windows.Forms.Button
        Me.lblComments = New System.Windows.Forms.Label
        Me.lblPhotoName = New System.Windows.Forms.Label
        Me.lblLocName = New System.Windows.Forms.Label
        Me.lblPhoto = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lvComments = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'cbtnComAdd
        '
        Me.cbtnComAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbtnComAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnComAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnComAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnComAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnComAdd.Location = New System.Drawing.Point(103, 280)
        Me.cbtnComAdd.Name = "cbtnComAdd"
        Me.cbtnComAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnComAdd.Size = New System.Drawing.Size(89, 33)
        Me.cbtnComAdd.TabIndex = 1
        Me.cbtnComAdd.Text = "Add Comment"
        '
        'tboxComment
        '
        Me.tboxComment.AcceptsReturn = True
        Me.tboxComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tboxComment.AutoSize = False
        Me.tboxComment.BackColor = System.Drawing.SystemColors.Window
        Me.tboxComment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tboxComment.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tboxComment.Location = New System.Drawing.Point(455, 48)
        Me.tboxComment.MaxLength = 0
        Me.tboxComment.Multiline = True
        Me.tboxComment.Name = "tboxComment"
        Me.tboxComment.ReadOnly = True
        Me.tboxComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tboxComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tboxComment.Size = New System.Drawing.Size(233, 272)
        Me.tboxComment.TabIndex = 14
        Me.tboxComment.TabStop = False
        Me.tboxComment.Text = ""
        '
        'cbtnCloseComments
        '
        Me.cbtnCloseComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbtnCloseComments.BackColor = System.Drawing.SystemColors.Control
        Me.cbtnCloseComments.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbtnCloseComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbtnCloseComments.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbtnCloseComments.Location = New System.Drawing.Point(263, 280)
        Me.cbtnCloseComments.Name = "cbtnCloseComments"
        Me.cbtnCloseComments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbtnCloseComments.Size = New System.Drawing.Size(89, 33)
        Me.cbtnCloseComments.TabIndex = 2
        Me.cbtnCloseComments.Text = "Close"
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComments.BackColor = System.Drawing.SystemColors.Control
        Me.lblComments.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComments.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComments.Location = New System.Drawing.Point(503, 16)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComments.Size = New System.Drawing.Size(121, 17)
        Me.lblComments.TabIndex = 15
        Me.lblComments.Text = "Comments..."
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPhotoName
        '
        Me.lblPhotoName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPhotoName.BackColor = System.Drawing.SystemColors.Control
        Me.lblPhotoName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPhotoName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhotoName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPhotoName.Location = New System.Drawing.Point(65, 40)
        Me.lblPhotoName.Name = "lblPhotoName"
        Me.lblPhotoName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPhotoName.Size = New System.Drawing.Size(368, 25)
        Me.lblPhotoName.TabIndex = 13
        '
        'lblLocName
        '
        Me.lblLocName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLocName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocName.Location = New System.Drawing.Point(65, 8)
        Me.lblLocName.Name = "lblLocName"
        Me.lblLocName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocName.Size = New System.Drawing.Size(368, 25)
        Me.lblLocName.TabIndex = 12
        '
        'lblPhoto
        '
        Me.lblPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.lblPhoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPhoto.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhoto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPhoto.Location = New System.Drawing.Point(8, 40)
        Me.lblPhoto.Name = "lblPhoto"
        Me.lblPhoto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPhoto.Size = New System.Drawing.Size(50, 25)
        Me.lblPhoto.TabIndex = 11
        Me.lblPhoto.Text = "Photo: "
        '
        'lblLocation
        '
        Me.lblLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocation.Location = New System.Drawing.Point(8, 8)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocation.Size = New System.Drawing.Size(50, 25)
        Me.lblLocation.TabIndex = 10
        Me.lblLocation.Text = "Location: "
        '
        'lvComments
        '
        Me.lvComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvComments.FullRowSelect = True
        Me.lvComments.GridLines = True
        Me.lvComments.Location = New System.Drawing.Point(8, 80)
        Me.lvComments.MultiSelect = False
        Me.lvComments.Name = "lvComments"
        Me.lvComments.Size = New System.Drawing.Size(431, 185)
        Me.lvComments.TabIndex = 0
        Me.lvComments.View = System.Windows.Forms.View.Details
        '
        'frmCommentViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 326)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvComments, Me.tboxComment, Me.cbtnCloseComments, Me.lblComments, Me.lblPhotoName, Me.lblLocName, Me.lblPhoto, Me.lblLocation, Me.cbtnComAdd})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCommentViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PhotoViewer: Comments"
        Me.ResumeLayout(False)

    End Sub
#End Region
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cbtnComAdd As System.Windows.Forms.Button
    Public WithEvents tboxComment As System.Windows.Forms.TextBox
    Public WithEvents cbtnCloseComments As System.Windows.Forms.Button
    Public WithEvents lblComments As System.Windows.Forms.Label
    Public WithEvents lblPhotoName As System.Windows.Forms.Label
    Public WithEvents lblLocName As System.Windows.Forms.Label
    Public WithEvents lblPhoto As System.Windows.Forms.Label
    Public WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lvComments As System.Windows.Forms.ListView
End Class
