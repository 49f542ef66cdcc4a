' Shows the comments stored for the location chosen in the main photo viewer, either all of them
' or only those of the photo chosen there, depending on the shared viewComment setting. Load
' builds the list columns, queries the Comments table into the shared ComDT and fills lvComments.
' Clicking a row, or the code selecting one, finds the matching ComDT row and shows its comment
' text. UpdateLVComments repeats the query and refill for a given photo and keeps the columns
' built by Load. While this form is open, the viewer's four comment and add buttons are disabled;
' closing the form enables them again.
Imports VB = Microsoft.VisualBasic
Public Class frmCommentViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Photo_ID that photo-mode clicks are matched against. Load and UpdateLVComments set it.
    ''' </summary>
    Public pictureID As Integer

    Private Sub frmCommentViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lvColWidth, x, locID, i, photoID As Integer
        Dim tempLoc As Fields

        Try
            ' These are disabled here and enabled again in frmCommentViewer_Closed, so the
            ' viewer's buttons cannot be used while this form is open.
            fPhotoViewer.cbtnLocComments.Enabled = False
            fPhotoViewer.cbtnPhotoComments.Enabled = False
            fPhotoViewer.cbtnAddLoc.Enabled = False
            fPhotoViewer.cbtnAddPhoto.Enabled = False

            ' The combo index only picks the entry in fPhotoViewer.Locations. That entry's
            ' locationID field is the value stored in Comments.Location_ID, so locID is
            ' overwritten with it.
            locID = fPhotoViewer.cboxLocations.SelectedIndex
            ' The Photo_ID of the photo chosen in the viewer.
            photoID = fPhotoViewer.SelectedPhotoID()
            tempLoc = fPhotoViewer.Locations(locID)
            locID = tempLoc.locationID
            ' Kept for lvComments_Click, which in photo mode has no photo column to read;
            ' UpdateLVComments sets it to the photo it lists.
            pictureID = photoID

            ' Clear removes columns as well as items, so the columns built below are the only
            ' ones. UpdateLVComments later clears only items and relies on these columns.
            lvComments.Clear()
            ' viewComment picks the mode, compared in lower case. Any other value leaves the list
            ' empty.
            If LCase(viewComment) = "location" Then
                lblLocName.Text = fPhotoViewer.cboxLocations.Text
                ' lvComments_Click tests for this exact label text, spaces included, to tell
                ' location mode from photo mode, so the two strings must stay identical.
                lblPhotoName.Text = " ***All Photos*** "
                ' Columns are sized in tenths of the list width, 1+1+3+3+2 = 10 tenths. For a
                ' 500-pixel list that gives 50, 50, 150, 150 and 100. The Double from / is rounded
                ' when it is stored in the Integer.
                lvColWidth = lvComments.Width / 10
                'Format the ListView header
                lvComments.Columns.Add("PicID", lvColWidth, HorizontalAlignment.Center)
                lvComments.Columns.Add("ID", lvColWidth, HorizontalAlignment.Center)
                lvComments.Columns.Add("Author", lvColWidth * 3, HorizontalAlignment.Left)
                lvComments.Columns.Add("Organization", lvColWidth * 3, HorizontalAlignment.Left)

                lvComments.Columns.Add("Date", lvColWidth * 2, HorizontalAlignment.Center)


                dbQuery = "select * from Comments where Location_ID = " & locID & " order by Location_ID, Photo_ID, Comment_ID asc"
                ' CDTOpen is a shared flag. The first time, a new table is made; later, the old
                ' one is cleared. Either way, ComDT is then replaced by the table OpenTable
                ' returns.
                If CDTOpen = False Then
                    ComDT = New DataTable
                    CDTOpen = True
                Else
                    ComDT.Clear()
                End If
                ComDT = OpenTable("comDT", dbQuery, connString)

                ' i is the index of the item just added, so it stays equal to x.
                i = 0
                If ComDT.Rows.Count > 0 Then
                    lvComments.BackColor = Color.White
                    lvComments.Enabled = True

                    ' Each row becomes an item whose text is Photo_ID, with Comment_ID as the
                    ' first subitem. lvComments_Click reads these two values back to find the row.
                    For x = 0 To ComDT.Rows.Count - 1
                        lvComments.Items.Add(ComDT.Rows(x).Item("Photo_ID"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_ID"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Author"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Organization"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_Date"))
                        i = i + 1
                    Next
                    ' Selecting the first item and calling the click handler directly shows its
                    ' comment text without waiting for a user click.
                    lvComments.Items(0).Selected = True
                    lvComments_Click(sender, New System.EventArgs)

                Else
                    ' With no rows, the text box shows a centred notice and the list is greyed to
                    ' the form's colour and disabled. lvComments_Click sets left alignment back
                    ' when it shows a real comment.
                    tboxComment.TextAlign = HorizontalAlignment.Center


                    tboxComment.Text = "***No Comments Available***"
                    lvComments.BackColor = Me.BackColor
                    lvComments.Enabled = False

                End If

            ElseIf LCase(viewComment) = "photo" Then
                lblLocName.Text = fPhotoViewer.cboxLocations.Text
                lblPhotoName.Text = fPhotoViewer.cboxPhotos.Text
                ' Photo mode has no photo column, so the tenths are 1+3+4+2 = 10 and Organization
                ' takes the extra tenth.
                lvColWidth = lvComments.Width / 10
                'Format the ListView header
                lvComments.Columns.Add("ID", lvColWidth, HorizontalAlignment.Center)

                lvComments.Columns.Add("Author", lvColWidth * 3, HorizontalAlignment.Left)
                lvComments.Columns.Add("Organization", lvColWidth * 4, HorizontalAlignment.Left)
                lvComments.Columns.Add("Date", lvColWidth * 2, HorizontalAlignment.Center)


                ' Here the rows are filtered by both the stored location ID and the chosen photo's
                ' Photo_ID.
                dbQuery = "select * from Comments where Location_ID = " & locID & " and Photo_ID = " & photoID & " order by Location_ID, Photo_ID, Comment_ID asc"
                If CDTOpen = False Then
                    ComDT = New DataTable
                    CDTOpen = True
                Else
                    ComDT.Clear()
                End If
                ComDT = OpenTable("comDT", dbQuery, connString)

                i = 0
                If ComDT.Rows.Count > 0 Then
                    lvComments.BackColor = Color.White
                    lvComments.Enabled = True

                    For x = 0 To ComDT.Rows.Count - 1
                        ' In this mode the item text is Comment_ID, so lvComments_Click takes the
                        ' photo from pictureID instead of from the list.
                        lvComments.Items.Add(ComDT.Rows(x).Item("Comment_ID"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Author"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Organization"))
                        lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_Date"))
                        i = i + 1
                    Next
                    lvComments.Items(0).Selected = True
                    lvComments_Click(sender, New System.EventArgs)

                Else
                    tboxComment.TextAlign = HorizontalAlignment.Center


                    tboxComment.Text = "***No Comments Available***"
                    lvComments.BackColor = Me.BackColor
                    lvComments.Enabled = False

                End If
            End If
            
        Catch ex As Exception
            ' A failure is only reported in a message box; the form still opens with whatever was
            ' filled so far.
            MsgBox("Error in frmCommentViewer_Load()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommentViewer")
        End Try
    End Sub

    Private Sub frmCommentViewer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' Drops the global reference to this form, then undoes the button disabling done in
            ' Load.
            RemoveOwnedForm(fCommentViewer)
            fCommentViewer = Nothing
            fPhotoViewer.cbtnLocComments.Enabled = True
            fPhotoViewer.cbtnPhotoComments.Enabled = True
            fPhotoViewer.cbtnAddLoc.Enabled = True
            fPhotoViewer.cbtnAddPhoto.Enabled = True
        Catch ex As Exception
            MsgBox("Error in frmCommentViewer_Closed()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommentViewer")
        End Try
    End Sub

    ' displays the text of the selected comment
    Private Sub lvComments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvComments.Click
        Dim commentRow, picID, commentID As Integer

        Try
            ' With an empty ComDT nothing happens, so the notice text set in Load stays.
            If ComDT.Rows.Count > 0 Then
                ' The label text set in Load tells the modes apart. In location mode, the item
                ' text is Photo_ID and the first subitem is Comment_ID, both converted from text
                ' to Integer.
                If lblPhotoName.Text = " ***All Photos*** " Then
                    picID = lvComments.SelectedItems(0).Text
                    commentID = lvComments.SelectedItems(0).SubItems(1).Text
                    For commentRow = 0 To ComDT.Rows.Count - 1
                        ' A row is shown only when both IDs match. The loop stops at the first
                        ' such row; if none matches, the text box keeps its previous text.
                        If picID = ComDT.Rows(commentRow).Item("Photo_ID") AndAlso commentID = ComDT.Rows(commentRow).Item("Comment_ID") Then
                            tboxComment.TextAlign = HorizontalAlignment.Left
                            tboxComment.Text = ComDT.Rows(commentRow).Item("comment")
                            Exit For
                        End If
                    Next

                Else
                    ' In photo mode the item text is Comment_ID, and the photo comes from
                    ' pictureID because the list shows no photo column.
                    commentID = lvComments.SelectedItems(0).Text
                    For commentRow = 0 To ComDT.Rows.Count - 1
                        picID = ComDT.Rows(commentRow).Item("Photo_ID")
                        If picID = pictureID AndAlso commentID = ComDT.Rows(commentRow).Item("Comment_ID") Then
                            tboxComment.TextAlign = HorizontalAlignment.Left
                            tboxComment.Text = ComDT.Rows(commentRow).Item("comment")
                            Exit For
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox("Error in lvComments_Click()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommentViewer")
        End Try

    End Sub

    Private Sub cbtnComAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnComAdd.Click
        Dim locID As Integer
        Dim tempLoc As Fields
        Try
            ' Each click creates a new adder owned by this form, which then receives the location
            ' and photo IDs through PreLoad.
            fCommentAdder = New frmCommentAdder
            Me.AddOwnedForm(fCommentAdder)

            locID = fPhotoViewer.cboxLocations.SelectedIndex
            ' This is the same lookup as in Load: the combo index gives the Locations entry, and
            ' its locationID is the stored ID.
            tempLoc = fPhotoViewer.Locations(locID)
            locID = tempLoc.locationID

            ' The adder receives the stored location ID and the Photo_ID of the photo chosen in
            ' the viewer now.
            fCommentAdder.PreLoad(locID, fPhotoViewer.SelectedPhotoID())
        Catch ex As Exception
            MsgBox("Error in cbtnComAdd_Click()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommenViewer")
        End Try
    End Sub

    Private Sub cbtnCloseComments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnCloseComments.Click
        Try
            ' Closing raises frmCommentViewer_Closed, which enables the viewer's buttons again.
            Me.Close()
        Catch ex As Exception
            MsgBox("Error in cbtnCloseComments_Click()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommentViewer")
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the query for the current viewComment mode and refills the items under the columns
    ''' from Load, then selects a row and shows its comment. In location mode selectedPicID chooses
    ''' the row; in photo mode it filters the rows.
    ''' </summary>
    Public Sub UpdateLVComments(ByVal sender As System.Object, ByVal selectedPicID As Integer)
        Dim x, i, locationID, rowToSelect As Integer
        Try
            locationID = fPhotoViewer.cboxLocations.SelectedIndex
            locationID = fPhotoViewer.Locations(locationID).locationID

            If LCase(viewComment) = "location" Then

                dbQuery = "select * from Comments where Location_ID = " & locationID & " order by Location_ID, Photo_ID, Comment_ID asc"
                If CDTOpen = False Then
                    ComDT = New DataTable
                    CDTOpen = True
                Else
                    ComDT.Clear()
                End If
                ComDT = OpenTable("comDT", dbQuery, connString)


                lvComments.Items.Clear()
                i = 0
                ' The list is whitened and enabled again here, because Load greys and disables it
                ' when the first query returned no rows.
                lvComments.BackColor = Color.White
                lvComments.Enabled = True
                For x = 0 To ComDT.Rows.Count - 1
                    lvComments.Items.Add(ComDT.Rows(x).Item("Photo_ID"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_ID"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Author"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Organization"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_Date"))
                    ' rowToSelect ends as the last row whose Photo_ID equals selectedPicID. With
                    ' Photo_IDs 3, 3, 5, 5 and selectedPicID 5 it is 3; with no match it keeps its
                    ' initial 0.
                    If ComDT.Rows(x).Item("Photo_ID") = selectedPicID Then
                        rowToSelect = x
                    End If
                    i = i + 1
                Next
                ' Giving the list focus first keeps the selection highlighted. Focused and
                ' EnsureVisible then mark the item and scroll it into view before the click
                ' handler shows its text.
                lvComments.[Select]()
                lvComments.Items(rowToSelect).Selected = True
                lvComments.SelectedItems(0).Focused = True
                lvComments.SelectedItems(0).EnsureVisible()
                lvComments_Click(sender, New System.EventArgs)
            ElseIf LCase(viewComment) = "photo" Then
                dbQuery = "select * from Comments where Location_ID = " & locationID & " and Photo_ID = " & selectedPicID & " order by Location_ID, Photo_ID, Comment_ID asc"
                ' The list now holds this photo's comments, which lvComments_Click matches on pictureID.
                pictureID = selectedPicID
                If CDTOpen = False Then
                    ComDT = New DataTable
                    CDTOpen = True
                Else
                    ComDT.Clear()
                End If
                ComDT = OpenTable("comDT", dbQuery, connString)

                lvComments.Items.Clear()
                i = 0
                lvComments.BackColor = Color.White
                lvComments.Enabled = True
                For x = 0 To ComDT.Rows.Count - 1
                    lvComments.Items.Add(ComDT.Rows(x).Item("Comment_ID"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Author"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Organization"))
                    lvComments.Items(i).SubItems.Add(ComDT.Rows(x).Item("Comment_Date"))
                    i = i + 1
                Next
                ' The last row is selected. Because the query sorts in ascending order, that is
                ' the photo's comment with the highest Comment_ID.
                rowToSelect = ComDT.Rows.Count - 1
                lvComments.[Select]()
                lvComments.Items(rowToSelect).Selected = True
                lvComments.SelectedItems(0).Focused = True
                lvComments.SelectedItems(0).EnsureVisible()
                lvComments_Click(sender, New System.EventArgs)

            End If

        Catch ex As Exception
            MsgBox("Error in UpdateLVComments()" & Chr(13) _
              & "Message = " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Photo Viewer:frmCommenViewer")
        End Try
    End Sub
End Class
