Option Strict Off
Option Explicit On

Imports MapWinGIS
Imports MapWindow.Interfaces
Imports System.Drawing.Imaging 'needed to deal with the image

Public Class frmDBConnection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This holds the last layer returned by the layer picker.
    ''' </summary>
    Dim m_Layer As MapWindow.Interfaces.Layer = Nothing 'this is for the selection
    ' Define a new image 
    Private m_MapImage As New MapWinGIS.Image
    ' Define a new icon
    Private m_LegendIcon As Icon

   
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "Form Events"
    '************************************************************************
    'Purpose:   Initializes form
    'Inputs:    sender
    '           e
    'Outputs:   nothing
    '************************************************************************
    Private Sub frmDBConnection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'initialize the variables
            Dim pic As ImageConverter = New ImageConverter
            ' camera.bmp and camera.ico are manifest resources found relative to this type's
            ' namespace. If either is missing, the constructor throws and the catch below shows
            ' the error. ImageToIPictureDisp turns the bitmap into the COM picture that
            ' MapWinGIS.Image expects.
            m_MapImage.Picture = pic.ImageToIPictureDisp(New System.Drawing.Bitmap(Me.GetType(), "camera.bmp"))
            m_LegendIcon = New System.Drawing.Icon(Me.GetType(), "camera.ico")

            If m_dbType <> "" Then
                ' Selecting the item raises SelectedIndexChanged, which restores the type's mode.
                cboxDBType.SelectedItem = m_dbType
            Else
                ' Index 0 is "Access" in the designer item list. Selecting it raises
                ' SelectedIndexChanged, which sets m_dbType.
                cboxDBType.SelectedIndex = 0
            End If
            If connString <> "" Then
                tboxConnectionString.Text = connString
            End If
            If (dbName <> "") Then
                tboxDBName.Text = dbName
            End If
            If (sfName <> "") Then
                tboxShapefilePath.Text = sfName
                ' This re-checks a shapefile path kept from an earlier session and, in
                ' stream-based mode, reloads its fields.
                tboxShapefilePath_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End If
        Catch ex As Exception
            MsgBox("Error in frmDBConnection_Load()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub
#End Region

#Region "Shapefile Handling"
    Private Sub tboxShapefilePath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxShapefilePath.KeyPress
        ' This routine sets the shapefile path on it's validating event
        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    tboxShapefilePath_Validating(sender, New System.ComponentModel.CancelEventArgs)
                Case Else
                    ' Any key other than Enter resets the layer handle to -1. The next validation
                    ' then looks up the handle again by file name instead of keeping the one for
                    ' the old path.
                    shapeLH = -1
            End Select
        Catch ex As Exception
            MsgBox("Error in tboxShapeFilePath_KeyPress()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub tboxShapefilePath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxShapefilePath.Validating
        Dim i As Integer
        Dim m_MWShape As New MapWinGIS.Shapefile  ' shapefile for the PhotoViewer ShapeFile

        ' Actions taken when user has changed the database shapefile text box
        Try
            If tboxShapefilePath.Text <> "" Then
                If Not System.IO.File.Exists(tboxShapefilePath.Text) Then
                    MsgBox("Invalid Filename")
                    tboxShapefilePath.Text = ""
                    ifOpened = False
                    Exit Sub
                End If
                m_MWShape.Open(tboxShapefilePath.Text)
                ' Only point layers are accepted because the layer is drawn with a user-defined
                ' point image in btnOK_Click.
                If m_MWShape.ShapefileType = ShpfileType.SHP_POINT Or m_MWShape.ShapefileType = ShpfileType.SHP_POINTM Or m_MWShape.ShapefileType = ShpfileType.SHP_POINTZ Then
                    btnOK.Enabled = True
                Else
                    MsgBox("Error: This is not a shapefile of type Point,PointM, or PointZ" & ControlChars.Cr & "Select a different File")
                    tboxShapefilePath.Text = ""
                    ifOpened = False
                    m_MWShape.Close()
                    Exit Sub
                End If
                m_MWShape.Close()

                sfName = tboxShapefilePath.Text

                'Set the shapefile layer handle, if a new shapefile name was entered
                If shapeLH = -1 Then
                    For i = 0 To m_MapWin.Layers.NumLayers - 1
                        ' Layers takes a handle; GetHandle gives the one at position i.
                        If m_MapWin.Layers(m_MapWin.Layers.GetHandle(i)).FileName = tboxShapefilePath.Text Then
                            shapeLH = m_MapWin.Layers.GetHandle(i)
                            ' Setting i past the upper bound ends the For loop at the first layer
                            ' whose FileName matches. If nothing matches, shapeLH stays -1.
                            i = m_MapWin.Layers.NumLayers
                        End If
                        m_MapWin.Project.Modified = True
                    Next i
                End If

                'if they choose stream based (i.e. viewer2), load fields 
                'from the chosen shapefile into the combo boxes
                If rbtnStreamBased.Checked Then LoadFields()

            Else
                ifOpened = False
            End If
        Catch ex As Exception
            MsgBox("Error in tboxShapeFilePath_Validating()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try

    End Sub

    Private Sub btnOpenShapefile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenShapefile.Click
        ' This routine handles the action taken when the user decides to open a new 
        ' PhotoViewer Shapefile

        Dim frm As frmSelectLayer
        Try
            frm = New frmSelectLayer(m_MapWin)
            ' A Nothing result leaves the current path and handle unchanged.
            m_Layer = frm.SelectLayer(frmSelectLayer.LayerType.PointShapefile, "Select PhotoViewer ShapeFile")
            If (Not (m_Layer Is Nothing)) Then
                tboxShapefilePath.Text = m_Layer.FileName
                shapeLH = m_Layer.Handle
                m_MapWin.Project.Modified = True
                ' "list" marks the layer as already loaded on the map, so btnOK_Click uses the
                ' known handle and does not add the file again. Only "disk" causes a Layers.Add.
                choice = "list"
                tboxShapefilePath_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End If

        Catch ex As Exception
            MsgBox("Error in btnOpenShapefile_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    ' This routine handles the action taking place when the user wants to add
    ' photos for a New Shapefile
    Private Sub btnImageLocBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImageLocBrowse.Click
        Try
            Dim m_ImageLoc As String
            m_ImageLoc = FolderUtils.BrowseForFolder("Choose The Directory For The Photos")
            tboxImageLoc.Text = m_ImageLoc
            tboxImageLoc_Validating(sender, New System.ComponentModel.CancelEventArgs)
        Catch ex As Exception
            MsgBox("Error in btnImageLocBrowse_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub tboxImageLoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxImageLoc.KeyPress
        ' This routine handles the action taken when the user is using the keyboard to 
        ' choose photos for a new shapefile
        ' If the key is the Return key, run the tboxImageLoc_Validating routine
        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    tboxImageLoc_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End Select
        Catch ex As Exception
            MsgBox("Error in tboxImageLoc_KeyPress()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try

    End Sub

    Private Sub tboxImageLoc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxImageLoc.Validating
        ' This routine handles the action taken when the the user has selected the 
        ' real directory of photos

        Try
            If tboxImageLoc.Text <> "" Then
                ' Make sure that the route to the photos exists
                If Not System.IO.Directory.Exists(tboxImageLoc.Text) Then
                    MsgBox("Error: Invalid Directory")
                    tboxImageLoc.Text = ""
                    ' OK stays enabled after a bad folder if a database name is present; the
                    ' empty-location check in btnOK_Click still blocks it. e.Cancel = False lets
                    ' focus leave the box.
                    If tboxDBName.Text = "" Then
                        btnOK.Enabled = False
                    End If
                    e.Cancel = False
                    Exit Sub
                Else
                    btnOK.Enabled = True
                    btnOK.Focus()
                End If
            End If
            'assigns global variable the imageLocation from this form
            imageLocation = tboxImageLoc.Text
        Catch ex As Exception
            MsgBox("Error in tboxImageLoc_Validating()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try

    End Sub

#End Region

#Region "Database Handling"
    Private Sub cboxDBType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxDBType.SelectedIndexChanged
        ' This routine handles the action taken when the user has selected the 
        ' type of database to use

        Try
            m_dbType = CType(cboxDBType.SelectedItem, String)
            If m_dbType.ToUpper = "SQL" Then
                tboxDBName.ReadOnly = True
                ' For SQL Server the database comes from the configuration dialog, so this box
                ' only holds a prompt. Because it is read-only, the prompt is never copied into
                ' dbName.
                tboxDBName.Text = "Click folder icon to configure SQL Server."
            ElseIf m_dbType.ToUpper = "ACCESS" Then
                tboxDBName.ReadOnly = False
            Else
                m_dbType = ""
                ' Any item other than Access or SQL falls back to index 0. That re-raises this
                ' event with "Access".
                cboxDBType.SelectedIndex = 0
            End If
        Catch ex As Exception
            MsgBox("Error in cboxDBType_Validating()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub tboxDBName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxDBName.KeyPress
        ' This routine handles the action taken for text in the database name box when a key is pressed.
        ' If the return key was pressed, run the tboxDBName_Validating routine

        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    tboxDBName_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End Select
        Catch ex As Exception
            MsgBox("Error in tboxDBName_KeyPress()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub tboxDBName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxDBName.Validating
        ' This routine handles the actions which occur when the database name is changed
        Try
            If tboxDBName.Text <> "" And tboxDBName.ReadOnly = False Then
                If Not System.IO.File.Exists(tboxDBName.Text) Then
                    MsgBox("Error: File Does Not exist")
                    tboxDBName.Text = ""
                End If
            End If

            ' dbName only changes for Access. A missing file clears the box first, so dbName
            ' becomes "".
            If Not tboxDBName.ReadOnly Then
                dbName = tboxDBName.Text
            End If
        Catch ex As Exception
            MsgBox("Error in tboxDBName_Validating()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Well_LogViewer:frmDBConnection")
        End Try
    End Sub

    Private Sub btnDBSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDBSelect.Click
        ' This routine opens the database and loads it depending on whether the user selected Access or SQL Server
        Dim filter As String = ""
        Try
            ' Only Access gets a file filter; for other types the filter stays "".
            Select Case m_dbType.ToUpper
                Case "ACCESS"
                    filter = "Access Database Datafiles (*.mdb)|*.mdb|All Files (*.*)|*.*"
            End Select

            If m_dbType.ToUpper = "SQL" Then
                ' Any earlier configuration dialog is closed and disposed before a new one is
                ' made, so only one instance exists.
                If Not (fSQLConfig Is Nothing) Then
                    fSQLConfig.Close()
                    fSQLConfig.Dispose()
                    fSQLConfig = Nothing
                End If
                fSQLConfig = New frmConfiguration
                If fSQLConfig.ShowDialog() = DialogResult.Cancel Then
                    tboxDBName.Text = ""
                    tboxConnectionString.Text = ""
                    Exit Sub
                Else
                    tboxDBName.Text = ""
                    ' After the dialog closes with OK, the box shows whatever the global
                    ' connString holds at that point. The database name box is left empty for SQL
                    ' Server.
                    tboxConnectionString.Text = connString
                    Exit Sub
                End If
            Else
                tboxDBName.Text = OpenFile("PhotoViewer : Select the Database File", filter)
                tboxDBName_Validating(sender, New System.ComponentModel.CancelEventArgs)

                ' For Access, the connection string is rebuilt right after a file is picked, so
                ' the string box follows the chosen file.
                btnBuildConnection_Click(sender, e)
            End If
        Catch ex As Exception
            MsgBox("Error in btnDBSelect_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub btnBuildConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuildConnection.Click
        ' This routine attempts to build a connection to the database in question
        Try
            If m_dbType = "" Then
                MsgBox("Please select a database type first.")
                Exit Sub
            End If
            ' This checks the global dbName rather than the text box, so a cancelled file dialog,
            ' which leaves "", stops here with a message.
            If dbName = "" Then
                MsgBox("Please select a valid database.")
                Exit Sub
            End If
            Select Case m_dbType.ToUpper
                Case "ACCESS"
                    ' This uses the Jet 4.0 OLE DB provider, which only loads in 32-bit processes.
                    ' Share Deny None lets other programs open the same .mdb while it is in use.
                    connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbName & ";Mode=ReadWrite|Share Deny None;Persist Security Info=False"
                Case "SQL"
                    connString = BuildSQLConnString()
                Case Else
                    MsgBox("Invalid database type" & ControlChars.Cr & "Please select one from the given list")
                    connString = ""
            End Select
            tboxConnectionString.Text = connString

        Catch ex As Exception
            MsgBox("Error in btnDBSelect_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub btnTestConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click
        ' This routine attempts to test the connection made between the software and database
        Try
            If Not TestConnection() Then
                MsgBox("Error: Invalid Connection String")
                ' A failed test clears the global string but leaves the text box as it was, so the
                ' user can edit it.
                connString = ""
            Else
                MsgBox("Connection successful", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Photo Viewer")
            End If
        Catch ex As Exception
            MsgBox("Error in btnTestConnection_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' This routine handles the actions that take place once the site location shapefile
        ' and the database have been loaded
        Try
            ' Check to see whether user defined a shapefile name
            If sfName = "" Then
                MsgBox("You must specify a shapefile")
                Exit Sub
            End If

            If imageLocation = "" Then
                MsgBox("You must specify the Location for your photos")
                Exit Sub
            End If

            If rbtnStreamBased.Checked Then
                ' SelectedIndex is -1 when nothing is chosen, so stream-based mode needs all seven
                ' field combos set before it continues.
                If WSIndex = -1 Or StreamIndex = -1 Or SegIndex = -1 _
                    Or UnitIndex = -1 Or PhotoIndex = -1 Or xIndex = -1 _
                    Or yIndex = -1 Then

                    MsgBox("One or more fields has not been selected for the shapefile" & Chr(13) & _
                           "You must select them to continue")
                    Exit Sub
                End If
            End If

            ' Test connection
            If Not (TestConnection()) Then
                connString = ""
                tboxConnectionString.Text = ""
                Exit Sub
            End If

            ' Open the shapefile with the user-defined name
            If LCase$(choice) = "disk" Then
                ' This is the only place a layer is added to the map; otherwise shapeLH must
                ' already hold a valid handle.
                shapeLH = m_MapWin.Layers.Add(sfName).Handle
                m_MapWin.Project.Modified = True
            End If

            ' The colour of the top-left pixel of camera.bmp is treated as the background and made
            ' transparent. This only works if that corner pixel is background, not part of the
            ' camera.
            m_MapImage.TransparencyColor = Convert.ToUInt32(m_MapImage.Value(0, 0)) 'sets the point.pic=background color 
            m_MapImage.UseTransparencyColor = True 'figures solid border color on picture so that we can see it against background

            'set the shapefile symbology
            m_MapWin.Layers(shapeLH).PointType = tkPointType.ptUserDefined 'use photo as the point
            m_MapWin.Layers(shapeLH).UserPointType = m_MapImage
            ' A scale factor of 1 draws the camera image at its own pixel size.
            m_MapWin.Layers(shapeLH).LineOrPointSize = 1 'controls the scale factor of the point size
            ' The legend shows the camera icon rather than the default point symbol.
            m_MapWin.Layers(shapeLH).Icon = m_LegendIcon 'since photos+shapefile return same.pic
            ' The tag marks this layer as the photo viewer's layer.
            m_MapWin.Layers(shapeLH).Tag = "PhotoViewerShpfl"

            'Zooms to the newly created layer
            m_MapWin.Layers(shapeLH).ZoomTo()
            m_MapWin.Refresh()
            m_MapWin.View.UnlockLegend()

            'to open the photoviewer or viewer2 form based whether the database relates
            'to site locations or streams
            Select Case viewType
                Case "photoviewer"
                    'Destroy an existing PhotoViewer form, if one exists and it is open
                    If (Not (fPhotoViewer Is Nothing)) Then
                        fPhotoViewer.Close()
                        fPhotoViewer.Dispose()
                        fPhotoViewer = Nothing
                    End If
                    ' Any earlier viewer of the same kind is closed and disposed first, so only
                    ' one is open at a time.
                    fPhotoViewer = New frmPhotoViewer
                Case "viewer2"
                    'Destroy an existing PhotoViewer 2 form, if one exists and it is open
                    If (Not (fViewer2 Is Nothing)) Then
                        fViewer2.Close()
                        fViewer2.Dispose()
                        fViewer2 = Nothing
                    End If
                    fViewer2 = New frmViewer2
            End Select

            ' ifOpened tells callers whether setup finished; every early exit and the catch leave
            ' it False.
            ifOpened = True
            Me.Close()
        Catch ex As Exception
            MsgBox("Error in btnOK_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
            ' The form still closes after an error, with ifOpened False.
            ifOpened = False
        End Try

        Me.Close()
    End Sub

    '/**********************************************************************************
    'Function: Private sub btnCancel_Click(sender as Object, e as System.EventArgs)
    'Purpose:  This function shuts down everything, so to speak, when the cancel
    '          button is used on the form.
    '**********************************************************************************/
    ' This routine handles the actions that take place upon pressing the Cancel Button
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Resetting the handle means a later setup looks up the layer again instead of reusing
            ' a stale one.
            shapeLH = -1
            ifOpened = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Error in btnDBSelect_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

#End Region

#Region "Loading Fields"

    Private Sub rbtnLocationBased_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnLocationBased.CheckedChanged
        ' This routine handles the user's choice to use the Low Resolution Photoviewer

        If rbtnLocationBased.Checked Then
            ' The designer sets rbtnLocationBased.Checked = True inside InitializeComponent, and
            ' Handles wiring is already active by then. So this branch runs during construction,
            ' and viewType starts as "photoviewer" with the field group disabled.
            viewType = "photoviewer"
            gbImageInfo.Enabled = False

            ' Every index goes back to -1 so a later switch to stream-based mode fails the
            ' completeness check in btnOK_Click until all seven fields are picked again.
            WSIndex = -1
            StreamIndex = -1
            SegIndex = -1
            UnitIndex = -1
            PhotoIndex = -1
            xIndex = -1
            yIndex = -1
        End If

    End Sub

    Private Sub rbtnStreamBased_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnStreamBased.CheckedChanged

        ' This routine handles the user's choice to use the Photoviewer that uses Watershed, 
        ' Stream, Segment, and Unit as well as the high resolution photos

        If rbtnStreamBased.Checked Then
            viewType = "viewer2"
            gbImageInfo.Enabled = True
            If tboxShapefilePath.Text <> "" Then
                LoadFields()
            End If
        End If

    End Sub

    '-------------------------------------------------------------------
    'Below are the field combo boxes.
    'Each one assigns the selected index to the corresponding global variable
    '-------------------------------------------------------------------

    Private Sub cboxWatershedField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxWatershedField.SelectedIndexChanged
        Try
            WSIndex = cboxWatershedField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxWatershedField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxStreamField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxStreamField.SelectedIndexChanged
        Try
            StreamIndex = cboxStreamField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxStreamField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxSegmentField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxSegmentField.SelectedIndexChanged
        Try
            SegIndex = cboxSegmentField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxSegmentField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxUnitField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxUnitField.SelectedIndexChanged
        Try
            UnitIndex = cboxUnitField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxUnitField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxPhotoField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxPhotoField.SelectedIndexChanged
        Try
            PhotoIndex = cboxPhotoField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxPhotoField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxXCoordField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxXCoordField.SelectedIndexChanged
        Try
            xIndex = cboxXCoordField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxXCoordField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

    Private Sub cboxYCoordField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxYCoordField.SelectedIndexChanged
        Try
            yIndex = cboxYCoordField.SelectedIndex
        Catch ex As Exception
            MsgBox("Error in cboxYCoordField_SelectedIndexChanged()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub

#End Region

#Region "Helper Functions"
    Private Function TestConnection() As Boolean
        ' Tests the connection string
        Try
            ' A Boolean function that never assigns its result returns False. So an exception here
            ' also counts as a failed connection.
            If Len(tboxConnectionString.Text) = 0 Then
                TestConnection = False
            ElseIf cboxDBType.Text = "" Then
                TestConnection = False
            ElseIf Not globalFunctions.CheckConnection(tboxConnectionString.Text, cboxDBType.Text) Then
                TestConnection = False
            Else
                TestConnection = True
            End If
        Catch ex As Exception
            MsgBox("Error in TestConnection()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Function

    Private Function OpenFile(ByVal title As String, ByVal filter As String) As String
        ' This function opens the window to search for files given by the title and filter
        Try
            Dim dlg As New OpenFileDialog
            dlg.Filter = filter
            dlg.Title = title
            dlg.ShowDialog()
            ' FileName is "" when the dialog is cancelled, and callers receive that empty string.
            OpenFile = dlg.FileName
        Catch ex As Exception
            MsgBox("Error in OpenFile_Click()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
            OpenFile = ""
        End Try
    End Function

    ''' <summary>
    ''' Each combo box lists the fields in shapefile order, so a combo's SelectedIndex is also the
    ''' field's index in the shapefile. The index globals depend on this, so the combos must not be
    ''' sorted or filtered. Clearing them first keeps fields from a previously chosen shapefile out
    ''' of the lists.
    ''' </summary>
    Private Sub LoadFields()
        'Load the column names from the shape file
        Dim fldName As String
        Dim i As Integer
        Dim m_MWShape As New MapWinGIS.Shapefile
        Dim opened As Boolean

        Try
            ' Clear the combo box
            cboxWatershedField.Items.Clear()
            cboxStreamField.Items.Clear()
            cboxSegmentField.Items.Clear()
            cboxUnitField.Items.Clear()
            cboxPhotoField.Items.Clear()
            cboxXCoordField.Items.Clear()
            cboxYCoordField.Items.Clear()

            ' Open the shapefile
            opened = m_MWShape.Open(tboxShapefilePath.Text)

            ' Verify that the shapefile opened successfully
            If opened = False Then
                ' If the open fails, the combos stay empty, so every field index remains -1 and
                ' stream-based OK is refused.
                MsgBox("Error opening " & tboxShapefilePath.Text)
                Exit Sub
            End If

            ' Go through the shapefile and collect the working number of fields
            For i = 0 To m_MWShape.NumFields - 1
                ' Get the field name
                fldName = m_MWShape.Field(i).Name
                ' Add the field item to the combo boxes
                cboxWatershedField.Items.Add(fldName)
                cboxStreamField.Items.Add(fldName)
                cboxSegmentField.Items.Add(fldName)
                cboxUnitField.Items.Add(fldName)
                cboxPhotoField.Items.Add(fldName)
                cboxXCoordField.Items.Add(fldName)
                cboxYCoordField.Items.Add(fldName)
            Next i
            m_MWShape.Close()

        Catch ex As Exception
            MsgBox("Error in LoadFields()" & ControlChars.Cr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmDBConnection")
        End Try
    End Sub
#End Region


End Class
