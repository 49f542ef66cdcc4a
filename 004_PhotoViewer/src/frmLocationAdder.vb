' Adds a new photo location as a point in the PhotoViewer shapefile at sfName.
' frmLocationAdder_PreLoad resets the form and turns off the viewer's buttons. The user types a
' name, which is checked against the shapefile without regard to case. X and Y are then typed in,
' or picked on the map: cbtnGISFromMap_Click saves the map cursor and sets addingLoc, and
' setGISCoordinate restores the cursor and fills in the boxes. cbtnAddLocation_Click checks the
' Photos table and, for a name with no photos, requires a photo through frmPhotoAdder. It then
' appends the point with its attributes, rebuilds the map layer and refreshes the viewer.
Option Strict Off
Option Explicit On
Imports System.IO

Public Class frmLocationAdder

    ''' <summary>
    ''' ID written into the shapefile's LOC_ID field by the last add: a new ID for a name with no
    ''' photos, otherwise the ID found in Photos for that name.
    ''' </summary>
    Public LocationID As Integer
    ''' <summary>
    ''' Coordinates of the last added point; setGISCoordinate's parameters share these names but do
    ''' not change these fields.
    ''' </summary>
    Public XCoord As Double
    Public YCoord As Double
    ''' <summary>
    ''' Map cursor mode and cursor saved by cbtnGISFromMap_Click; setGISCoordinate puts them back
    ''' after a point is picked.
    ''' </summary>
    Public oldCursorMode As Integer
    Public oldCursor As Integer
    ''' <summary>
    ''' Name carried between the map-pick step and the add; frmLocationAdder_PreLoad resets it to an
    ''' empty string and Load copies it into the name box.
    ''' </summary>
    Public locName As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmLocationAdder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Runs the name check on load so that a name already in the box is tested against the
            ' shapefile; an empty name just passes.
            tboxLocDescription.Text = locName
            tboxLocDescription_Validating(sender, New System.ComponentModel.CancelEventArgs)
        Catch ex As Exception
            MsgBox("Error in frmLocationAdder_Load()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub

#Region "frmLocationAdder_Closed event code"
    Private Sub frmLocationAdder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' Undoes what frmLocationAdder_PreLoad and the add flow did to the viewer: the form
            ' stops being owned and the four viewer buttons are turned back on, whether the form
            ' closed after an add or a cancel.
            fPhotoViewer.RemoveOwnedForm(fLocationAdder)
            fPhotoViewer.cbtnAddLoc.Enabled = True
            fPhotoViewer.cbtnAddPhoto.Enabled = True
            fPhotoViewer.cbtnLocComments.Enabled = True
            fPhotoViewer.cbtnPhotoComments.Enabled = True

        Catch ex As Exception
            MsgBox("Error in frmLocationAdder_Load()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxLocDescription_KeyPress event code"
    Private Sub tboxLocDescription_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxLocDescription.KeyPress
        Try
            ' KeyPress fires before the typed key reaches Text, so this test sees the box as it
            ' was before the key.
            If tboxLocDescription.Text <> "" Then
                ' A name unlocks the coordinate boxes, labels, frame, map button and check box,
                ' all of which frmLocationAdder_PreLoad turned off; the white background replaces
                ' the form-colored look given while disabled.
                tboxXCoordinate.Enabled = True
                tboxXCoordinate.BackColor = Color.White
                tboxYCoordinate.Enabled = True
                tboxYCoordinate.BackColor = Color.White
                cbtnGISFromMap.Enabled = True
                ckboxLocExists.Enabled = True
                lblXCoordinate.Enabled = True
                lblYCoordinate.Enabled = True
                frameGISCoordinates.Enabled = True

                Select Case e.KeyChar
                    Case ControlChars.Cr
                        ' Enter runs the same duplicate check as leaving the box. The
                        ' CancelEventArgs made here is dropped, so a rejected name is cleared but
                        ' focus is not held.
                        tboxLocDescription_Validating(tboxLocDescription, New System.ComponentModel.CancelEventArgs)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Error in tboxLocDescription_KeyPress()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxLocDescription_Validating() event code"
    ''' <summary>
    ''' Rejects a name already in the shapefile. Field 1 of every record is compared in lower case,
    ''' so "Dock" matches a stored "dock". On a match the box is cleared, focus is kept by e.Cancel,
    ''' and the file is closed before returning.
    ''' </summary>
    Private Sub tboxLocDescription_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxLocDescription.Validating
        Try
            Dim i As Integer
            Dim newLocName As String
            newLocName = tboxLocDescription.Text
            Dim shpFile As MapWinGIS.Shapefile = New MapWinGIS.Shapefile
            If tboxLocDescription.Text <> "" Then
                shpFile.Open(sfName)
                For i = 0 To shpFile.NumShapes - 1
                    If LCase(newLocName) = (LCase(shpFile.CellValue(1, i))) Then
                        MsgBox("That location already exists in this Shapefile")
                        tboxLocDescription.Text = ""
                        e.Cancel = True
                        shpFile.Close()
                        Exit Sub
                    End If
                Next
                shpFile.Close()
                ' A unique name moves focus to the map-pick button, the next step in the form's
                ' order.
                cbtnGISFromMap.Focus()
                e.Cancel = False
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            MsgBox("Error in frmLocationAdder_Load()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "cbtnGISFromMap_Click() event code"
    Private Sub cbtnGISFromMap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnGISFromMap.Click
        Try
            ' Kept in locName so the typed name comes back through Load if the form is loaded
            ' again while the map is used.
            locName = tboxLocDescription.Text
            m_MapWin.Layers.CurrentLayer = shapeLH
            ' The viewer is minimized so that the map is reachable, and the toolbar's PhotoViewer
            ' button stays off while a point is being picked.
            fPhotoViewer.WindowState = FormWindowState.Minimized
            m_MapWin.Toolbar.ButtonItem("PhotoViewer").Enabled = False            'Show disabled photoviewer button on mapwin toolbar
            ' The current mode and cursor are saved before the change; setGISCoordinate restores
            ' them. cmNone leaves the map with no pan or zoom tool while the arrow cursor is
            ' shown.
            oldCursorMode = m_MapWin.View.CursorMode
            oldCursor = m_MapWin.View.MapCursor
            m_MapWin.View.CursorMode = MapWinGIS.tkCursorMode.cmNone
            m_MapWin.View.MapCursor = MapWinGIS.tkCursor.crsrArrow
            ' addingLoc marks that a location is being placed; it stays True until the add
            ' finishes or fails.
            addingLoc = True
        Catch ex As Exception
            MsgBox("Error in cbtnGISFromMap_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxXCoordinate_KeyPress event code"
    Private Sub tboxXCoordinate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxXCoordinate.KeyPress
        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    ' Enter validates X and then moves on to Y, the same order as the form's
                    ' layout.
                    tboxXCoordinate_Validating(tboxXCoordinate, New System.ComponentModel.CancelEventArgs)
                    tboxYCoordinate.Focus()
            End Select
        Catch ex As Exception
            MsgBox("Error in tboxXCoordinate_KeyPress()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxXCoordinate_Validating() event code"
    ''' <summary>
    ''' Accepts empty text, or text IsNumeric allows, rounded to 4 decimals: "12.345678" becomes
    ''' "12.3457". Non-numeric text such as "abc" gives a message, is cleared, and keeps focus.
    ''' </summary>
    Private Sub tboxXCoordinate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxXCoordinate.Validating
        Try
            Dim testNumeric As Double
            If tboxXCoordinate.Text <> "" Then
                If IsNumeric(tboxXCoordinate.Text) Then
                    testNumeric = CDbl(tboxXCoordinate.Text)
                    testNumeric = System.Math.Round(testNumeric, 4)
                    tboxXCoordinate.Text = testNumeric.ToString
                    ' The Add button is turned on only when both boxes hold text, so filling X
                    ' alone leaves it off until Y is entered.
                    If tboxYCoordinate.Text <> "" Then
                        cbtnAddLocation.Enabled = True
                    Else
                        cbtnAddLocation.Enabled = False
                    End If
                    e.Cancel = False
                Else
                    MsgBox("Please enter a numeric value.")
                    tboxXCoordinate.Text = ""
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            MsgBox("Error in tboxXCoordinate_Validating()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxYCoordinate_KeyPress() event code"
    Private Sub tboxYCoordinate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxYCoordinate.KeyPress
        Try
            Select Case e.KeyChar
                Case ControlChars.Cr
                    ' After Enter, focus moves to Add only if validation left it enabled, that is
                    ' when X is also filled.
                    tboxYCoordinate_Validating(sender, New System.ComponentModel.CancelEventArgs)
                    If cbtnAddLocation.Enabled Then
                        cbtnAddLocation.Focus()
                    End If
            End Select
        Catch ex As Exception
            MsgBox("Error in tboxYCoordinate_KeyPress()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "tboxYCoordinate_Validating() event code"
    ''' <summary>
    ''' Same rules as the X box: a number is rounded to 4 decimals and the Add button waits for X
    ''' text.
    ''' </summary>
    Private Sub tboxYCoordinate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tboxYCoordinate.Validating
        Try
            Dim testNumeric As Double
            If tboxYCoordinate.Text <> "" Then
                If IsNumeric(tboxYCoordinate.Text) Then
                    testNumeric = CDbl(tboxYCoordinate.Text)
                    testNumeric = System.Math.Round(testNumeric, 4)
                    tboxYCoordinate.Text = testNumeric.ToString
                    If tboxXCoordinate.Text <> "" Then
                        cbtnAddLocation.Enabled = True
                    Else
                        cbtnAddLocation.Enabled = False
                    End If
                    e.Cancel = False
                Else
                    MsgBox("Please enter a numeric value.")
                    tboxYCoordinate.Text = ""
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            MsgBox("Error in tboxYCoordinate_Validating()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "cbtnAddLocation_Click event code"
    Private Sub cbtnAddLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnAddLocation.Click
        ' Name, then X, then Y are checked in turn, and the first one missing ends the click. Text
        ' that Double.Parse cannot read throws and falls through to the Catch, which shows the
        ' joint X and Y message.
        If tboxLocDescription.Text = "" Then
            MsgBox("Please enter a location.", MsgBoxStyle.Information, "Please Enter Location")
            Exit Sub
        Else
            Try
                If (tboxXCoordinate.Text = "") Or (Double.Parse(tboxXCoordinate.Text) <> CDbl(tboxXCoordinate.Text)) Then
                    MsgBox("Please enter a valid X coordinate or click 'Get Coordinates from Map'.", MsgBoxStyle.Information, "Enter Valid Coordinate")
                    Exit Sub
                Else
                    If (tboxYCoordinate.Text = "") Or (Double.Parse(tboxYCoordinate.Text) <> CDbl(tboxYCoordinate.Text)) Then
                        MsgBox("Please enter a valid Y coordinate or click 'Get Coordinates from Map'.", MsgBoxStyle.Information, "Enter Valid Coordinate")
                        Exit Sub
                    Else
                        'Continue Adding Location
                    End If
                End If
            Catch
                MsgBox("Please enter valid X and Y coordinates or click 'Get Coordinates from Map'.", MsgBoxStyle.Information, "Enter Valid Coordinate")
                Exit Sub
            End Try
        End If

        Dim reply As Boolean
        Dim shpFName As String
        Dim i As Integer
        Dim locID As Integer
        Dim shapeIcon As System.Drawing.Icon
        Dim newShape As MapWinGIS.Shape
        Dim shpFile As MapWinGIS.Shapefile
        Dim shpPoint As MapWinGIS.Point

        Dim imgPointType As MapWinGIS.Image
        Dim shpFileDirName As String
        Dim numShpfile As Integer
        Dim retVal As Boolean
        Dim shpPartFName As String

        Try
            newShape = New MapWinGIS.Shape()
            shpPoint = New MapWinGIS.Point()
            shpFile = New MapWinGIS.Shapefile()

            shpFileDirName = ""

            imgPointType = New MapWinGIS.Image()
            ' From here addingLoc is True, and every exit below sets it back to False, including
            ' the Catch.
            addingLoc = True
            Dim tempXCoord As Double
            Dim tempYCoord As Double
            tempXCoord = CDbl(tboxXCoordinate.Text)
            tempYCoord = CDbl(tboxYCoordinate.Text)
            XCoord = tempXCoord
            YCoord = tempYCoord
            If ckboxLocExists.CheckState = CheckState.Checked Then
                reply = True
            Else
                reply = False
            End If
            locName = tboxLocDescription.Text
            ' The duplicate-name check runs again against the file as it stands at the time of the
            ' click; a match closes the file and stops the add.
            shpFile.Open(sfName)
            For i = 0 To shpFile.NumShapes - 1
                If LCase(locName) = (LCase(shpFile.CellValue(1, i))) Then
                    shpFName = Path.GetFileNameWithoutExtension(sfName) & ".shp"
                    MsgBox("That Location Name already exists in the Shapefile: " & shpFName)
                    shpFile.Close()
                    addingLoc = False
                    Exit Sub
                End If
            Next
            ' LocDT is created the first time and emptied on later runs; LDTOpen records that it
            ' exists.
            If LDTOpen = False Then
                LocDT = New DataTable
                LDTOpen = True
            Else
                LocDT.Clear()
            End If
            ' The name goes into a double-quoted literal with each quote doubled, so a name with a
            ' quote character in it, such as Bob"s, becomes "Bob""s".
            dbQuery = "select Location_ID,Photo_ID,X_Coordinate,Y_Coordinate from Photos where Location_Description = """ & Replace(locName, """", """""") & """ order by Location_ID, Photo_ID"
            LocDT = OpenTable("locDT", dbQuery, connString)
            ' No photo rows for the name means a new location, which needs a fresh Location_ID and
            ' a first photo.
            If LocDT.Rows.Count = 0 Then
                reply = False
                LocDT.Clear()
                dbQuery = "select distinct Location_ID from Photos order by Location_ID"
                LocDT = OpenTable("locDT", dbQuery, connString)
                ' The IDs are sorted ascending, so the last row holds the highest ID and the new
                ' location gets one more; with IDs 1, 2 and 7 it gets 8, and with no rows 1.
                If LocDT.Rows.Count > 0 Then
                    locID = LocDT.Rows(LocDT.Rows.Count - 1).Item("Location_ID") + 1
                Else
                    locID = 1
                End If
                LocationID = locID
                LocDT.Clear()
            Else
                reply = True
                ' The rows are ordered by Location_ID, so the last row's ID is the one kept: rows
                ' with IDs 3, 3, 5 give locID 5.
                For i = 0 To LocDT.Rows.Count - 1
                    locID = LocDT.Rows(i).Item("Location_ID")
                    LocationID = locID
                    LocDT.Rows(i).Item("X_Coordinate") = tempXCoord
                    LocDT.Rows(i).Item("Y_Coordinate") = tempYCoord
                Next
                LocDT.Clear()
            End If
            ' A new location opens frmPhotoAdder as a modal dialog. photoAdded, cleared by
            ' frmLocationAdder_PreLoad, decides afterwards whether the add goes on or stops with a
            ' message.
            If reply = False Then
                Dim adder As New frmPhotoAdder
                fPhotoAdder = adder
                Me.AddOwnedForm(fPhotoAdder)
                addFrom = "adder"
                ' The photo form is prepared with frmPhotoAdder_PreLoad before ShowDialog, and
                ' addFrom is set to "adder" first.
                fPhotoAdder.frmPhotoAdder_PreLoad()
                fPhotoAdder.ShowDialog()
                ' Closing clears fPhotoAdder; a dialog is disposed by its caller.
                adder.Dispose()
                ' The viewer buttons are turned off again after the dialog returns, so they stay
                ' off while this form is open.
                fPhotoViewer.cbtnAddLoc.Enabled = False
                fPhotoViewer.cbtnAddPhoto.Enabled = False
                fPhotoViewer.cbtnLocComments.Enabled = False
                fPhotoViewer.cbtnPhotoComments.Enabled = False
                ' frmPhotoAdder_Closed has already cleared fPhotoAdder; Mono's RemoveOwnedForm,
                ' unlike .NET's, throws on Nothing.
                If Not fPhotoAdder Is Nothing Then Me.RemoveOwnedForm(fPhotoAdder)
                fPhotoAdder = Nothing
                If photoAdded = False Then
                    MsgBox("An image was not added, Unable to add New Location: " & locName)
                    shpFile.Close()
                    addingLoc = False
                    Exit Sub
                End If
            End If
            ' The point is appended after the last shape. With 12 shapes, numShpfile is 12, the
            ' new shape takes index 12, and the four attribute writes use that same row.
            shpFile.StartEditingShapes()
            numShpfile = shpFile.NumShapes
            newShape = New MapWinGIS.Shape()
            newShape.Create(MapWinGIS.ShpfileType.SHP_POINT)
            shpPoint = New MapWinGIS.Point()
            shpPoint.x = tempXCoord
            shpPoint.y = tempYCoord
            retVal = newShape.InsertPoint(shpPoint, 0)
            retVal = shpFile.EditInsertShape(newShape, numShpfile)
            i = numShpfile
            ' Attribute columns are found by field name through FindSFIndex, while the duplicate
            ' checks read field 1 by position.
            retVal = shpFile.EditCellValue(FindSFIndex("LOC_ID"), i, locID)
            retVal = shpFile.EditCellValue(FindSFIndex("LOC_NAME"), i, locName)
            retVal = shpFile.EditCellValue(FindSFIndex("X_COORD"), i, tempXCoord)
            retVal = shpFile.EditCellValue(FindSFIndex("Y_COORD"), i, tempYCoord)
            ' Both the shape and table edits are saved to disk before the file is closed, so the
            ' layer rebuilt below reads the new point.
            retVal = shpFile.StopEditingShapes(True)
            retVal = shpFile.StopEditingTable(True)
            shpFile.StopEditingShapes(True, True)
            retVal = shpFile.Close()
            shpFile = Nothing
            newShape = Nothing
            shpPoint = Nothing
            shpFName = Path.GetFileNameWithoutExtension(sfName)
            shpFileDirName = Path.GetDirectoryName(sfName)
            ' Dir with a pattern returns the first file with the shapefile's base name, and each
            ' Dir() call returns the next one until it returns an empty string. The .sbx and .sbn
            ' spatial index files are deleted because they no longer match the edited shapes.
            shpPartFName = Dir(Path.Combine(shpFileDirName, shpFName & ".*"))
            Do Until shpPartFName = ""
                Select Case LCase(Path.GetExtension(shpPartFName))
                    Case ".sbx"
                        Kill(Path.Combine(shpFileDirName, shpPartFName))
                    Case ".sbn"
                        Kill(Path.Combine(shpFileDirName, shpPartFName))
                End Select
                shpPartFName = Dir()
            Loop
            ' The layer is taken off the map and added again from the file so that it shows the
            ' new point. With no valid handle, every layer whose FileName equals sfName is
            ' removed. The new handle is kept in shapeLH.
            If shapeLH >= 0 Then
                m_MapWin.Layers.Remove(shapeLH)
            Else
                For i = 0 To m_MapWin.Layers.NumLayers - 1
                    If sfName = m_MapWin.Layers.Item(i).FileName Then
                        m_MapWin.Layers.Remove(i)
                    End If
                Next
            End If
            shapeLH = m_MapWin.Layers.Add(sfName).Handle
            m_MapWin.Project.Modified = True
            ' The legend is locked while the layer's symbols are set and is unlocked after the
            ' refresh.
            m_MapWin.View.LockLegend()
            Dim icnv As ImageConverter = New ImageConverter
            ' The camera bitmap and icon are read from resources embedded with this form's type.
            ' The top-left pixel's value becomes the transparent color, so that background does
            ' not show on the map.
            imgPointType.Picture = icnv.ImageToIPictureDisp(New Bitmap(Me.GetType(), "camera.bmp"))
            shapeIcon = New System.Drawing.Icon(Me.GetType(), "camera.ico")
            imgPointType.TransparencyColor = System.Convert.ToUInt32(imgPointType.Value(0, 0))
            imgPointType.UseTransparencyColor = True
            ' The point layer is drawn with the camera image instead of a built-in marker.
            m_MapWin.Layers.Item(shapeLH).PointType = MapWinGIS.tkPointType.ptUserDefined
            m_MapWin.Layers.Item(shapeLH).UserPointType = imgPointType
            m_MapWin.Layers.Item(shapeLH).LineOrPointSize = 1
            m_MapWin.Layers.Item(shapeLH).Icon = shapeIcon
            m_MapWin.Refresh()
            m_MapWin.View.UnlockLegend()
            ' The tag marks this layer as the PhotoViewer shapefile layer.
            m_MapWin.Layers.Item(shapeLH).Tag = "PhotoViewerShpfl"
            ' The viewer rebuilds its location list, shows the new count, and selects the new
            ' name.
            fPhotoViewer.LoadLocations()
            fPhotoViewer.lblNumLocations.Text = fPhotoViewer.Locations.Count.ToString
            fPhotoViewer.cboxLocations.Text = locName
            addingLoc = False
            ' Mono's Close validates every box, and the name now stands in the shapefile.
            tboxLocDescription.CausesValidation = False
            Me.Close()
        Catch ex As Exception
            ' retVal starts False, so an exception thrown before any editing call also shows the
            ' shapefile's last error, and the file is closed.
            addingLoc = False
            If Not retVal Then
                MsgBox(shpFile.ErrorMsg(shpFile.LastErrorCode))
                shpFile.Close()
            End If
            MsgBox("Error in cbtnAddLocation_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
#Region "cbtnCancel_Click event code"
    Private Sub cbtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnCancel.Click
        Try
            ' Cancel only closes the form; the Closed handler gives the viewer back its buttons.
            Me.Close()
        Catch ex As Exception
            MsgBox("Error in cbtnCancel_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Must be called before the form is shown. It resets locName and photoAdded, locks the
    ''' coordinate controls until a name is typed, and turns off the viewer's four buttons, which
    ''' the Closed handler turns back on.
    ''' </summary>
    Public Sub frmLocationAdder_PreLoad()
        Try
            locName = ""
            photoAdded = False
            tboxXCoordinate.Enabled = False
            ' The boxes take the form's background color while disabled; the name KeyPress handler
            ' sets them back to white.
            tboxXCoordinate.BackColor = BackColor
            tboxYCoordinate.Enabled = False
            tboxYCoordinate.BackColor = BackColor
            lblXCoordinate.Enabled = False
            lblYCoordinate.Enabled = False
            frameGISCoordinates.Enabled = False

            cbtnAddLocation.Enabled = False
            cbtnGISFromMap.Enabled = False
            ckboxLocExists.Enabled = False
            fPhotoViewer.cbtnAddLoc.Enabled = False
            fPhotoViewer.cbtnAddPhoto.Enabled = False
            fPhotoViewer.cbtnLocComments.Enabled = False
            fPhotoViewer.cbtnPhotoComments.Enabled = False
        Catch ex As Exception
            MsgBox("Error in frmLocationAdder_PreLoad()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
    ''' <summary>
    ''' Takes a point picked on the map. The saved cursor mode and cursor are restored first, and
    ''' each value then goes through its box's validation, so it is rounded to 4 decimals and the
    ''' Add button is turned on once both boxes are filled.
    ''' </summary>
    Public Sub setGISCoordinate(ByVal XCoord As Double, ByVal YCoord As Double)
        Try
            m_MapWin.View.CursorMode = oldCursorMode
            m_MapWin.View.MapCursor = oldCursor
            ' The Double is written straight into Text, which Option Strict Off allows through an
            ' implicit conversion.
            tboxXCoordinate.Text = XCoord
            tboxXCoordinate_Validating(tboxXCoordinate, New System.ComponentModel.CancelEventArgs)
            tboxYCoordinate.Text = YCoord
            tboxYCoordinate_Validating(tboxYCoordinate, New System.ComponentModel.CancelEventArgs)

            ' The form's cursor is reset to the arrow once the coordinates are filled in.
            fLocationAdder.Cursor = System.Windows.Forms.Cursors.Arrow
        Catch ex As Exception
            MsgBox("Error in setGISCoordinate()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmLocationAdder")
        End Try
    End Sub
End Class
