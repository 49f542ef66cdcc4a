Imports System.Data.OleDb
''' <summary>
''' The location-mode viewer ("Location,Photo"): the point shapefile's locations (LOC_ID, LOC_NAME),
''' the photos of the chosen location with their image from imageLocation, and the buttons that open
''' frmLocationAdder, frmPhotoAdder and frmCommentViewer. Closing only hides it, as frmViewer2 does,
''' so that a selection of points can show it again.
''' </summary>
Partial Public Class frmPhotoViewer

    ''' <summary>
    ''' One globalStructs.Fields per entry of cboxLocations, in the same order.
    ''' </summary>
    Public Locations As New ArrayList
    ' The rows of the current location's photos, one per entry of cboxPhotos.
    Private m_Photos As New DataTable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmPhotoViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializePhotoViewer()
    End Sub

    ''' <summary>
    ''' Lists every location of the shapefile, or only the selected shapes (nsIndex of sf) when
    ''' selecter is "shapes", and shows the first one with its photos.
    ''' </summary>
    Public Sub InitializePhotoViewer()
        Try
            Me.BringToFront()
            ' A click that selects nothing (as the one for a new location's coordinates) lists them all.
            If LCase(selecter) = "shapes" And NumberSelected > 0 Then
                Locations.Clear()
                cboxLocations.Items.Clear()
                Dim idIndex As Integer = FindSFIndex("LOC_ID")
                Dim nameIndex As Integer = FindSFIndex("LOC_NAME")
                For i As Integer = 0 To nsIndex.Length - 1
                    AddLocation(sf, nsIndex(i), idIndex, nameIndex)
                Next
            Else
                LoadLocations()
            End If
            lblNumLocations.Text = Locations.Count.ToString
            If Locations.Count > 0 Then
                ' Raises SelectedIndexChanged, which loads the location's photos.
                cboxLocations.SelectedIndex = 0
            Else
                cboxPhotos.Items.Clear()
                ShowPhoto(-1)
            End If
        Catch ex As Exception
            MsgBox("Error in InitializePhotoViewer()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills Locations and cboxLocations from the LOC_ID and LOC_NAME of every shape in sfName.
    ''' </summary>
    Public Sub LoadLocations()
        Dim shpFile As New MapWinGIS.Shapefile
        Try
            Locations.Clear()
            cboxLocations.Items.Clear()
            Dim idIndex As Integer = FindSFIndex("LOC_ID")
            Dim nameIndex As Integer = FindSFIndex("LOC_NAME")
            shpFile.Open(sfName)
            For i As Integer = 0 To shpFile.NumShapes - 1
                AddLocation(shpFile, i, idIndex, nameIndex)
            Next
            shpFile.Close()
        Catch ex As Exception
            MsgBox("Error in LoadLocations()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    Private Sub AddLocation(ByVal shpFile As MapWinGIS.Shapefile, ByVal shapeIndex As Integer, ByVal idIndex As Integer, ByVal nameIndex As Integer)
        Dim loc As New globalStructs.Fields
        loc.locationID = CLng(shpFile.CellValue(idIndex, shapeIndex))
        loc.locationDesc = CStr(shpFile.CellValue(nameIndex, shapeIndex))
        Locations.Add(loc)
        cboxLocations.Items.Add(loc.locationDesc)
    End Sub

    ''' <summary>
    ''' Lists the photos of the location locID (its Photos rows, in Photo_ID order) and shows the
    ''' first.
    ''' </summary>
    Public Sub LoadPhotos(ByVal locID As Integer)
        Try
            cboxPhotos.Items.Clear()
            m_Photos = New DataTable
            Dim cmd As New OleDbCommand("select Photo_ID, Photo_Description, Photo_Date, Direction, Notes, File_Name from Photos where Location_ID = ? order by Photo_ID", New OleDbConnection(connString))
            cmd.Parameters.AddWithValue("Location_ID", locID)
            Using adapter As New OleDbDataAdapter(cmd)
                adapter.Fill(m_Photos)
            End Using
            For i As Integer = 0 To m_Photos.Rows.Count - 1
                cboxPhotos.Items.Add(TextOf(m_Photos.Rows(i).Item("Photo_Description")))
            Next
            If cboxPhotos.Items.Count > 0 Then
                cboxPhotos.SelectedIndex = 0
            Else
                ShowPhoto(-1)
            End If
        Catch ex As Exception
            MsgBox("Error in LoadPhotos()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the photo at index of the current location: its image, description, date, direction
    ''' and notes; index -1 clears them.
    ''' </summary>
    Private Sub ShowPhoto(ByVal index As Integer)
        Dim fileName As String
        Try
            If Not pboxPhoto.Image Is Nothing Then pboxPhoto.Image.Dispose()
            pboxPhoto.Image = Nothing
            tboxDescription.Text = ""
            tboxDate.Text = ""
            tboxDirection.Text = ""
            tboxNotes.Text = ""
            If index < 0 Then Exit Sub
            With m_Photos.Rows(index)
                tboxDescription.Text = TextOf(.Item("Photo_Description"))
                tboxDate.Text = TextOf(.Item("Photo_Date"))
                tboxDirection.Text = TextOf(.Item("Direction"))
                tboxNotes.Text = TextOf(.Item("Notes"))
                fileName = .Item("File_Name")
            End With
            Try
                ' A copy is shown, so the file is not kept open.
                Using tempImage As System.Drawing.Image = System.Drawing.Image.FromFile(System.IO.Path.Combine(imageLocation, fileName))
                    pboxPhoto.Image = New System.Drawing.Bitmap(tempImage)
                End Using
            Catch
                MsgBox("Error: The file " & fileName & " is missing from the specified location( " & _
                       imageLocation & " )" & Chr(13) & "There is no image available for this photo")
            End Try
        Catch ex As Exception
            MsgBox("Error in ShowPhoto()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    ''' <summary>
    ''' The Photo_ID of the photo chosen in cboxPhotos, 0 when none is.
    ''' </summary>
    Public Function SelectedPhotoID() As Integer
        If cboxPhotos.SelectedIndex < 0 Then Return 0
        Return m_Photos.Rows(cboxPhotos.SelectedIndex).Item("Photo_ID")
    End Function

    Private Shared Function TextOf(ByVal value As Object) As String
        If value Is System.DBNull.Value Then Return "*** None Given in Database ***"
        Return CStr(value)
    End Function

    Private Sub cboxLocations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxLocations.SelectedIndexChanged
        If cboxLocations.SelectedIndex >= 0 Then
            LoadPhotos(Locations(cboxLocations.SelectedIndex).locationID)
        End If
    End Sub

    Private Sub cboxPhotos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxPhotos.SelectedIndexChanged
        ShowPhoto(cboxPhotos.SelectedIndex)
    End Sub

    Private Sub cbtnAddLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnAddLoc.Click
        Try
            fLocationAdder = New frmLocationAdder
            Me.AddOwnedForm(fLocationAdder)
            fLocationAdder.frmLocationAdder_PreLoad()
            ' Modeless, so that "Get Coordinates from Map" can take a click in the map.
            fLocationAdder.Show()
        Catch ex As Exception
            MsgBox("Error in cbtnAddLoc_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    Private Sub cbtnAddPhoto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnAddPhoto.Click
        Try
            Dim adder As New frmPhotoAdder
            fPhotoAdder = adder
            Me.AddOwnedForm(fPhotoAdder)
            addFrom = "viewer"
            fPhotoAdder.frmPhotoAdder_PreLoad()
            fPhotoAdder.ShowDialog()
            ' Closing clears fPhotoAdder; a dialog is disposed by its caller.
            adder.Dispose()
        Catch ex As Exception
            MsgBox("Error in cbtnAddPhoto_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    Private Sub cbtnLocComments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnLocComments.Click
        ShowComments("location")
    End Sub

    Private Sub cbtnPhotoComments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnPhotoComments.Click
        ShowComments("photo")
    End Sub

    ''' <summary>
    ''' Opens the comments of the current location ("location") or of its current photo ("photo").
    ''' </summary>
    Private Sub ShowComments(ByVal kind As String)
        Try
            viewComment = kind
            fCommentViewer = New frmCommentViewer
            Me.AddOwnedForm(fCommentViewer)
            fCommentViewer.Show()
        Catch ex As Exception
            MsgBox("Error in ShowComments()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub

    Private Sub cbtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbtnClose.Click
        Me.Close()
    End Sub

    Private Sub frmPhotoViewer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' The selection that showed the viewer is cleared with it.
            m_MapWin.View.ClearSelectedShapes()
            e.Cancel = True
            Me.Hide()
        Catch ex As Exception
            MsgBox("Error in frmPhotoViewer_Closing()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmPhotoViewer")
        End Try
    End Sub
End Class
