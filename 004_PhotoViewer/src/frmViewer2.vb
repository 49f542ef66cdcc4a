''' <summary>
''' Lets the user browse photos stored in a database by watershed, stream, segment and unit, show
''' each photo with its attributes, and mark the unit's point on an overview map. Choosing an item
''' in one combo box loads the next level, and each loader selects its first entry, so one selection
''' cascades down through LoadUnits and LoadPhotos to the first photo. Navigation state lives in
''' shared fields: the ID lists kept in step with the combo items, the 1-based positions numUnitView
''' and numPhotoView, and the loading flag that quiets error reporting while InitializePhotoViewer
''' positions the form on a shape's values. Closing hides the form instead of destroying it, so
''' InitializePhotoViewer has to run again to refill it.
''' </summary>
Public Class frmViewer2

#Region "Variable Declarations"
    ''' <summary>
    ''' Holds one PhotosViewer2 entry per photo of the current unit, in query order; entry
    ''' numPhotoView - 1 is the photo on screen, and LoadPhotos rebuilds the list each time the unit
    ''' changes.
    ''' </summary>
    Public V2Photos As New ArrayList  'ArrayList to hold the Photos record information
    ''' <summary>
    ''' Unit IDs of the current segment in the order LoadUnits read them, indexed 0 to numUnits - 1;
    ''' the unit buttons map position numUnitView to UnitIDs(numUnitView - 1).
    ''' </summary>
    Public UnitIDs() As Integer
    ''' <summary>
    ''' Each of these three lists holds V2cboxInfo ID/name pairs added in the same order as the
    ''' items of the matching combo box, so a selected name can be turned back into its database ID.
    ''' </summary>
    Public Watersheds As New ArrayList
    Public Streams As New ArrayList
    Public Segments As New ArrayList

    ''' <summary>
    ''' The three IDs start at -1 and keep their last value when a name lookup finds no match; the
    ''' SQL queries use whatever value is held at the time.
    ''' </summary>
    Public wsID As Integer = -1       'currently selected WatershedID
    Public streamID As Integer = -1   'current streamID
    Public segmentID As Integer = -1  'current segmentID
    Public currPhotoID As Integer     'currently selected PhotoID
    Public currUnitID As Integer      'currently selected UnitID
    ''' <summary>
    ''' Both positions count from 1, so 1 is the first entry and numUnits or numPhotos the last;
    ''' InitializePhotoViewer sets them to -1 while the shape's unit or photo has not been found.
    ''' </summary>
    Public numPhotoView As Integer    'number of the Photo being viewed
    Public numUnitView As Integer     'number of the Unit being viewed
    Public numUnits As Integer        'total # of Units for currently selected Segment
    Public numPhotos As Integer       'total # of Photos for currently selected Unit


    'These are for the Overview map
    Public OVLH As Integer = -1     ' LayerHandle for the Overview map
    ''' <summary>
    ''' Both handles use -1 for none; the code tests for a value below 0 before clearing a drawing,
    ''' and resets both when the overview shapefile can no longer be opened.
    ''' </summary>
    Public OVDrawLH As Integer = -1 'Layer handle for the drawing of the selected point

    ''' <summary>
    ''' The overview layer's points are drawn red at size 3 and the current unit's point black at
    ''' size 6 on top of them, so the selected point stands out among the others.
    ''' </summary>
    Private overviewColor As Color = Color.Red
    Private currentColor As Color = Color.Black
    Private Const overviewSize As Integer = 3
    Private Const currentSize As Integer = 6

    'Set while frmViewer2 is being loaded via values in the shapefile
    Private loading As Boolean

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Form Events"
    ''' <summary>
    ''' Load is raised the first time the form is shown; because closing only hides the form, any
    ''' later reuse has to call the Public InitializePhotoViewer directly.
    ''' </summary>
    Sub frmViewer2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializePhotoViewer()
    End Sub

    ''' <summary>
    ''' Resets the form, builds the overview map and loads the watersheds, then either selects the
    ''' first watershed or, for a shape pick, walks the combos, the unit and the photo down to the
    ''' values of that shape.
    ''' </summary>
    Public Sub InitializePhotoViewer()
        'Initialize the photoviewer

        Dim i As Integer
        Dim currPhotoIndex As Integer
        Dim cbIndex As Integer
        Dim tempUnitID As Integer
        Dim tempPhotoID As Integer
        Dim tempWSName As String
        Dim tempSName As String
        Dim tempSegName As String
        Dim fname As String = ""

        Me.BringToFront()

        'Clear the dropdowns
        cboxWatersheds.Items.Clear()
        cboxStreams.Items.Clear()
        cboxSegments.Items.Clear()

        'CLear the ArrayLists
        V2Photos.Clear()
        ' The ID lists are emptied together with the combos so the entries added next stay in the
        ' same order as the combo items.
        Watersheds.Clear()
        Streams.Clear()
        Segments.Clear()

        ' A separate Shapefile object is opened on the file behind main-map layer shapeLH, so the
        ' overview map draws its own copy of the points rather than sharing the main map's layer.
        Dim overviewShapefile As MapWinGIS.Shapefile = New MapWinGIS.Shapefile

        Me.Cursor = Cursors.WaitCursor

        'loading will need to be false if it is a user initiated change, true if changed by the program
        Me.loading = False

        Try

            'Set the overview map based on the clicked point
            overviewShapefile.Open(globalVariables.m_MapWin.Layers.Item(shapeLH).FileName, Nothing)
            ' AddLayer with True adds the shapefile as a visible layer; OVLH then takes the handle
            ' of the layer at position 0.
            mapOverview.AddLayer(overviewShapefile, True)

            'Save a layerhandle for the Overviewmap
            OVLH = mapOverview.LayerHandle(0)

            'Set the map color and size for the overview map
            mapOverview.ShapeLayerPointColor(OVLH) = Convert.ToUInt32(RGB(overviewColor.R, overviewColor.G, overviewColor.B))
            ' The color above is built with RGB, which puts red in the lowest byte (Color.Red
            ' gives 255), and is passed to MapWinGIS as a UInt32.
            mapOverview.ShapeLayerPointSize(OVLH) = overviewSize

            ' LoadWatersheds fills cboxWatersheds and the Watersheds list without selecting an
            ' item, so no cascade has run yet at this point.
            Call LoadWatersheds()

            ' An empty combo means LoadWatersheds found no rows or stopped on an error it reported
            ' itself.
            If cboxWatersheds.Items.Count > 0 Then
                Call EnableAll()
            Else
                'there were no Watersheds
                tboxDescAtt.Text = "ERROR: There were no Watersheds available in the database"
                Call DisableAll()
                ' With no watershed there is nothing to select or mark on the overview map.
                GoTo FinalizeInit
            End If

            ' LCase makes the comparison case-insensitive; a selecter value other than these two
            ' leaves the watershed combo with no selection and nothing loaded below it.
            If LCase(globalVariables.selecter) = "toolbar" Then

                ' Selecting index 0 raises SelectedIndexChanged and starts the cascade:
                ' LoadStreams selects stream 0, LoadSegments selects segment 0, LoadUnits opens
                ' unit 1 through btnUnitStart_Click, and LoadPhotos shows photo 1 through
                ' btnPhotoStart_Click.
                Me.cboxWatersheds.SelectedIndex = 0

            ElseIf LCase(globalVariables.selecter) = "shapes" Then

                ' With loading True the Load procedures skip their own error text and button
                ' changes on empty results, and the stretched picture path skips its message box,
                ' so the error messages written below for the shape are the ones the user sees.
                Me.loading = True

                ' Every value comes from the row given by the first entry of nsIndex; the names
                ' are trimmed to match the trimmed names put into the combos, and the unit and
                ' photo values are converted to Integer on assignment.
                tempWSName = Trim(sf.CellValue(globalVariables.WSIndex, globalVariables.nsIndex(0)))
                tempSName = Trim(sf.CellValue(globalVariables.StreamIndex, globalVariables.nsIndex(0)))
                tempSegName = Trim(sf.CellValue(globalVariables.SegIndex, globalVariables.nsIndex(0)))
                tempUnitID = sf.CellValue(globalVariables.UnitIndex, globalVariables.nsIndex(0))
                tempPhotoID = sf.CellValue(globalVariables.PhotoIndex, globalVariables.nsIndex(0))

                'Set the watershed
                cbIndex = Me.cboxWatersheds.Items.IndexOf(tempWSName)
                ' IndexOf needs an exact, case-sensitive match with a combo item; -1 means the
                ' shape names a watershed that is not in the database.
                If cbIndex = -1 Then
                    'No match
                    Me.tboxDescAtt.Text = "ERROR: The Watershed in the shapefile does not match any Watersheds in the database"
                    Call Me.DisableAll()

                    GoTo FinalizeInit
                Else
                    ' The watershed combo has no selection yet on this path, so setting the index
                    ' always raises the event and runs the cascade, filling cboxStreams before it
                    ' is searched next.
                    Me.cboxWatersheds.SelectedIndex = cbIndex
                End If

                'Set the Stream
                cbIndex = Me.cboxStreams.Items.IndexOf(tempSName)
                If cbIndex = -1 Then
                    'No Match
                    Me.tboxDescAtt.Text = "ERROR: The Stream in the shapefile does not match any Streams for the selected Watershed in the database"
                    Call Me.DisableAll()
                    ' Leaving the watershed combo enabled lets the user pick another watershed
                    ' after the error while everything below it stays disabled.
                    Me.cboxWatersheds.Enabled = True
                    Me.cboxWatersheds.BackColor = Color.White
                    GoTo FinalizeInit
                Else
                    ' If the shape's stream is entry 0, already chosen by LoadStreams, the index
                    ' does not change and no event fires, but the segments for that stream were
                    ' loaded by the cascade already.
                    Me.cboxStreams.SelectedIndex = cbIndex
                End If

                'Set the Segment
                cbIndex = Me.cboxSegments.Items.IndexOf(tempSegName)
                If cbIndex = -1 Then
                    'No Match
                    Me.tboxDescAtt.Text = "ERROR: The Segment in the shapefile does not match any Segments for the selected Stream in the database"
                    Call Me.DisableAll()
                    Me.cboxWatersheds.Enabled = True
                    Me.cboxWatersheds.BackColor = Color.White
                    Me.cboxStreams.Enabled = True
                    Me.cboxStreams.BackColor = Color.White
                    GoTo FinalizeInit
                Else
                    ' As with streams, this either raises the event that reloads the units for the
                    ' chosen segment or, for entry 0, keeps the units the cascade has already
                    ' loaded.
                    Me.cboxSegments.SelectedIndex = cbIndex
                End If

                'Set the Unit
                ' i is an integer, since Unit_ID is a number
                Me.numUnitView = -1
                ' Linear search of UnitIDs for the shape's unit; e.g. with UnitIDs {4, 7, 9} and
                ' unit 7 the match is at i = 1, so numUnitView becomes 2.
                For i = 0 To numUnits - 1
                    If tempUnitID = UnitIDs(i) Then
                        'Yes, there is a match
                        numUnitView = i + 1
                        currUnitID = tempUnitID
                        Exit For
                    End If
                Next
                ' Still -1 means no entry matched; the first unit opened by the cascade stays on
                ' screen while every unit and photo navigation button is disabled.
                If Me.numUnitView = -1 Then
                    'Unable to find a Unit in the database that matches the ID
                    Me.tboxDescAtt.Text = "ERROR: The Unit in the shapefile does not match any Units for the selected Segment in the database"
                    Me.btnUnitStart.Enabled = False
                    Me.btnUnitPrevious.Enabled = False
                    Me.btnUnitNext.Enabled = False
                    Me.btnUnitEnd.Enabled = False


                    Me.btnPhotoStart.Enabled = False
                    Me.btnPhotoPrevious.Enabled = False
                    Me.btnPhotoNext.Enabled = False
                    Me.btnPhotoEnd.Enabled = False
                    GoTo FinalizeInit
                Else

                    Me.lblCurrentUnit.Text = numUnitView
                    Me.lblUnitIDVal.Text = currUnitID


                    ' With the example above, position 2 of 3 enables both Previous and Next;
                    ' Start and End keep the state LoadUnits gave them.
                    If numUnitView <= 1 Then
                        Me.btnUnitPrevious.Enabled = False
                    Else
                        Me.btnUnitPrevious.Enabled = True
                    End If

                    If numUnitView < numUnits Then
                        Me.btnUnitNext.Enabled = True
                    Else
                        Me.btnUnitNext.Enabled = False
                    End If

                    'Load the Photos
                    Call Me.LoadPhotos()



                    ' LoadPhotos has loaded the photos of currUnitID and displayed the first one;
                    ' the search below moves to the shape's photo by comparing photo IDs.
                    Me.numPhotoView = -1
                    For i = 0 To Me.V2Photos.Count - 1
                        If tempPhotoID = Me.V2Photos(i).photoID Then
                            Me.numPhotoView = i + 1
                            currPhotoID = tempPhotoID
                            fname = Me.V2Photos(i).photoFName
                            currPhotoIndex = i
                            Exit For
                        End If
                    Next
                    ' No match leaves the unit's first photo displayed, with all four photo
                    ' buttons disabled.
                    If Me.numPhotoView = -1 Then
                        'Unable to find a Photo in the database that matches the ID
                        Me.tboxDescAtt.Text = "ERROR: The Photo in the shapefile does not match any Photos for the selected Unit in the database"
                        Me.btnPhotoStart.Enabled = False
                        Me.btnPhotoPrevious.Enabled = False
                        Me.btnPhotoNext.Enabled = False
                        Me.btnPhotoEnd.Enabled = False
                        GoTo FinalizeInit
                    Else
                        ' numPhotoView and numPhotos both count from 1, so photo 3 of 3 disables
                        ' Next and photo 1 disables Previous.
                        Me.lblCurrentPhoto.Text = numPhotoView
                        Me.lblPhotoIDVal.Text = currPhotoID

                        If numPhotoView <= 1 Then
                            Me.btnPhotoPrevious.Enabled = False
                        Else
                            Me.btnPhotoPrevious.Enabled = True
                        End If

                        If numPhotoView < numPhotos Then
                            Me.btnPhotoNext.Enabled = True
                        Else
                            Me.btnPhotoNext.Enabled = False
                        End If
                    End If

                    ' Replaces the first photo LoadPhotos showed with the shape's photo;
                    ' UpdateInfo takes the 0-based index found by the search, which is
                    ' numPhotoView - 1.
                    Me.UpdatePicture(fname)
                    Me.UpdateInfo(currPhotoIndex)
                    Me.loading = False
                End If
            End If

            'Automatically show where the point is on the OverviewMap - on startup.
            ckboxViewOVMap.Checked = True

        Catch ex As Exception
            MsgBox("Error in frmViewer2_Load()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
' Reached after normal completion, after every GoTo and after the Catch, so the cursor is always
' restored and the user's own changes report their errors again.
FinalizeInit:
        Me.Cursor = Cursors.Default
        Me.loading = False
    End Sub

    ''' <summary>
    ''' Cancels the close and hides the form so the instance survives for reuse; the combos and
    ''' lists are emptied so that a later InitializePhotoViewer starts from nothing, and the main
    ''' map's selected shapes are cleared.
    ''' </summary>
    Private Sub frmViewer2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Closing event so that the items are cleared from the comboboxes
        Try
            'Clear the dropdowns
            cboxWatersheds.Items.Clear()
            cboxStreams.Items.Clear()
            cboxSegments.Items.Clear()

            'Clear the ArrayLists
            V2Photos.Clear()
            Watersheds.Clear()
            Streams.Clear()
            Segments.Clear()

            'Closed the reselection problem by clearing the selected shapes instead of closing form
            m_MapWin.View.ClearSelectedShapes()

            ' Setting Cancel keeps the form from being destroyed; the Closed handler below
            ' therefore runs only when a close is not cancelled.
            e.Cancel = True     'To Halt the unload
            Me.Hide()
        Catch ex As Exception
            MsgBox("Error in frmViewer2_Closing()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub frmViewer2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' On a real close the shared reference is cleared so it no longer points at the
            ' destroyed form.
            globalVariables.fViewer2 = Nothing
        Catch ex As Exception
            MsgBox("Error in frmViewer2_Closed()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub frmViewer2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        'When the size of the viewer is changed, don't distort the image
        Try
            ' The guard skips redrawing before any photos are loaded, and while none is viewed
            ' (numPhotoView -1, the shape's photo not found).
            If V2Photos.Count > 0 And numPhotoView > 0 Then
                ' Reloads the current photo so that a stretched view is rescaled to the new panel
                ' height.
                Dim fname As String = V2Photos(numPhotoView - 1).photoFName
                UpdatePicture(fname)
            End If
        Catch ex As Exception
            MsgBox("Error in frmViewer2_SizeChanged()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try

    End Sub
#End Region

#Region "Dropdown Events"
    Private Sub cboxWatersheds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxWatersheds.SelectedIndexChanged
        Try
            ' The tooltip is set to the chosen name, then LoadStreams loads that watershed's
            ' streams and continues the cascade.
            ttipWatersheds.SetToolTip(cboxWatersheds, cboxWatersheds.Text)
            ttipWatersheds.Active = True
            Call Me.LoadStreams()
        Catch ex As Exception
            MsgBox("Error in cboxWatersheds_SelectedIndexChanged()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub cboxStreams_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxStreams.SelectedIndexChanged
        Try
            ttipStreams.SetToolTip(cboxStreams, cboxStreams.Text)
            ttipStreams.Active = True
            ' Sets the tooltip to the chosen stream, then LoadSegments loads its segments and
            ' selects the first one.
            Call Me.LoadSegments()
        Catch ex As Exception
            MsgBox("Error in cboxStreams_SelectedIndexChanged()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub cboxSegments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxSegments.SelectedIndexChanged
        Try
            ttipSegments.SetToolTip(cboxSegments, cboxSegments.Text)
            ttipSegments.Active = True
            ' Sets the tooltip to the chosen segment, then LoadUnits reads its units and opens the
            ' first one.
            Call Me.LoadUnits()
        Catch ex As Exception
            MsgBox("Error in cboxSegments_SelectedIndexChanged()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub
#End Region

#Region "Unit Buttons"
    ''' <summary>
    ''' Goes to unit 1, reloads its photos and sets Previous and Next from the position; LoadUnits
    ''' also calls this handler to open every newly loaded segment. With a single unit, both
    ''' Previous and Next end up disabled.
    ''' </summary>
    Private Sub btnUnitStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitStart.Click
        Try
            Me.numUnitView = 1
            Me.lblCurrentUnit.Text = numUnitView

            currUnitID = Me.UnitIDs(0)
            Me.lblUnitIDVal.Text = currUnitID

            If Me.numUnitView <= 1 Then
                Me.btnUnitPrevious.Enabled = False
            Else
                Me.btnUnitPrevious.Enabled = True
            End If

            If Me.numUnitView < numUnits Then
                Me.btnUnitNext.Enabled = True
            Else
                Me.btnUnitNext.Enabled = False
            End If
            Call Me.LoadPhotos()
        Catch ex As Exception
            MsgBox("Error in btnUnitStart_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnUnitPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitPrevious.Click
        Try
            ' Previous is disabled at position 1, and a disabled button raises no Click, so
            ' numUnitView stays at 1 or more and UnitIDs(numUnitView - 1) stays in range.
            Me.numUnitView = Me.numUnitView - 1
            Me.lblCurrentUnit.Text = numUnitView

            currUnitID = Me.UnitIDs(Me.numUnitView - 1)
            Me.lblUnitIDVal.Text = currUnitID

            If Me.numUnitView <= 1 Then
                Me.btnUnitPrevious.Enabled = False
            Else
                Me.btnUnitPrevious.Enabled = True
            End If

            If Me.numUnitView < numUnits Then
                Me.btnUnitNext.Enabled = True
            Else
                Me.btnUnitNext.Enabled = False
            End If
            Call Me.LoadPhotos()
        Catch ex As Exception
            MsgBox("Error in btnUnitPrevious_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnUnitNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitNext.Click
        Try
            ' Next is disabled at numUnits, so the new position never passes numUnits; e.g. 4 of 5
            ' becomes 5, reads UnitIDs(4) and disables Next.
            Me.numUnitView = Me.numUnitView + 1
            Me.lblCurrentUnit.Text = numUnitView

            currUnitID = Me.UnitIDs(Me.numUnitView - 1)
            Me.lblUnitIDVal.Text = currUnitID

            If Me.numUnitView <= 1 Then
                Me.btnUnitPrevious.Enabled = False
            Else
                Me.btnUnitPrevious.Enabled = True
            End If

            If Me.numUnitView < numUnits Then
                Me.btnUnitNext.Enabled = True
            Else
                Me.btnUnitNext.Enabled = False
            End If
            Call Me.LoadPhotos()
        Catch ex As Exception
            MsgBox("Error in btnUnitNext_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnUnitEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnitEnd.Click
        Try
            ' Jumps to the last unit, whose ID sits at UnitIDs(numUnits - 1); like every unit
            ' button it ends with LoadPhotos, which restarts at the unit's first photo.
            Me.numUnitView = numUnits
            Me.lblCurrentUnit.Text = numUnitView

            currUnitID = Me.UnitIDs(numUnits - 1)
            Me.lblUnitIDVal.Text = currUnitID

            If Me.numUnitView <= 1 Then
                Me.btnUnitPrevious.Enabled = False
            Else
                Me.btnUnitPrevious.Enabled = True
            End If

            If Me.numUnitView < numUnits Then
                Me.btnUnitNext.Enabled = True
            Else
                Me.btnUnitNext.Enabled = False
            End If
            Call Me.LoadPhotos()
        Catch ex As Exception
            MsgBox("Error in btnUnitEnd_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub
#End Region

#Region "Photo Buttons"

    ''' <summary>
    ''' Shows the first photo; LoadPhotos calls this after every reload, so it also sets Previous
    ''' and Next for the fresh list. With one photo both end up disabled.
    ''' </summary>
    Private Sub btnPhotoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoStart.Click
        Try
            Dim fname As String
            Me.numPhotoView = 1
            Me.lblCurrentPhoto.Text = numPhotoView
            Me.currPhotoID = V2Photos(0).photoID
            fname = Me.V2Photos(0).photoFName


            Me.lblPhotoIDVal.Text = currPhotoID

            If Me.numPhotoView <= 1 Then
                Me.btnPhotoPrevious.Enabled = False
            Else
                Me.btnPhotoPrevious.Enabled = True
            End If

            If Me.numPhotoView < numPhotos Then
                Me.btnPhotoNext.Enabled = True
            Else
                Me.btnPhotoNext.Enabled = False
            End If

            Me.UpdatePicture(fname)
            Me.UpdateInfo(0)
        Catch ex As Exception
            MsgBox("Error in btnPhotoStart_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnPhotoPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoPrevious.Click
        Try
            Dim fname As String
            ' Previous is only enabled above position 1, so the index numPhotoView - 1 used below
            ' stays at 0 or more.
            numPhotoView = numPhotoView - 1
            Me.lblCurrentPhoto.Text = Me.numPhotoView
            Me.currPhotoID = Me.V2Photos.Item(numPhotoView - 1).photoID
            fname = Me.V2Photos.Item(numPhotoView - 1).photoFName

            Me.lblPhotoIDVal.Text = currPhotoID

            If Me.numPhotoView <= 1 Then
                Me.btnPhotoPrevious.Enabled = False
            Else
                Me.btnPhotoPrevious.Enabled = True
            End If

            If Me.numPhotoView < numPhotos Then
                Me.btnPhotoNext.Enabled = True
            Else
                Me.btnPhotoNext.Enabled = False
            End If

            Me.UpdatePicture(fname)
            Me.UpdateInfo(numPhotoView - 1)
        Catch ex As Exception
            MsgBox("Error in btnPhotoPrevious_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnPhotoNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoNext.Click
        Try
            Dim fname As String
            ' E.g. 2 of 3 becomes 3, reads V2Photos(2), disables Next and enables Previous.
            Me.numPhotoView = numPhotoView + 1
            Me.lblCurrentPhoto.Text = numPhotoView
            Me.currPhotoID = Me.V2Photos.Item(numPhotoView - 1).photoID
            fname = Me.V2Photos.Item(numPhotoView - 1).photoFName

            Me.lblPhotoIDVal.Text = currPhotoID

            If Me.numPhotoView <= 1 Then
                Me.btnPhotoPrevious.Enabled = False
            Else
                Me.btnPhotoPrevious.Enabled = True
            End If

            If Me.numPhotoView < numPhotos Then
                Me.btnPhotoNext.Enabled = True
            Else
                Me.btnPhotoNext.Enabled = False
            End If

            Me.UpdatePicture(fname)
            Me.UpdateInfo(numPhotoView - 1)
        Catch ex As Exception
            MsgBox("Error in btnPhotoNext_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub btnPhotoEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoEnd.Click
        Try
            Dim fname As String
            ' numPhotos was taken from the row count in LoadPhotos and equals V2Photos.Count, so
            ' numPhotos - 1 is the last entry.
            Me.numPhotoView = numPhotos
            Me.lblCurrentPhoto.Text = numPhotoView
            Me.currPhotoID = Me.V2Photos.Item(numPhotos - 1).photoID
            fname = Me.V2Photos.Item(numPhotos - 1).photoFName

            Me.lblPhotoIDVal.Text = currPhotoID

            If Me.numPhotoView <= 1 Then
                Me.btnPhotoPrevious.Enabled = False
            Else
                Me.btnPhotoPrevious.Enabled = True
            End If

            If Me.numPhotoView < numPhotos Then
                Me.btnPhotoNext.Enabled = True
            Else
                Me.btnPhotoNext.Enabled = False
            End If

            Me.UpdatePicture(fname)
            Me.UpdateInfo(numPhotos - 1)
        Catch ex As Exception
            MsgBox("Error in btnPhotoEnd_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub
#End Region

#Region "Other Events"

    Private Sub ckboxChangePhotoView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckboxChangePhotoView.CheckedChanged
        Try
            ' Toggling the view mode redraws the current photo in the new mode; the guard skips
            ' this when no photo is being viewed.
            If V2Photos.Count > 0 And numPhotoView > 0 Then
                Dim fname As String = V2Photos(numPhotoView - 1).photoFName
                UpdatePicture(fname)
            End If
        Catch ex As Exception
            MsgBox("Error in ckboxChangePhotoView_CheckedChanged()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    'This sub draws the point on the ovmap
    Private Sub ckboxViewOVMap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckboxViewOVMap.CheckedChanged

        'Set the map color for the overview point
        Dim tempIndex As Integer = -1
        ' Draws the current unit's point when checked and clears it when unchecked, using the same
        ' steps UpdateInfo repeats on each photo change. Setting Checked to True only raises this
        ' event if the box was unchecked before; otherwise the point UpdateInfo drew stays.
        Dim overviewShapefile As New MapWinGIS.Shapefile(), i As Integer
        Dim ovX As Double, ovY As Double

        If ckboxViewOVMap.Checked = True Then
            'Clear any old drawing
            If Not (OVDrawLH < 0) Then
                ' Only one marker exists at a time: the previous drawing layer is cleared before a
                ' new one is created.
                mapOverview.ClearDrawing(OVDrawLH)
            End If

            'Create a new framework for drawing
            OVDrawLH = mapOverview.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)

            'Open the shapefile 
            Dim exists As Boolean = overviewShapefile.Open(globalVariables.m_MapWin.Layers.Item(shapeLH).FileName, Nothing)

            'Make sure the shapefile is still there
            If Not exists Then
                ' Unchecking below re-enters this handler through its Else branch, which clears
                ' the drawing just created while OVDrawLH still holds it; the overview map is then
                ' emptied and both handles reset.
                MsgBox("Unable to access the shapefile for the OverviewMap: No info will be displayed")
                ckboxViewOVMap.Enabled = False
                ckboxViewOVMap.Checked = False
                'Dispose of the overview map and set its layer/drawing to -1.
                mapOverview.RemoveAllLayers()
                mapOverview.ClearDrawings()
                OVLH = -1
                OVDrawLH = -1
                Exit Sub
            End If

            'Find the selected shape in the shapefile
            tempIndex = -1
            ' The shape is the first whose watershed, stream and segment cells equal the combo
            ' texts and whose unit cell equals currUnitID; the photo plays no part, so every photo
            ' of a unit marks the same point.
            For i = 0 To overviewShapefile.NumShapes - 1
                If overviewShapefile.CellValue(WSIndex, i) = cboxWatersheds.Text And _
                    overviewShapefile.CellValue(StreamIndex, i) = cboxStreams.Text And _
                    overviewShapefile.CellValue(SegIndex, i) = cboxSegments.Text And _
                    overviewShapefile.CellValue(UnitIndex, i) = currUnitID Then
                    tempIndex = i
                    Exit For
                End If
            Next

            'Make sure a shape was found.
            If tempIndex = -1 Then
                overviewShapefile.Close()
                If Not (OVDrawLH < 0) Then
                    mapOverview.ClearDrawing(OVDrawLH)
                    OVDrawLH = -1
                End If
                MsgBox("Unable to show point on Overview Map: Corresponding shape was not found in the shapefile")
                Exit Sub
            End If

            'Get the x and y coordinates from the shape.
            ovX = CDbl(overviewShapefile.CellValue(xIndex, tempIndex))
            ' The point comes from the attribute columns at xIndex and yIndex rather than from the
            ' shape's geometry, and it is placed in map coordinates because the drawing list is
            ' spatially referenced.
            ovY = CDbl(overviewShapefile.CellValue(yIndex, tempIndex))


            'Close the shapefile
            overviewShapefile.Close()

            ' Draws the marker onto the drawing layer created above, black at size 6.
            mapOverview.DrawPoint(ovX, ovY, currentSize, Convert.ToUInt32(RGB(currentColor.R, currentColor.G, currentColor.B)))
        Else
            ' Unchecking only clears the marker; the overview layer itself stays.
            If Not (OVDrawLH < 0) Then
                mapOverview.ClearDrawing(OVDrawLH)
            End If
        End If
    End Sub

    Private Sub cbtnClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtnClipboard.Click
        Try
            ' Copies the image as the box holds it: the scaled bitmap in stretched mode, or the
            ' image loaded from the file in full-size mode.
            System.Windows.Forms.Clipboard.SetDataObject(Me.pboxViewer.Image)
        Catch ex As Exception
            MsgBox("Error in cbtnClipboard_Click()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    Private Sub cbtnClosePV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtnClosePV.Click
        ' Hiding directly skips the Closing handler, so the combos, lists and main-map selection
        ' stay as they are.
        Me.Hide()
    End Sub

#End Region

#Region "Form Procedures and Functions"

    ''' <summary>
    ''' Reads every watershed ID and name, trims the names, and adds them to the Watersheds list and
    ''' the combo in the same order. Only the combo is cleared here, so the list relies on
    ''' InitializePhotoViewer clearing it first.
    ''' </summary>
    Private Sub LoadWatersheds()
        'This procedures clears, then loads the cbox with Watersheds
        Dim i As Integer
        Dim tempWSInfo As globalStructs.V2cboxInfo
        Dim watershedDT As New DataTable

        Try
            Me.Cursor = Cursors.WaitCursor

            'Get the distinct Watersheds from the Watersheds table
            dbQuery = "select distinct Watershed_ID, Watershed_Name from Watersheds"
            ' OpenTable runs the query against connString and returns the rows as the DataTable
            ' examined below.
            watershedDT = globalFunctions.OpenTable("watershedDT", dbQuery, connString)

            'Exit the proc if there are no Watersheds in the database
            If watershedDT.Rows.Count <= 0 Then
                ' With no rows every control is disabled; the wait cursor set above is left for
                ' FinalizeInit in InitializePhotoViewer to restore.
                Me.DisableAll()
                Exit Sub
            End If

            'Clear the cbox
            Me.cboxWatersheds.Items.Clear()
            'Load the cbox here
            For i = 0 To watershedDT.Rows.Count - 1
                'Add the Watershed ID to the arraylist
                tempWSInfo = New globalStructs.V2cboxInfo
                tempWSInfo.ID = CInt(watershedDT.Rows(i).Item("Watershed_ID"))    'ID is used for extracting the streams for this watershed
                tempWSInfo.Name = Trim((watershedDT.Rows(i).Item("Watershed_Name")))   'Name is used for comparing with the shapefile
                Watersheds.Add(tempWSInfo)

                'Add the Watershed Name to the cbox
                cboxWatersheds.Items.Add(tempWSInfo.Name)
            Next
            'Clear the DataTable when done
            watershedDT.Clear()
            watershedDT = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error in LoadWatersheds()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Turns the selected watershed name back into wsID, queries its streams, refills the stream
    ''' combo and list, and selects the first stream to carry the cascade on.
    ''' </summary>
    Private Sub LoadStreams()
        'This procedure clears, then loads the Stream cbox for a selected Watershed
        Dim i As Integer
        Dim tempStreamInfo As globalStructs.V2cboxInfo
        Dim streamDT As New DataTable

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Lookup is by name, so with two watersheds of the same trimmed name the first one's
            ' ID is used; no match keeps the previous wsID.
            For i = 0 To Watersheds.Count - 1
                If Watersheds.Item(i).name = cboxWatersheds.Text Then
                    'We found the wsID
                    wsID = Watersheds.Item(i).id
                    Exit For
                End If
            Next

            'Get the distinct Streams from the Streams table
            dbQuery = "select distinct Stream_ID, Stream_Name from Streams where Watershed_ID = " & _
            wsID
            streamDT = globalFunctions.OpenTable("streamDT", dbQuery, connString)

            'Exit the proc if there are no Streams in the database
            If streamDT.Rows.Count <= 0 Then
                ' While loading, an empty result only exits, and InitializePhotoViewer reports the
                ' stream it cannot find.
                If Me.loading = False Then
                    Me.tboxDescAtt.Text = "ERROR: There were no Streams available for the selected Watershed in the database"
                    Me.DisableAll()
                    Me.cboxWatersheds.Enabled = True
                    Me.cboxWatersheds.BackColor = Color.White
                End If
                Exit Sub
            End If

            'Clear the Stream cbox and list
            Me.cboxStreams.Items.Clear()
            ' The combo and the list are cleared together so that they stay aligned item for item.
            Streams.Clear()

            'Load the cboxes here
            For i = 0 To streamDT.Rows.Count - 1
                tempStreamInfo = New globalStructs.V2cboxInfo
                tempStreamInfo.ID = CInt(streamDT.Rows(i).Item("Stream_ID"))              'ID is used for extracting the segments for this Stream
                tempStreamInfo.Name = Trim((streamDT.Rows(i).Item("Stream_Name")))  'Name is used for comparing with the shapefile
                Streams.Add(tempStreamInfo)
                cboxStreams.Items.Add(tempStreamInfo.Name)
            Next

            'Enable all cboxes with data
            Call EnableAll()
            ' EnableAll runs first so every control is live before the cascade, and a deeper level
            ' with no data disables its own buttons again. Items.Clear left no selection, so index
            ' 0 is a change and raises SelectedIndexChanged, which loads the segments.
            Me.cboxStreams.SelectedIndex = 0

            'Clear the DataTables when done
            streamDT.Clear()
            streamDT = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error in LoadStreams()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves streamID from the selected stream name, queries the segments of that watershed and
    ''' stream, refills the segment combo and list, and selects the first segment.
    ''' </summary>
    Private Sub LoadSegments()
        'This procedure clears, then loads the Segment cbox for a selected Watershed and Stream
        Dim i As Integer
        Dim tempSegmentInfo As globalStructs.V2cboxInfo
        Dim segmentDT As New DataTable

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Same rule as the watershed lookup: the first name match wins and no match keeps the
            ' previous streamID.
            For i = 0 To Streams.Count - 1
                If Streams.Item(i).name = cboxStreams.Text Then
                    'We found the streamID
                    streamID = Streams.Item(i).id
                    Exit For
                End If
            Next

            'Get the distinct Segments from the Stream_Segments table
            dbQuery = "select distinct Segment_ID, Segment_Name from Stream_Segments where Watershed_ID = " & _
            wsID & " and Stream_ID = " & streamID

            segmentDT = globalFunctions.OpenTable("segmentDT", dbQuery, connString)

            'Exit the proc if there are no Segments in the database
            If segmentDT.Rows.Count <= 0 Then
                ' While loading the empty result exits quietly; otherwise only the watershed and
                ' stream combos are left enabled so a different choice can be made.
                If Me.loading = False Then
                    Me.tboxDescAtt.Text = "ERROR: There were no Segments available for the selected Stream in the database"
                    Me.DisableAll()
                    Me.cboxWatersheds.Enabled = True
                    Me.cboxWatersheds.BackColor = Color.White
                    Me.cboxStreams.Enabled = True
                    Me.cboxStreams.BackColor = Color.White
                End If
                Exit Sub
            End If

            'Clear the Segment cbox and list
            Me.cboxSegments.Items.Clear()
            Segments.Clear()

            'Load the cboxes here
            For i = 0 To segmentDT.Rows.Count - 1
                tempSegmentInfo = New globalStructs.V2cboxInfo
                tempSegmentInfo.ID = CInt(segmentDT.Rows(i).Item("Segment_ID"))           'ID is used for extracting the units for this Segment
                tempSegmentInfo.Name = Trim(segmentDT.Rows(i).Item("Segment_Name"))      'Name is used for comparing with the shapefile
                Segments.Add(tempSegmentInfo)
                cboxSegments.Items.Add(tempSegmentInfo.Name)
            Next

            'Enable all cboxes with data
            Call EnableAll()

            ' Selecting entry 0 of the freshly filled combo raises the event that runs LoadUnits.
            Me.cboxSegments.SelectedIndex = 0

            'Clear the DataTables when done
            segmentDT.Clear()
            segmentDT = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error in LoadSegments()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Queries the distinct unit IDs found in the Photos table for the selected segment, so a unit
    ''' without photos never appears, stores them in UnitIDs and opens the first unit.
    ''' </summary>
    Private Sub LoadUnits()
        'This procedure loads the Units for a selected Stream and WS
        Dim i As Integer
        Dim unitDT As New DataTable

        Try
            Me.Cursor = Cursors.WaitCursor

            For i = 0 To Segments.Count - 1
                If Segments.Item(i).name = cboxSegments.Text Then
                    'We found the segmentID
                    segmentID = Segments.Item(i).id
                    Exit For
                End If
            Next

            'Get the distinct UnitIDs from the Photos table
            dbQuery = "select distinct Unit_ID from Photos where Watershed_ID = " & _
            wsID & " and Stream_ID = " & streamID & _
            " and Segment_ID = " & segmentID
            unitDT = globalFunctions.OpenTable("unitDT", dbQuery, connString)

            'Exit the proc if there are no Units in the database
            If unitDT.Rows.Count <= 0 Then
                ' When not loading, all eight navigation buttons are disabled; the combos stay as
                ' they are so another segment can be chosen.
                If Me.loading = False Then
                    Me.tboxDescAtt.Text = "ERROR: There were no Units available for the selected Segment in the database"
                    Me.btnUnitStart.Enabled = False
                    Me.btnUnitPrevious.Enabled = False
                    Me.btnUnitNext.Enabled = False
                    Me.btnUnitEnd.Enabled = False
                    Me.btnPhotoStart.Enabled = False
                    Me.btnPhotoPrevious.Enabled = False
                    Me.btnPhotoNext.Enabled = False
                    Me.btnPhotoEnd.Enabled = False
                End If
                Exit Sub
            End If

            ' numUnits is at least 1 here, so ReDim gives UnitIDs the indexes 0 to numUnits - 1;
            ' e.g. 3 rows give UnitIDs(0) to UnitIDs(2).
            numUnits = unitDT.Rows.Count

            ReDim UnitIDs(numUnits - 1)

            'Load an array that contains the UnitIDs
            For i = 0 To numUnits - 1
                UnitIDs(i) = CInt(unitDT.Rows(i).Item("Unit_ID"))
            Next

            Me.lblTotalUnit.Text = CStr(numUnits)

            ' All eight buttons are enabled first; btnUnitStart_Click then disables Previous and
            ' Next as the position needs, and LoadPhotos settles the photo buttons.
            btnUnitStart.Enabled = True
            btnUnitPrevious.Enabled = True
            btnUnitNext.Enabled = True
            btnUnitEnd.Enabled = True
            btnPhotoStart.Enabled = True
            btnPhotoPrevious.Enabled = True
            btnPhotoNext.Enabled = True
            btnPhotoEnd.Enabled = True

            ' Calling the handler directly opens unit 1, which loads that unit's photos.
            btnUnitStart_Click(Me, New System.EventArgs)

            'Clear the DataTables when done
            unitDT.Clear()
            unitDT = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error in LoadUnits()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Queries every photo of the current unit, fills V2Photos with a placeholder for each empty
    ''' description, date or note, and shows the first photo through btnPhotoStart_Click.
    ''' </summary>
    Private Sub LoadPhotos()
        Dim i As Integer
        Dim photoDT As New DataTable

        Dim tempPhotoViewer As globalStructs.PhotosViewer2

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The query joins all four IDs, so it depends on wsID, streamID, segmentID and
            ' currUnitID having been set by the preceding selections.
            dbQuery = "select Photo_ID, Photo_Description, Photo_Date, Photo_Notes, File_Name from Photos where Watershed_ID = " & _
            wsID & " and Stream_ID = " & streamID & _
            " and Segment_ID = " & segmentID & _
            " and Unit_ID = " & Me.currUnitID

            'Get the info
            photoDT = globalFunctions.OpenTable("photoDT", dbQuery, connString)

            'Exit the proc if there are no Photos in the database
            If photoDT.Rows.Count <= 0 Then
                ' When not loading, only the photo buttons are disabled, so the user can still
                ' move to another unit.
                If Me.loading = False Then
                    Me.tboxDescAtt.Text = "ERROR: There were no Photos available for the selected Unit in the database"
                    Me.btnPhotoStart.Enabled = False
                    Me.btnPhotoPrevious.Enabled = False
                    Me.btnPhotoNext.Enabled = False
                    Me.btnPhotoEnd.Enabled = False
                End If
                Exit Sub
            End If
            'Update the indicator showing how many photos there are for the selected Unit
            numPhotos = photoDT.Rows.Count

            'Make sure the V2Photos list is clear
            V2Photos.Clear()

            'Load a list of the viewer photos
            For i = 0 To numPhotos - 1
                tempPhotoViewer = New globalStructs.PhotosViewer2
                tempPhotoViewer.photoID = CInt(photoDT.Rows(i).Item("Photo_ID"))

                ' DBNull fields are replaced with a fixed placeholder so the text boxes filled by
                ' UpdateInfo always receive text.
                If Not photoDT.Rows(i).Item("Photo_Description") Is System.DBNull.Value Then
                    tempPhotoViewer.photoDesc = photoDT.Rows(i).Item("Photo_Description")
                Else
                    tempPhotoViewer.photoDesc = "*** None Given in Database ***"
                End If

                If Not photoDT.Rows(i).Item("Photo_Date") Is System.DBNull.Value Then
                    tempPhotoViewer.photoDate = photoDT.Rows(i).Item("Photo_Date")
                Else
                    tempPhotoViewer.photoDate = "*** None Given in Database ***"
                End If

                If Not photoDT.Rows(i).Item("Photo_Notes") Is System.DBNull.Value Then
                    tempPhotoViewer.photoNotes = photoDT.Rows(i).Item("Photo_Notes")
                Else
                    tempPhotoViewer.photoNotes = "*** None Given in Database ***"
                End If

                ' The file name is stored without an extension; UpdatePicture appends ".JPG" when
                ' it builds the path.
                tempPhotoViewer.photoFName = photoDT.Rows(i).Item("File_Name")

                V2Photos.Add(tempPhotoViewer)
            Next

            Me.lblTotalPhoto.Text = CStr(numPhotos)

            ' Enabled first, then btnPhotoStart_Click disables Previous and Next as the position
            ' requires.
            btnPhotoStart.Enabled = True
            btnPhotoPrevious.Enabled = True
            btnPhotoNext.Enabled = True
            btnPhotoEnd.Enabled = True

            btnPhotoStart_Click(Me, New System.EventArgs)

            'Clear the DataTables when done
            photoDT.Clear()
            photoDT = Nothing
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error in LoadPhotos()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer:frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the photo file and shows it either scaled to the panel height or at full size with
    ''' scrollbars, according to ckboxChangePhotoView; an indeterminate check state matches neither
    ''' branch and leaves the picture as it is.
    ''' </summary>
    Private Sub UpdatePicture(ByVal filename As String)
        'Changes the picture according to the given filename
        Dim bmap As System.Drawing.Bitmap
        Dim tempImage As System.Drawing.Image
        Dim imageName As String
        Dim scale As Double
        ' The image on display is captured before any replacement so it can be disposed once the
        ' new one is in the box.
        Dim oldImage As System.Drawing.Image = pboxViewer.Image

        Try
            ' A zero-height panel would give a zero scale and a zero-height bitmap, so drawing is
            ' skipped until the panel has height again.
            If pnlPboxScroll.Height > 0 Then
                ' E.g. filename P0012 gives the path imageLocation combined with P0012.JPG.
                imageName = System.IO.Path.Combine(globalVariables.imageLocation, filename & ".JPG")

                'Either view the whole photograph, or view at full size and use scrollbars
                If ckboxChangePhotoView.CheckState = CheckState.Checked Then
                    'Stretch the image to the viewer

                    Try
                        tempImage = System.Drawing.Image.FromFile(imageName)
                    Catch
                        ' A missing file clears the picture so no earlier photo stays beside the
                        ' new record's details; the message box is skipped while loading.
                        If Me.loading = False Then
                            MsgBox("Error: The file " & filename & " is missing from the specified location( " & _
                                       globalVariables.imageLocation & " )" & Chr(13) & _
                                        "There is no image available for this location")
                        End If
                        imageName = ""
                        If Not pboxViewer.Image Is Nothing Then
                            pboxViewer.Image.Dispose()
                        End If
                        pboxViewer.Image = Nothing
                        Exit Sub
                    End Try

                    ' Scales by height only and keeps the aspect ratio: a 3000 by 2000 image in a
                    ' 400-pixel panel gives scale 0.2 and a 600 by 400 bitmap.
                    scale = pnlPboxScroll.Height / tempImage.Height
                    bmap = New System.Drawing.Bitmap(tempImage, CInt(tempImage.Width * scale), pnlPboxScroll.Height)
                    pboxViewer.Dock = DockStyle.Fill
                    pnlPboxScroll.AutoScroll = False
                    ' Switching out of AutoSize, which full-size mode leaves behind, before
                    ' setting Height and Width lets those sizes stick; CenterImage then centres
                    ' the bitmap in the panel-sized box, cropping both sides equally if it is
                    ' wider.
                    pboxViewer.SizeMode = PictureBoxSizeMode.Normal
                    pboxViewer.Height = pnlPboxScroll.Height
                    pboxViewer.Width = pnlPboxScroll.Width
                    pboxViewer.SizeMode = PictureBoxSizeMode.CenterImage
                    ' The box keeps a clone so that bmap and tempImage, which keeps its file open
                    ' while it exists, can both be disposed here.
                    pboxViewer.Image = bmap.Clone
                    ' The old image is disposed only after the new one is assigned, so the box
                    ' never holds a disposed image.
                    If Not oldImage Is Nothing Then oldImage.Dispose()
                    bmap.Dispose()
                    tempImage.Dispose()
                    bmap = Nothing
                    tempImage = Nothing
                ElseIf ckboxChangePhotoView.CheckState = CheckState.Unchecked Then
                    ' Full-size mode lets the panel scroll and the picture box grow to the image.
                    pnlPboxScroll.AutoScroll = True
                    pboxViewer.Dock = DockStyle.None
                    pboxViewer.SizeMode = PictureBoxSizeMode.Normal
                    ' viewerX and viewerY give a starting size before AutoSize resizes the box to
                    ' the loaded image.
                    pboxViewer.Height = globalVariables.viewerY
                    pboxViewer.Width = globalVariables.viewerX
                    pboxViewer.SizeMode = PictureBoxSizeMode.AutoSize


                    Try
                        ' This image is shown directly, so its file stays open while it is
                        ' displayed; the one it replaces is disposed, which releases its file.
                        pboxViewer.Image = System.Drawing.Image.FromFile(imageName)
                        If Not oldImage Is Nothing Then oldImage.Dispose()
                    Catch
                        ' If loading fails, the previous image stays in the box, as it is only
                        ' disposed after a successful load.
                        MsgBox("Error: The file " & filename & " is missing from the specified location( " & _
                                       globalVariables.imageLocation & " )" & Chr(13) & _
                                        "There is no image available for this location")
                        imageName = ""
                        Exit Sub
                    End Try
                End If
            End If
        Catch ex As Exception
            MsgBox("Error in UpdatePicture()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer : frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the attributes of V2Photos(index), where index is 0-based, and, when the overview
    ''' checkbox is checked, redraws the unit's point with the same steps as
    ''' ckboxViewOVMap_CheckedChanged.
    ''' </summary>
    Private Sub UpdateInfo(ByVal index As Integer)
        Dim i As Integer
        Dim overviewShapefile As MapWinGIS.Shapefile = New MapWinGIS.Shapefile()
        Dim tempIndex As Integer
        Dim ovX As Double, ovY As Double
        Try
            'The index is one less than the photo number
            tboxDescAtt.Text = V2Photos(index).photoDesc
            tboxDateAtt.Text = V2Photos(index).photoDate
            tboxFNameAtt.Text = V2Photos(index).photoFName
            tboxNotesAtt.Text = V2Photos(index).photoNotes

            'Mark the Overview Map
            If ckboxViewOVMap.Checked = True Then
                'Clear any old drawing
                If Not (OVDrawLH < 0) Then
                    ' Only one marker is kept: the old drawing layer is cleared before a new one
                    ' is made.
                    mapOverview.ClearDrawing(OVDrawLH)
                End If

                'Create a new framework for drawing
                OVDrawLH = mapOverview.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)

                'Open the shapefile 
                Dim exists As Boolean = overviewShapefile.Open(globalVariables.m_MapWin.Layers.Item(shapeLH).FileName, Nothing)

                'Make sure the shapefile is still there
                If Not exists Then
                    ' Unchecking the box raises its CheckedChanged handler, whose Else branch
                    ' clears the drawing just created before the overview map is emptied below.
                    MsgBox("Unable to access the shapefile for the OverviewMap: No info will be displayed")
                    ckboxViewOVMap.Enabled = False
                    ckboxViewOVMap.Checked = False
                    'Dispose of the overview map and set its layer/drawing to -1.
                    mapOverview.RemoveAllLayers()
                    mapOverview.ClearDrawings()
                    OVLH = -1
                    OVDrawLH = -1
                    Exit Sub
                End If


                'Find the selected shape in the shapefile
                tempIndex = -1
                ' Same match rule as the checkbox handler: first shape with equal watershed,
                ' stream and segment texts and the current unit ID.
                For i = 0 To overviewShapefile.NumShapes - 1
                    If overviewShapefile.CellValue(WSIndex, i) = cboxWatersheds.Text And _
                        overviewShapefile.CellValue(StreamIndex, i) = cboxStreams.Text And _
                         overviewShapefile.CellValue(SegIndex, i) = cboxSegments.Text And _
                         overviewShapefile.CellValue(UnitIndex, i) = currUnitID Then
                        tempIndex = i
                        Exit For
                    End If
                Next

                'Make sure a shape was found.
                If tempIndex = -1 Then
                    overviewShapefile.Close()
                    If Not (OVDrawLH < 0) Then
                        mapOverview.ClearDrawing(OVDrawLH)
                        OVDrawLH = -1
                    End If
                    MsgBox("Unable to show point on Overview Map: Corresponding shape was not found in the shapefile")
                    Exit Sub
                End If

                'Get the x and y coordinates from the shape.
                ovX = CDbl(overviewShapefile.CellValue(xIndex, tempIndex))
                ' Coordinates come from the attribute columns, not from the shape geometry.
                ovY = CDbl(overviewShapefile.CellValue(yIndex, tempIndex))

                'Close the shapefile
                overviewShapefile.Close()

                ' Draws the black size-6 marker onto the drawing layer created above.
                mapOverview.DrawPoint(ovX, ovY, currentSize, Convert.ToUInt32(RGB(currentColor.R, currentColor.G, currentColor.B)))
            End If
        Catch ex As Exception
            MsgBox("Error in UpdateInfo()" & Chr(13) & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer : frmViewer2")
        End Try
    End Sub

    ''' <summary>
    ''' Disables every combo, navigation button and option; the combos take the form's BackColor so
    ''' they look inactive, and callers re-enable single combos afterwards to allow a new choice.
    ''' </summary>
    Private Sub DisableAll()
        'This procedure disables all functions in frmViewer and the cboxes
        cboxWatersheds.Enabled = False
        cboxWatersheds.BackColor = BackColor
        cboxStreams.Enabled = False
        cboxStreams.BackColor = BackColor
        cboxSegments.Enabled = False
        cboxSegments.BackColor = BackColor
        btnUnitStart.Enabled = False
        btnUnitPrevious.Enabled = False
        btnUnitNext.Enabled = False
        btnUnitEnd.Enabled = False
        btnPhotoStart.Enabled = False
        btnPhotoPrevious.Enabled = False
        btnPhotoNext.Enabled = False
        btnPhotoEnd.Enabled = False
        ckboxChangePhotoView.Enabled = False
        ckboxViewOVMap.Enabled = False
        cbtnClipboard.Enabled = False
    End Sub

    ''' <summary>
    ''' Turns everything on with white combos whatever data is present; callers narrow it
    ''' afterwards, e.g. btnUnitStart_Click and btnPhotoStart_Click disable Previous and Next at the
    ''' ends of a list.
    ''' </summary>
    Private Sub EnableAll()
        'This procedure enables all functions in frmViewer and the cboxes
        cboxWatersheds.Enabled = True
        cboxWatersheds.BackColor = Color.White
        cboxStreams.Enabled = True
        cboxStreams.BackColor = Color.White
        cboxSegments.Enabled = True
        cboxSegments.BackColor = Color.White
        btnUnitStart.Enabled = True
        btnUnitPrevious.Enabled = True
        btnUnitNext.Enabled = True
        btnUnitEnd.Enabled = True
        btnPhotoStart.Enabled = True
        btnPhotoPrevious.Enabled = True
        btnPhotoNext.Enabled = True
        btnPhotoEnd.Enabled = True
        ckboxChangePhotoView.Enabled = True
        ckboxViewOVMap.Enabled = True
        cbtnClipboard.Enabled = True
    End Sub
#End Region

End Class
