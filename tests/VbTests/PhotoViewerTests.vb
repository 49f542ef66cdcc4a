Imports PhotoViewer

''' <summary>
''' 004_PhotoViewer in stream mode, driven through the stand-in host: the setup dialog, frmViewer2 over
''' the shipped schema and sample data (Access as SQLite, SQL Server as MariaDB), the setup saved
''' with the project and restored, and the selection of points. One class: the part keeps its state
''' in module variables.
''' </summary>
Public Class PhotoViewerTests
    Friend Shared ReadOnly Data As String = IO.Path.Combine(AppContext.BaseDirectory, "..", "..", "data", "photoviewer")
    Friend Shared ReadOnly Schema As String = IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "004_PhotoViewer", "src", "PhotoViewer.sql")) &
        IO.File.ReadAllText(IO.Path.Combine(Data, "sample.sql"))
    Private Const MariaDB As String = "Server=localhost;User ID=gis;Password=gis"

    ''' <summary>A folder with the point shapefile and the images in images/.</summary>
    Friend Shared Function NewFolder() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "pv" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "images"))
        For Each f As String In IO.Directory.GetFiles(Data)
            Dim images As Boolean = f.EndsWith(".JPG")
            IO.File.Copy(f, IO.Path.Combine(dir, If(images, "images", ""), IO.Path.GetFileName(f)))
        Next
        Return dir
    End Function

    ''' <summary>Runs Action; when one of the forms named in Handlers shows, its handler gets it.
    ''' A message box, which the part shows on any error, is closed and its text returned; after a
    ''' minute every dialog still open is closed.</summary>
    Friend Shared Function Drive(ByVal Action As Action, ByVal ParamArray Handlers() As KeyValuePair(Of String, Action(Of Form))) As String
        Dim messages As String = ""
        Dim t As New Timer() With {.Interval = 50}
        Dim deadline As Date = Now.AddMinutes(1)
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If Not f.Visible OrElse f.Tag IsNot Nothing Then Continue For
                                   If f.GetType().Name = "MessageBoxForm" OrElse (Now > deadline AndAlso f.Modal) Then
                                       ' Mono's message box draws its text, which it keeps in msgbox_text.
                                       Dim body As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       messages &= f.Text & ": " & If(body Is Nothing, "", body.GetValue(f) & " ") & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)) & ";"
                                       f.Close()
                                   End If
                                   For Each h As KeyValuePair(Of String, Action(Of Form)) In Handlers
                                       If f.Name = h.Key Then
                                           f.Tag = "handled"
                                           Dim run As Action(Of Form) = h.Value
                                           f.BeginInvoke(Sub() run(f))
                                       End If
                                   Next
                               Next
                           End Sub
        t.Start()
        Try
            Action()
        Finally
            t.Stop()
        End Try
        Return messages
    End Function

    Friend Shared Function Handle(ByVal FormName As String, ByVal Handler As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(FormName, Handler)
    End Function

    ''' <summary>Fills the setup dialog in stream mode with the shapefile's fields and the image folder, then OK.</summary>
    Private Shared Sub FillSetup(ByVal f As frmDBConnection, ByVal Dir As String, ByVal SelectDatabase As Action(Of frmDBConnection))
        SelectDatabase(f)
        f.tboxShapefilePath.Text = IO.Path.Combine(Dir, "photos.shp")
        f.tboxImageLoc.Text = IO.Path.Combine(Dir, "images")
        f.rbtnStreamBased.Checked = True
        f.ValidateChildren()
        f.cboxWatershedField.SelectedItem = "WS_NAME"
        f.cboxStreamField.SelectedItem = "STREAM"
        f.cboxSegmentField.SelectedItem = "SEGMENT"
        f.cboxUnitField.SelectedItem = "UNIT_ID"
        f.cboxPhotoField.SelectedItem = "PHOTO_ID"
        f.cboxXCoordField.SelectedItem = "X_COORD"
        f.cboxYCoordField.SelectedItem = "Y_COORD"
        f.btnOK.PerformClick()
    End Sub

    Friend Shared Function NewHost() As Host.MainForm
        Dim host As New Host.MainForm()
        host.StartPlugin(New clsMainMWI())
        Return host
    End Function

    ''' <summary>The viewer's photo: its description, notes, and the unit and photo it is at.</summary>
    Private Shared Function Shown(ByVal v As frmViewer2) As String
        Assert.NotNull(v.pboxViewer.Image)
        Return String.Join("|", v.lblCurrentUnit.Text & "/" & v.lblTotalUnit.Text, v.lblCurrentPhoto.Text & "/" & v.lblTotalPhoto.Text, v.tboxDescAtt.Text, v.tboxNotesAtt.Text)
    End Function

    ''' <summary>The first click opens the setup; its OK adds the symbolised layer and opens the viewer,
    ''' whose combos cascade and whose unit and photo buttons step through the photos.</summary>
    Private Shared Sub SetupAndStep(ByVal host As Host.MainForm, ByVal Dir As String)
        host.ItemClicked("PhotoViewer")
        Dim layer As MapWindow.Interfaces.Layer = host.Layers(host.Layers.GetHandle(0))
        Assert.Equal(IO.Path.Combine(Dir, "photos.shp"), layer.FileName)
        Assert.Equal(MapWinGIS.tkPointType.ptUserDefined, layer.PointType)
        Assert.Equal("PhotoViewerShpfl", layer.Tag)
        Dim v As frmViewer2 = globalVariables.fViewer2
        Assert.True(v.Visible)
        Assert.Equal({"Blue Creek", "Red River"}, v.cboxWatersheds.Items.Cast(Of String))
        Assert.Equal({"Upper Blue", "Lower Blue"}, v.cboxStreams.Items.Cast(Of String))
        Assert.Equal({"Seg A", "Seg B"}, v.cboxSegments.Items.Cast(Of String))
        Assert.Equal("1/2|1/1|Riffle|Gravel bed", Shown(v))
        v.btnUnitNext.PerformClick()
        Assert.Equal("2/2|1/2|Pool|*** None Given in Database ***", Shown(v))
        Assert.False(v.btnUnitNext.Enabled)
        v.btnPhotoNext.PerformClick()
        Assert.Equal("2/2|2/2|Pool tail|Undercut bank", Shown(v))
        Assert.False(v.btnPhotoNext.Enabled)
        v.btnUnitStart.PerformClick()
        Assert.Equal("1/2|1/1|Riffle|Gravel bed", Shown(v))
        ' A segment without photos, a stream without segments, a watershed with neither.
        v.cboxSegments.SelectedIndex = 1
        Assert.StartsWith("ERROR: There were no Units", v.tboxDescAtt.Text)
        Assert.False(v.btnUnitNext.Enabled)
        v.cboxStreams.SelectedIndex = 1
        Assert.StartsWith("ERROR: There were no Segments", v.tboxDescAtt.Text)
        v.cboxWatersheds.SelectedIndex = 1
        Assert.Equal({"Red Main"}, v.cboxStreams.Items.Cast(Of String))
        Assert.Equal({"Seg C"}, v.cboxSegments.Items.Cast(Of String))
        Assert.StartsWith("ERROR: There were no Units", v.tboxDescAtt.Text)
    End Sub

    ''' <summary>Saves the project, opens it in a new host, where the button opens the viewer directly
    ''' and selecting a point on the photo layer jumps the viewer to its unit and photo.</summary>
    Private Shared Sub SaveReopenAndSelect(ByVal host As Host.MainForm, ByVal Dir As String)
        ' In a folder of its own, so that the settings hold paths relative to it.
        Dim project As String = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "projects")).FullName, "demo.hostprj")
        host.SaveProject(project)
        host.Close()
        Dim again As Host.MainForm = NewHost()
        again.OpenProject(project)
        again.ItemClicked("PhotoViewer")
        Assert.True(globalVariables.fViewer2.Visible)
        Assert.Equal("1/2|1/1|Riffle|Gravel bed", Shown(globalVariables.fViewer2))
        again.SelectShapes(again.Layers.GetHandle(0), {2})
        Assert.Equal("2/2|2/2|Pool tail|Undercut bank", Shown(globalVariables.fViewer2))
        ' Saving again replaces the part's settings in the project's plug-in file.
        again.SaveProject(project)
        Dim config As New Xml.XmlDocument()
        config.Load(IO.Path.ChangeExtension(project, ".MWPlugin.config"))
        Assert.Equal(1, config.SelectNodes("//PhotoViewer").Count)
        ' A SQL login's password stays out of the file: opening the project asked for it again.
        Assert.Equal("", config.SelectSingleNode("//PhotoViewer").SelectSingleNode("PVDatabaseInfo/SQLInfo/Password")?.InnerText & "")
        Assert.DoesNotContain("password=gis", config.SelectSingleNode("//ConnectionString").InnerText)
        again.Close()
    End Sub

    ''' <summary>Runs both jobs with the setup dialog filled in; it must show once, with no message box.</summary>
    Private Shared Sub RunJobs(ByVal Dir As String, ByVal SelectDatabase As Action(Of frmDBConnection), ByVal ParamArray More() As KeyValuePair(Of String, Action(Of Form)))
        Dim setups As Integer = 0
        Dim fill As Action(Of Form) = Sub(f)
                                          setups += 1
                                          FillSetup(CType(f, frmDBConnection), Dir, SelectDatabase)
                                      End Sub
        Assert.Equal("", Drive(Sub()
                                   Dim host As Host.MainForm = NewHost()
                                   SetupAndStep(host, Dir)
                                   SaveReopenAndSelect(host, Dir)
                               End Sub, {Handle("frmDBConnection", fill)}.Concat(More).ToArray()))
        Assert.Equal(1, setups)
    End Sub

    <Fact> Public Sub RelativePathThroughTheRootKeepsTheFolderName()
        Assert.Equal(IO.Path.Combine("..", "..", "srv", "pv", "images"), globalFunctions.GetRelativePath("/srv/pv/images", "/tmp/demo/demo.hostprj"))
    End Sub

    ''' <summary>An Access data source (an SQLite file) in Dir made from Sql.</summary>
    Friend Shared Function NewAccessDb(ByVal Dir As String, ByVal Sql As String) As String
        Dim db As String = IO.Path.Combine(Dir, "photos.mdb")
        Using c As New System.Data.SQLite.SQLiteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New System.Data.SQLite.SQLiteCommand(Sql, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return db
    End Function

    ''' <summary>Runs Job with the name of a new MariaDB database made from Sql, dropped afterwards.</summary>
    Friend Shared Sub WithMariaDb(ByVal Sql As String, ByVal Job As Action(Of String))
        Dim name As String = "pv" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Using c As New MySqlConnector.MySqlConnection(MariaDB)
            c.Open()
            Using cmd As New MySqlConnector.MySqlCommand("CREATE DATABASE " & name & "; USE " & name & ";" & Sql, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Try
            Job(name)
        Finally
            Using c As New MySqlConnector.MySqlConnection(MariaDB)
                c.Open()
                Using cmd As New MySqlConnector.MySqlCommand("DROP DATABASE " & name, c)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Try
    End Sub

    ''' <summary>The setup's SQL Server choice, through frmConfiguration, for the database Name.</summary>
    Friend Shared Sub SelectMariaDb(ByVal f As frmDBConnection)
        f.cboxDBType.SelectedItem = "SQL"
        f.btnDBSelect.PerformClick()
    End Sub

    Friend Shared Function ConfigureMariaDb(ByVal Name As String) As KeyValuePair(Of String, Action(Of Form))
        Return Handle("frmConfiguration", Sub(f)
                                              Dim c As frmConfiguration = CType(f, frmConfiguration)
                                              c.tboxAddress.Text = "(local)"
                                              c.tboxDatabase.Text = Name
                                              c.tboxUserID.Text = "gis"
                                              c.tboxPassword.Text = "gis"
                                              c.btnOK.PerformClick()
                                          End Sub)
    End Function

    ''' <summary>The setup's Access choice for the file Db.</summary>
    Friend Shared Sub SelectAccess(ByVal f As frmDBConnection, ByVal Db As String)
        f.cboxDBType.SelectedItem = "Access"
        f.tboxDBName.Text = Db
        f.ValidateChildren()
        f.btnBuildConnection.PerformClick()
    End Sub

    <Fact> Public Sub AccessDatabaseSetupViewerAndProject()
        Dim dir As String = NewFolder()
        Dim db As String = NewAccessDb(dir, Schema)
        RunJobs(dir, Sub(f As frmDBConnection) SelectAccess(f, db))
    End Sub

    <Fact> Public Sub SqlServerDatabaseSetupViewerAndProject()
        WithMariaDb(Schema, Sub(name) RunJobs(NewFolder(), AddressOf SelectMariaDb, ConfigureMariaDb(name)))
    End Sub

    ''' <summary>A project's SQL Server connection string without its settings gives its address,
    ''' database, login and password.</summary>
    <Fact> Public Sub SqlServerSettingsFromAConnectionString()
        Dim info As SQLInfo = globalFunctions.GetSQLFromConnString("Provider=SQLOLEDB;SERVER=(local);Database=photos;Trusted_Connection=No;uid=gis;password=Gis2;Connect Timeout=15")
        Assert.Equal("(local)|photos|False|gis|Gis2", String.Join("|", info.Address, info.database, info.TrustedConn, info.UserID, info.Password))
    End Sub

    ''' <summary>After a failed connection test the SQL Server settings show what the user typed.</summary>
    <Fact> Public Sub FailedSqlServerTestKeepsTheSettings()
        Dim shown As String = ""
        Dim configs As Integer = 0
        Dim host As Host.MainForm = NewHost()
        Dim messages As String = Drive(Sub() host.ItemClicked("PhotoViewer"),
            Handle("frmDBConnection", Sub(f)
                                          Dim d As frmDBConnection = CType(f, frmDBConnection)
                                          SelectMariaDb(d)
                                          d.btnTestConnection.PerformClick()
                                          d.btnDBSelect.PerformClick()
                                          d.btnCancel.PerformClick()
                                      End Sub),
            Handle("frmConfiguration", Sub(f)
                                           Dim c As frmConfiguration = CType(f, frmConfiguration)
                                           configs += 1
                                           If configs = 1 Then
                                               c.tboxAddress.Text = "localhost"
                                               c.tboxDatabase.Text = "photos"
                                               c.ckboxTrusted.Checked = False
                                               c.tboxUserID.Text = "gis"
                                               c.tboxPassword.Text = "wrong"
                                               c.btnOK.PerformClick()
                                           Else
                                               shown = String.Join("|", c.tboxAddress.Text, c.tboxUserID.Text, c.tboxPassword.Text)
                                               c.Close()
                                           End If
                                       End Sub))
        host.Close()
        Assert.Contains("Error Connecting To Database", messages)
        Assert.Equal("localhost|gis|wrong", shown)
    End Sub

    ''' <summary>The setup opened again after SQL Server was chosen (and cancelled) shows SQL Server;
    ''' a shapefile path typed while the map's layer handles differ from their positions is taken.</summary>
    <Fact> Public Sub SetupAgainAfterSqlAndARemovedLayer()
        Dim dir As String = NewFolder()
        Dim db As String = NewAccessDb(dir, Schema)
        Dim host As Host.MainForm = NewHost()
        host.Layers.Add(IO.Path.Combine(dir, "locations.shp"))
        host.Layers.Add(IO.Path.Combine(dir, "photos.shp"))
        host.Layers.Remove(host.Layers.GetHandle(0))
        Dim setups As Integer = 0
        Dim again As String = ""
        Assert.Equal("", Drive(Sub()
                                   host.ItemClicked("PhotoViewer")
                                   host.ItemClicked("PhotoViewer")
                                   Assert.Equal("1/2|1/1|Riffle|Gravel bed", Shown(globalVariables.fViewer2))
                               End Sub,
            Handle("frmDBConnection", Sub(f)
                                          Dim d As frmDBConnection = CType(f, frmDBConnection)
                                          setups += 1
                                          If setups = 1 Then
                                              d.cboxDBType.SelectedItem = "SQL"
                                              d.btnCancel.PerformClick()
                                          Else
                                              again = d.cboxDBType.Text & "|" & d.tboxDBName.ReadOnly
                                              FillSetup(d, dir, Sub(x) SelectAccess(x, db))
                                          End If
                                      End Sub)))
        host.Close()
        Assert.Equal("SQL|True", again)
    End Sub

    ''' <summary>A selected point whose photo the database lacks shows its error; resizing or
    ''' changing the view then shows no error box, and a segment without units, chosen by the user,
    ''' reports itself.</summary>
    <Fact> Public Sub PointWhosePhotoTheDatabaseLacks()
        Dim dir As String = NewFolder()
        Dim db As String = NewAccessDb(dir, Schema & "UPDATE Photos SET Photo_ID = 4 WHERE Photo_ID = 3;")
        Dim host As Host.MainForm = NewHost()
        Assert.Equal("", Drive(Sub()
                                   host.ItemClicked("PhotoViewer")
                                   host.SelectShapes(host.Layers.GetHandle(0), {2})
                                   Dim v As frmViewer2 = globalVariables.fViewer2
                                   Assert.StartsWith("ERROR: The Photo in the shapefile", v.tboxDescAtt.Text)
                                   v.Width += 40
                                   v.ckboxChangePhotoView.Checked = Not v.ckboxChangePhotoView.Checked
                                   v.cboxSegments.SelectedIndex = 1
                                   Assert.StartsWith("ERROR: There were no Units", v.tboxDescAtt.Text)
                               End Sub, Handle("frmDBConnection", Sub(f) FillSetup(CType(f, frmDBConnection), dir, Sub(d) SelectAccess(d, db)))))
        host.Close()
    End Sub
End Class
