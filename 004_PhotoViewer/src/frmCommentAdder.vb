' Collects one new comment for a photo and saves it as a row in the Comments table. PreLoad must
' run first: it reads the global viewComment mode ("location" or "photo"), queries Photos into
' PhotoList, fills the photo list and shows the form, which raises Load to preselect a photo. The
' author, organization and date boxes unlock once a photo is selected, and the add button is
' enabled only while author and comment both hold text. Adding works out the next Comment_ID,
' saves the row, sets AddedCom and closes. On close the form detaches from the comment viewer and,
' if a row was saved, asks the viewer to refresh for selectedPicID.
Imports VB = Microsoft.VisualBasic
Imports System.Data.Odbc

Public Class frmCommentAdder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by PreLoad in photo mode and by the add click in both modes; the Closed handler passes
    ''' it to the viewer's refresh.
    ''' </summary>
    Dim selectedPicID As Integer
    ''' <summary>
    ''' True only once UpdateTable has returned without an exception; Closed reads it to decide
    ''' whether the viewer reloads its comments.
    ''' </summary>
    Dim AddedCom As Boolean
    ' The photos PreLoad lists. They are kept apart from ComDT, the comment viewer's table, which
    ' the viewer reads again after this form closes.
    Dim PhotoList As DataTable

    ''' <summary>
    ''' Shows the form itself, so callers call this instead of Show. If viewComment matches neither
    ''' mode, no query runs, PhotoList is not set here and the Rows access below throws into the
    ''' Catch.
    ''' </summary>
    Public Sub PreLoad(ByVal locID As Integer, ByVal picID As Integer)
        Try
            Dim comCNT As Integer
            AddedCom = False
            ' LCase makes the mode check case-insensitive, so "Location" or "LOCATION" also match.
            If VB.LCase(globalVariables.viewComment) = "location" Then
                ' Open Photo Table and get all of the photo for this location
                globalVariables.dbQuery = "select Location_ID, Photo_ID, Photo_Description from Photos" & _
                                " where Location_ID = " & locID & " order by Photo_ID asc"
                PhotoList = globalFunctions.OpenTable("photoList", globalVariables.dbQuery, globalVariables.connString)
            ElseIf VB.LCase(globalVariables.viewComment) = "photo" Then
                ' The photo listed here, the viewer's choice, is the one the comment is written to.
                selectedPicID = picID
                ' Filtering on both IDs narrows the list to the chosen photo; Photo_ID is not
                ' selected, which is why the add click takes the ID from selectedPicID in this
                ' mode.
                globalVariables.dbQuery = "select Location_ID, Photo_Description from Photos" & _
                                " where Location_ID = " & locID & " and Photo_ID = " & picID
                PhotoList = globalFunctions.OpenTable("photoList", globalVariables.dbQuery, globalVariables.connString)
            End If
            ' With no rows the message appears and the method exits before Me.Show, so the form is
            ' never displayed and the list stays empty.
            If PhotoList.Rows.Count = 0 Then
                VB.MsgBox("There are no photos available for this Location: You must first add Photos to this location")
                Exit Sub
            Else
                ' Items go in PhotoList row order, so list index i is PhotoList.Rows(i); the add
                ' click relies on this to find the Photo_ID.
                For comCNT = 0 To PhotoList.Rows.Count - 1
                    cboxPhotoName.Items.Add(PhotoList.Rows(comCNT).Item("Photo_Description"))
                Next
            End If
            ' The first Show raises Load, so Load always sees the list already filled.
            Me.Show()


        Catch ex As Exception
            VB.MsgBox("Error in frmCommentAdder_Load()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the photo viewer's current selections to preset the location label and the photo
    ''' choice.
    ''' </summary>
    Private Sub frmCommentAdder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Dim photoID As Integer
            Dim selectedLocation As String

            ' The viewer's list position plus one. In location mode the subtraction below turns it
            ' back into the same position in this form's list, which holds the same photos in the
            ' same Photo_ID order.
            photoID = globalVariables.fPhotoViewer.cboxPhotos.SelectedIndex + 1
            selectedLocation = globalVariables.fPhotoViewer.cboxLocations.Text
            lblLocationName.Text = selectedLocation
            ' Inputs are disabled first because setting SelectedIndex below raises
            ' SelectedIndexChanged, which re-enables author, organization and date; reversing the
            ' order would leave them disabled.
            cbtnAddComment.Enabled = False
            tboxAuthor.Enabled = False
            tboxAuthor.BackColor = Me.BackColor
            tboxOrganization.Enabled = False
            tboxOrganization.BackColor = Me.BackColor
            tboxDate.Enabled = False
            tboxDate.BackColor = Me.BackColor

            ' For example, viewer index 2 gives photoID 3, so this list selects index 2, the same
            ' photo.
            If VB.LCase(globalVariables.viewComment) = "location" Then
                cboxPhotoName.SelectedIndex = photoID - 1
            ElseIf VB.LCase(globalVariables.viewComment) = "photo" Then
                ' In photo mode the list holds only the chosen photo, at index 0.
                cboxPhotoName.SelectedIndex = 0
            End If


        Catch exc As Exception
            ' On failure every input, including the comment box and photo list, is locked and the
            ' form is hidden, leaving cancel as the only action.
            VB.MsgBox("Error in frmCommentAdder_Load()" & Chr(13) & _
                      "Message = " & exc.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
            cbtnAddComment.Enabled = False
            tboxAuthor.Enabled = False
            tboxAuthor.BackColor = Me.BackColor
            tboxOrganization.Enabled = False
            tboxOrganization.BackColor = Me.BackColor
            tboxDate.Enabled = False
            tboxDate.BackColor = Me.BackColor
            tboxComment.Enabled = False
            tboxComment.BackColor = Me.BackColor
            cboxPhotoName.Enabled = False
            cboxPhotoName.BackColor = Me.BackColor
            cbtnCancelComment.Focus()
            Me.Hide()
        End Try
        

    End Sub

    ''' <summary>
    ''' Removes this form from the viewer's owned forms and clears the global reference to it.
    ''' </summary>
    Private Sub frmCommentAdder_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed


        globalVariables.fCommentViewer.RemoveOwnedForm(globalVariables.fCommentAdder)
        globalVariables.fCommentAdder = Nothing
        ' Cancel and failed saves leave AddedCom False, so the viewer is refreshed only after a
        ' saved comment.
        If AddedCom = True Then
            'Update listview in frmCommentViewer
            globalVariables.fCommentViewer.UpdateLVComments(eventSender, selectedPicID)
        End If

    End Sub

    ''' <summary>
    ''' Any selection unlocks author, organization and date; the add button is still governed only
    ''' by the author and comment text checks.
    ''' </summary>
    Private Sub cboxPhotoName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboxPhotoName.SelectedIndexChanged

        Try
            tboxAuthor.Enabled = True
            tboxAuthor.BackColor = Color.White
            tboxOrganization.Enabled = True
            tboxOrganization.BackColor = Color.White
            tboxDate.Enabled = True
            tboxDate.BackColor = Color.White

        Catch ex As Exception
            VB.MsgBox("Error in cboxPhotoName_SelectedIndexChanged()" & Chr(13) & _
                       "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub

    ''' <summary>
    ''' Enter in the author box runs the same check as leaving the box.
    ''' </summary>
    Private Sub tboxAuthor_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tboxAuthor.KeyPress
        Try
            Select Case eventArgs.KeyChar
                Case ControlChars.Cr
                    Call tboxAuthor_Validating(eventSender, New System.ComponentModel.CancelEventArgs())
            End Select
        Catch ex As Exception
            VB.MsgBox("Error in tboxAuthor_KeyPress()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub


    Private Sub tboxAuthor_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles tboxAuthor.Validating

        Try
            ' When both fields have text, focus moves to the add button so the next Enter can
            ' submit. Cancel is always False, so focus is never held in the box.
            If tboxAuthor.Text <> "" And tboxComment.Text <> "" Then
                cbtnAddComment.Enabled = True
                cbtnAddComment.Focus()
                eventArgs.Cancel = False
            Else
                cbtnAddComment.Enabled = False
                eventArgs.Cancel = False
            End If
        Catch ex As Exception
            VB.MsgBox("Error in tboxAuthor_Validating()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")

        End Try
    End Sub

    Private Sub tboxComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tboxComment.TextChanged

        Try
            ' TextChanged runs once the typed character is in Text, so this check sees the new
            ' contents. Validating repeats the check when the box loses focus.
            If tboxAuthor.Text <> "" And tboxComment.Text <> "" Then
                cbtnAddComment.Enabled = True
            Else
                cbtnAddComment.Enabled = False
            End If

        Catch ex As Exception
            VB.MsgBox("Error in tboxComment_TextChanged()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the author check, but focus is not moved.
    ''' </summary>
    Private Sub tboxComment_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles tboxComment.Validating
        Try
            If tboxAuthor.Text <> "" And tboxComment.Text <> "" Then
                cbtnAddComment.Enabled = True
                eventArgs.Cancel = False
            Else
                cbtnAddComment.Enabled = False
                eventArgs.Cancel = False
            End If

        Catch ex As Exception
            VB.MsgBox("Error in tboxComment_Validating()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub


    Private Sub cbtnAddComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbtnAddComment.Click

        Dim locID As Integer
        Dim picID As Integer
        Dim comID As Integer
        Dim userName As String
        Dim userOrg As String
        Dim theDate As String
        Dim Comment As String
        Dim DT As New DataTable
        Dim DR As DataRow

        ' PreLoad filtered by one Location_ID, so any row's Location_ID is the right one and row 0
        ' is used.
        Try
            'Get the Location_ID
            locID = PhotoList.Rows(0).Item("Location_ID")
            ' In location mode the photo ID is the selected photo's row of PreLoad's listing.
            If VB.LCase(globalVariables.viewComment) = "location" Then
                'Get the photo ID from the selected photo
                picID = PhotoList.Rows(cboxPhotoName.SelectedIndex).Item("Photo_ID")
            ElseIf VB.LCase(globalVariables.viewComment) = "photo" Then
                'Get the photo ID of the photo PreLoad listed
                picID = selectedPicID
            End If
            ' Stored so the Closed handler refreshes the viewer for the photo just commented on.
            selectedPicID = picID


            'Get the user information from the text boxes
            userName = tboxAuthor.Text
            userOrg = tboxOrganization.Text
            theDate = tboxDate.Text
            Comment = tboxComment.Text
            'Set Date and Organization to UNKNOWN if nothing entered
            If theDate = "" Then
                ' Date and organization default to "UNKNOWN"; author needs no default because the
                ' add button is only enabled while it has text.
                theDate = "UNKNOWN"
            End If
            If userOrg = "" Then
                userOrg = "UNKNOWN"
            End If

            'Get the Comment_id by first opening the comments table
            'Get the last Comment_ID and assign it + 1 to the comID
            globalVariables.dbQuery = "select * from Comments where Location_ID = " & locID & " and Photo_ID = " & picID & " order by Comment_ID"
            ' select * gives DT the full Comments schema for NewRow, and the same query is passed
            ' to UpdateTable for the save.
            DT = globalFunctions.OpenTable("myDT", globalVariables.dbQuery, globalVariables.connString)
            If DT.Rows.Count > 0 Then
                ' Rows are ordered by Comment_ID, so the last row holds the highest; IDs 1, 2, 5
                ' give 6, and no rows give 1. Numbering runs separately for each location and
                ' photo pair.
                comID = DT.Rows(DT.Rows.Count - 1).Item("Comment_ID") + 1
            Else
                comID = 1
            End If

            'Enter new record 
            DR = DT.NewRow
            DR("Location_ID") = locID
            DR("Photo_ID") = picID
            DR("Comment_ID") = comID
            DR("Author") = userName
            DR("Organization") = userOrg
            DR("Comment_Date") = theDate
            DR("Comment") = Comment
            'add Dr to DT
            DT.Rows.Add(DR)
            'Save DT to the Comments table
            globalFunctions.UpdateTable(DT, globalVariables.dbQuery, globalVariables.connString)
            'Clean up
            DT.Clear()
            ' Reached only after UpdateTable succeeds; an exception skips this and the close, so
            ' the form stays open with the entries intact.
            AddedCom = True

            'Close the data entry form
            Me.Close()

        Catch ex As Exception
            VB.MsgBox("Error in tboxComment_Validating()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub


    ''' <summary>
    ''' Clearing AddedCom keeps the Closed handler from refreshing the viewer.
    ''' </summary>
    Private Sub cbtnCancelComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbtnCancelComment.Click
        Try
            AddedCom = False
            'Close the data entry form
            Me.Close()

        Catch ex As Exception
            VB.MsgBox("Error in cbtnCancelComment_Click()" & Chr(13) & _
                      "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmCommentAdder")
        End Try

    End Sub
End Class
