Imports PhotoViewer

''' <summary>
''' 004_PhotoViewer in location mode through the stand-in host: frmPhotoViewer over the sample
''' locations (locations.shp, locations.sql), photos and a location added (the location by a click
''' in the map), comments added and listed, and the refusals, with PhotoViewerTests' helpers.
''' </summary>
Public Class PhotoViewerLocationTests
    Private Shared ReadOnly Sql As String = PhotoViewerTests.Schema & IO.File.ReadAllText(IO.Path.Combine(PhotoViewerTests.Data, "locations.sql"))

    ''' <summary>Calls a control's protected On... event method, as a key or a click of the user does.</summary>
    Friend Shared Sub Raise(ByVal c As Control, ByVal Name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The setup in location mode with the sample shapefile and image folder.</summary>
    Private Shared Function Setup(ByVal Dir As String, ByVal SelectDatabase As Action(Of frmDBConnection)) As KeyValuePair(Of String, Action(Of Form))
        Return PhotoViewerTests.Handle("frmDBConnection", Sub(f)
                                                              Dim d As frmDBConnection = CType(f, frmDBConnection)
                                                              SelectDatabase(d)
                                                              d.tboxShapefilePath.Text = IO.Path.Combine(Dir, "locations.shp")
                                                              d.tboxImageLoc.Text = IO.Path.Combine(Dir, "images")
                                                              d.rbtnLocationBased.Checked = True
                                                              d.ValidateChildren()
                                                              d.btnOK.PerformClick()
                                                          End Sub)
    End Function

    ''' <summary>frmPhotoAdder adds a new image from outside the image folder, described "New N".</summary>
    Private Shared Function AddPhotos(ByVal Dir As String) As KeyValuePair(Of String, Action(Of Form))
        Dim n As Integer = 0
        Return PhotoViewerTests.Handle("frmPhotoAdder", Sub(f)
                                                            Dim a As frmPhotoAdder = CType(f, frmPhotoAdder)
                                                            n += 1
                                                            a.tboxDescription.Text = "New " & n
                                                            a.tboxFileName.Text = IO.Path.Combine(Dir, "new" & n & ".jpg")
                                                            IO.File.Copy(IO.Path.Combine(Dir, "images", "P001.JPG"), a.tboxFileName.Text)
                                                            a.ValidateChildren()
                                                            a.cbtnAdd.PerformClick()
                                                        End Sub)
    End Function

    Private Shared Function Rows(ByVal Query As String) As String
        Dim t As DataTable = globalFunctions.OpenTable("t", Query, globalVariables.connString)
        Return String.Join(";", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Function

    Private Shared Function Photos(ByVal v As frmPhotoViewer) As String
        Return String.Join("|", v.cboxPhotos.Items.Cast(Of String)) & "/" & v.cboxPhotos.Text
    End Function

    ''' <summary>Opens the comments of the location or its photo, adds one by Author with Text, and
    ''' returns the listed comments' first column.</summary>
    Private Shared Function AddComment(ByVal Button As Button, ByVal Author As String, ByVal Text As String) As String
        Button.PerformClick()
        Dim cv As frmCommentViewer = globalVariables.fCommentViewer
        cv.cbtnComAdd.PerformClick()
        Dim ca As frmCommentAdder = globalVariables.fCommentAdder
        ca.tboxAuthor.Text = Author
        ca.tboxComment.Text = Text
        ca.ValidateChildren()
        ca.cbtnAddComment.PerformClick()
        Dim listed As String = String.Join("|", cv.lvComments.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)) & "/" & cv.tboxComment.Text
        cv.Close()
        Return listed
    End Function

    ''' <summary>Steps through the locations and photos; adds a photo after a gap in the IDs, a location
    ''' by a map click with its first photo, and comments to the new photo and location; selects points.</summary>
    Private Shared Sub LocationJobs(ByVal host As Host.MainForm, ByVal Dir As String)
        host.ItemClicked("PhotoViewer")
        Dim v As frmPhotoViewer = globalVariables.fPhotoViewer
        Assert.True(v.Visible)
        Assert.Equal({"Old Mill", "North Bridge"}, v.cboxLocations.Items.Cast(Of String))
        Assert.Equal("2", v.lblNumLocations.Text)
        Assert.Equal("Mill race|Wheel pit/Mill race", Photos(v))
        Assert.NotNull(v.pboxPhoto.Image)
        v.cboxPhotos.SelectedIndex = 1
        Assert.Equal("Wheel pit|2006-05-01|East|None", String.Join("|", v.tboxDescription.Text, v.tboxDate.Text, v.tboxDirection.Text, v.tboxNotes.Text))
        v.cboxLocations.SelectedIndex = 1
        Assert.Equal("Deck/Deck", Photos(v))

        ' The Old Mill's photos are 1 and 3: the new one is 4, shown last.
        v.cboxLocations.SelectedIndex = 0
        v.cbtnAddPhoto.PerformClick()
        Assert.Equal("1;3;4", Rows("select Photo_ID from Photos where Location_ID = 1 order by Photo_ID"))
        Assert.Equal("Mill race|Wheel pit|New 1/New 1", Photos(v))
        Assert.True(IO.File.Exists(IO.Path.Combine(Dir, "images", "new1.jpg")))

        v.cbtnAddLoc.PerformClick()
        Dim a As frmLocationAdder = globalVariables.fLocationAdder
        a.tboxLocDescription.Text = "Ferry Landing"
        Raise(a.tboxLocDescription, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        a.cbtnGISFromMap.PerformClick()
        Dim x, y As Double
        host.Map.PixelToProj(40, 30, x, y)
        Raise(host.Map, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0))
        Raise(host.Map, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0))
        Assert.Equal("2", v.lblNumLocations.Text)
        ' A click moves the focus to the button first, which validates the name.
        a.ActiveControl = a.cbtnAddLocation
        a.cbtnAddLocation.PerformClick()
        Dim sf As New MapWinGIS.Shapefile
        sf.Open(IO.Path.Combine(Dir, "locations.shp"))
        Assert.Equal(3, sf.NumShapes)
        Assert.Equal("3|Ferry Landing", sf.CellValue(0, 2) & "|" & sf.CellValue(1, 2))
        Assert.InRange(Math.Abs(CDbl(sf.CellValue(2, 2)) - x) + Math.Abs(CDbl(sf.CellValue(3, 2)) - y), 0, 0.002)
        Assert.InRange(Math.Abs(sf.Shape(2).Point(0).x - x) + Math.Abs(sf.Shape(2).Point(0).y - y), 0, 0.0002)
        sf.Close()
        Assert.Equal(3, CType(host.Layers(globalVariables.shapeLH).GetObject(), MapWinGIS.Shapefile).NumShapes)
        Assert.Equal("3|1|New 2|new2.jpg", Rows("select Location_ID, Photo_ID, Photo_Description, File_Name from Photos where Location_Description = 'Ferry Landing'"))
        Assert.Equal("Ferry Landing", v.cboxLocations.Text)
        Assert.Equal("New 2/New 2", Photos(v))

        Assert.Equal("1/Steps are loose", AddComment(v.cbtnPhotoComments, "B. Walker", "Steps are loose"))
        Assert.Equal("1|1/Ramp is steep", AddComment(v.cbtnLocComments, "C. Reed", "Ramp is steep"))
        Assert.Equal("3|1|1|B. Walker|Steps are loose;3|1|2|C. Reed|Ramp is steep", Rows("select Location_ID, Photo_ID, Comment_ID, Author, Comment from Comments where Location_ID = 3 order by Comment_ID"))

        ' Closed, the viewer comes back with the selected points only.
        v.Close()
        host.SelectShapes(globalVariables.shapeLH, {1, 2})
        Assert.True(v.Visible)
        Assert.Equal({"North Bridge", "Ferry Landing"}, v.cboxLocations.Items.Cast(Of String))
        Assert.Equal("Deck/Deck", Photos(v))
    End Sub

    <Fact> Public Sub AccessLocationsPhotosAndComments()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql)
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Assert.Equal("", PhotoViewerTests.Drive(Sub() LocationJobs(host, dir), Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db)), AddPhotos(dir)))
        host.Close()
    End Sub

    <Fact> Public Sub SqlServerLocationsPhotosAndComments()
        PhotoViewerTests.WithMariaDb(Sql, Sub(name)
                                              Dim dir As String = PhotoViewerTests.NewFolder()
                                              Dim host As Host.MainForm = PhotoViewerTests.NewHost()
                                              Assert.Equal("", PhotoViewerTests.Drive(Sub() LocationJobs(host, dir), Setup(dir, AddressOf PhotoViewerTests.SelectMariaDb), PhotoViewerTests.ConfigureMariaDb(name), AddPhotos(dir)))
                                              host.Close()
                                          End Sub)
    End Sub

    ''' <summary>After the gap in the Old Mill's Photo_IDs (1, 3), the comments of photo 3 are listed,
    ''' and those added for it from either comments window are stored with its own Photo_ID.</summary>
    <Fact> Public Sub CommentsAfterAGapInThePhotoIDs()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql & "INSERT INTO Comments VALUES (1, 3, 1, 'E. Stone', 'UNKNOWN', '2006-06-02', 'Wheel is cracked');")
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Assert.Equal("", PhotoViewerTests.Drive(
            Sub()
                host.ItemClicked("PhotoViewer")
                Dim v As frmPhotoViewer = globalVariables.fPhotoViewer
                v.cboxPhotos.SelectedIndex = 1
                Assert.Equal("1|2/Hub is worn", AddComment(v.cbtnPhotoComments, "F. Lane", "Hub is worn"))
                Assert.Equal("3|3|3/Paddles are gone", AddComment(v.cbtnLocComments, "G. Marsh", "Paddles are gone"))
                Assert.Equal("3|1|E. Stone;3|2|F. Lane;3|3|G. Marsh", Rows("select Photo_ID, Comment_ID, Author from Comments where Location_ID = 1 order by Comment_ID"))
            End Sub, Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db))))
        host.Close()
    End Sub

    ''' <summary>A location name that exists (in any case) is refused with the adder's message; a
    ''' comment without its text cannot be added; a cancelled comment leaves the viewer's comments.</summary>
    <Fact> Public Sub RefusalsAndCancel()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql)
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Dim messages As String = PhotoViewerTests.Drive(
            Sub()
                host.ItemClicked("PhotoViewer")
                Dim v As frmPhotoViewer = globalVariables.fPhotoViewer
                v.cbtnAddLoc.PerformClick()
                Dim a As frmLocationAdder = globalVariables.fLocationAdder
                a.tboxLocDescription.Text = "old mill"
                Raise(a.tboxLocDescription, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
                Assert.Equal("", a.tboxLocDescription.Text)
                a.Close()

                v.cboxLocations.SelectedIndex = 1
                v.cbtnLocComments.PerformClick()
                Dim cv As frmCommentViewer = globalVariables.fCommentViewer
                Assert.Equal("Rail needs paint", cv.tboxComment.Text)
                cv.cbtnComAdd.PerformClick()
                Dim ca As frmCommentAdder = globalVariables.fCommentAdder
                ca.tboxAuthor.Text = "D. Hill"
                ca.ValidateChildren()
                Assert.False(ca.cbtnAddComment.Enabled)
                ca.cbtnCancelComment.PerformClick()
                cv.tboxComment.Text = ""
                Raise(cv.lvComments, "OnClick", EventArgs.Empty)
                Assert.Equal("Rail needs paint", cv.tboxComment.Text)
                Assert.Equal("1", Rows("select count(*) from Comments"))
            End Sub, Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db)))
        host.Close()
        Assert.Equal("PhotoViewer: That location already exists in this Shapefile OK;", messages)
    End Sub

    ''' <summary>Photo comments of the Old Mill's first photo; then its photo 3 is chosen in the viewer
    ''' and a comment added: it is stored for photo 3, which the adder shows, and the list shows its text.</summary>
    <Fact> Public Sub PhotoCommentAfterChoosingAnotherPhoto()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql)
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Assert.Equal("", PhotoViewerTests.Drive(
            Sub()
                host.ItemClicked("PhotoViewer")
                Dim v As frmPhotoViewer = globalVariables.fPhotoViewer
                v.cbtnPhotoComments.PerformClick()
                Dim cv As frmCommentViewer = globalVariables.fCommentViewer
                v.cboxPhotos.SelectedIndex = 1
                cv.cbtnComAdd.PerformClick()
                Dim ca As frmCommentAdder = globalVariables.fCommentAdder
                Assert.Equal("Wheel pit", ca.cboxPhotoName.Text)
                ca.tboxAuthor.Text = "H. Ford"
                ca.tboxComment.Text = "Pit is flooded"
                ca.ValidateChildren()
                ca.cbtnAddComment.PerformClick()
                Assert.Equal("1/Pit is flooded", String.Join("|", cv.lvComments.Items.Cast(Of ListViewItem).Select(Function(i) i.Text)) & "/" & cv.tboxComment.Text)
                Assert.Equal("3|1|H. Ford", Rows("select Photo_ID, Comment_ID, Author from Comments where Location_ID = 1"))
                cv.Close()
            End Sub, Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db))))
        host.Close()
    End Sub

    ''' <summary>Types a new location's name and coordinates into the adder and clicks Add.</summary>
    Private Shared Sub AddTypedLocation(ByVal a As frmLocationAdder, ByVal Name As String)
        a.tboxLocDescription.Text = Name
        Raise(a.tboxLocDescription, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        a.tboxXCoordinate.Text = "150"
        Raise(a.tboxXCoordinate, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        a.tboxYCoordinate.Text = "250"
        Raise(a.tboxYCoordinate, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
        a.ActiveControl = a.cbtnAddLocation
        a.cbtnAddLocation.PerformClick()
    End Sub

    ''' <summary>The first location of an empty shapefile and Photos table gets Location_ID 1, and the
    ''' shapefile's spatial index files, stale now, are deleted.</summary>
    <Fact> Public Sub FirstLocationOfAnEmptyDatabase()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql & "DELETE FROM Photos;")
        Dim sample As New MapWinGIS.Shapefile, empty As New MapWinGIS.Shapefile
        sample.Open(IO.Path.Combine(dir, "locations.shp"))
        empty.CreateNew(IO.Path.Combine(dir, "locations.shp"), MapWinGIS.ShpfileType.SHP_POINT)
        For i As Integer = 0 To sample.NumFields - 1
            empty.EditInsertField(sample.Field(i), i)
        Next
        empty.StopEditingShapes()
        IO.File.WriteAllText(IO.Path.Combine(dir, "locations.sbn"), "")
        IO.File.WriteAllText(IO.Path.Combine(dir, "locations.sbx"), "")
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Assert.Equal("", PhotoViewerTests.Drive(
            Sub()
                host.ItemClicked("PhotoViewer")
                Dim v As frmPhotoViewer = globalVariables.fPhotoViewer
                Assert.Equal("0", v.lblNumLocations.Text)
                v.cbtnAddLoc.PerformClick()
                AddTypedLocation(globalVariables.fLocationAdder, "Ferry Landing")
                Assert.Equal("1|1|New 1", Rows("select Location_ID, Photo_ID, Photo_Description from Photos"))
                Assert.Equal("Ferry Landing", v.cboxLocations.Text)
                Assert.Empty(IO.Directory.GetFiles(dir, "locations.sb?"))
            End Sub, Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db)), AddPhotos(dir)))
        host.Close()
    End Sub

    ''' <summary>When the database is gone while a location is added, the error is shown and map
    ''' clicks no longer add a location.</summary>
    <Fact> Public Sub AddingALocationWithoutTheDatabase()
        Dim dir As String = PhotoViewerTests.NewFolder()
        Dim db As String = PhotoViewerTests.NewAccessDb(dir, Sql)
        Dim host As Host.MainForm = PhotoViewerTests.NewHost()
        Dim messages As String = PhotoViewerTests.Drive(
            Sub()
                host.ItemClicked("PhotoViewer")
                globalVariables.fPhotoViewer.cbtnAddLoc.PerformClick()
                IO.File.Delete(db)
                AddTypedLocation(globalVariables.fLocationAdder, "Ferry Landing")
                Assert.False(globalVariables.addingLoc)
            End Sub, Setup(dir, Sub(f) PhotoViewerTests.SelectAccess(f, db)))
        host.Close()
        Assert.Contains("Error in cbtnAddLocation_Click()", messages)
    End Sub
End Class
