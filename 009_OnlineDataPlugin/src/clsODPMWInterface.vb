Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.IO
Imports MapWindow
Imports MapWindow.Interfaces
Imports System.Drawing
Imports System.Reflection
Imports OnlineDataPlugin.clsScreenBasedFetcher
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Implements IPlugin, so MapWindow creates the instance and calls its members; the plug-in's
''' helpers and forms are constructed with Me, and most fields are Public so that they can reach the
''' map, the lists and the shared flags.
''' </summary>
Public Class clsODPMWInterface
    Implements MapWindow.Interfaces.IPlugin
#Region "Plug-In Specific Stuff"
    ''' <summary>
    ''' All the menu items for this plug-in will be shown under this menu.
    ''' </summary>
    Dim menu_OnlineData As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Toolbar button for accessing Online data.
    ''' </summary>
    Dim btn_BrowseCatalog As MapWindow.Interfaces.ToolbarButton

    ''' <summary>
    ''' Menu item for Browsing the catalog.
    ''' </summary>
    Dim menu_BrowseCatalog As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Menu item for Copying Local
    ''' </summary>
    Dim menu_CopyLocal As MapWindow.Interfaces.MenuItem
    Dim menu_AddOnlineLayer As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Toggles the online layer status form; the toggle logic is in ItemClicked under
    ''' "mnuShowHideOnlineLayerStatus".
    ''' </summary>
    Dim menu_ShowHideOnlineLayerStatus As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Menu separators.
    ''' </summary>
    Dim menu_Sep1 As MapWindow.Interfaces.MenuItem, menu_Sep2 As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Menu item for Settings
    ''' </summary>
    Dim menu_Prefs As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Menu item for Checking For Upates.
    ''' </summary>
    Dim menu_CheckUpdates As MapWindow.Interfaces.MenuItem
    ''' <summary>
    ''' Menu item for About the ODP.
    ''' </summary>
    Dim menu_About As MapWindow.Interfaces.MenuItem

    ''' <summary>
    ''' StatusBarPanel that will be used for displaying Status Messages.
    ''' </summary>
    Public m_StatusBar As System.Windows.Forms.StatusBarPanel
#End Region

#Region "Variables Used"
    ''' <summary>
    ''' Holds clsLoadedItem objects for every data type except ArcXML images and OGC WMS, which
    ''' AddAndStartLoadedItem sends to AddedItemsSB instead; each entry here has its own
    ''' DataFetcher.
    ''' </summary>
    Public AddedItems As ArrayList 'A list of items that were added by THIS SPECIFIC INSTANCE of the interface (not project-loaded stuff).
    Public ConfigOpts As ConfigurableOptions 'The configurable options (user-defined.)
    Public Comm As clsCommunications  'The communications object (handles access to the web)
    ''' <summary>
    ''' RemoveODPLayer sets this while it removes an item's hidden layers and clears it afterwards,
    ''' so the LayerRemoved events those removals raise return at once.
    ''' </summary>
    Public IgnoreRemovalEvents As Boolean = False 'Set to True while the plugin is doing group operations to avoid confusing the LayerRemoved/LayersCleared event.
    ''' <summary>
    ''' While True, MapExtentsChanged skips the screen-based refresh and the EROS imagery update,
    ''' and LayerVisibleChanged leaves the EROS layers alone; data fetchers still receive new
    ''' extents.
    ''' </summary>
    Public IgnoreExtentEvents As Boolean 'Set to true while the plugin is doing something that requires the image to be zoomed and panned around, such as outputting an image.
    Public form_Browse As frmBrowseCatalog 'Used to Browse the Catalog
    Public form_AddOnline As frmAddOnlineLayer 'Unused, I believe.
    Public form_OnlineStatus As frmOnlineDataStatus 'Opens into a form that shows the status of the online layers
    Public form_ErrorLog As frmErrorLog 'The Error Log form
    ''' <summary>
    ''' Shared, so one handler instance exists for the whole application domain regardless of how
    ''' many plug-in instances are created.
    ''' </summary>
    Public Shared UnhandledExceptionHandler As New clsUnhandledExceptionHandler
    Public m_MapWin As MapWindow.Interfaces.IMapWin 'MapWindow (the interface in the SDK)
    Public m_MWForm As System.Windows.Forms.Form 'The main MapWindow form
    ''' <summary>
    ''' Written as the OriginalProjection attribute by ProjectSaving and read back by ProjectLoading
    ''' only when non-empty; the comment-file branch of Message projects a cached comments layer
    ''' back into it.
    ''' </summary>
    Public originalProjection As String 'This string is serialized with saving and loaded so the plugin can remember what project to open data in.
    ''' <summary>
    ''' Its Items list holds the screen-based clsLoadedItem objects; Refresh is called on each
    ''' extent change and Refresh2 for a single item.
    ''' </summary>
    Public AddedItemsSB As clsScreenBasedFetcher 'used for the addition of screen based data.
    ''' <summary>
    ''' Nothing while there is no EROS layer; its m_Item carries the layer handle, where -1 means no
    ''' map layer exists yet.
    ''' </summary>
    Public EROSItem As frmEROSDownloader
    ''' <summary>
    ''' A size of 0 by 0 means no override; the PrintODPLayer message sets it for one print request
    ''' and clears it afterwards, and GetRQSize reads it.
    ''' </summary>
    Private OverrideSize As System.Drawing.Size
#End Region

    ''' <summary>
    ''' Switched by the RasterCatalog_Added and RasterCatalog_Removed broadcast messages and reset
    ''' to False in Initialize.
    ''' </summary>
    Public rasterCatalogEnabled As Boolean

#Region "Properties"
    ''' <summary>
    ''' Collects every path GetTempFile hands out, across all instances since it is Shared;
    ''' AttemptCleanup deletes these at Terminate.
    ''' </summary>
    Public Shared CleanupDeleteList As New ArrayList
    ''' <summary>
    ''' The author of this plug-in.
    ''' </summary>
    Public ReadOnly Property Author() As String Implements MapWindow.Interfaces.IPlugin.Author
        Get
            Return "Alex Sample"
        End Get
    End Property
    ''' <summary>
    ''' The build date of this plug-in.
    ''' </summary>
    Public ReadOnly Property BuildDate() As String Implements MapWindow.Interfaces.IPlugin.BuildDate
        Get
            ' The DateTime returned by GetLastWriteTime is converted implicitly to the String the
            ' property returns.
            Return File.GetLastWriteTime(Assembly.GetExecutingAssembly.Location)
        End Get
    End Property
    ''' <summary>
    ''' A Description of the Online Data Plug-in.
    ''' </summary>
    Public ReadOnly Property Description() As String Implements MapWindow.Interfaces.IPlugin.Description
        Get
            Return "A plug-in for MapWindow allowing access to online data sources."
        End Get
    End Property
#End Region

#Region "Routines called by MapWindow In Response To Events"
    ''' <summary>
    ''' The initialization routine for the plug-in.
    ''' </summary>
    ''' <param name="MapWin">The instance of MapWindow that can be used to interact with it through plug-ins.</param>
    Public Sub Initialize(ByVal MapWin As MapWindow.Interfaces.IMapWin, ByVal ParentHandle As Integer) Implements MapWindow.Interfaces.IPlugin.Initialize
        ' Runs before anything in this session creates a temp file, so only files left by earlier
        ' sessions carry the MWODP- prefix at this point.
        ClearOldTempFiles()
        m_MapWin = MapWin
        AddedItems = New ArrayList
        ConfigOpts = New ConfigurableOptions
        ' ParentHandle is the main window's handle; Control.FromHandle gives the managed Form that
        ' owns it, or Nothing if no managed control owns that handle.
        m_MWForm = CType(System.Windows.Forms.Control.FromHandle(New System.IntPtr(ParentHandle)), System.Windows.Forms.Form)
        ' The panel is inserted two positions before the end of the status bar, and Spring
        ' auto-sizing lets it take up the spare width.
        m_StatusBar = m_MapWin.StatusBar.AddPanel("", m_MapWin.StatusBar.NumPanels - 2, 10, System.Windows.Forms.StatusBarPanelAutoSize.Spring)
        ' The names given to AddMenu are the ItemName values that ItemClicked switches on and that
        ' Terminate removes; the child items name "mnuOnlineData" as parent so that they nest
        ' under this menu.
        menu_OnlineData = m_MapWin.Menus.AddMenu("mnuOnlineData")
        menu_OnlineData.Text = "&Online Data"
        menu_BrowseCatalog = m_MapWin.Menus.AddMenu("mnuBrowseCatalog", "mnuOnlineData")
        menu_BrowseCatalog.Text = "&Browse Catalog"
        menu_CopyLocal = m_MapWin.Menus.AddMenu("mnuCopyLocal", "mnuOnlineData")
        menu_CopyLocal.Text = "Copy Local"
        menu_ShowHideOnlineLayerStatus = m_MapWin.Menus.AddMenu("mnuShowHideOnlineLayerStatus", "mnuOnlineData")
        menu_ShowHideOnlineLayerStatus.Text = "Online Layer &Status"

        ' A caption of "-" makes the entry a separator line.
        menu_Sep1 = m_MapWin.Menus.AddMenu("mwodpBreak0", "mnuOnlineData", Nothing, "-")
        menu_Prefs = m_MapWin.Menus.AddMenu("mnuODPSettings", "mnuOnlineData")
        menu_Prefs.Text = "Settings and &Preferences"

        menu_Sep2 = m_MapWin.Menus.AddMenu("mwodpBreak1", "mnuOnlineData", Nothing, "-")
        menu_About = m_MapWin.Menus.AddMenu("mnuODPAbout", "mnuOnlineData")
        menu_About.Text = "&About Online Data Plug-In"


        ' The button's name "btnBrowseCatalog" shares a case with the Browse Catalog menu item in
        ' ItemClicked.
        btn_BrowseCatalog = m_MapWin.Toolbar.AddButton("btnBrowseCatalog")
        ' Loads the icon from the resource named Globe.ico that is embedded next to this type.
        btn_BrowseCatalog.Picture = New Icon(Me.GetType, "Globe.ico")
        btn_BrowseCatalog.Text = ""
        btn_BrowseCatalog.Tooltip = "Add Online Data..."
        ' Both receive Me so that they can call back into the plug-in; AddedItemsSB must exist
        ' before any map event, because LayerRemoved, LayersCleared and LayerSelected use it
        ' without a Nothing check.
        Comm = New clsCommunications(Me)
        AddedItemsSB = New clsScreenBasedFetcher(Me)
        form_OnlineStatus = New frmOnlineDataStatus(Me)
        form_ErrorLog = New frmErrorLog
        ' Show followed by Visible = False creates each form's window handle while leaving it
        ' hidden, so later calls aimed at these forms, such as the error reports sent to
        ' form_ErrorLog, find an existing window.
        form_OnlineStatus.Show()
        form_OnlineStatus.Visible = False
        form_ErrorLog.Show()
        form_ErrorLog.Visible = False
        rasterCatalogEnabled = False
    End Sub
    ''' <summary>
    ''' Returns a path in the temp folder whose file name starts with MWODP- and records it in
    ''' CleanupDeleteList; no file is created at that path here.
    ''' </summary>
    Public Shared Function GetTempFile() As String
        Dim str As String
        'First, delete the created file GetTempFileName creates.
        str = System.IO.Path.GetTempFileName()

        ' GetTempFileName created a zero-byte file to reserve the name; that file is deleted, and
        ' a failed delete is ignored, since the path returned below differs from it anyway.
        Try
            System.IO.File.Delete(str)
        Catch
        End Try

        Dim oldstr As String = System.IO.Path.GetFileName(str)
        Dim i As Integer = 0
        ' The prefix goes before the name and the counter after the extension, so tmp1A2B.tmp
        ' becomes MWODP-tmp1A2B.tmp0; callers such as ProjectLoading change the extension
        ' afterwards.
        str = str.Replace(oldstr, "MWODP-" & oldstr & i.ToString)
        ' If that path is taken, the replacement runs again on a name that still contains the
        ' original one, so each pass adds another MWODP- prefix and 0 suffix, giving
        ' MWODP-MWODP-tmp1A2B.tmp00, until an unused path appears.
        While System.IO.File.Exists(str)
            str = str.Replace(oldstr, "MWODP-" & oldstr & i.ToString)
        End While

        ' AttemptCleanup deletes the path at Terminate; if the process ends first,
        ' ClearOldTempFiles finds the file at the next start by its prefix.
        CleanupDeleteList.Add(str)

        Return str

    End Function

    ''' <summary>
    ''' Deletes every file in the temp folder whose name contains MWODP-; Initialize calls it before
    ''' the plug-in creates any files of its own.
    ''' </summary>
    Public Shared Sub ClearOldTempFiles()
        ' The temp directory is found by creating a temp file, deleting it and taking its
        ' directory part.
        Dim t As String = System.IO.Path.GetTempFileName
        Try
            System.IO.File.Delete(t)
        Catch

        End Try

        t = System.IO.Path.GetDirectoryName(t)
        Dim Info As New System.IO.DirectoryInfo(t)

        ' GetFiles lists only the top level of the folder, so files in subfolders are not swept.
        Dim FileInfos As IO.FileInfo() = Info.GetFiles

        For Each FileInfo As IO.FileInfo In FileInfos
            If FileInfo.Name.Contains("MWODP-") Then
                ' A file that is in use or protected fails to delete and is skipped silently, so
                ' one locked file does not stop the sweep.
                Try
                    System.IO.File.Delete(FileInfo.FullName)
                Catch

                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes each recorded temp path that still exists and, for a .shp path, its .shx, .dbf and
    ''' .prj companions; errors are swallowed per file so that the remaining paths are still tried.
    ''' </summary>
    Public Sub AttemptCleanup()
        Try
            For Each tempFile As String In CleanupDeleteList
                If File.Exists(tempFile) Then
                    Try
                        ' Kill is the Visual Basic runtime's file delete; the companion files
                        ' below are removed with File.Delete after an existence check.
                        Kill(tempFile)
                        If tempFile.ToLower.EndsWith(".shp") Then
                            If File.Exists(Path.ChangeExtension(tempFile, ".shx")) Then
                                File.Delete(Path.ChangeExtension(tempFile, ".shx"))
                            End If
                            If File.Exists(Path.ChangeExtension(tempFile, ".dbf")) Then
                                File.Delete(Path.ChangeExtension(tempFile, ".dbf"))
                            End If
                            If File.Exists(Path.ChangeExtension(tempFile, ".prj")) Then
                                File.Delete(Path.ChangeExtension(tempFile, ".prj"))
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' This method is called when menu items are clicked in MapWindow.
    ''' </summary>
    ''' <param name="ItemName">The Name of the Item that was clicked.</param>
    ''' <param name="Handled">A value indicating whether the event was handled by some other plug-in or not.</param>
    Public Sub ItemClicked(ByVal ItemName As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.ItemClicked
        Try
            ' ItemName is the name given to AddMenu or AddButton in Initialize; names that match
            ' no case fall through, leaving Handled as it was passed.
            Select Case ItemName
                Case "mnuODPAbout"
                    ' Opens the plug-in's about page in the default browser through the shell;
                    ' Handled is not set here.
                    System.Diagnostics.Process.Start("http://www.plugin-author.example/content/view/23/33/")

                Case "mnuBrowseCatalog", "btnBrowseCatalog"
                    ' The browse form is reused while it is open and recreated after the user
                    ' closes it, because a closed form is disposed and cannot be shown again.
                    If form_Browse Is Nothing OrElse form_Browse.IsDisposed Then
                        form_Browse = New frmBrowseCatalog(Me)
                    End If
                    form_Browse.Show()
                    Handled = True
                Case "mnuCopyLocal"
                    ' CopyLocal runs without setting Handled.
                    Call CopyLocal()
                Case "mnuShowHideOnlineLayerStatus"
                    ' The status form is recreated if it was disposed; the click then flips it
                    ' between shown and hidden.
                    If form_OnlineStatus Is Nothing OrElse form_OnlineStatus.IsDisposed Then
                        form_OnlineStatus = New frmOnlineDataStatus(Me)
                    End If
                    If Not form_OnlineStatus.Visible Then
                        form_OnlineStatus.Show()
                        form_OnlineStatus.Visible = True
                    Else
                        form_OnlineStatus.Visible = False
                    End If
                    Handled = True
                Case "mnuODPSettings"
                    ' A new settings dialog is built on every click and shown modally, so
                    ' ItemClicked waits until it closes.
                    Dim frmconf As New frmConfigOpts(Me)
                    frmconf.ShowDialog()
                    Handled = True
                Case "mnuODPSep1"
                    Handled = True
                ' A click on the top-level menu itself only marks the event handled.
                Case "mnuOnlineData"
                    Handled = True
                Case "mnuODPCheckUpdates"

                    Dim CurrentVersion As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString & "." & Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString
                    ' The update tool is expected in the same folder as the plug-in's assembly.
                    Dim UpdateToolPath As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\UpdateCheck.exe"
                    If System.IO.File.Exists(UpdateToolPath) Then
                        Dim UCMetaData As New System.Diagnostics.ProcessStartInfo
                        UCMetaData.FileName = UpdateToolPath
                        ' The arguments are the update query, carrying the product code and the
                        ' current version, followed by a space and this process's id.
                        UCMetaData.Arguments = "http://updates.plugin-author.example/SoftwareUpdates/checkupdate.php?p=MWODP&cv=" & CurrentVersion & " " & System.Diagnostics.Process.GetCurrentProcess.Id.ToString
                        System.Diagnostics.Process.Start(UCMetaData)
                    Else
                        ' Without the update tool the user is asked whether to open the download
                        ' page; answering No does nothing further.
                        If MsgBox("The Update Check tool could not be located; all updates will need to be manually downloaded." & vbCrLf & vbCrLf & "Open the download page now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Update Check Tool Not Found") = MsgBoxResult.Yes Then
                            System.Diagnostics.Process.Start("http://www.mapwindow.org/download.php?show_details=23")
                        End If

                    End If
            End Select
        Catch ex As Exception
            ' Any exception from these actions is handed to the error log form instead of escaping
            ' to MapWindow.
            clsSafeInvokeHandler.Invoke(form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub
    ''' <summary>
    ''' Width of the current view in map units; Math.Abs keeps it positive even if the extents
    ''' report xMax below xMin.
    ''' </summary>
    Public Function ViewWidth() As Double
        Return Math.Abs(m_MapWin.View.Extents.xMax - m_MapWin.View.Extents.xMin)
    End Function
    Public Function ViewHeight() As Double
        Return Math.Abs(m_MapWin.View.Extents.yMax - m_MapWin.View.Extents.yMin)
    End Function
    ''' <summary>
    ''' Sets the view to the union of the extents of the hidden layers of the first AddedItems entry
    ''' whose legend handle matches; for two layers spanning x 0 to 10 and x 5 to 20 the result
    ''' spans x 0 to 20.
    ''' </summary>
    Private Sub ZoomToODPLayerExtents(ByVal Handle As Integer)
        For i As Integer = 0 To AddedItems.Count - 1
            Dim sourceItem As clsLoadedItem = AddedItems.Item(i)
            If sourceItem.mwLayerHandle = Handle Then
                Dim ext As New MapWinGIS.Extents
                Dim setFirstExtent As Boolean = True
                ' InvisibleLayersList holds the handles of the map layers that follow the item's
                ' main layer and are removed with it; handles that no longer resolve to a layer
                ' are skipped.
                For Each layv As Integer In sourceItem.InvisibleLayersList
                    Dim lyr As MapWindow.Interfaces.Layer = m_MapWin.Layers.Item(layv)
                    If Not lyr Is Nothing Then
                        ' The first valid layer sets all six bounds, including z, which later
                        ' layers never change.
                        If setFirstExtent = True Then
                            ext.SetBounds(lyr.Extents.xMin, lyr.Extents.yMin, lyr.Extents.zMin, lyr.Extents.xMax, lyr.Extents.yMax, lyr.Extents.zMax)
                            setFirstExtent = False
                        Else
                            ' Each side is widened on its own; SetBounds is called with the other
                            ' five values unchanged because the bounds are only set together.
                            If lyr.Extents.xMin < ext.xMin Then ext.SetBounds(lyr.Extents.xMin, ext.yMin, ext.zMin, ext.xMax, ext.yMax, ext.zMax)
                            If lyr.Extents.yMin < ext.yMin Then ext.SetBounds(ext.xMin, lyr.Extents.yMin, ext.zMin, ext.xMax, ext.yMax, ext.zMax)
                            If lyr.Extents.xMax > ext.xMax Then ext.SetBounds(ext.xMin, ext.yMin, ext.zMin, lyr.Extents.xMax, ext.yMax, ext.zMax)
                            If lyr.Extents.yMax > ext.yMax Then ext.SetBounds(ext.xMin, ext.yMin, ext.zMin, ext.xMax, lyr.Extents.yMax, ext.zMax)
                        End If

                    End If
                Next
                ' If no hidden layer was valid, the fresh Extents object created above is applied
                ' to the view as it is.
                m_MapWin.View.Extents = ext
                ext = Nothing
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called when a layer is removed from the map.
    ''' </summary>
    ''' <remarks>This occurs, for example, when the user removes a layer.</remarks>
    Public Sub LayerRemoved(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerRemoved
        ' While RemoveODPLayer removes an item's hidden layers, those removals raise this event
        ' again; returning here keeps them from being treated as online layers being removed.
        If IgnoreRemovalEvents = True Then Exit Sub
        Dim itemRemoved As Boolean = False
        Dim i As Integer
        ' Exit For after RemoveAt stops the loop before it indexes past the shortened list; a
        ' handle belongs to at most one item here.
        For i = 0 To AddedItems.Count - 1
            Dim LayerPointerToDelete As clsLoadedItem = AddedItems.Item(i)
            If LayerPointerToDelete.mwLayerHandle = Handle Then
                ' The EROS downloader's timers are reset whenever a data-fetcher or screen-based
                ' online layer is removed.
                If Not EROSItem Is Nothing Then EROSItem.ResetTimers()
                RemoveODPLayer(LayerPointerToDelete)
                AddedItems.RemoveAt(i)
                itemRemoved = True
                Exit For
            End If
        Next
        'Check AddedItemsSB
        For i = 0 To AddedItemsSB.Items.Count - 1
            Dim LayerPointerToDelete As clsLoadedItem = AddedItemsSB.Items.Item(i)
            If LayerPointerToDelete.mwLayerHandle = Handle Then
                If Not EROSItem Is Nothing Then EROSItem.ResetTimers()
                RemoveODPLayer(LayerPointerToDelete)
                ' Removed by reference rather than by index, using the same object that matched.
                AddedItemsSB.Items.Remove(LayerPointerToDelete)
                itemRemoved = True
                Exit For
            End If
        Next
        ' The EROS layer is tracked outside both lists; removing it halts the download, closes the
        ' downloader form and clears EROSItem so that later checks see no EROS layer.
        If Not EROSItem Is Nothing Then
            If Not EROSItem.m_Item Is Nothing Then
                If EROSItem.m_Item.mwLayerHandle = Handle Then
                    RemoveODPLayer(EROSItem.m_Item)
                    EROSItem.Halt()
                    EROSItem.Close()
                    EROSItem = Nothing
                    itemRemoved = True
                End If
            End If
        End If
        ' The projection is reset only when this call removed one of the plug-in's layers, no
        ' screen-based item remains and no EROS layer exists; AddedItems is not checked, so
        ' removing the last WMS layer still resets while a WFS item remains.
        If itemRemoved = True Then
            If AddedItemsSB.Items.Count = 0 Then
                If EROSItem Is Nothing Then
                    ResetLayers()
                    Exit Sub
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Puts the project back into the coordinate system of a remaining layer after the online
    ''' layers are gone: it locks the map and legend, shows a progress form, walks every layer to
    ''' pick the target projection and re-source cached copies to their originals, then resets the
    ''' project, projects the view extents and removes empty groups.
    ''' </summary>
    Private Sub ResetLayers()
        Dim t As String = ""
        m_MapWin.View.LockMap()
        m_MapWin.View.LockLegend()

        ' Keeps the view's Extents object, whose corners are still in the project's current
        ' projection, for conversion after the project changes.
        Dim new_ext As MapWinGIS.Extents = m_MapWin.View.Extents
        Dim projPrjProjection As String = m_MapWin.Project.ProjectProjection
        ' Declared as Object but used as a Boolean flag meaning a target projection has already
        ' been found.
        Dim newPrjProjection As Object = False

        Dim o As New frmSynchronousWait(0)
        o.lblMainLabel.Text = "Data Processing"
        o.lblSubMessage.Text = "Mapviewer is going back to the original coordinate system with the removal of all online layers on the view."
        o.Show()
        o.PbaReprojectionStatus.Minimum = 0
        ' Math.Max keeps Maximum at 0 instead of -1 when there are no layers.
        o.PbaReprojectionStatus.Maximum = Math.Max(0, m_MapWin.Layers.NumLayers - 1)
        o.Refresh()

        For cntr As Integer = 0 To m_MapWin.Layers.NumLayers - 1
            If m_MapWin.Layers.IsValidHandle(m_MapWin.Layers.GetHandle(cntr)) Then
                Try
                    Dim _layer As MapWindow.Interfaces.Layer = m_MapWin.Layers.Item(m_MapWin.Layers.GetHandle(cntr))
                    o.lblCurrentTask.Text = "Processing: " & System.IO.Path.GetFileNameWithoutExtension(_layer.FileName)
                    o.PbaReprojectionStatus.Value = cntr
                    o.Refresh()
                    ' The target projection t comes from the first layer, in position order, for
                    ' which getDefaultProjection returns a non-empty string; later layers do not
                    ' change it.
                    If newPrjProjection = False Then
                        t = getDefaultProjection(_layer)
                        newPrjProjection = True
                        If t = "" Then
                            newPrjProjection = False
                        End If
                    End If
                    ' A path containing reprojected_cache is a copy in another projection;
                    ' C:\data\reprojected_cache\x\roads.shp is cut before reprojected_cache and
                    ' given the file name again, which re-sources the layer to C:\data\roads.shp.
                    If _layer.FileName.ToLower.Contains("reprojected_cache") Then
                        Dim originalFileName As String = _layer.FileName
                        Dim newFileName As String = _layer.FileName.Substring(0, _layer.FileName.ToLower.IndexOf("reprojected_cache")) & System.IO.Path.GetFileName(_layer.FileName)
                        m_MapWin.GetOCX.ReSourceLayer(_layer.Handle, newFileName)
                        ' The label file is converted from the project's projection to the layer's
                        ' own projection and then reloaded from next to the original file.
                        clsConverters.ReprojectLabels(Path.ChangeExtension(originalFileName, ".lbl"), Path.ChangeExtension(newFileName, ".lbl"), projPrjProjection, _layer.Projection)
                        _layer.ReloadLabels(Path.ChangeExtension(newFileName, ".lbl"))

                        'Reproject the extent information
                        clsConverters.ReprojectExtentHistory(projPrjProjection, _layer.Projection, m_MapWin)
                        ' The .mwsr file beside the cached copy is copied next to the original
                        ' when the original has none; if the original already has one that is
                        ' older, it is deleted first and replaced, and a newer one is kept.
                        If File.Exists(Path.ChangeExtension(originalFileName, ".mwsr")) Then
                            If File.Exists(Path.ChangeExtension(newFileName, ".mwsr")) Then
                                Dim mwsrOld As New FileInfo(Path.ChangeExtension(originalFileName, ".mwsr"))
                                Dim mwsrNew As New FileInfo(Path.ChangeExtension(newFileName, ".mwsr"))
                                If mwsrNew.LastWriteTime < mwsrOld.LastWriteTime Then
                                    File.Delete(Path.ChangeExtension(newFileName, ".mwsr"))
                                End If
                            End If
                            If Not File.Exists(Path.ChangeExtension(newFileName, ".mwsr")) Then
                                File.Copy(Path.ChangeExtension(originalFileName, ".mwsr"), Path.ChangeExtension(newFileName, ".mwsr"))
                            End If

                        End If

                        ' The .mwleg file follows the same rule: copy it when missing, and replace
                        ' it only when the original's copy is older.
                        If File.Exists(Path.ChangeExtension(originalFileName, ".mwleg")) Then
                            If File.Exists(Path.ChangeExtension(newFileName, ".mwleg")) Then
                                Dim mwlegOld As New FileInfo(Path.ChangeExtension(originalFileName, ".mwleg"))
                                Dim mwlegNew As New FileInfo(Path.ChangeExtension(newFileName, ".mwleg"))
                                If mwlegNew.LastWriteTime < mwlegOld.LastWriteTime Then
                                    File.Delete(Path.ChangeExtension(newFileName, ".mwleg"))
                                End If
                            End If
                            If Not File.Exists(Path.ChangeExtension(newFileName, ".mwleg")) Then
                                File.Copy(Path.ChangeExtension(originalFileName, ".mwleg"), Path.ChangeExtension(newFileName, ".mwleg"))
                            End If
                        End If
                    ElseIf _layer.LayerType = MapWindow.Interfaces.eLayerType.Grid Or _layer.LayerType = MapWindow.Interfaces.eLayerType.Image Then
                        If Not modGloVariables.ReprojectRasterList.Contains(_layer.Handle) Then
                            _layer.HideFromLegend = False
                        End If
                    End If
                Catch
                End Try
            End If
        Next
        If Not o Is Nothing Then
            o.Dispose()
        End If
        ' The project takes the projection chosen in the loop above.
        clsConverters.ResetProject(m_MapWin.Project, t)
        Dim new_ext_xMin As Double = new_ext.xMin
        Dim new_ext_xMax As Double = new_ext.xMax
        Dim new_ext_yMin As Double = new_ext.yMin
        Dim new_ext_yMax As Double = new_ext.yMax
        'reproject extent to the new coordinate system
        MapWinGeoProc.SpatialReference.ProjectPoint(new_ext_xMin, new_ext_yMin, projPrjProjection, t)
        MapWinGeoProc.SpatialReference.ProjectPoint(new_ext_xMax, new_ext_yMax, projPrjProjection, t)
        new_ext.SetBounds(new_ext_xMin, new_ext_yMin, 0, new_ext_xMax, new_ext_yMax, 0)

        m_MapWin.View.Extents = new_ext

        ' Groups left with no layers are removed while the map is still locked; unlocking
        ' afterwards redraws the map and legend once.
        KillEmptyGroups()
        m_MapWin.View.UnlockMap()
        m_MapWin.View.UnlockLegend()
    End Sub

    'Get the projection string of the most recently top and checked visible layer on the view.
    Private Function getDefaultProjection(ByVal lyr As MapWindow.Interfaces.Layer) As String
        ' Returns an empty string unless the layer's path contains "s_"; for a cached copy under
        ' reprojected_cache the projection is read from the original shapefile, and otherwise from
        ' the layer itself.
        Dim prjString As String = ""
        If lyr.FileName.ToString.Contains("s_") Then
            If lyr.FileName.ToString.Contains("reprojected_cache") Then
                ' Takes the file name after the last backslash, then cuts the folder part back
                ' three levels: C:\p\data\reprojected_cache\x\roads.shp gives C:\p\data\roads.shp.
                Dim rasterFileName As String = lyr.FileName.ToString.Substring(lyr.FileName.ToString.LastIndexOf("\") + 1, lyr.FileName.ToString.Length - lyr.FileName.ToString.LastIndexOf("\") - 1)
                Dim shapefileFileName As String = lyr.FileName.ToString.Substring(0, lyr.FileName.ToString.LastIndexOf("\"))
                shapefileFileName = shapefileFileName.Substring(0, shapefileFileName.LastIndexOf("\"))
                shapefileFileName = shapefileFileName.Substring(0, shapefileFileName.LastIndexOf("\")) & "\"
                shapefileFileName = shapefileFileName & rasterFileName
                Dim shp As New MapWinGIS.Shapefile
                ' If the original cannot be opened, the exception is swallowed and the empty
                ' string is returned, so ResetLayers moves on to the next layer.
                Try
                    shp.Open(shapefileFileName)
                    prjString = shp.Projection()
                    shp.Close()
                Catch ex As Exception
                End Try
            Else
                prjString = lyr.Projection
            End If
        End If
        Return prjString
    End Function
    ''' <summary>
    ''' Nothing is done when layers are added; online items are registered through
    ''' AddAndStartLoadedItem instead.
    ''' </summary>
    Public Sub LayersAdded(ByVal Layers() As MapWindow.Interfaces.Layer) Implements MapWindow.Interfaces.IPlugin.LayersAdded

    End Sub

    ''' <summary>
    ''' This event occurs when all layers are removed.
    ''' </summary>
    Public Sub LayersCleared() Implements MapWindow.Interfaces.IPlugin.LayersCleared
        ' The map layers are already gone here, so for AddedItems only the fetchers are stopped
        ' and the temp files deleted, without removing layers; screen-based items go through
        ' RemoveODPLayer. ResetLayers is not called.
        Dim i As Integer
        For i = 0 To AddedItems.Count - 1
            Dim LayerPointerToDelete As clsLoadedItem = AddedItems.Item(i)
            If Not LayerPointerToDelete.DataFetcher Is Nothing Then
                ' The fetch thread is halted before its files are deleted.
                LayerPointerToDelete.DataFetcher.Halt("Halted (on command)")
            End If
            Try
                ' Only files under the system temp folder are deleted, and items loaded as
                ' LocalCopy keep their data files.
                If IsInTempFolder(LayerPointerToDelete.PlaceholderFile) Then File.Delete(LayerPointerToDelete.PlaceholderFile)
                If LayerPointerToDelete.DataLoadOpt <> DataLoadOption.LocalCopy Then
                    If IsInTempFolder(LayerPointerToDelete.NewestTempFile) Then
                        If File.Exists(LayerPointerToDelete.NewestTempFile) Then
                            Kill(LayerPointerToDelete.NewestTempFile)
                        End If
                        ' File.Delete does not throw when a file is missing, so the shapefile
                        ' companions need no existence check.
                        If LayerPointerToDelete.NewestTempFile.ToLower.EndsWith(".shp") Then
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.NewestTempFile, ".shx"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.NewestTempFile, ".dbf"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.NewestTempFile, ".prj"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.NewestTempFile, ".tmp"))
                        End If
                    End If
                    If IsInTempFolder(LayerPointerToDelete.LoadedTempFile) Then
                        If File.Exists(LayerPointerToDelete.LoadedTempFile) Then
                            Kill(LayerPointerToDelete.LoadedTempFile)
                        End If
                        If LayerPointerToDelete.LoadedTempFile.ToLower.EndsWith(".shp") Then
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.LoadedTempFile, ".shx"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.LoadedTempFile, ".dbf"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.LoadedTempFile, ".prj"))
                            File.Delete(Path.ChangeExtension(LayerPointerToDelete.LoadedTempFile, ".tmp"))
                        End If
                    End If
                End If
            Catch

            End Try

        Next
        ' The list is cleared after the loop rather than during it, because the loop walks it by
        ' index.
        AddedItems.Clear()
        ' The screen-based items and the EROS layer lost their map layers too.
        For Each LayerPointerToDelete As clsLoadedItem In AddedItemsSB.Items
            RemoveODPLayer(LayerPointerToDelete)
        Next
        AddedItemsSB.Items.Clear()
        If Not EROSItem Is Nothing Then
            EROSItem.Halt()
            If IsInTempFolder(EROSItem.m_Item.PlaceholderFile) Then File.Delete(EROSItem.m_Item.PlaceholderFile)
            EROSItem.Close()
            EROSItem = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Broadcasts "ODP_Selected_WMS_Layer &lt;handle&gt;" when the selected layer belongs to a
    ''' screen-based item, which includes ArcXML image items, and "ODP_Selected_Non_WMS_Layer
    ''' &lt;handle&gt;" otherwise, for other plug-ins to read.
    ''' </summary>
    Public Sub LayerSelected(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerSelected
        Dim i As Integer
        For i = 0 To AddedItemsSB.Items.Count - 1
            Dim LayerNeedsRefresh As clsLoadedItem = AddedItemsSB.Items.Item(i)
            If LayerNeedsRefresh.mwLayerHandle = Handle Then
                m_MapWin.Plugins.BroadcastMessage("ODP_Selected_WMS_Layer " & Handle.ToString)
                Exit Sub
            End If
        Next
        m_MapWin.Plugins.BroadcastMessage("ODP_Selected_Non_WMS_Layer " & Handle.ToString)


    End Sub

    ''' <summary>
    ''' The legend mouse events are left to MapWindow; Handled stays as it was passed.
    ''' </summary>
    Public Sub LegendDoubleClick(ByVal Handle As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendDoubleClick

    End Sub

    Public Sub LegendMouseDown(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseDown

    End Sub

    Public Sub LegendMouseUp(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseUp

    End Sub
    ''' <summary>
    ''' This event is fired when the map extents are modified for any reason.
    ''' </summary>
    Public Sub MapExtentsChanged() Implements MapWindow.Interfaces.IPlugin.MapExtentsChanged
        ''''DO SOMETHING IN HERE OR THE LAYERS WILL NEVER LOAD.
        Dim i As Integer
        ' Each fetcher receives the new view extents; errors are logged per item so that one
        ' failing fetcher does not block the others.
        For i = 0 To AddedItems.Count - 1
            Dim tLoadedItem As clsLoadedItem = AddedItems(i)
            If Not tLoadedItem.DataFetcher Is Nothing Then
                Try
                    tLoadedItem.DataFetcher.IncreasePrioritiesByInteractingExtents(m_MapWin.View.Extents)
                Catch ex As Exception
                    clsSafeInvokeHandler.Invoke(form_ErrorLog, "Add", New Object() {ex})
                End Try
                ' ScaleErrorPause is cleared for every item with a fetcher on each extent change,
                ' even while IgnoreExtentEvents is set.
                tLoadedItem.ScaleErrorPause = False
            End If
        Next

        ' Screen-based images are requested again for the new view unless extent events are being
        ' ignored.
        If IgnoreExtentEvents = False AndAlso Not AddedItemsSB Is Nothing Then
            AddedItemsSB.Refresh()
        End If
        If IgnoreExtentEvents = False Then
            If Not EROSItem Is Nothing Then
                If Not EROSItem.m_Item Is Nothing Then
                    ' A handle of -1 means the EROS item has no map layer yet, so imagery is
                    ' requested regardless of visibility; otherwise it is requested only when the
                    ' layer exists and is visible.
                    If EROSItem.m_Item.mwLayerHandle = -1 Then
                        EROSItem.UpdateEROSImagery()
                    Else
                        If m_MapWin.Layers.IsValidHandle(EROSItem.m_Item.mwLayerHandle) Then
                            If m_MapWin.Layers.Item(EROSItem.m_Item.mwLayerHandle).Visible = True Then
                                EROSItem.UpdateEROSImagery()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Map mouse events are not used; Handled stays as it was passed.
    ''' </summary>
    Public Sub MapMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseUp

    End Sub

    Public Sub MapMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseDown

    End Sub

    Public Sub MapMouseMove(ByVal ScreenX As Integer, ByVal ScreenY As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseMove

    End Sub
    ''' <summary>
    ''' Matches group names ignoring case and surrounding spaces, so " Online " finds a group named
    ''' "online"; when none matches, a new group is created with the text exactly as given and its
    ''' handle returned.
    ''' </summary>
    Public Function FindOrAddGroup(ByVal text As String) As Integer
        For i As Integer = 0 To m_MapWin.Layers.Groups.Count - 1
            Dim g As LegendControl.Group = m_MapWin.Layers.Groups.Item(i)
            If g.Text.ToLower.Trim = text.ToLower.Trim Then
                Return g.Handle
            End If
        Next
        'Doesn't exist, so add it
        Return m_MapWin.Layers.Groups.Add(text)
    End Function

    Public Sub Message(ByVal msg As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.Message
        ' The messages are strings broadcast by MapWindow or other plug-ins, matched by content or
        ' prefix; the raster catalog messages only set the flag and return.
        If msg.Contains("RasterCatalog_Added") Then
            rasterCatalogEnabled = True
            Exit Sub
        ElseIf msg.Contains("RasterCatalog_Removed") Then
            rasterCatalogEnabled = False
            Exit Sub
        End If


        ' When the comments shapefile changes, its copies are rebuilt: if the loaded layer is the
        ' original, a fresh copy is projected into each projection subfolder of its
        ' reprojected_cache folder; if the loaded layer is itself a cached copy, the original is
        ' rebuilt in originalProjection.
        If msg.Contains("Comment File Changed") Then
            m_MapWin.View.LockMap()
            m_MapWin.View.LockLegend()
            Dim HandleWithComments As Integer = -1
            Dim commentFileIsShapefile As Boolean = True
            ' If several layers match comments.shp, the last one found wins.
            For cntr As Integer = 0 To m_MapWin.Layers.NumLayers - 1
                If m_MapWin.Layers.Item(m_MapWin.Layers.GetHandle(cntr)).FileName.ToLower.Contains("comments.shp") Then
                    HandleWithComments = m_MapWin.Layers.GetHandle(cntr)
                    If m_MapWin.Layers.Item(m_MapWin.Layers.GetHandle(cntr)).FileName.ToLower.Contains("reprojected_cache") Then
                        commentFileIsShapefile = False
                    End If
                End If
            Next

            ' The map and legend were locked above, so every early exit must unlock them first.
            If HandleWithComments = -1 Then
                m_MapWin.View.UnlockMap()
                m_MapWin.View.UnlockLegend()
                Exit Sub
            End If
            If commentFileIsShapefile Then
                ' C:\p\comments.shp maps to the folder C:\p\reprojected_cache; without that folder
                ' there are no copies to rebuild.
                Dim tmpDirectory As New System.IO.DirectoryInfo(m_MapWin.Layers.Item(HandleWithComments).FileName.Replace("comments.shp", "reprojected_cache"))
                Dim tmpDirectory2 As System.IO.DirectoryInfo()
                If tmpDirectory.Exists Then
                    tmpDirectory2 = tmpDirectory.GetDirectories
                Else
                    m_MapWin.View.UnlockMap()
                    m_MapWin.View.UnlockLegend()
                    Exit Sub
                End If
                Dim progressCallback As New ReprojectProgressCallback(Me)
                For Each subDir As System.IO.DirectoryInfo In tmpDirectory2
                    ' The subfolder's name with underscores turned into colons is passed to
                    ' Comm.FindProj4 to get that copy's projection; this local shadows the field
                    ' of the same name.
                    Dim originalProjection As String = Comm.FindProj4(subDir.Name.Replace("_", ":"))
                    Dim tmpStr As String = subDir.FullName & "\comments.shp"
                    ' The old copy is deleted before the changed layer is projected into its
                    ' place.
                    MapWinGeoProc.DataManagement.DeleteShapefile(tmpStr)
                    Dim aLyr As MapWindow.Interfaces.Layer = m_MapWin.Layers.Item(HandleWithComments)
                    MapWinGeoProc.SpatialReference.ProjectShapefile(aLyr.Projection, originalProjection, m_MapWin.Layers.Item(HandleWithComments).FileName, tmpStr, progressCallback)
                Next
                ' A final 100 percent report is sent once all copies are written.
                progressCallback.Progress("Status", 100, "")
            ElseIf originalProjection <> "" Then
                Dim tmpSHPFileOrigProj As String
                ' The original sits in the folder above reprojected_cache:
                ' C:\p\reprojected_cache\x\comments.shp gives C:\p\comments.shp.
                tmpSHPFileOrigProj = Me.m_MapWin.Layers.Item(HandleWithComments).FileName.Substring(0, Me.m_MapWin.Layers.Item(HandleWithComments).FileName.IndexOf("\reprojected_cache"))
                If Not tmpSHPFileOrigProj.EndsWith("\") Then
                    tmpSHPFileOrigProj = tmpSHPFileOrigProj & "\"
                End If
                tmpSHPFileOrigProj = tmpSHPFileOrigProj & Path.GetFileName(m_MapWin.Layers.Item(HandleWithComments).FileName)

                Dim progressCallback As New ReprojectProgressCallback(Me)
                MapWinGeoProc.DataManagement.DeleteShapefile(tmpSHPFileOrigProj)
                Dim aLyr As MapWindow.Interfaces.Layer = m_MapWin.Layers.Item(HandleWithComments)
                MapWinGeoProc.SpatialReference.ProjectShapefile(aLyr.Projection, originalProjection, m_MapWin.Layers.Item(HandleWithComments).FileName, tmpSHPFileOrigProj, progressCallback)
                progressCallback.Progress("Status", 100, "")
            End If
            m_MapWin.View.UnlockMap()
            m_MapWin.View.UnlockLegend()

        ElseIf msg.StartsWith("LayerCheckboxClicked") Then
            ' The format is "LayerCheckboxClicked <True|False> Handle=<n>"; for
            ' "LayerCheckboxClicked True Handle=12" sttVal becomes "True" and aMsg becomes "12". A
            ' text that does not parse ends the handler silently.
            Dim aMsg As String = msg.Replace("LayerCheckboxClicked ", "")
            Dim sttVal As String = aMsg.Substring(0, aMsg.IndexOf(" "))
            aMsg = aMsg.Replace("True Handle=", "").Replace("true Handle=", "").Replace("False Handle=", "").Replace("false Handle=", "")
            Dim HandleOfChangedChb As Integer = 0

            Dim StatusVal As Boolean = False
            Try
                HandleOfChangedChb = Integer.Parse(aMsg)
                StatusVal = Boolean.Parse(sttVal)
            Catch
                Exit Sub
            End Try

            Dim i As Integer
            ' Only screen-based items respond; every hidden layer of the matching item takes the
            ' checkbox state.
            For i = 0 To AddedItemsSB.Items.Count - 1
                Dim LayerNeedsRefresh As clsLoadedItem = AddedItemsSB.Items.Item(i)
                If LayerNeedsRefresh.mwLayerHandle = HandleOfChangedChb Then
                    For Each layerhandle As Integer In LayerNeedsRefresh.InvisibleLayersList
                        If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                            m_MapWin.Layers.Item(layerhandle).Visible = StatusVal
                        End If
                    Next
                    ' Unchecking only hides the hidden layers; nothing is refreshed.
                    If StatusVal = False Then Exit For
                    ' On checking, when the layer has no dynamic visibility yet and its catalog
                    ' item has a scale hint (not both 0) with ScaleHintMax below 9999999,
                    ' visibility extents are derived from ScaleHintMax, the current view and the
                    ' map control's pixel size.
                    If m_MapWin.Layers.Item(HandleOfChangedChb).UseDynamicVisibility = False AndAlso (Not (LayerNeedsRefresh.CatalogItem.ScaleHintMin = 0 And LayerNeedsRefresh.CatalogItem.ScaleHintMax = 0) And LayerNeedsRefresh.CatalogItem.ScaleHintMax < 9999999) Then
                        Dim x As New MapWinGIS.Extents
                        ' A separate Extents object with the current view's bounds is passed to
                        ' ScaleHintToExtents.
                        x.SetBounds(m_MapWin.View.Extents.xMin, m_MapWin.View.Extents.yMin, m_MapWin.View.Extents.zMin, m_MapWin.View.Extents.xMax, m_MapWin.View.Extents.yMax, m_MapWin.View.Extents.zMax)
                        m_MapWin.Layers.Item(HandleOfChangedChb).DynamicVisibilityExtents = form_OnlineStatus.ScaleHintToExtents(Val(LayerNeedsRefresh.CatalogItem.ScaleHintMax), x, CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Width, CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Height)
                        m_MapWin.Layers.Item(HandleOfChangedChb).UseDynamicVisibility = True
                    End If
                    ' After the visibility rules are refreshed, the item's image is requested for
                    ' the layer that has just become visible.
                    m_MapWin.RefreshDynamicVisibility()
                    AddedItemsSB.Refresh2(LayerNeedsRefresh)
                    Exit For
                End If
            Next
        ElseIf msg.StartsWith("LayerVisibleChanged") Then
            ' Same format as LayerCheckboxClicked, but here the hidden layers of data-fetcher
            ' items and of the EROS item follow the visibility change.
            Dim aMsg As String = msg.Replace("LayerVisibleChanged ", "")
            Dim sttVal As String = aMsg.Substring(0, aMsg.IndexOf(" "))
            aMsg = aMsg.Replace("True Handle=", "").Replace("true Handle=", "").Replace("False Handle=", "").Replace("false Handle=", "")
            Dim HandleOfChangedChb As Integer = 0

            Dim StatusVal As Boolean = False
            Try
                HandleOfChangedChb = Integer.Parse(aMsg)
                StatusVal = Boolean.Parse(sttVal)
            Catch
                Exit Sub
            End Try

            Dim i As Integer
            For i = 0 To AddedItems.Count - 1
                Dim LayerNeedsRefresh As clsLoadedItem = AddedItems.Item(i)
                If LayerNeedsRefresh.mwLayerHandle = HandleOfChangedChb Then
                    For Each layerhandle As Integer In LayerNeedsRefresh.InvisibleLayersList
                        If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                            m_MapWin.Layers.Item(layerhandle).Visible = StatusVal
                        End If
                    Next
                    Exit For
                End If
            Next
            If Not EROSItem Is Nothing Then
                If Not EROSItem.m_Item Is Nothing Then
                    ' The handle text is converted to a number for the comparison.
                    If EROSItem.m_Item.mwLayerHandle = CDbl(aMsg) Then
                        ' The EROS hidden layers follow only while extent events are not ignored,
                        ' and turning the layer on requests fresh imagery.
                        If Not IgnoreExtentEvents Then
                            For Each layerhandle As Integer In EROSItem.m_Item.InvisibleLayersList
                                Try
                                    If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                                        m_MapWin.Layers.Item(layerhandle).Visible = StatusVal
                                    End If
                                Catch
                                End Try
                            Next
                            If StatusVal = True Then
                                EROSItem.UpdateEROSImagery()
                            End If
                        End If
                    End If
                End If
            End If


        ElseIf msg.StartsWith("LegendEditorClosed") Then
            'Apply Editor Settings from MW to all other Layers using the same file!
            For Each LoadedItemInQuestion As clsLoadedItem In AddedItems.ToArray().Concat(AddedItemsSB.Items.ToArray())
                ' When the legend editor closes, its settings for the current layer are copied to
                ' the hidden layers of the item that owns it, looked up in both lists together;
                ' ArcXML image, WMS and WCS items copy transparency and dynamic visibility, and
                ' the others copy their drawing and label properties.
                If LoadedItemInQuestion.mwLayerHandle = m_MapWin.Layers.CurrentLayer Then
                    If LoadedItemInQuestion.CatalogItem.DataType = OnlineDataType.ArcXMLImage Or LoadedItemInQuestion.CatalogItem.DataType = OnlineDataType.OGCWMS Or LoadedItemInQuestion.CatalogItem.DataType = OnlineDataType.OGCWCS Then
                        For Each layerhandle As Integer In LoadedItemInQuestion.InvisibleLayersList

                            If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                                Try
                                    ' Properties a layer type does not support throw; the Try
                                    ' skips the remaining settings for that layer and moves to the
                                    ' next one.
                                    m_MapWin.Layers.Item(layerhandle).UseTransparentColor = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UseTransparentColor
                                    m_MapWin.Layers.Item(layerhandle).ImageTransparentColor = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).ImageTransparentColor
                                    Try
                                        m_MapWin.Layers.Item(layerhandle).UseDynamicVisibility = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UseDynamicVisibility
                                        ' The visibility extents are copied only when the source
                                        ' has some.
                                        If Not m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).DynamicVisibilityExtents Is Nothing Then
                                            m_MapWin.Layers.Item(layerhandle).DynamicVisibilityExtents = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).DynamicVisibilityExtents
                                        End If
                                    Catch

                                    End Try
                                Catch

                                End Try
                            End If
                        Next
                    Else
                        For Each layerhandle As Integer In LoadedItemInQuestion.InvisibleLayersList

                            If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                                ' The vector properties are copied one by one from the current
                                ' layer; unlike the image branch, only the dynamic visibility and
                                ' point image steps below have their own Try.
                                m_MapWin.Layers.Item(layerhandle).ColoringScheme = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).ColoringScheme
                                m_MapWin.Layers.Item(layerhandle).Color = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).Color
                                m_MapWin.Layers.Item(layerhandle).DrawFill = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).DrawFill
                                m_MapWin.Layers.Item(layerhandle).Expanded = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).Expanded
                                m_MapWin.Layers.Item(layerhandle).FillStipple = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).FillStipple
                                m_MapWin.Layers.Item(layerhandle).Icon = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).Icon
                                m_MapWin.Layers.Item(layerhandle).LabelsOffset = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LabelsOffset
                                m_MapWin.Layers.Item(layerhandle).LabelsScale = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LabelsScale
                                m_MapWin.Layers.Item(layerhandle).LabelsShadow = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LabelsShadow
                                m_MapWin.Layers.Item(layerhandle).LabelsShadowColor = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LabelsShadowColor
                                m_MapWin.Layers.Item(layerhandle).LabelsVisible = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LabelsVisible
                                m_MapWin.Layers.Item(layerhandle).LineOrPointSize = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LineOrPointSize
                                m_MapWin.Layers.Item(layerhandle).LineSeparationFactor = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LineSeparationFactor
                                m_MapWin.Layers.Item(layerhandle).LineStipple = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).LineStipple
                                m_MapWin.Layers.Item(layerhandle).OutlineColor = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).OutlineColor
                                m_MapWin.Layers.Item(layerhandle).UseLabelCollision = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UseLabelCollision
                                m_MapWin.Layers.Item(layerhandle).UserLineStipple = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UserLineStipple
                                If Not m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UserPointType Is Nothing Then
                                    m_MapWin.Layers.Item(layerhandle).UserPointType = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UserPointType
                                End If

                                Try
                                    m_MapWin.Layers.Item(layerhandle).UseDynamicVisibility = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UseDynamicVisibility
                                    m_MapWin.Layers.Item(layerhandle).DynamicVisibilityExtents = m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).DynamicVisibilityExtents
                                Catch

                                End Try

                                Try
                                    ' The source's point images are appended to the target's list
                                    ' without clearing what the target already holds.
                                    For cnt2 As Integer = 0 To m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UserPointImageListCount - 1
                                        m_MapWin.Layers.Item(layerhandle).UserPointImageListAdd(m_MapWin.Layers.Item(m_MapWin.Layers.CurrentLayer).UserPointImageListItem(cnt2))
                                    Next
                                Catch

                                End Try

                            End If
                        Next
                    End If
                End If
            Next
        ElseIf msg.StartsWith("GroupRemoved") Then
            ' The format is "GroupRemoved Name=<text>"; every online item whose TargetGroup equals
            ' that text exactly goes through LayerRemoved, and the loops run backwards because
            ' LayerRemoved removes entries from these lists.
            Dim groupname As String = msg.Replace("GroupRemoved Name=", "")
            For cntr As Integer = AddedItems.Count - 1 To 0 Step -1
                Dim LoadedItemInQuestion As clsLoadedItem = AddedItems.Item(cntr)
                If LoadedItemInQuestion.TargetGroup = groupname Then
                    LayerRemoved(LoadedItemInQuestion.mwLayerHandle)
                End If
            Next
            For cntr As Integer = AddedItemsSB.Items.Count - 1 To 0 Step -1
                Dim LoadedItemInQuestion As clsLoadedItem = AddedItemsSB.Items.Item(cntr)

                If LoadedItemInQuestion.TargetGroup = groupname Then
                    LayerRemoved(LoadedItemInQuestion.mwLayerHandle)
                End If
            Next
        ElseIf msg.StartsWith("Identifier_Clicked_WMS") Then
            ' The format is "Identifier_Clicked_WMS <x> <y>" in pixels; the parts are converted
            ' implicitly to Integer.
            Dim tmp() As String = msg.Split(" ")
            Dim x As Integer = tmp(1)
            Dim y As Integer = tmp(2)


            For cntr As Integer = 0 To AddedItemsSB.Items.Count - 1
                Dim LoadedItemInQuestion As clsLoadedItem = AddedItemsSB.Items.Item(cntr)
                If LoadedItemInQuestion.mwLayerHandle = m_MapWin.Layers.CurrentLayer Then
                    ' Feature info is requested only for the screen-based item that is the current
                    ' layer, and the formatted reply is broadcast as "ODP_Identifier_Data_Return
                    ' <text>"; if no item matches, nothing is broadcast.
                    Dim attribs_s As String = Me.TestGetFeatureInfoWMS(LoadedItemInQuestion.GetMapRequest, x, y)

                    m_MapWin.Plugins.BroadcastMessage("ODP_Identifier_Data_Return " & attribs_s)
                    Exit For
                End If
            Next

        ElseIf msg.Contains("PrintODPLayer%xMax") Then
            Try
                ' The parts are separated by %, such as
                ' "PrintODPLayer%xMax10%xMin0%yMax5%yMin0%xRes800%yRes600", giving bounds (0,0) to
                ' (10,5) and an 800 by 600 request size; the parts may come in any order and
                ' unknown parts are ignored.
                Dim Info As String = msg.Replace("PrintODPLayer%", "")
                Dim InfoEach() As String = Info.Split("%")
                ' This Extents only holds the four parsed bounds until they are copied into a
                ' MapWinGIS.Extents below.
                Dim ext As New Extents
                Dim xDim As New Drawing.Size(0, 0) 'Extents And Xres And Yres 
                For i As Integer = 0 To InfoEach.Length - 1
                    If InfoEach(i).StartsWith("xMax") Then
                        ext.MaxX = Double.Parse(InfoEach(i).Replace("xMax", ""))
                    ElseIf InfoEach(i).StartsWith("xMin") Then
                        ext.MinX = Double.Parse(InfoEach(i).Replace("xMin", ""))
                    ElseIf InfoEach(i).StartsWith("yMax") Then
                        ext.MaxY = Double.Parse(InfoEach(i).Replace("yMax", ""))
                    ElseIf InfoEach(i).StartsWith("yMin") Then
                        ext.MinY = Double.Parse(InfoEach(i).Replace("yMin", ""))
                    ElseIf InfoEach(i).StartsWith("xRes") Then
                        ' The parsed Double is converted to the Integer Width, so fractional
                        ' resolutions are rounded.
                        xDim.Width = Double.Parse(InfoEach(i).Replace("xRes", ""))
                    ElseIf InfoEach(i).StartsWith("yRes") Then
                        xDim.Height = Double.Parse(InfoEach(i).Replace("yRes", ""))
                    End If
                Next
                Dim mwExtents As New MapWinGIS.Extents
                mwExtents.SetBounds(ext.MinX, ext.MinY, 0.0, ext.MaxX, ext.MaxY, 0.0)
                ' A nonzero size becomes OverrideSize, so GetRQSize returns it while the print
                ' request runs.
                If Not (xDim.Width = 0 And xDim.Height = 0) Then
                    OverrideSize = xDim
                End If
                m_MapWin.View.Extents = mwExtents
                ' MapExtentsChanged is called directly here so that fetching for the new view
                ' starts before the waits below.
                MapExtentsChanged()

                'Some links are still not handled well enough by screen based fetcher.
                While Not Me.AddedItemsSB Is Nothing AndAlso Not Me.AddedItemsSB.rqThread Is Nothing AndAlso Me.AddedItemsSB.rqThread.IsAlive
                    ' Application.DoEvents keeps the window processing messages while the
                    ' screen-based request thread runs.
                    Application.DoEvents()
                End While

                ' Waits the same way for the EROS download thread to finish.
                While (Not Me.EROSItem Is Nothing AndAlso Not Me.EROSItem.downloadthread Is Nothing AndAlso Me.EROSItem.downloadthread.IsAlive)
                    Application.DoEvents()
                End While
                ' Clearing the override lets later requests use the map control's size again.
                OverrideSize.Width = 0
                OverrideSize.Height = 0

                ' The requester receives "PrintODPLayer%OK" or "PrintODPLayer%Failed%" followed by
                ' the exception text.
                m_MapWin.Plugins.BroadcastMessage("PrintODPLayer%OK")
            Catch ex As Exception
                m_MapWin.Plugins.BroadcastMessage("PrintODPLayer%Failed%" & ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Turns the feature-info reply into text: a FeatureInfoResponse with one child gives each of
    ''' that child's attributes as name=value|, such as NAME=Oak|ID=7|; no child, several children,
    ''' a ServiceExceptionReport or another root give error text, and a Nothing reply keeps the
    ''' default message.
    ''' </summary>
    Public Function TestGetFeatureInfoWMS(ByVal getMapRequest As String, ByVal x As Integer, ByVal y As Integer) As String
        Dim rstr As String = "Error Getting Feature Information"
        Dim MyTestXML As XmlDocument = GetFeatureInfoWMS(getMapRequest, x, y)
        If Not MyTestXML Is Nothing Then
            ' FirstChild is the root element only because GetFeatureInfoWMS strips the XML
            ' declaration; otherwise the declaration node would come first.
            If MyTestXML.FirstChild.Name = "FeatureInfoResponse" Then
                If MyTestXML.FirstChild.ChildNodes.Count = 0 Then
                    rstr = "Error: No feature found."
                ElseIf MyTestXML.FirstChild.ChildNodes.Count = 1 Then
                    rstr = ""
                    For Each att As XmlAttribute In MyTestXML.FirstChild.FirstChild.Attributes
                        rstr = rstr & att.Name & "=" & att.InnerText & "|"
                    Next

                Else
                    rstr = "Error: " & MyTestXML.FirstChild.ChildNodes.Count.ToString & " child nodes"
                End If
            ElseIf MyTestXML.FirstChild.Name = "ServiceExceptionReport" Then
                rstr = "Error Returned by Server: " & MyTestXML.OuterXml
            Else
                rstr = "Error Returned by Server:" & MyTestXML.OuterXml
            End If
        End If
        Return rstr
    End Function
    Public Function GetFeatureInfoWMS(ByVal getMapRequest As String, ByVal x As Integer, ByVal y As Integer) As XmlDocument
        'http://ows.buffalo.edu/cgi-bin/wmsmap?version=1.1.1&Request=GetFeatureInfo&SRS=EPSG:26910&BBOX=3685.65012607686,20475.4632337941,668122.300615795,976724.193130388&Width=421&Height=437&VERB=GET&Layers=COMPG1_PY_attr&format=image/png&x=206&y=249

        If getMapRequest = "" Then
            ' An empty GetMap request gives Nothing, which the caller reports as an error.
            Return Nothing
        End If

        ' Captures the layer list that follows "getmap&layers=" in either case, so
        ' "...REQUEST=GetMap&LAYERS=roads,rivers&SRS=..." yields "roads,rivers"; when the pattern
        ' does not match, Regex.Replace returns the whole request unchanged.
        Dim QueryLayers As Object = Regex.Replace(getMapRequest, "^.*getmap&layers=([^&]+)&.*$", "$1", RegexOptions.IgnoreCase)
        ' String.Replace is case-sensitive, so only "REQUEST=getmap" written exactly that way
        ' becomes getfeatureinfo; QUERY_LAYERS, X and Y are appended, for example
        ' &QUERY_LAYERS=roads,rivers&X=206&Y=249.
        Dim featureInfoRequest As String = getMapRequest.Replace("REQUEST=getmap", "REQUEST=getfeatureinfo") & "&QUERY_LAYERS=" & QueryLayers & "&X=" & x.ToString & "&Y=" & y.ToString
        Try
            Dim reply As String = Comm.DownloadFileTextNoPrg(featureInfoRequest)
            Dim rtnXML As New XmlDocument
            ' With no resolver, external DTDs and entities named in the reply are not fetched.
            rtnXML.XmlResolver = Nothing
            ' Removes a leading XML declaration before parsing, so the root element is the
            ' document's first child.
            rtnXML.LoadXml(Regex.Replace(reply, "^<\?xml[^>]*\?>", "", RegexOptions.IgnoreCase))
            Return rtnXML
        Catch
            ' A failed request or a reply that is not XML (plain text, an HTML page) gives Nothing,
            ' which TestGetFeatureInfoWMS turns into its error text.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Drops items whose legend layer no longer exists on the map, cleaning each with
    ''' RemoveODPLayer; both loops run backwards because entries are removed by index. ResetLayers
    ''' follows when something went and no screen-based item is left, without the EROS check
    ''' LayerRemoved makes.
    ''' </summary>
    Public Sub RemoveZombieLayers()
        Dim itemRemoved As Boolean = False
        For i As Integer = AddedItems.Count - 1 To 0 Step -1
            Dim LayerPointerToDelete As clsLoadedItem = _
                CType(AddedItems.Item(i), clsLoadedItem)
            If m_MapWin.Layers.Item(LayerPointerToDelete.mwLayerHandle) Is Nothing Then
                Call RemoveODPLayer(LayerPointerToDelete)
                AddedItems.RemoveAt(i)
                itemRemoved = True
            End If
        Next
        For i As Integer = AddedItemsSB.Items.Count - 1 To 0 Step -1
            Dim LayerPointerToDelete As clsLoadedItem = _
                CType(AddedItemsSB.Items.Item(i), clsLoadedItem)
            If m_MapWin.Layers.Item(LayerPointerToDelete.mwLayerHandle) Is Nothing Then
                Call RemoveODPLayer(LayerPointerToDelete)
                AddedItemsSB.Items.RemoveAt(i)
                itemRemoved = True
            End If
        Next
        If itemRemoved = True Then
            If AddedItemsSB.Items.Count = 0 Then
                Call ResetLayers()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes every group with no layers; the loop runs backwards so that removals do not shift
    ''' the indices still to be visited.
    ''' </summary>
    Public Sub KillEmptyGroups()
        For i As Integer = m_MapWin.Layers.Groups.Count - 1 To 0 Step -1
            Dim g As LegendControl.Group = m_MapWin.Layers.Groups.Item(i)
            If g.LayerCount = 0 Then
                m_MapWin.Layers.Groups.Remove(g.Handle)
            End If
        Next
    End Sub
#End Region

#Region "Routines called by MapWindow"
    Public ReadOnly Property Name() As String Implements MapWindow.Interfaces.IPlugin.Name
        Get
            Return "Online Data Plug-in"
        End Get
    End Property
    Public Sub ProjectLoading(ByVal ProjectFile As String, ByVal SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectLoading
        Try
            ' An empty settings string means this plug-in saved nothing for the project.
            If SettingsString = "" Then Exit Sub

            Dim myDoc As New XmlDocument
            ' With no resolver, DTDs and entities referenced in the saved settings are not
            ' fetched.
            myDoc.XmlResolver = Nothing
            Try
                myDoc.LoadXml(SettingsString)
            Catch
                ' Settings that are not well-formed XML are ignored without a message.
                Exit Sub
            End Try

            Dim ArrayToSort As New ArrayList
            Dim noticeShown As Boolean = False
            'We must get the original projection!

            Dim rootElement As XmlElement = CType(myDoc.GetElementsByTagName("OnlineDataSources")(0), XmlElement)

            ' OriginalProjection replaces the field only when the attribute exists and is
            ' non-empty, so otherwise the current value stays.
            If Not rootElement Is Nothing AndAlso rootElement.Attributes("OriginalProjection") IsNot Nothing AndAlso Not (rootElement.Attributes("OriginalProjection").InnerText = "") Then
                originalProjection = rootElement.Attributes("OriginalProjection").InnerText
            End If
            ' If the OnlineDataSources element is missing, rootElement is Nothing and the loop
            ' throws; the outer Catch logs it and nothing is loaded.
            For Each element As XmlNode In rootElement.ChildNodes
                If element.Name = "OnlineLayer" Then
                    ' The notice appears once per load, however many online layers the project
                    ' holds.
                    If Not noticeShown Then
                        noticeShown = True

                        MsgBox("One or more online layers have been detected. These are now being reloaded." & vbCrLf & vbCrLf & "It may take a few moments for the online data to appear.", MsgBoxStyle.Information, "Online Data Loading")
                    End If

                    Dim loadedItemData As New clsLoadedItem
                    For Each LayerAttribute As XmlAttribute In element.Attributes
                        If LayerAttribute.Name = "FriendlyName" Then loadedItemData.FriendlyName = LayerAttribute.InnerText
                        ' A DataLoadOpt text matching none of the four options leaves the item's
                        ' default.
                        If LayerAttribute.Name = "DataLoadOpt" Then

                            If LayerAttribute.InnerText = DataLoadOption.LocalCopy.ToString Then
                                loadedItemData.DataLoadOpt = DataLoadOption.LocalCopy
                            ElseIf LayerAttribute.InnerText = DataLoadOption.OptimalProcessWithAttribs.ToString Then
                                loadedItemData.DataLoadOpt = DataLoadOption.OptimalProcessWithAttribs
                            ElseIf LayerAttribute.InnerText = DataLoadOption.OptimalProcessNoAttribs.ToString Then
                                loadedItemData.DataLoadOpt = DataLoadOption.OptimalProcessNoAttribs

                            ElseIf LayerAttribute.InnerText = DataLoadOption.OptimalView.ToString Then
                                loadedItemData.DataLoadOpt = DataLoadOption.OptimalView
                            End If
                        End If
                        If LayerAttribute.Name = "FeatureSimplification" Then loadedItemData.FeatureSimplification = Boolean.Parse(LayerAttribute.InnerText)
                        ' The threshold is parsed with the invariant culture, matching how
                        ' ProjectSaving writes it; the integer and scale hint attributes use the
                        ' current culture.
                        If LayerAttribute.Name = "FeatureSimplificationThreshold" Then loadedItemData.FeatureSimplificationThreshold = Double.Parse(LayerAttribute.InnerText, System.Globalization.CultureInfo.InvariantCulture)
                        If LayerAttribute.Name = "MapWindowAbsLayerPosition" Then loadedItemData.ProjectLoading_NewAbsLayerPosition = Integer.Parse(LayerAttribute.InnerText)
                        If LayerAttribute.Name = "LoadedTempFile" Then loadedItemData.LoadedTempFile = LayerAttribute.InnerText

                        If LayerAttribute.Name = "TargetGroup" Then loadedItemData.TargetGroup = LayerAttribute.InnerText
                        If LayerAttribute.Name = "GroupPosition" Then loadedItemData.ProjectLoading_GroupPosition = Integer.Parse(LayerAttribute.InnerText)
                    Next

                    For Each cNode As XmlNode In element.ChildNodes
                        ' LayerProps keeps the saved display settings for later use; CatalogItem
                        ' is rebuilt from its attributes and child elements.
                        If cNode.Name = "LayerProps" Then
                            loadedItemData.ProjectLoading_CustomizationsNode = cNode
                        ElseIf cNode.Name = "CatalogItem" Then
                            loadedItemData.CatalogItem = New clsCatalogItem
                            For Each att As XmlAttribute In cNode.Attributes
                                If att.Name = "Abstract" Then loadedItemData.CatalogItem.Abstract = att.InnerText
                                If att.Name = "DataType" Then
                                    If att.InnerText = OnlineDataType.ArcXMLFeature.ToString Then
                                        loadedItemData.CatalogItem.DataType = OnlineDataType.ArcXMLFeature
                                    ElseIf att.InnerText = OnlineDataType.ArcXMLImage.ToString Then
                                        loadedItemData.CatalogItem.DataType = OnlineDataType.ArcXMLImage
                                    ElseIf att.InnerText = OnlineDataType.OGCWFS.ToString Then
                                        loadedItemData.CatalogItem.DataType = OnlineDataType.OGCWFS
                                    ElseIf att.InnerText = OnlineDataType.OGCWMS.ToString Then
                                        loadedItemData.CatalogItem.DataType = OnlineDataType.OGCWMS
                                    ElseIf att.InnerText = OnlineDataType.OGCWCS.ToString Then
                                        loadedItemData.CatalogItem.DataType = OnlineDataType.OGCWCS
                                    End If
                                End If
                                If att.Name = "ArcXMLFeatID" Then loadedItemData.CatalogItem.ArcXMLFeatID = Integer.Parse(att.InnerText)
                                If att.Name = "Name" Then loadedItemData.CatalogItem.Name = att.InnerText
                                If att.Name = "ResourceLink" Then loadedItemData.CatalogItem.ResourceLink = att.InnerText
                                ' An SRS is added only if the list does not already contain it.
                                If att.Name = "SRS" Then If loadedItemData.CatalogItem.SupportedSRSes.Contains(att.InnerText) = False Then loadedItemData.CatalogItem.SupportedSRSes.Add(att.InnerText)
                                If att.Name = "Title" Then loadedItemData.CatalogItem.Title = att.InnerText
                                If att.Name = "ScaleHintMin" Then loadedItemData.CatalogItem.ScaleHintMin = Double.Parse(att.InnerText)
                                If att.Name = "ScaleHintMax" Then loadedItemData.CatalogItem.ScaleHintMax = Double.Parse(att.InnerText)
                            Next


                            For Each cCNode As XmlNode In cNode.ChildNodes
                                If cCNode.Name = "BoundingBox" Then
                                    Dim ext As New Extents
                                    For Each att As XmlAttribute In cCNode.Attributes
                                        ' Commas are turned into dots before the invariant-culture
                                        ' parse, so "12,5" reads as 12.5.
                                        If att.Name = "MaxX" Then ext.MaxX = Double.Parse(att.InnerText.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                                        If att.Name = "MaxY" Then ext.MaxY = Double.Parse(att.InnerText.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                                        If att.Name = "MinX" Then ext.MinX = Double.Parse(att.InnerText.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                                        If att.Name = "MinY" Then ext.MinY = Double.Parse(att.InnerText.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                                    Next
                                    loadedItemData.CatalogItem.BoundingBox = ext
                                End If
                            Next
                        End If
                    Next
                    ' The item is queued before its visibility is checked, so an item whose
                    ' LayerProps lookup throws is still in ArrayToSort, but the outer Catch ends
                    ' the whole load.
                    ArrayToSort.Add(loadedItemData)

                    ' The item starts visible if its saved layer was visible or used dynamic
                    ' visibility.
                    If loadedItemData.ProjectLoading_CustomizationsNode.Attributes("Visible").InnerText = "True" OrElse loadedItemData.ProjectLoading_CustomizationsNode.Item("DynamicVisibility").Attributes("UseDynamicVisibility").InnerText = "True" Then
                        loadedItemData.ProjectLoading_StartVisible = True
                    End If

                End If
            Next

            ' Sorting by saved group position lets MoveTo place lower positions first, so each
            ' item lands where it was when saved.
            ArrayToSort.Sort(New LoadedItemSortClass)


            For Each tLoadedItem As clsLoadedItem In ArrayToSort
                ' The EROS layer is rebuilt as a 1 by 1 bitmap in the temp folder, but only when
                ' no EROS downloader exists yet; its imagery is requested in the second pass.
                If tLoadedItem.FriendlyName = "EROS Online Dataset" Then
                    If EROSItem Is Nothing Then
                        Dim tempFile As String = GetTempFile()
                        Dim myBitmap As New Bitmap(1, 1)
                        Dim filename As String = System.IO.Path.ChangeExtension(tempFile, ".bmp")
                        myBitmap.Save(filename, System.Drawing.Imaging.ImageFormat.Bmp)
                        Dim addedLayer As MapWindow.Interfaces.Layer = m_MapWin.Layers.Add(filename, tLoadedItem.FriendlyName)
                        tLoadedItem.mwLayerHandle = addedLayer.Handle
                    End If
                Else
                    ' The other items are registered hidden and without a start delay; their
                    ' visibility is handled in the second pass.
                    AddAndStartLoadedItem(tLoadedItem, False, False)
                End If
                Dim newGroupHandle As Integer
                ' An empty TargetGroup gives group handle 0; otherwise the group is found by exact
                ' text, and when none matches the handle keeps its default 0.
                If tLoadedItem.TargetGroup = "" Then
                    newGroupHandle = 0
                Else
                    For cntr As Integer = 0 To Me.m_MapWin.Layers.Groups.Count - 1
                        If Me.m_MapWin.Layers.Groups.Item(cntr).Text = tLoadedItem.TargetGroup Then
                            newGroupHandle = Me.m_MapWin.Layers.Groups.Item(cntr).Handle
                            Exit For
                        End If
                    Next
                End If
                ' Items left without a map layer (handle -1) are not moved.
                If tLoadedItem.mwLayerHandle <> -1 Then
                    m_MapWin.Layers.Item(tLoadedItem.mwLayerHandle).MoveTo(tLoadedItem.ProjectLoading_GroupPosition, newGroupHandle)
                End If
            Next
            ' Visibility is applied in a second pass, after every item has been added and placed.
            For Each tLoadedItem As clsLoadedItem In ArrayToSort
                If tLoadedItem.ProjectLoading_StartVisible = True Then
                    If tLoadedItem.FriendlyName = "EROS Online Dataset" Then
                        If EROSItem Is Nothing Then
                            ' The EROS downloader is created on demand and pointed at the
                            ' placeholder layer before imagery is requested.
                            EROSItem = New frmEROSDownloader(Me)
                        End If
                        EROSItem.m_Item.mwLayerHandle = tLoadedItem.mwLayerHandle

                        EROSItem.UpdateEROSImagery()
                    Else
                        m_MapWin.Layers.Item(tLoadedItem.mwLayerHandle).Visible = True
                        For Each layerhandle As Integer In tLoadedItem.InvisibleLayersList
                            If m_MapWin.Layers.IsValidHandle(layerhandle) Then
                                m_MapWin.Layers.Item(layerhandle).Visible = True
                            End If
                        Next
                        ' The same scale hint rule as in LayerCheckboxClicked, applied without
                        ' checking whether dynamic visibility was already on.
                        If Not (tLoadedItem.CatalogItem.ScaleHintMin = 0 And tLoadedItem.CatalogItem.ScaleHintMax = 0) And tLoadedItem.CatalogItem.ScaleHintMax < 9999999 Then
                            Dim x As New MapWinGIS.Extents
                            x.SetBounds(m_MapWin.View.Extents.xMin, m_MapWin.View.Extents.yMin, m_MapWin.View.Extents.zMin, m_MapWin.View.Extents.xMax, m_MapWin.View.Extents.yMax, m_MapWin.View.Extents.zMax)
                            m_MapWin.Layers.Item(tLoadedItem.mwLayerHandle).DynamicVisibilityExtents = form_OnlineStatus.ScaleHintToExtents(Val(tLoadedItem.CatalogItem.ScaleHintMax), x, CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Width, CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Height)
                            m_MapWin.Layers.Item(tLoadedItem.mwLayerHandle).UseDynamicVisibility = True
                        End If
                        Me.m_MapWin.RefreshDynamicVisibility()
                        ' The item's image is requested after the visibility rules are refreshed.
                        Me.AddedItemsSB.Refresh2(tLoadedItem)
                    End If

                End If
            Next
        Catch ex As Exception
            ' An error is logged and loading stops where it failed; items already added stay on
            ' the map.
            clsSafeInvokeHandler.Invoke(form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub
    ''' <summary>
    ''' Pixel size for image requests: OverrideSize while a print request is running, otherwise the
    ''' map control's size, so a print override of 800 by 600 is used instead of a 1024 by 700
    ''' control.
    ''' </summary>
    Public Function GetRQSize() As System.Drawing.Size
        ' Either dimension being nonzero counts as an override; 0 by 0 means none.
        If Not (OverrideSize.Width = 0 And OverrideSize.Height = 0) Then
            Return OverrideSize
        End If
        Return New System.Drawing.Size( _
            CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Width, _
            CType(m_MapWin.GetOCX, AxMapWinGIS.AxMap).Height)
    End Function
    ''' <summary>
    ''' Records StartVisible and StartDelay on the item, then sends ArcXML image and OGC WMS items
    ''' to the screen-based fetcher; every other type gets its own clsDataFetcher, joins AddedItems
    ''' and has its thread started.
    ''' </summary>
    Public Sub AddAndStartLoadedItem(ByVal newItem As clsLoadedItem, ByVal startVisible As Boolean, ByVal startDelay As Boolean)

        newItem.StartVisible = startVisible
        newItem.StartDelay = startDelay
        ' Makes sure a live status form exists before the item starts.
        If form_OnlineStatus Is Nothing OrElse form_OnlineStatus.IsDisposed Then
            form_OnlineStatus = New frmOnlineDataStatus(Me)
        End If
        If newItem.CatalogItem.DataType = OnlineDataType.ArcXMLImage Or newItem.CatalogItem.DataType = OnlineDataType.OGCWMS Then
            AddedItemsSB.Add(newItem, startVisible, startDelay)

        Else
            newItem.DataFetcher = New clsDataFetcher(Me, newItem)
            ' The item is in AddedItems before its thread starts, so the event handlers can find
            ' it as soon as it runs.
            AddedItems.Add(newItem)
            newItem.DataFetcher.StartFetchThread()
        End If

    End Sub


    ''' <summary>
    ''' This function is used to save settings between plugin sessions.
    ''' </summary>
    Public Sub ProjectSaving(ByVal ProjectFile As String, ByRef SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectSaving
        Try

            Dim myDoc As New XmlDocument
            ' Writes an OnlineDataSources root with an OriginalProjection attribute and one
            ' OnlineLayer child per item; ProjectLoading reads the same element and attribute
            ' names.
            Dim rootElement As XmlElement = myDoc.CreateElement("OnlineDataSources")
            Dim myAttrib As XmlAttribute = myDoc.CreateAttribute("OriginalProjection")
            myAttrib.InnerText = originalProjection
            rootElement.Attributes.Append(myAttrib)

            ' The EROS layer is written first, with no CatalogItem element; ProjectLoading tells
            ' it apart by its FriendlyName.
            If Not EROSItem Is Nothing Then
                If Not EROSItem.m_Item Is Nothing Then
                    If EROSItem.m_Item.mwLayerHandle <> -1 Then
                        Dim newElement As XmlElement = myDoc.CreateElement("OnlineLayer")

                        myAttrib = myDoc.CreateAttribute("FriendlyName")
                        myAttrib.InnerText = EROSItem.m_Item.FriendlyName
                        newElement.Attributes.Append(myAttrib)

                        myAttrib = myDoc.CreateAttribute("DataLoadOpt")
                        myAttrib.InnerText = EROSItem.m_Item.DataLoadOpt.ToString

                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("FeatureSimplification")
                        myAttrib.InnerText = EROSItem.m_Item.FeatureSimplification.ToString

                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("FeatureSimplificationThreshold")
                        ' Written with the invariant culture so that the decimal separator matches
                        ' the invariant parse in ProjectLoading.
                        myAttrib.InnerText = EROSItem.m_Item.FeatureSimplificationThreshold.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("MapWindowAbsLayerPosition")
                        ' GlobalPosition is read back as ProjectLoading_NewAbsLayerPosition.
                        myAttrib.InnerText = m_MapWin.Layers.Item(EROSItem.m_Item.mwLayerHandle).GlobalPosition.ToString
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("LoadedTempFile")
                        myAttrib.InnerText = EROSItem.m_Item.LoadedTempFile.ToString
                        newElement.Attributes.Append(myAttrib)

                        myAttrib = myDoc.CreateAttribute("TargetGroup")
                        ' The group is stored by its text, which ProjectLoading uses to find the
                        ' group again.
                        myAttrib.InnerText = m_MapWin.Layers.Groups.ItemByHandle(m_MapWin.Layers.Item(EROSItem.m_Item.mwLayerHandle).GroupHandle).Text
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("GroupPosition")
                        myAttrib.InnerText = m_MapWin.Layers.Item(EROSItem.m_Item.mwLayerHandle).GroupPosition.ToString
                        newElement.Attributes.Append(myAttrib)

                        clsLayerCustomizationsXML.SaveLayerCustomizations(m_MapWin.Layers.Item(EROSItem.m_Item.mwLayerHandle), newElement, myDoc, Me)

                        rootElement.AppendChild(newElement)
                    End If
                End If
            End If

            ' Two passes with the same element layout: i = 0 walks AddedItems and i = 1 walks the
            ' screen-based items.
            For i As Integer = 0 To 1
                Dim j As Integer
                If i = 0 Then
                    j = AddedItems.Count
                Else
                    j = AddedItemsSB.Items.Count
                End If

                For cntr As Integer = 0 To j - 1
                    Dim LoadedItemInQuestion As clsLoadedItem
                    If i = 0 Then
                        LoadedItemInQuestion = AddedItems(cntr)
                    Else
                        LoadedItemInQuestion = AddedItemsSB.Items(cntr)
                    End If

                    ' Items without a map layer (handle -1) are not saved.
                    If Not LoadedItemInQuestion.mwLayerHandle = -1 Then
                        Dim newElement As XmlElement = myDoc.CreateElement("OnlineLayer")

                        myAttrib = myDoc.CreateAttribute("FriendlyName")
                        myAttrib.InnerText = LoadedItemInQuestion.FriendlyName
                        newElement.Attributes.Append(myAttrib)

                        myAttrib = myDoc.CreateAttribute("DataLoadOpt")
                        myAttrib.InnerText = LoadedItemInQuestion.DataLoadOpt.ToString

                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("FeatureSimplification")
                        myAttrib.InnerText = LoadedItemInQuestion.FeatureSimplification.ToString

                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("FeatureSimplificationThreshold")
                        myAttrib.InnerText = LoadedItemInQuestion.FeatureSimplificationThreshold.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("MapWindowAbsLayerPosition")
                        myAttrib.InnerText = m_MapWin.Layers.Item(LoadedItemInQuestion.mwLayerHandle).GlobalPosition.ToString
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("LoadedTempFile")
                        myAttrib.InnerText = LoadedItemInQuestion.LoadedTempFile.ToString
                        newElement.Attributes.Append(myAttrib)

                        myAttrib = myDoc.CreateAttribute("TargetGroup")
                        myAttrib.InnerText = m_MapWin.Layers.Groups.ItemByHandle(m_MapWin.Layers.Item(LoadedItemInQuestion.mwLayerHandle).GroupHandle).Text
                        newElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("GroupPosition")
                        myAttrib.InnerText = m_MapWin.Layers.Item(LoadedItemInQuestion.mwLayerHandle).GroupPosition.ToString
                        newElement.Attributes.Append(myAttrib)

                        Dim cElement = myDoc.CreateElement("CatalogItem")
                        myAttrib = myDoc.CreateAttribute("Abstract")
                        ' Abstract and ArcXMLFeatID are written only when set; the other catalog
                        ' fields are written every time.
                        If Not LoadedItemInQuestion.CatalogItem.Abstract Is Nothing Then
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.Abstract.ToString
                            cElement.Attributes.Append(myAttrib)
                        End If
                        myAttrib = myDoc.CreateAttribute("ArcXMLFeatID")
                        If Not LoadedItemInQuestion.CatalogItem.ArcXMLFeatID Is Nothing Then
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.ArcXMLFeatID.ToString
                            cElement.Attributes.Append(myAttrib)
                        End If
                        myAttrib = myDoc.CreateAttribute("DataType")
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.DataType.ToString
                        cElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("Name")
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.Name.ToString
                        cElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("ResourceLink")
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.ResourceLink.ToString
                        cElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("Title")
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.Title.ToString
                        cElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("ScaleHintMin")
                        ' The scale hints are written with the current culture and parsed the same
                        ' way on load.
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.ScaleHintMin.ToString
                        cElement.Attributes.Append(myAttrib)
                        myAttrib = myDoc.CreateAttribute("ScaleHintMax")
                        myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.ScaleHintMax.ToString
                        cElement.Attributes.Append(myAttrib)
                        ' The BoundingBox child is written only when the catalog item has one,
                        ' with invariant-culture numbers.
                        If Not LoadedItemInQuestion.CatalogItem.BoundingBox Is Nothing Then
                            Dim bbElement = myDoc.CreateElement("BoundingBox")
                            myAttrib = myDoc.CreateAttribute("MaxX")
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.BoundingBox.MaxX.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            bbElement.Attributes.Append(myAttrib)
                            myAttrib = myDoc.CreateAttribute("MaxY")
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.BoundingBox.MaxY.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            bbElement.Attributes.Append(myAttrib)

                            myAttrib = myDoc.CreateAttribute("MinX")
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.BoundingBox.MinX.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            bbElement.Attributes.Append(myAttrib)

                            myAttrib = myDoc.CreateAttribute("MinY")
                            myAttrib.InnerText = LoadedItemInQuestion.CatalogItem.BoundingBox.MinY.ToString(System.Globalization.CultureInfo.InvariantCulture)

                            bbElement.Attributes.Append(myAttrib)

                            cElement.AppendChild(bbElement)
                        End If

                        newElement.AppendChild(cElement)

                        ' Appends the layer's display settings to the OnlineLayer element before
                        ' it joins the root.
                        clsLayerCustomizationsXML.SaveLayerCustomizations(m_MapWin.Layers.Item(LoadedItemInQuestion.mwLayerHandle), newElement, myDoc, Me)

                        rootElement.AppendChild(newElement)
                    End If
                Next
            Next
            myDoc.AppendChild(rootElement)
            ' MapWindow stores this XML with the project and hands it back to ProjectLoading.
            SettingsString = myDoc.InnerXml
        Catch ex As Exception
            clsSafeInvokeHandler.Invoke(form_ErrorLog, "Add", New Object() {ex})

            ' On any failure the settings are emptied rather than half written, so ProjectLoading
            ' returns at once on that project.
            SettingsString = ""
        End Try
    End Sub
    Public ReadOnly Property SerialNumber() As String Implements MapWindow.Interfaces.IPlugin.SerialNumber
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Each selected shape's extents go to every fetcher, so three selected shapes and two fetchers
    ''' give six calls; errors are logged per call.
    ''' </summary>
    Public Sub ShapesSelected(ByVal Handle As Integer, ByVal SelectInfo As MapWindow.Interfaces.SelectInfo) Implements MapWindow.Interfaces.IPlugin.ShapesSelected
        If SelectInfo Is Nothing = False Then
            For e As Integer = 0 To SelectInfo.NumSelected - 1
                For i As Integer = 0 To AddedItems.Count - 1
                    Dim tLoadedItem As clsLoadedItem = AddedItems(i)
                    If Not tLoadedItem.DataFetcher Is Nothing Then
                        Try
                            tLoadedItem.DataFetcher.IncreasePrioritiesByInteractingExtents(SelectInfo.Item(e).Extents)
                        Catch ex As Exception
                            clsSafeInvokeHandler.Invoke(form_ErrorLog, "Add", New Object() {ex})
                        End Try
                    End If
                Next
            Next
        End If
    End Sub
    Public Sub Terminate() Implements MapWindow.Interfaces.IPlugin.Terminate
        Try
            ' The menus are removed by name, and the whole block shares one Try, so an exception
            ' skips the remaining removals, including the toolbar button and status panel.
            m_MapWin.Menus.Remove("mnuODPAbout")
            m_MapWin.Menus.Remove("mnuODPCheckUpdates")
            m_MapWin.Menus.Remove("mwodpBreak1")

            m_MapWin.Menus.Remove("mnuBrowseCatalog")
            m_MapWin.Menus.Remove("mwodpBreak0")
            m_MapWin.Menus.Remove("mnuAddOnlineLayer")
            m_MapWin.Menus.Remove("mnuShowHideOnlineLayerStatus")
            m_MapWin.Menus.Remove("mnuODPSettings")
            m_MapWin.Menus.Remove("mnuODPSep1")
            m_MapWin.Menus.Remove("mnuOnlineData")
            m_MapWin.Toolbar.RemoveButton("btnBrowseCatalog")
            m_MapWin.StatusBar.RemovePanel(m_StatusBar)
        Catch

        End Try

        Try
            ' Each item's fetcher is halted and its hidden layers and temp files are removed
            ' before the lists are cleared.
            For i As Integer = 0 To AddedItems.Count - 1
                Dim LayerPointerToDelete As clsLoadedItem = AddedItems.Item(i)
                Call RemoveODPLayer(LayerPointerToDelete)
            Next
            AddedItems.Clear()
            For i As Integer = 0 To AddedItemsSB.Items.Count - 1
                Dim LayerPointerToDelete As clsLoadedItem = AddedItemsSB.Items.Item(i)
                Call RemoveODPLayer(LayerPointerToDelete)
            Next
            AddedItemsSB.Items.Clear()
        Catch

        End Try
        ' Each form is closed only if it still exists and has not been disposed.
        If Not form_OnlineStatus Is Nothing AndAlso Not form_OnlineStatus.IsDisposed Then
            form_OnlineStatus.Close()
        End If
        If Not form_ErrorLog Is Nothing AndAlso Not form_ErrorLog.IsDisposed Then
            form_ErrorLog.Close()
        End If
        If Not form_AddOnline Is Nothing AndAlso Not form_AddOnline.IsDisposed Then
            form_AddOnline.Close()
        End If
        If Not form_Browse Is Nothing AndAlso Not form_Browse.IsDisposed Then
            form_Browse.Close()
        End If
        ' Deletes the temp files recorded by GetTempFile last, after the layers that used them are
        ' gone.
        AttemptCleanup()
    End Sub
    ''' <summary>
    ''' Halts the item's fetcher, removes its hidden layers, and deletes its placeholder and, unless
    ''' it is a LocalCopy, its newest and loaded temp files with their shapefile companions;
    ''' removing the item from its list is left to the caller.
    ''' </summary>
    Private Sub RemoveODPLayer(ByRef item As clsLoadedItem)
        If Not item.DataFetcher Is Nothing Then
            item.DataFetcher.Halt("Halted (on command)")
        End If
        ' Set before the hidden layers are removed so that the LayerRemoved events they raise are
        ' ignored.
        IgnoreRemovalEvents = True
        For Each i As Integer In item.InvisibleLayersList
            Try
                If m_MapWin.Layers.IsValidHandle(i) Then
                    m_MapWin.Layers.Remove(i)
                End If
            Catch
            End Try
        Next
        ' The legend layer's placeholder bitmap is always the plug-in's own temporary file.
        If IsInTempFolder(item.PlaceholderFile) Then File.Delete(item.PlaceholderFile)
        ' LocalCopy items keep their data files; the others lose only the files that
        ' IsInTempFolder accepts.
        If item.DataLoadOpt <> DataLoadOption.LocalCopy Then
            Try
                If IsInTempFolder(item.NewestTempFile) Then
                    If File.Exists(item.NewestTempFile) Then
                        Kill(item.NewestTempFile)
                    End If
                    If item.NewestTempFile.ToLower.EndsWith(".shp") Then
                        File.Delete(Path.ChangeExtension(item.NewestTempFile, ".shx"))
                        File.Delete(Path.ChangeExtension(item.NewestTempFile, ".dbf"))
                        File.Delete(Path.ChangeExtension(item.NewestTempFile, ".prj"))
                        File.Delete(Path.ChangeExtension(item.NewestTempFile, ".tmp"))
                    End If
                End If
                If IsInTempFolder(item.LoadedTempFile) Then
                    If File.Exists(item.LoadedTempFile) Then
                        Kill(item.LoadedTempFile)
                    End If
                    If item.LoadedTempFile.ToLower.EndsWith(".shp") Then
                        File.Delete(Path.ChangeExtension(item.LoadedTempFile, ".shx"))
                        File.Delete(Path.ChangeExtension(item.LoadedTempFile, ".dbf"))
                        File.Delete(Path.ChangeExtension(item.LoadedTempFile, ".prj"))
                        File.Delete(Path.ChangeExtension(item.LoadedTempFile, ".tmp"))
                    End If
                End If
            Catch

            End Try
        End If
        ' Cleared again so that later user removals reach LayerRemoved.
        IgnoreRemovalEvents = False

    End Sub

    ''' <summary>
    ''' True only when the full path lies under the system temp folder, compared without regard to
    ''' case; null, empty or invalid paths give False.
    ''' </summary>
    Private Shared Function IsInTempFolder(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then Return False
        Try
            Dim tempDir As String = Path.GetFullPath(Path.GetTempPath())
            ' A trailing separator keeps a sibling such as C:\Temp2\x from matching a temp folder
            ' of C:\Temp.
            If Not tempDir.EndsWith(Path.DirectorySeparatorChar.ToString) Then
                tempDir = tempDir & Path.DirectorySeparatorChar.ToString
            End If
            Return Path.GetFullPath(fileName).StartsWith(tempDir, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    Public ReadOnly Property Version() As String Implements MapWindow.Interfaces.IPlugin.Version
        Get
            'the file version is used for the version number in the MapWindow user interface
            Return FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
        End Get
    End Property

    ''' <summary>
    ''' Orders loaded items by ProjectLoading_GroupPosition in ascending order; the arguments arrive
    ''' as Object, so the property is reached through late binding, and equal positions compare as
    ''' 0.
    ''' </summary>
    Public Class LoadedItemSortClass
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            If x.ProjectLoading_GroupPosition < y.ProjectLoading_GroupPosition Then Return -1
            If x.ProjectLoading_GroupPosition > y.ProjectLoading_GroupPosition Then Return 1
            Return 0
        End Function
    End Class 'LoadedItemSortClass

    Public Sub MapDragFinished(ByVal Bounds As System.Drawing.Rectangle, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapDragFinished

    End Sub

    ''' <summary>
    ''' Copies every item's files into the project folder and adds each copy as a new layer; the
    ''' EROS item is not included, and a message appears when there is nothing to copy.
    ''' </summary>
    Private Sub CopyLocal()
        If AddedItems.Count + AddedItemsSB.Items.Count = 0 Then
            MsgBox("No Layers To Copy")
        Else
            For Each loadedItem As clsLoadedItem In AddedItems
                CopyLocalItem(loadedItem)

            Next

            For Each loadedItem As clsLoadedItem In AddedItemsSB.Items
                CopyLocalItem(loadedItem)
            Next
        End If
    End Sub

#Region "START WIP"
    ''' <summary>
    ''' Copies every file sharing the loaded temp file's base name, such as MWODP-x.shp with its
    ''' .shx and .dbf, into the project's folder, overwriting files there, then adds the copy as a
    ''' new layer under the item's friendly name.
    ''' </summary>
    Private Sub CopyLocalItem(ByVal aLoadedItem As clsLoadedItem)

        Dim tempFN As String = aLoadedItem.LoadedTempFile

        ' The target is the folder of the project file.
        Dim projFN As String = System.IO.Path.GetDirectoryName(m_MapWin.Project.FileName)
        For Each sfile In Directory.GetFiles(System.IO.Path.GetDirectoryName(tempFN), Path.GetFileNameWithoutExtension(tempFN) & ".*")
            File.Copy(sfile, System.IO.Path.Combine(projFN, Path.GetFileName(sfile)), True)
        Next

        ' The online layer itself stays on the map; the copy is added as a separate layer.
        m_MapWin.Layers.Add(System.IO.Path.Combine(projFN, Path.GetFileName(tempFN)), aLoadedItem.FriendlyName)
    End Sub

#End Region
#End Region

End Class
