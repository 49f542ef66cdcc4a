Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Imports MapWindow.Layout
Imports MapWindow.Layout.Elements
Imports MapWinGIS


Partial Public Class GenerateLayouts
    Inherits Form

    ''' <summary>
    ''' This is Nothing until a polygon shapefile is chosen. Preview and Generate are enabled only
    ''' after that, because UpdateButtons requires the shapefile path.
    ''' </summary>
    Dim _polygonShapefile As MapWinGIS.Shapefile

    ''' <summary>
    ''' constructore with MapWindow environment
    ''' </summary>
    ''' <param name="MapWin">Interface to MapWindow</param>
    Public Sub New(ByVal MapWin As MapWindow.Interfaces.IMapWin)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        layoutControl1.Initialize(MapWin)

        ' This reads layoutControl1.PrinterSettings, so it runs after Initialize.
        UpdatePrinterInfo()
    End Sub

    ''' <summary>
    ''' Constructor with standalone variables
    ''' </summary>
    ''' <param name="axMap">Assume MapWinGIS.Mapver 4.0 for standalone use</param>
    ''' <param name="legendControl">Legend Control, MapWindow.Controls.Legend or MapWinGIS.Legend</param>
    ''' <param name="mapUnits">Units used by Map and Points, Dd, Fit, Ft, In, M, Mm, Yd</param>
    Public Sub New(ByVal axMap As AxMapWinGIS.AxMap, ByVal legendControl As LegendControl.Legend, ByVal mapUnits As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        layoutControl1.Initialize(axMap, legendControl, mapUnits)

        UpdatePrinterInfo()
    End Sub

    ''' <summary>
    ''' Generates the layouts and save to disk
    ''' </summary>
    ''' <param name="sender">Button Object </param>
    ''' <param name="e">Event List</param>
    Private Sub btnGenerate_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The output name is the template name plus the shape index. For example, template
        ' "Parcels.mwl" and shape 3 give "Parcels3.mwl" in the output folder. The index is not
        ' zero-padded.
        Dim filename As String = Path.GetFileNameWithoutExtension(layoutControl1.Filename)

        'For each shape
        For i As Integer = 0 To _polygonShapefile.NumShapes - 1

            'change map extents
            Dim preview As MapWinGIS.Extents = _polygonShapefile.Shape(i).Extents

            ' The same map and text elements of the loaded template are changed in place for each
            ' shape. After the loop, the layout on screen shows the last shape. A template with no map
            ' element has no envelope to set.
            If cmbMapElement.SelectedItem IsNot Nothing Then TryCast(cmbMapElement.SelectedItem, LayoutMapMW4).Envelope = New MapWindow.Geometries.Envelope(preview.xMin, preview.xMax, preview.yMin, preview.yMax)

            'update atribute of the layout text element, if it has been selected
            If ckbModifyText.Checked AndAlso cmbAttributeField.SelectedItem IsNot Nothing AndAlso cmbTextElement.SelectedItem IsNot Nothing Then
                'get the atribute of the selected attribute base on the shape number i
                'get the column number based on the column name
                'take the cell value corresponding to the shape number i, and the column number got from the ColumnName
                Dim columnNumber As Integer = 0
                For j As Integer = 0 To _polygonShapefile.NumFields - 1

                    If _polygonShapefile.Field(j).Name = cmbAttributeField.SelectedItem.ToString Then
                        columnNumber = j
                        Exit For
                    End If
                Next
                ' If no field name matches the selected item, column 0 is used. The names were
                ' read from this same shapefile, so a match is expected, and the first match wins.
                TryCast(cmbTextElement.SelectedItem, LayoutText).Text = _polygonShapefile.CellValue(columnNumber, i).ToString

            End If

            'save to disk as mwl
            layoutControl1.SaveLayout(txtBoxOutputFolder.Text & "\" & filename & i.ToString & ".mwl")

        Next
    End Sub
    ''' <summary>
    ''' Close generate layout form
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The form is hidden, not closed, so it stays undisposed and keeps the loaded template and
        ' choices for the next show.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Change the layout Preview based on the shape selected
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As EventArgs)
        'change map extents
        Dim preview As MapWinGIS.Extents = _polygonShapefile.Shape(Convert.ToInt32(upDownFeature.Value)).Extents

        If cmbMapElement.SelectedItem IsNot Nothing Then TryCast(cmbMapElement.SelectedItem, LayoutMapMW4).Envelope = New MapWindow.Geometries.Envelope(preview.xMin, preview.xMax, preview.yMin, preview.yMax)

        'update atribute of the layout text element, if it has been selected
        If ckbModifyText.Checked AndAlso cmbAttributeField.SelectedItem IsNot Nothing AndAlso cmbTextElement.SelectedItem IsNot Nothing Then
            'get the atribute of the selected attribute base on the shape number i
            'get the column number based on the column name
            'take the cell value corresponding to the shape number i, and the column number got from the ColumnName
            Dim columnNumber As Integer = 0
            For j As Integer = 0 To _polygonShapefile.NumFields - 1

                If _polygonShapefile.Field(j).Name = cmbAttributeField.SelectedItem.ToString Then
                    columnNumber = j
                    Exit For
                End If
            Next
            ' The index stays in range because upDownFeature.Maximum is set to NumShapes - 1 when
            ' the shapefile is loaded.
            TryCast(cmbTextElement.SelectedItem, LayoutText).Text = _polygonShapefile.CellValue(columnNumber, Convert.ToInt32(upDownFeature.Value)).ToString

        End If

        ' Refits the preview after the map extent and text have changed.
        layoutControl1.ZoomFitToScreen()
    End Sub

    ''' <summary>
    ''' update the enable/disable state of the buttons
    ''' </summary>
    Private Sub UpdateButtons()
        'Enable generate button when all the necesary content has been added
        If txtBoxLayoutTemplate.Text.Length > 0 AndAlso txtBoxOutputFolder.Text.Length > 0 AndAlso txtBoxShapefile.Text.Length > 0 Then
            ' Generate needs the template, the shapefile and the output folder.
            btnGenerate.Enabled = True
        Else
            btnGenerate.Enabled = False
        End If

        ' Preview does not write files, so it does not need an output folder.
        If txtBoxLayoutTemplate.Text.Length > 0 AndAlso txtBoxShapefile.Text.Length > 0 Then
            btnPreview.Enabled = True
        Else
            btnPreview.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Select the output folder where the layouts will be created
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnOutputFolder_Click(ByVal sender As Object, ByVal e As EventArgs)


        Dim foldBrowserDlg As New FolderBrowserDialog
        foldBrowserDlg.ShowNewFolderButton = True
        foldBrowserDlg.Description = "Select the folder where the layouts generated will be saved"

        If foldBrowserDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtBoxOutputFolder.Text = foldBrowserDlg.SelectedPath
            UpdateButtons()
        End If

    End Sub
    ''' <summary>
    ''' Open the Atlas shapefile to be used
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnShapefile_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim openfiledlg As New OpenFileDialog
        If _polygonShapefile IsNot Nothing Then
            ' The dialog starts at the shapefile already chosen, if any.
            openfiledlg.FileName = _polygonShapefile.Filename
        End If
        openfiledlg.Filter = "Polygon Shapefile (*.shp)|*.shp"
        openfiledlg.Multiselect = False

        If openfiledlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Dim tmpShapefile As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
            tmpShapefile.Open(openfiledlg.FileName, Nothing)

            ' Any type whose name contains "polygon" is accepted. On rejection, the previous
            ' shapefile, path and field list are kept.
            If Not tmpShapefile.ShapefileType.ToString.ToLower.Contains("polygon") Then
                MessageBox.Show("Invalid shapefile. Shapefile must be of type polygon")
                tmpShapefile.Close()
                Exit Sub
            End If
            txtBoxShapefile.Text = openfiledlg.FileName
            ' This is assigned only after the type check, so _polygonShapefile only ever holds a
            ' polygon shapefile. The one it replaces is closed first.
            If _polygonShapefile IsNot Nothing Then _polygonShapefile.Close()
            _polygonShapefile = tmpShapefile
            ' The field list is rebuilt for the new shapefile, and the first field is preselected
            ' so a selection exists once the checkbox is ticked.
            cmbAttributeField.Items.Clear()
            For i As Integer = 0 To _polygonShapefile.NumFields - 1

                cmbAttributeField.Items.Add(_polygonShapefile.Field(i).Name)
            Next
            If cmbAttributeField.Items.Count > 0 Then
                cmbAttributeField.SelectedIndex = 0
            End If

            UpdateButtons()
            'update the upDownFeature
            upDownFeature.Maximum = _polygonShapefile.NumShapes - 1
        End If


    End Sub

    ''' <summary>
    ''' Allow the modification of a layout text element based on the atribute
    ''' </summary>
    ''' <param name="sender">Checkbox Object</param>
    ''' <param name="e">Event List</param>
    Private Sub ckbModifyText_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        'if is checked allow to select attribute column and Text Element in the layout
        cmbAttributeField.Enabled = ckbModifyText.Checked
        ' Disabling keeps the current selections. Preview and Generate check ckbModifyText.Checked
        ' themselves before using them.
        cmbTextElement.Enabled = ckbModifyText.Checked
    End Sub

    ''' <summary>
    ''' Select the layout used as a template
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnTemplateFile_Click(ByVal sender As Object, ByVal e As EventArgs)
        'open maplayout file
        Dim openfiledlg As New OpenFileDialog
        openfiledlg.FileName = layoutControl1.Filename
        openfiledlg.Filter = "MapWindow Layout File (*.mwl)|*.mwl"
        openfiledlg.Multiselect = False

        If openfiledlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            'load the maplayout file
            layoutControl1.LoadLayout(openfiledlg.FileName, True, True)

            'Display path and filename
            txtBoxLayoutTemplate.Text = layoutControl1.Filename

            'get the names of the elements in the layout
            cmbMapElement.Items.Clear()
            ' Both lists are cleared so that elements of a previously loaded template cannot be
            ' applied to the new one.
            cmbTextElement.Items.Clear()

            For i As Integer = 0 To layoutControl1.LayoutElements.Count - 1
                ' Elements that are neither text nor map are not listed. The items are the element
                ' objects themselves, so the selection can be cast back to an element.
                If TypeOf layoutControl1.LayoutElements(i) Is LayoutText Then
                    cmbTextElement.Items.Add(layoutControl1.LayoutElements(i))
                ElseIf TypeOf layoutControl1.LayoutElements(i) Is LayoutMap Then
                    cmbMapElement.Items.Add(layoutControl1.LayoutElements(i))
                End If
            Next

            ' The lists are sorted, so the default is the first element in display order, not
            ' layout order.
            If cmbMapElement.Items.Count > 0 Then
                cmbMapElement.SelectedIndex = 0
            End If
            If cmbTextElement.Items.Count > 0 Then
                cmbTextElement.SelectedIndex = 0
            End If
            UpdateButtons()
            layoutControl1.ZoomFitToScreen()
        End If
    End Sub

    ''' <summary>
    ''' Update the laheled printer information
    ''' </summary>
    Private Sub UpdatePrinterInfo()
        ' PaperSize is in hundredths of an inch, and "/" yields a Double. For example, 850 x 1100
        ' shows as 8.5" X 11".
        lblPageSize.Text = (layoutControl1.PrinterSettings.DefaultPageSettings.PaperSize.Width / 100).ToString & """ X " & (layoutControl1.PrinterSettings.DefaultPageSettings.PaperSize.Height / 100).ToString & """"
        lblPrinterName.Text = layoutControl1.PrinterSettings.PrinterName
    End Sub

    ''' <summary>
    ''' Select a new printer
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnChoosePrinter_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim prndlg As New PrintDialog

        ' The dialog edits the layout control's own PrinterSettings object. The labels are
        ' refreshed whether or not the dialog was cancelled.
        prndlg.PrinterSettings = layoutControl1.PrinterSettings
        'display the dialog
        Call prndlg.ShowDialog(Me)

        UpdatePrinterInfo()
    End Sub

    ''' <summary>
    ''' Open page setup dialog
    ''' </summary>
    ''' <param name="sender">Button Object</param>
    ''' <param name="e">Event List</param>
    Private Sub btnPageSetup_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The form is given the layout control's PrinterSettings, and the labels are re-read
        ' afterwards whatever the dialog result.
        Dim dlg As New MapWindow.Forms.PageSetupForm(layoutControl1.PrinterSettings)
        dlg.ShowDialog(Me)
        UpdatePrinterInfo()
    End Sub
End Class
