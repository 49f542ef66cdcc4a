''' <summary>
''' Collects a description, an image path and optional details for one new photo at one location,
''' then appends it to the Photos table. frmPhotoAdder_PreLoad has to run before the form loads: it
''' disables the Photo Viewer's buttons and sets the location name that Load shows, and
''' frmPhotoAdder_Closed re-enables those buttons. Pressing Enter in either text box runs that box's
''' Validating handler, and those two handlers are the only places that enable Add. Add takes the
''' location's ID and coordinates from the shapefile, or from the calling form per addFrom, copies
''' the image into imageLocation, saves a row and closes.
''' </summary>
Public Class frmPhotoAdder

    ''' <summary>
    ''' Filled only by frmPhotoAdder_PreLoad; Load copies it into lblLocationName, whose text
    ''' cbtnAdd_Click later uses to find the location.
    ''' </summary>
    Private LocationName As String

    Private Sub frmPhotoAdder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblLocationName.Text = LocationName
            ' Add starts disabled so that a photo cannot be saved before a description and an
            ' existing file are both given.
            cbtnAdd.Enabled = False

        Catch ex As Exception

            MsgBox("Error in frmPhotoAdder_Load()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub


    Private Sub frmPhotoAdder_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try

            ' Runs on every close, whether from Add, Cancel or the window's close box, so the
            ' viewer buttons turned off in PreLoad are always turned back on.
            globalVariables.fPhotoViewer.RemoveOwnedForm(globalVariables.fPhotoAdder)
            globalVariables.fPhotoAdder = Nothing
            globalVariables.fPhotoViewer.cbtnAddLoc.Enabled = True
            globalVariables.fPhotoViewer.cbtnAddPhoto.Enabled = True
            globalVariables.fPhotoViewer.cbtnLocComments.Enabled = True
            globalVariables.fPhotoViewer.cbtnPhotoComments.Enabled = True

        Catch ex As Exception
            MsgBox("Error in frmPhotoAdder_Closed()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Private Sub tboxDescription_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxDescription.KeyPress
        Try
            Select Case e.KeyChar
                Case ChrW(Keys.Return)
                    ' Runs the validation at once with a fresh CancelEventArgs, so the Add
                    ' button's state updates without the user leaving the box.
                    Call tboxDescription_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End Select

        Catch ex As Exception
            MsgBox("Error in tboxDescription_KeyPress()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Private Sub tboxDescription_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
          tboxDescription.Validating
        'enables the Add button when a description is given and the photo file exists
        Try
            ' With an empty description nothing changes here; cbtnAdd_Click checks the description
            ' again.
            If Not tboxDescription.Text = "" Then
                ' Dir$ returns an empty string when no file matches the path, so the second test
                ' checks that the file exists.
                If Not tboxFileName.Text = "" And Not (Dir$(tboxFileName.Text)) = "" Then
                    cbtnAdd.Enabled = True
                Else
                    cbtnAdd.Enabled = False
                End If
                e.Cancel = False
            End If

        Catch ex As Exception
            MsgBox("Error in tboxDescription_Validating()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub


    Private Sub tboxFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tboxFileName.KeyPress
        Try
            Select Case e.KeyChar
                Case ChrW(Keys.Return)
                    Call tboxFileName_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End Select

        Catch ex As Exception

            MsgBox("Error in tboxFileName_KeyPress()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Private Sub tboxFileName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _
            tboxFileName.Validating
        'makes sure a filename is given and that it exists; if it doesn't then a warning displays and
        'the textbox value is cleared
        'if the file is good and the description is good then the cbtnAdd enabled is changed from
        'False to True
        Try

            If Not tboxFileName.Text = "" Then
                ' A missing file clears the box and disables Add; Exit Sub skips the description
                ' check.
                If Not System.IO.File.Exists(tboxFileName.Text) Then
                    MsgBox("The specified file doesn't exist. Please verify the spelling, or click the folder icon to browse for a file.", MsgBoxStyle.Information, "File Doesn't Exist")
                    tboxFileName.Text = ""
                    cbtnAdd.Enabled = False
                    Exit Sub
                Else
                    If Not tboxDescription.Text = "" Then
                        cbtnAdd.Enabled = True
                    Else
                        cbtnAdd.Enabled = False
                        'if tboxDescription has no value
                        cbtnCancel.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Error in tboxFileName_Validating()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Private Sub cbtnBrowseAddPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtnBrowseAddPhoto.Click
        Try
            ' Clearing FileName keeps the dialog from offering the previous choice.
            opendlgOpenAdder.FileName = ""
            opendlgOpenAdder.Title = "PhotoViewer:Choose The Photo to Add..."
            opendlgOpenAdder.Filter = "Image Files (*.bmp,*.jpg,*.jpeg, *.gif)|*.bmp;*.jpg;*.jpeg;*.gif|All Files (*.*)|*.*"

            ' On Cancel the path is emptied and revalidated; with an empty path the validation
            ' returns without changing anything.
            If opendlgOpenAdder.ShowDialog() = DialogResult.Cancel Then
                tboxFileName.Text = ""
                Call tboxFileName_Validating(sender, New System.ComponentModel.CancelEventArgs)
                Exit Sub
            End If

            ' A browsed path goes through the same validation as a typed one.
            tboxFileName.Text = opendlgOpenAdder.FileName
            Call tboxFileName_Validating(sender, New System.ComponentModel.CancelEventArgs)

        Catch ex As Exception
            MsgBox("Error in cbtnBrowseAddPhoto_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Private Sub cbtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtnAdd.Click

        ' These checks run before any shapefile or database work, each one stopping with a
        ' message, because the button's enabled state is set only on Enter or when a box is
        ' validated.
        If tboxDescription.Text = "" Then  'checks to see if there is a value in the tboxDescription textbox
            MsgBox("Please enter a brief description for this photo.", MsgBoxStyle.Information, "Enter a Description")
            Exit Sub
        End If

        If tboxFileName.Text = "" Then   'checks to see if there is a value in the tboxFileName textbox
            MsgBox("Please enter a filename or click the folder icon to browse for a file.", MsgBoxStyle.Information, "Enter a Filename")
            Exit Sub
        End If

        If Dir$(tboxFileName.Text) = "" Then  'check to see if file exists
            MsgBox("The specified file doesn't exist. Please verify the spelling, or click the folder icon to browse for a file.", MsgBoxStyle.Information, "File Doesn't Exist")
            Exit Sub
        End If

        Dim existingFileName As String
        Dim LocID As Integer
        Dim icnt, PID As Integer
        Dim LocName As String
        Dim SFLocIndex As Integer = -1
        Dim SFLocIDindex As Integer = -1
        Dim Prow As System.Data.DataRow
        Dim NewNotes As String
        Dim NewDirection As String
        Dim NewFileName As String
        Dim sf As New MapWinGIS.Shapefile

        Dim NewXC As Double
        Dim SFXCoordIndex As Integer = -1
        Dim NewYC As Double
        Dim SFYCoordIndex As Integer = -1

        Try
            LocID = 0
            NewXC = 0
            NewYC = 0
            ' photoAdded becomes True only after the row is saved; any exception below leaves it
            ' False.
            globalVariables.photoAdded = False     'initialize to show unsuccessful add 
            LocName = lblLocationName.Text
            sf = New MapWinGIS.Shapefile
            sf.Open(sfName)
            ' Field positions are looked up by name; -1 means the field is not in the shapefile.
            SFLocIndex = FindSFIndex("Loc_Name")
            If SFLocIndex = -1 Then
                MsgBox("ShapeFile is missing the Field : Loc_Name")
            End If
            SFLocIDindex = FindSFIndex("Loc_ID")
            If SFLocIDindex = -1 Then
                MsgBox("ShapeFile is missing the Field : Loc_ID")
            End If
            SFXCoordIndex = FindSFIndex("X_Coord")
            If SFXCoordIndex = -1 Then
                MsgBox("ShapeFile is missing the Field : X_Coord")
            End If
            SFYCoordIndex = FindSFIndex("Y_Coord")
            If SFYCoordIndex = -1 Then
                MsgBox("ShapeFile is missing the Field : Y_Coord")
            End If

            ' The first shape whose Loc_Name equals the displayed location name supplies the ID
            ' and coordinates, so two locations with the same name both resolve to the first one.
            For icnt = 0 To sf.NumShapes - 1
                If sf.CellValue(SFLocIndex, icnt) = LocName Then
                    LocID = CInt(sf.CellValue(SFLocIDindex, icnt))
                    NewXC = CDbl(sf.CellValue(SFXCoordIndex, icnt))
                    NewYC = CDbl(sf.CellValue(SFYCoordIndex, icnt))
                    Exit For
                End If
            Next
            sf.Close()
            ' LocID still 0 means no shape matched. From the viewer, the selected combo index
            ' picks the Locations entry, and the coordinates stay 0; from the location adder, that
            ' form's ID and coordinates are used.
            If LocID = 0 Then
                If LCase(addFrom) = "viewer" Then
                    LocID = fPhotoViewer.cboxLocations.SelectedIndex
                    Dim loc As New globalStructs.Fields
                    loc = fPhotoViewer.Locations(LocID)
                    LocID = loc.locationID
                ElseIf LCase(addFrom) = "adder" Then
                    LocID = fLocationAdder.LocationID
                    NewXC = fLocationAdder.XCoord
                    NewYC = fLocationAdder.YCoord
                End If
            End If
            dbQuery = "select * from Photos where Location_ID = " & LocID & " order by Photo_ID asc"

            ' PDTOpen records whether PhotoDT has been created before; in both branches OpenTable
            ' then replaces it with the query's rows.
            If Not PDTOpen Then
                PhotoDT = New System.Data.DataTable
                PDTOpen = True
            Else
                PhotoDT.Clear()
            End If

            PhotoDT = OpenTable("photoDT", dbQuery, connString)
            If PhotoDT.Rows.Count > 0 Then
                ' Rows are ordered by Photo_ID, so the last row holds the highest number and the
                ' new photo gets one more. Existing IDs 1, 2 and 5 give 6, and no rows give 1.
                PID = PhotoDT.Rows(PhotoDT.Rows.Count - 1).Item("Photo_ID") + 1

            Else
                PID = 1
            End If

            existingFileName = tboxFileName.Text

            ' Only the file's name is kept. The image is copied to imageLocation, and the row
            ' stores just that name, so C:\pics\a.jpg becomes imageLocation\a.jpg stored as a.jpg.
            ' A file already there with that name is not overwritten: a warning shows and the new
            ' row points to the existing file.
            NewFileName = System.IO.Path.GetFileName(existingFileName)
            If Not System.IO.File.Exists(System.IO.Path.Combine(imageLocation, NewFileName)) Then
                System.IO.File.Copy(existingFileName, System.IO.Path.Combine(imageLocation, NewFileName))
            Else
                MsgBox("Warning: " & Chr(13) & _
                       NewFileName & _
                       " already exists this directory (" & imageLocation & _
                       ")")
            End If
            NewNotes = tboxNotes.Text
            ' Empty optional fields are stored as the placeholders "None" and "Unknown" rather
            ' than as blank text.
            If NewNotes = "" Then
                NewNotes = "None"
            End If
            NewDirection = tboxDirection.Text
            If NewDirection = "" Then
                NewDirection = "Unknown"
            End If
            Prow = PhotoDT.NewRow
            Prow("Location_ID") = LocID
            Prow("Location_Description") = LocName
            Prow("Photo_ID") = PID
            Prow("Photo_Description") = tboxDescription.Text
            ' The date is stored exactly as typed; nothing here checks its format.
            Prow("Photo_Date") = tboxDate.Text
            Prow("Direction") = NewDirection
            Prow("Notes") = NewNotes
            Prow("File_Name") = NewFileName
            Prow("X_Coordinate") = NewXC
            Prow("Y_Coordinate") = NewYC
            PhotoDT.Rows.Add(Prow)
            ' The same query that loaded the location's photos is passed to UpdateTable with the
            ' new row, then the table is emptied.
            UpdateTable(PhotoDT, dbQuery, connString)
            PhotoDT.Clear()
            If LCase(addFrom) = "viewer" Then
                ' Only the viewer's lists are refreshed; when adding from the location adder
                ' nothing on the viewer is reloaded here.
                fPhotoViewer.LoadPhotos(LocID)
                ' LoadPhotos lists the location's photos in Photo_ID order, so the new photo, with
                ' the highest ID, is the last one.
                fPhotoViewer.cboxPhotos.SelectedIndex = fPhotoViewer.cboxPhotos.Items.Count - 1
            End If

            photoAdded = True

            ' Closing fires frmPhotoAdder_Closed, which clears the global form reference and
            ' restores the viewer's buttons.
            Me.Close()
            Exit Sub

        Catch ex As Exception
            MsgBox("Error in cbtnAdd_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try

    End Sub

    Private Sub cbtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtnCancel.Click
        Try
            ' Marks the add as not done, so callers reading photoAdded see False after Cancel.
            globalVariables.photoAdded = False
            Me.Close()

        Catch ex As Exception
            MsgBox("Error in cbtnCancel_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub

    Public Sub frmPhotoAdder_PreLoad()
        'disables the assocoated buttons on the Photo Viewer form
        Try
            fPhotoViewer.cbtnAddLoc.Enabled = False
            fPhotoViewer.cbtnAddPhoto.Enabled = False
            fPhotoViewer.cbtnLocComments.Enabled = False
            fPhotoViewer.cbtnPhotoComments.Enabled = False

            ' addFrom is compared case-insensitively; "adder" takes the name from the location
            ' adder's description box, "viewer" from the selected location's text, and any other
            ' value leaves LocationName unset, so the label shows nothing.
            If LCase(addFrom) = "adder" Then
                LocationName = fLocationAdder.tboxLocDescription.Text
            ElseIf LCase(addFrom) = "viewer" Then
                LocationName = fPhotoViewer.cboxLocations.Text
            End If
        Catch ex As Exception

            MsgBox("Error in frmPhotoAdder_PreLoad()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoAdder")
        End Try
    End Sub
End Class
