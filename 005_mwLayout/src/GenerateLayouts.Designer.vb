<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateLayouts
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private layoutControl1 As mwLayout.LayoutControlMW4
    Private label5 As System.Windows.Forms.Label
    Private cmbMapElement As System.Windows.Forms.ComboBox
    Private txtBoxLayoutTemplate As System.Windows.Forms.TextBox
    Private gpbPreview As System.Windows.Forms.GroupBox
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private label1 As System.Windows.Forms.Label
    Private btnTemplateFile As System.Windows.Forms.Button
    Private label4 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private cmbTextElement As System.Windows.Forms.ComboBox
    Private cmbAttributeField As System.Windows.Forms.ComboBox
    Private ckbModifyText As System.Windows.Forms.CheckBox
    Private label2 As System.Windows.Forms.Label
    Private btnShapefile As System.Windows.Forms.Button
    Private txtBoxShapefile As System.Windows.Forms.TextBox
    Private groupBox2 As System.Windows.Forms.GroupBox
    Private label6 As System.Windows.Forms.Label
    Private btnOutputFolder As System.Windows.Forms.Button
    Private txtBoxOutputFolder As System.Windows.Forms.TextBox
    Private btnGenerate As System.Windows.Forms.Button
    Private gpdSetupPreview As System.Windows.Forms.GroupBox
    Private label7 As System.Windows.Forms.Label
    Private upDownFeature As System.Windows.Forms.NumericUpDown
    Private btnPreview As System.Windows.Forms.Button
    Private lblPageSize As System.Windows.Forms.Label
    Private btnPageSetup As System.Windows.Forms.Button
    Private lblPrinterName As System.Windows.Forms.Label
    Private btnChoosePrinter As System.Windows.Forms.Button
    Private btnClose As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenerateLayouts))
        Me.txtBoxLayoutTemplate = New System.Windows.Forms.TextBox()
        Me.gpbPreview = New System.Windows.Forms.GroupBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cmbMapElement = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cmbTextElement = New System.Windows.Forms.ComboBox()
        Me.cmbAttributeField = New System.Windows.Forms.ComboBox()
        Me.ckbModifyText = New System.Windows.Forms.CheckBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnShapefile = New System.Windows.Forms.Button()
        Me.txtBoxShapefile = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnTemplateFile = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnOutputFolder = New System.Windows.Forms.Button()
        Me.txtBoxOutputFolder = New System.Windows.Forms.TextBox()
        Me.gpdSetupPreview = New System.Windows.Forms.GroupBox()
        Me.upDownFeature = New System.Windows.Forms.NumericUpDown()
        Me.label7 = New System.Windows.Forms.Label()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.lblPageSize = New System.Windows.Forms.Label()
        Me.btnPageSetup = New System.Windows.Forms.Button()
        Me.lblPrinterName = New System.Windows.Forms.Label()
        Me.btnChoosePrinter = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.layoutControl1 = New mwLayout.LayoutControlMW4()
        Me.gpbPreview.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.gpdSetupPreview.SuspendLayout()
        CType(Me.upDownFeature, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBoxLayoutTemplate
        '
        Me.txtBoxLayoutTemplate.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtBoxLayoutTemplate.Location = New System.Drawing.Point(6, 32)
        Me.txtBoxLayoutTemplate.Name = "txtBoxLayoutTemplate"
        Me.txtBoxLayoutTemplate.ReadOnly = True
        Me.txtBoxLayoutTemplate.Size = New System.Drawing.Size(229, 20)
        Me.txtBoxLayoutTemplate.TabIndex = 0
        '
        'gpbPreview
        '
        Me.gpbPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbPreview.AutoSize = True
        Me.gpbPreview.Controls.Add(Me.layoutControl1)
        Me.gpbPreview.Location = New System.Drawing.Point(12, 12)
        Me.gpbPreview.Name = "gpbPreview"
        Me.gpbPreview.Size = New System.Drawing.Size(523, 467)
        Me.gpbPreview.TabIndex = 3
        Me.gpbPreview.TabStop = False
        Me.gpbPreview.Text = "Preview"
        '
        'groupBox1
        '
        Me.groupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.cmbMapElement)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.label3)
        Me.groupBox1.Controls.Add(Me.cmbTextElement)
        Me.groupBox1.Controls.Add(Me.cmbAttributeField)
        Me.groupBox1.Controls.Add(Me.ckbModifyText)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.btnShapefile)
        Me.groupBox1.Controls.Add(Me.txtBoxShapefile)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.btnTemplateFile)
        Me.groupBox1.Controls.Add(Me.txtBoxLayoutTemplate)
        Me.groupBox1.Location = New System.Drawing.Point(541, 12)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(278, 207)
        Me.groupBox1.TabIndex = 4
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Input"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(6, 61)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(72, 13)
        Me.label5.TabIndex = 12
        Me.label5.Text = "Map Element:"
        '
        'cmbMapElement
        '
        Me.cmbMapElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapElement.FormattingEnabled = True
        Me.cmbMapElement.Location = New System.Drawing.Point(83, 58)
        Me.cmbMapElement.Name = "cmbMapElement"
        Me.cmbMapElement.Size = New System.Drawing.Size(189, 21)
        Me.cmbMapElement.Sorted = True
        Me.cmbMapElement.TabIndex = 11
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(6, 182)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(104, 13)
        Me.label4.TabIndex = 10
        Me.label4.Text = "Layout Text Element"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(6, 155)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(74, 13)
        Me.label3.TabIndex = 9
        Me.label3.Text = "Attribute Field:"
        '
        'cmbTextElement
        '
        Me.cmbTextElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextElement.Enabled = False
        Me.cmbTextElement.FormattingEnabled = True
        Me.cmbTextElement.Location = New System.Drawing.Point(116, 179)
        Me.cmbTextElement.Name = "cmbTextElement"
        Me.cmbTextElement.Size = New System.Drawing.Size(156, 21)
        Me.cmbTextElement.Sorted = True
        Me.cmbTextElement.TabIndex = 8
        '
        'cmbAttributeField
        '
        Me.cmbAttributeField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAttributeField.Enabled = False
        Me.cmbAttributeField.FormattingEnabled = True
        Me.cmbAttributeField.Location = New System.Drawing.Point(83, 152)
        Me.cmbAttributeField.Name = "cmbAttributeField"
        Me.cmbAttributeField.Size = New System.Drawing.Size(189, 21)
        Me.cmbAttributeField.Sorted = True
        Me.cmbAttributeField.TabIndex = 7
        '
        'ckbModifyText
        '
        Me.ckbModifyText.AutoSize = True
        Me.ckbModifyText.Location = New System.Drawing.Point(9, 129)
        Me.ckbModifyText.Name = "ckbModifyText"
        Me.ckbModifyText.Size = New System.Drawing.Size(238, 17)
        Me.ckbModifyText.TabIndex = 6
        Me.ckbModifyText.Text = "Modify Layout Text Element Base on Attibute"
        Me.ckbModifyText.UseVisualStyleBackColor = True
        AddHandler Me.ckbModifyText.CheckedChanged, AddressOf Me.ckbModifyText_CheckedChanged
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(6, 86)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(95, 13)
        Me.label2.TabIndex = 5
        Me.label2.Text = "Polygon Shapefile:"
        '
        'btnShapefile
        '
        Me.btnShapefile.Location = New System.Drawing.Point(241, 100)
        Me.btnShapefile.Name = "btnShapefile"
        Me.btnShapefile.Size = New System.Drawing.Size(31, 23)
        Me.btnShapefile.TabIndex = 4
        Me.btnShapefile.Text = "..."
        Me.btnShapefile.UseVisualStyleBackColor = True
        AddHandler Me.btnShapefile.Click, AddressOf Me.btnShapefile_Click
        '
        'txtBoxShapefile
        '
        Me.txtBoxShapefile.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtBoxShapefile.Location = New System.Drawing.Point(6, 102)
        Me.txtBoxShapefile.Name = "txtBoxShapefile"
        Me.txtBoxShapefile.ReadOnly = True
        Me.txtBoxShapefile.Size = New System.Drawing.Size(229, 20)
        Me.txtBoxShapefile.TabIndex = 3
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(6, 16)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(108, 13)
        Me.label1.TabIndex = 2
        Me.label1.Text = "Layout Template File:"
        '
        'btnTemplateFile
        '
        Me.btnTemplateFile.Location = New System.Drawing.Point(241, 30)
        Me.btnTemplateFile.Name = "btnTemplateFile"
        Me.btnTemplateFile.Size = New System.Drawing.Size(31, 23)
        Me.btnTemplateFile.TabIndex = 1
        Me.btnTemplateFile.Text = "..."
        Me.btnTemplateFile.UseVisualStyleBackColor = True
        AddHandler Me.btnTemplateFile.Click, AddressOf Me.btnTemplateFile_Click
        '
        'groupBox2
        '
        Me.groupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBox2.Controls.Add(Me.btnGenerate)
        Me.groupBox2.Controls.Add(Me.label6)
        Me.groupBox2.Controls.Add(Me.btnOutputFolder)
        Me.groupBox2.Controls.Add(Me.txtBoxOutputFolder)
        Me.groupBox2.Location = New System.Drawing.Point(541, 387)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(278, 92)
        Me.groupBox2.TabIndex = 5
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Output"
        '
        'btnGenerate
        '
        Me.btnGenerate.Enabled = False
        Me.btnGenerate.Location = New System.Drawing.Point(172, 63)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(100, 23)
        Me.btnGenerate.TabIndex = 6
        Me.btnGenerate.Text = "Generate Layouts"
        Me.btnGenerate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGenerate.UseVisualStyleBackColor = True
        AddHandler Me.btnGenerate.Click, AddressOf Me.btnGenerate_Click
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(6, 18)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(109, 13)
        Me.label6.TabIndex = 5
        Me.label6.Text = "Output Layout Folder:"
        '
        'btnOutputFolder
        '
        Me.btnOutputFolder.Location = New System.Drawing.Point(241, 32)
        Me.btnOutputFolder.Name = "btnOutputFolder"
        Me.btnOutputFolder.Size = New System.Drawing.Size(31, 23)
        Me.btnOutputFolder.TabIndex = 4
        Me.btnOutputFolder.Text = "..."
        Me.btnOutputFolder.UseVisualStyleBackColor = True
        AddHandler Me.btnOutputFolder.Click, AddressOf Me.btnOutputFolder_Click
        '
        'txtBoxOutputFolder
        '
        Me.txtBoxOutputFolder.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtBoxOutputFolder.Location = New System.Drawing.Point(6, 34)
        Me.txtBoxOutputFolder.Name = "txtBoxOutputFolder"
        Me.txtBoxOutputFolder.ReadOnly = True
        Me.txtBoxOutputFolder.Size = New System.Drawing.Size(229, 20)
        Me.txtBoxOutputFolder.TabIndex = 3
        '
        'gpdSetupPreview
        '
        Me.gpdSetupPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpdSetupPreview.Controls.Add(Me.upDownFeature)
        Me.gpdSetupPreview.Controls.Add(Me.label7)
        Me.gpdSetupPreview.Controls.Add(Me.btnPreview)
        Me.gpdSetupPreview.Controls.Add(Me.lblPageSize)
        Me.gpdSetupPreview.Controls.Add(Me.btnPageSetup)
        Me.gpdSetupPreview.Controls.Add(Me.lblPrinterName)
        Me.gpdSetupPreview.Controls.Add(Me.btnChoosePrinter)
        Me.gpdSetupPreview.Location = New System.Drawing.Point(541, 225)
        Me.gpdSetupPreview.Name = "gpdSetupPreview"
        Me.gpdSetupPreview.Size = New System.Drawing.Size(278, 107)
        Me.gpdSetupPreview.TabIndex = 6
        Me.gpdSetupPreview.TabStop = False
        Me.gpdSetupPreview.Text = "Setup Preview"
        '
        'upDownFeature
        '
        Me.upDownFeature.Location = New System.Drawing.Point(110, 80)
        Me.upDownFeature.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.upDownFeature.Name = "upDownFeature"
        Me.upDownFeature.Size = New System.Drawing.Size(59, 20)
        Me.upDownFeature.TabIndex = 14
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(6, 82)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(98, 13)
        Me.label7.TabIndex = 15
        Me.label7.Text = "Feature to preview:"
        '
        'btnPreview
        '
        Me.btnPreview.Enabled = False
        Me.btnPreview.Location = New System.Drawing.Point(175, 78)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(97, 23)
        Me.btnPreview.TabIndex = 13
        Me.btnPreview.Text = "Update Preview"
        Me.btnPreview.UseVisualStyleBackColor = True
        AddHandler Me.btnPreview.Click, AddressOf Me.btnPreview_Click
        '
        'lblPageSize
        '
        Me.lblPageSize.Location = New System.Drawing.Point(107, 53)
        Me.lblPageSize.Name = "lblPageSize"
        Me.lblPageSize.Size = New System.Drawing.Size(165, 13)
        Me.lblPageSize.TabIndex = 8
        Me.lblPageSize.Text = "Page Size"
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Location = New System.Drawing.Point(6, 48)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(95, 23)
        Me.btnPageSetup.TabIndex = 7
        Me.btnPageSetup.Text = "Page Setup"
        Me.btnPageSetup.UseVisualStyleBackColor = True
        AddHandler Me.btnPageSetup.Click, AddressOf Me.btnPageSetup_Click
        '
        'lblPrinterName
        '
        Me.lblPrinterName.Location = New System.Drawing.Point(107, 24)
        Me.lblPrinterName.Name = "lblPrinterName"
        Me.lblPrinterName.Size = New System.Drawing.Size(165, 13)
        Me.lblPrinterName.TabIndex = 6
        Me.lblPrinterName.Text = "Printer Name"
        '
        'btnChoosePrinter
        '
        Me.btnChoosePrinter.Location = New System.Drawing.Point(6, 19)
        Me.btnChoosePrinter.Name = "btnChoosePrinter"
        Me.btnChoosePrinter.Size = New System.Drawing.Size(95, 23)
        Me.btnChoosePrinter.TabIndex = 5
        Me.btnChoosePrinter.Text = "Select Printer"
        Me.btnChoosePrinter.UseVisualStyleBackColor = True
        AddHandler Me.btnChoosePrinter.Click, AddressOf Me.btnChoosePrinter_Click
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(744, 485)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        AddHandler Me.btnClose.Click, AddressOf Me.btnClose_Click
        '
        'layoutControl1
        '
        Me.layoutControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutControl1.DrawingQuality = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Me.layoutControl1.Enabled = False
        Me.layoutControl1.Filename = ""
        Me.layoutControl1.LayoutDocToolStrip = Nothing
        Me.layoutControl1.LayoutInsertToolStrip = Nothing
        Me.layoutControl1.LayoutListBox = Nothing
        Me.layoutControl1.LayoutMapToolStrip = Nothing
        Me.layoutControl1.LayoutMenuStrip = Nothing
        Me.layoutControl1.LayoutPropertyGrip = Nothing
        Me.layoutControl1.LayoutZoomToolStrip = Nothing
        Me.layoutControl1.Location = New System.Drawing.Point(3, 16)
        Me.layoutControl1.MapControl = Nothing
        Me.layoutControl1.MapPanMode = False
        Me.layoutControl1.Name = "layoutControl1"
        Me.layoutControl1.ShowMargin = False
        Me.layoutControl1.Size = New System.Drawing.Size(517, 448)
        Me.layoutControl1.TabIndex = 0
        Me.layoutControl1.Zoom = CType(0.3541667!, Single)
        '
        'GenerateLayouts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(831, 520)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gpdSetupPreview)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.gpbPreview)
        Me.MinimumSize = New System.Drawing.Size(839, 547)
        Me.Name = "GenerateLayouts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Atlast Generator"
        Me.gpbPreview.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.gpdSetupPreview.ResumeLayout(False)
        Me.gpdSetupPreview.PerformLayout()
        CType(Me.upDownFeature, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
