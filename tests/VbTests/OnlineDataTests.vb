Imports OnlineDataPlugin

' 009_OnlineDataPlugin driven through the stand-in host. The plug-in's own dialogs and message
' boxes are answered by a timer on the UI thread, so no test waits on a window.
Public Class OnlineDataTests
    ''' <summary>
    ''' ByRef hands the new plug-in back to the caller along with the host.
    ''' </summary>
    Private Shared Function HostWithPlugin(ByRef Plugin As clsODPMWInterface) As Host.MainForm
        Dim host As New Host.MainForm()
        Plugin = New clsODPMWInterface()
        host.StartPlugin(Plugin)
        Return host
    End Function

    ''' <summary>Runs Action while each modal window that shows (a dialog or a message box) is handed once to OnShown.</summary>
    Friend Shared Sub Answering(ByVal Action As Action, ByVal OnShown As Action(Of Form))
        ' The timer ticks every 50 ms while a window stays open. HashSet.Add returns False for a
        ' form already seen, so each form goes to OnShown once.
        Dim seen As New HashSet(Of Form)
        ' A Windows Forms timer, so Tick runs on the UI thread, pumped by the modal loop that
        ' Action is blocked in.
        Dim t As New Timer() With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' ToArray snapshots OpenForms, so forms opening or closing during
                               ' the loop do not break the For Each.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   ' BeginInvoke queues OnShown on the form's message loop, so the
                                   ' Tick handler returns before the form is answered.
                                   If f.Visible AndAlso f.Modal AndAlso seen.Add(f) Then f.BeginInvoke(Sub() OnShown(f))
                               Next
                           End Sub
        t.Start()
        Try
            Action()
        Finally
            ' Stopping in Finally keeps a failed Action from leaving the timer running into later
            ' tests.
            t.Stop()
        End Try
    End Sub

    ''' <summary>Closes each window handed to it, keeping its title in Titles.</summary>
    Friend Shared Function Dismiss(ByVal Titles As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   ' Titles are recorded in the order the windows are closed.
                   Titles.Add(f.Text)
                   f.Close()
               End Sub
    End Function

    Private Shared Function Ctl(ByVal f As Control, ByVal Name As String) As Control
        ' Searches all nested controls and takes the first match. It throws if no control has that
        ' name.
        Return f.Controls.Find(Name, True)(0)
    End Function

    Private Shared Function TempDir() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "odp-test-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Runs Action in the culture Name (de-DE: a decimal comma), then restores the thread's own.</summary>
    Friend Shared Sub InCulture(ByVal Name As String, ByVal Action As Action)
        Dim own As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Only CurrentCulture changes; number formatting and parsing on this thread follow it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Name)
        Try
            Action()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = own
        End Try
    End Sub

    Private Shared Function Bitmap(ByVal Folder As String, ByVal Name As String) As String
        Dim f As String = IO.Path.Combine(Folder, Name)
        ' A 2x2 bitmap is enough for a layer the host can load.
        Using b As New Drawing.Bitmap(2, 2)
            b.Save(f, Drawing.Imaging.ImageFormat.Bmp)
        End Using
        Return f
    End Function

    <Fact> Public Sub LoadingAddsMenusButtonAndPanelAndClearsOldTempFilesAndTerminateRemovesThem()
        ' A file with the MWODP prefix in the temp folder; loading the plug-in is expected to
        ' delete it.
        Dim old As String = IO.Path.Combine(IO.Path.GetTempPath(), "MWODP-old" & Guid.NewGuid().ToString("N"))
        IO.File.WriteAllText(old, "x")
        Dim plugin As clsODPMWInterface = Nothing
        Dim host As Host.MainForm = HostWithPlugin(plugin)
        ' The old file is already gone once StartPlugin returns.
        Assert.False(IO.File.Exists(old))
        For Each name As String In {"mnuOnlineData", "mnuBrowseCatalog", "mnuCopyLocal", "mnuODPSettings", "mnuODPAbout"}
            Assert.NotNull(host.Menus(name))
        Next
        Assert.Equal("Settings and &Preferences", host.Menus("mnuODPSettings").Text)
        Assert.Equal("Add Online Data...", host.Toolbar.ButtonItem("btnBrowseCatalog").Tooltip)
        Assert.NotNull(host.Toolbar.ButtonItem("btnBrowseCatalog").Picture)
        Assert.Contains(plugin.m_StatusBar, host.Status.Panels.Cast(Of StatusBarPanel))
        ' Closing the host terminates the plug-in, which must take back its menus, button and
        ' panel.
        host.Close()
        Assert.Null(host.Menus("mnuOnlineData"))
        Assert.Null(host.Toolbar.ButtonItem("btnBrowseCatalog"))
        Assert.DoesNotContain(plugin.m_StatusBar, host.Status.Panels.Cast(Of StatusBarPanel))
    End Sub

    <Fact> Public Sub SettingsSaveKeepsTheValuesAsShownAndRefusesANonNumber()
        Dim plugin As clsODPMWInterface = Nothing
        Dim host As Host.MainForm = HostWithPlugin(plugin)
        Answering(Sub() host.ItemClicked("mnuODPSettings"),
                  Sub(f)
                      ' The timeout is shown in seconds: the saved "2.5" becomes an ACTIONTIMEOUT
                      ' of 2500 (2.5 × 1000).
                      Assert.Equal("30", Ctl(f, "txtTimeout").Text)
                      Ctl(f, "txtMaxAttrLength").Text = "300"
                      Ctl(f, "txtMaxPreviewFeatures").Text = "50"
                      Ctl(f, "txtTimeout").Text = "2.5"
                      Ctl(f, "txtProxyServer").Text = "proxy.example"
                      CType(Ctl(f, "nudProxyPort"), NumericUpDown).Value = 8080
                      ' Button1 saves the values and closes the dialog.
                      CType(Ctl(f, "Button1"), Button).PerformClick()
                  End Sub)
        Assert.Equal(300, plugin.ConfigOpts.MAXFIELDVALUELENGTH)
        Assert.Equal(50, plugin.ConfigOpts.PREVIEWMAXFEATURES)
        Assert.Equal(2500, plugin.ConfigOpts.ACTIONTIMEOUT)
        Assert.Equal("proxy.example", plugin.ConfigOpts.PROXYSERVER)
        Assert.Equal(8080, plugin.ConfigOpts.PROXYPORT)

        ' These are shared across callbacks, because the notice is a second modal window that
        ' arrives after the settings form.
        Dim settings As Form = Nothing, notice As String = Nothing
        Answering(Sub() host.ItemClicked("mnuODPSettings"),
                  Sub(f)
                      If TypeOf f Is frmConfigOpts Then
                          settings = f
                          Ctl(f, "txtMaxAttrLength").Text = "400"
                          ' "soon" is not a number, so saving raises the notice instead of storing
                          ' the values.
                          Ctl(f, "txtTimeout").Text = "soon"
                          CType(Ctl(f, "Button1"), Button).PerformClick()
                      Else
                          notice = f.Text
                          f.Close()
                          ' Button2 closes the settings without saving. The asserts below show
                          ' that neither the valid 400 nor the bad timeout was kept.
                          CType(Ctl(settings, "Button2"), Button).PerformClick()
                      End If
                  End Sub)
        Assert.Equal("Numbers Only, Please!", notice)
        Assert.Equal(300, plugin.ConfigOpts.MAXFIELDVALUELENGTH)
        Assert.Equal(2500, plugin.ConfigOpts.ACTIONTIMEOUT)

        ' With a decimal comma a timeout of 1.5 s is shown as 1,5 and saved as 1.5 s again.
        plugin.ConfigOpts.ACTIONTIMEOUT = 1500
        Dim shown As String = Nothing
        InCulture("de-DE", Sub() Answering(Sub() host.ItemClicked("mnuODPSettings"),
                                           Sub(f)
                                               shown = Ctl(f, "txtTimeout").Text
                                               CType(Ctl(f, "Button1"), Button).PerformClick()
                                           End Sub))
        ' In de-DE the comma is the decimal separator. Saving "1,5" in the same culture gives 1500
        ' ms again.
        Assert.Equal("1,5", shown)
        Assert.Equal(1500, plugin.ConfigOpts.ACTIONTIMEOUT)
        host.Close()
    End Sub

    <Fact> Public Sub ErrorLogDropsIgnoredErrorsAndKeepsOthers()
        Dim log As New frmErrorLog()
        log.Add(New TimeoutException("The operation has timed out."))
        log.Add(New Exception("Thread was being aborted."))
        log.Add(New ArgumentException("Empty String"))
        ' Timeouts, thread aborts and "Empty String" argument errors are dropped, so the log stays
        ' empty and hidden.
        Assert.Equal("", Ctl(log, "TextBox1").Text)
        Assert.False(log.Visible)
        log.Add(New InvalidOperationException("The layer list is broken"))
        ' Kept errors are written as "TypeName: message", and the log is shown.
        Assert.Contains("InvalidOperationException: The layer list is broken", Ctl(log, "TextBox1").Text)
        Assert.True(log.Visible)
        log.Dispose()
    End Sub

    <Fact> Public Sub SendErrorDataPostsTheLogToTheReportPage()
        Dim server As New ErrorReportServer.Server(0, Nothing)
        server.Start()
        Dim proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' The process-wide default proxy is pointed at the local server, so the report post lands
        ' there whatever host it names. It is restored in Finally.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", server.Port)
        Try
            Dim log As New frmErrorLog()
            log.Add(New InvalidOperationException("No tiles for this view"))
            Dim notices As New List(Of String)
            Answering(Sub() CType(Ctl(log, "Button1"), Button).PerformClick(), Dismiss(notices))
            Assert.Equal({"Thank you!"}, notices)
            ' Exactly one report arrives, carrying a "prog" field and an "ex" field. Afterwards
            ' the log is cleared.
            Dim report As Specialized.NameValueCollection = Assert.Single(server.Reports)
            Assert.StartsWith("OnlineDataPlugin-", report("prog"))
            Assert.Contains("No tiles for this view", report("ex"))
            Assert.Equal("", Ctl(log, "TextBox1").Text)
            log.Dispose()
        Finally
            Net.WebRequest.DefaultWebProxy = proxy
            server.Stop()
        End Try
    End Sub

    <Fact> Public Sub CopyLocalCopiesTheLayerFilesIntoTheProjectFolderAndAddsTheCopy()
        Dim plugin As clsODPMWInterface = Nothing
        Dim host As Host.MainForm = HostWithPlugin(plugin)
        Dim temp As String = TempDir(), project As String = TempDir()
        Dim image As String = Bitmap(temp, "tile.bmp")
        ' The world file for a .bmp is .bpw. Its six lines are x pixel size 1, two rotations of 0,
        ' y pixel size -1, then top-left x 0 and y 2.
        IO.File.WriteAllText(IO.Path.Combine(temp, "tile.bpw"), "1" & vbLf & "0" & vbLf & "0" & vbLf & "-1" & vbLf & "0" & vbLf & "2")
        ' The project file's folder is where Copy Local puts the copies.
        host.Project.FileName = IO.Path.Combine(project, "p.hostprj")
        ' The item has no layer handle. Copy Local works from LoadedTempFile and copies its world
        ' file along with it.
        plugin.AddedItems.Add(New clsLoadedItem With {.FriendlyName = "Relief", .LoadedTempFile = image})
        host.ItemClicked("mnuCopyLocal")
        Assert.True(IO.File.Exists(IO.Path.Combine(project, "tile.bmp")))
        Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(temp, "tile.bpw")), IO.File.ReadAllText(IO.Path.Combine(project, "tile.bpw")))
        ' The copy is expected as the layer at position 0.
        Dim added As MapWindow.Interfaces.Layer = host.Layers(host.Layers.GetHandle(0))
        Assert.Equal("Relief", added.Name)
        Assert.Equal(IO.Path.Combine(project, "tile.bmp"), added.FileName)
        host.Close()
    End Sub

    <Fact> Public Sub ProjectSavedAndLoadedAgainWithADecimalCommaRestoresItsOnlineItems()
        Dim plugin As clsODPMWInterface = Nothing
        Dim host As Host.MainForm = HostWithPlugin(plugin)
        Dim dir As String = TempDir()
        Dim layer As MapWindow.Interfaces.Layer = host.Layers.Add(Bitmap(dir, "rivers.bmp"), "Rivers")
        ' Hidden, so the saved customizations carry Visible = False, which is checked after
        ' loading.
        layer.Visible = False
        ' Values with fractions, such as 0.5 and the box below, test that numbers survive a save
        ' and load under a decimal comma.
        Dim item As New clsLoadedItem With {.FriendlyName = "Rivers", .mwLayerHandle = layer.Handle, .DataLoadOpt = DataLoadOption.OptimalProcessNoAttribs, .LoadedTempFile = layer.FileName, .FeatureSimplificationThreshold = 0.5}
        With item.CatalogItem
            .DataType = OnlineDataType.OGCWFS
            .Name = "rivers" : .Title = "Rivers of the world" : .ResourceLink = "http://wfs.example/ows?"
            .ScaleHintMax = 50000
            .BoundingBox = New Extents With {.MinX = -10.5, .MinY = 35.25, .MaxX = 30, .MaxY = 60}
        End With
        plugin.AddedItems.Add(item)
        plugin.originalProjection = "+proj=longlat +datum=WGS84"
        Dim file As String = IO.Path.Combine(dir, "p.hostprj")
        ' Both save and load run in de-DE; the fractional values must come back exactly.
        InCulture("de-DE", Sub() host.SaveProject(file))
        host.Close()

        Dim plugin2 As clsODPMWInterface = Nothing
        Dim host2 As Host.MainForm = HostWithPlugin(plugin2)
        Dim notices As New List(Of String)
        InCulture("de-DE", Sub() Answering(Sub() host2.OpenProject(file), Dismiss(notices)))
        ' Loading shows one window, titled "Online Data Loading", and logs no error.
        Assert.Equal({"Online Data Loading"}, notices)
        Assert.Equal("", Ctl(plugin2.form_ErrorLog, "TextBox1").Text)
        Assert.Equal("+proj=longlat +datum=WGS84", plugin2.originalProjection)
        Dim back As clsLoadedItem = Assert.Single(plugin2.AddedItems.Cast(Of clsLoadedItem))
        Assert.Equal("Rivers", back.FriendlyName)
        Assert.Equal(DataLoadOption.OptimalProcessNoAttribs, back.DataLoadOpt)
        Assert.Equal(0.5, back.FeatureSimplificationThreshold)
        ' TargetGroup was never set on the saved item, yet it comes back as "Data Layers".
        Assert.Equal("Data Layers", back.TargetGroup)
        Assert.Equal(layer.FileName, back.LoadedTempFile)
        Assert.Equal(OnlineDataType.OGCWFS, back.CatalogItem.DataType)
        Assert.Equal("Rivers of the world", back.CatalogItem.Title)
        Assert.Equal("http://wfs.example/ows?", back.CatalogItem.ResourceLink)
        Assert.Equal(50000.0, back.CatalogItem.ScaleHintMax)
        Assert.Equal({-10.5, 35.25, 30.0, 60.0}, {back.CatalogItem.BoundingBox.MinX, back.CatalogItem.BoundingBox.MinY, back.CatalogItem.BoundingBox.MaxX, back.CatalogItem.BoundingBox.MaxY})
        Assert.Equal("False", back.ProjectLoading_CustomizationsNode.Attributes("Visible").InnerText)
        ' Any work the loaded item started is settled before the host closes.
        OnlineDataBrowseTests.Settle(plugin2)
        host2.Close()
    End Sub

    <Fact> Public Sub RemovingAnOnlineLayerRemovesItsHiddenLayersAndTempFilesAndResetsTheProjection()
        Dim plugin As clsODPMWInterface = Nothing
        Dim host As Host.MainForm = HostWithPlugin(plugin)
        Dim dir As String = TempDir()
        Dim shown As MapWindow.Interfaces.Layer = host.Layers.Add(Bitmap(dir, "shown.bmp"), "Lakes")
        Dim hidden As MapWindow.Interfaces.Layer = host.Layers.Add(Bitmap(dir, "hidden.bmp"), "Lakes data")
        ' The hidden layer's file is the item's NewestTempFile, and its handle goes into
        ' InvisibleLayersList, so removal can find both.
        Dim item As New clsLoadedItem With {.FriendlyName = "Lakes", .mwLayerHandle = shown.Handle, .NewestTempFile = hidden.FileName}
        item.InvisibleLayersList.Add(hidden.Handle)
        plugin.AddedItems.Add(item)
        ' A projection is set so the test can show that removing the layer resets it to "".
        host.Project.ProjectProjection = "+proj=merc +a=6378137 +b=6378137 +nadgrids=@null"
        ' Removing only the shown layer must also remove the item, the hidden layer, its file, the
        ' projection and every group.
        host.Layers.Remove(shown.Handle)
        Assert.Empty(plugin.AddedItems)
        Assert.Equal(0, host.Layers.NumLayers)
        Assert.False(IO.File.Exists(hidden.FileName))
        Assert.Equal("", host.Project.ProjectProjection)
        Assert.Equal(0, host.Layers.Groups.Count)
        host.Close()
    End Sub
End Class
