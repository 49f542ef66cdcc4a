Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO

''' <summary>
''' Plugin entry point that MapWindow drives through the IPlugin members. Only a few of those
''' members do work: Initialize, ItemClicked, LayerRemoved, MapMouseDown, ProjectLoading,
''' ProjectSaving, ShapesSelected and Terminate. They share variables such as shapeLH, ifOpened,
''' viewType, sfName, dbName and connString. A shapeLH of -1 means no photo layer is known. ifOpened
''' is True only while a database, shapefile and image folder have all been resolved.
''' LoadProjectInfo and SaveProjectInfo move these settings between the variables and a PhotoViewer
''' element in the project's plugin config.
''' </summary>
Public Class clsMainMWI
    Implements MapWindow.Interfaces.IPlugin

    ''' <summary>
    ''' Window of the host application, found from the handle passed to Initialize.
    ''' </summary>
    Protected ParentForm As Form
    ''' <summary>
    ''' Picture drawn for every point of the photo layer. LoadProjectInfo makes its corner colour
    ''' transparent.
    ''' </summary>
    Public m_MapImage As New MapWinGIS.Image
    ''' <summary>
    ''' Icon placed beside the photo layer in the legend. It is loaded once in Initialize.
    ''' </summary>
    Public m_LegendIcon As System.Drawing.Icon

#Region "Plugin Progress Report Variables"


#End Region

#Region "Plugin Interface Functions"

    Public ReadOnly Property Author() As String Implements MapWindow.Interfaces.IPlugin.Author
        Get
            Author = "Northfield Imaging Team"
        End Get
    End Property

    Public ReadOnly Property BuildDate() As String Implements MapWindow.Interfaces.IPlugin.BuildDate
        Get
            ' Gives the last write time of the plugin's assembly file, so the value changes
            ' whenever the file is replaced or touched.
            BuildDate = IO.File.GetLastWriteTime(Me.GetType.Assembly.Location).ToString
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements MapWindow.Interfaces.IPlugin.Description
        Get
            Description = "View Photos And Descriptions"
        End Get
    End Property


    Public Sub Initialize(ByVal MapWin As MapWindow.Interfaces.IMapWin, ByVal ParentHandle As Integer) Implements MapWindow.Interfaces.IPlugin.Initialize
        Try
            ' The map layer needs its point picture as a COM picture, so the embedded bitmap is
            ' converted before it is assigned.
            Dim converter As New ImageConverter
            ' New Bitmap(Type, name) reads an embedded resource stored under this type's
            ' namespace. A missing resource throws and is reported by the Catch below.
            m_MapImage.Picture = converter.ImageToIPictureDisp(New Bitmap(Me.GetType(), "camera.bmp"))
            m_LegendIcon = New System.Drawing.Icon(Me.GetType(), "camera.ico")

            ' m_MapWin must be set before LoadProjectInfo runs, because that method reads and adds
            ' map layers through it.
            m_MapWin = MapWin
            ParentForm = Control.FromHandle(New System.IntPtr(ParentHandle))
            Dim btn As MapWindow.Interfaces.ToolbarButton
            With m_MapWin.Toolbar
                ' "PhotoViewer" is the item name that ItemClicked matches and that Terminate and
                ' MapMouseDown use to find this button.
                btn = .AddButton("PhotoViewer", New Bitmap(Me.GetType(), "camera.bmp"))
                btn.Text = "Photo Viewer"
                btn.Tooltip = "Photo Viewer"
            End With
            ' The three flags record whether the location, photo and comment tables are loaded.
            ' LayerRemoved and Terminate clear a table only when its flag is set.
            LDTOpen = False
            PDTOpen = False
            CDTOpen = False
            ' -1 marks that no photo layer has been found yet. ProjectLoading relies on this value
            ' to skip reloading.
            shapeLH = -1
            choice = "disk"
            m_dbType = ""
            ' Tries to restore settings from a project that is already open. An unsaved project
            ' has an empty file name, and LoadProjectInfo returns at once for it.
            LoadProjectInfo(m_MapWin.Project.FileName)
        Catch ex As Exception
            MsgBox("Error in Initialize()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' item has been clicked in the MapWindow GUI
    Public Sub ItemClicked(ByVal ItemName As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.ItemClicked
        ' The key form is built on every click, even for items other than this plugin's button.
        Dim testPK As frmPluginKey = New frmPluginKey("Photo Viewer", New System.Drawing.Icon(Me.GetType(), "camera.ico"))
        Try
            Select Case ItemName
                Case "PhotoViewer"
                    ' Selection mode makes a later map click raise ShapesSelected, which fills the
                    ' viewer with the chosen points.
                    m_MapWin.View.CursorMode = MapWinGIS.tkCursorMode.cmSelection
                    ' Marks that the viewer was opened from the toolbar. ShapesSelected sets
                    ' "shapes" instead.
                    selecter = "toolbar"

                    ' There are three outcomes. If settings are already open, the viewer is
                    ' reopened. If not, the project is read again; when that still fails, the user
                    ' goes through the key check and then the database setup dialog.
                    If ifOpened = False Then
                        LoadProjectInfo(m_MapWin.Project.FileName)
                        If ifOpened = False Then
                            ' The key dialog appears only when no key is stored. Cancelling it
                            ' ends the click without opening setup.
                            If Not testPK.PluginKeyExist Then
                                If testPK.ShowDialog() <> DialogResult.OK Then
                                    Exit Sub
                                End If
                            End If
                            ' A fresh connection dialog is created for each setup attempt. Only an
                            ' OK result writes the chosen settings into the project.
                            fDBConnection = New frmDBConnection
                            If fDBConnection.ShowDialog() = DialogResult.OK Then
                                SaveProjectInfo(m_MapWin.Project.FileName)
                                ' A finished setup opens its viewer, as a later click does.
                                If ifOpened Then ItemClicked(ItemName, Handled)
                            End If
                        Else
                            ' The viewer is rebuilt on each click: any old form is closed and
                            ' disposed first, so only one instance is ever kept. A viewType other
                            ' than "photoviewer" or "viewer2" shows nothing.
                            Select Case viewType
                                Case "photoviewer"
                                    If fPhotoViewer Is Nothing = False Then
                                        fPhotoViewer.Close()
                                        fPhotoViewer.Dispose()
                                        fPhotoViewer = Nothing
                                    End If
                                    fPhotoViewer = New frmPhotoViewer
                                    fPhotoViewer.Show()
                                Case "viewer2"
                                    If fViewer2 Is Nothing = False Then
                                        fViewer2.Close()
                                        fViewer2.Dispose()
                                        fViewer2 = Nothing
                                    End If
                                    fViewer2 = New frmViewer2
                                    fViewer2.Show()
                            End Select
                        End If
                    Else
                        ' Same rebuild as above, used when settings were already open before the
                        ' click.
                        Select Case viewType
                            Case "photoviewer"
                                If fPhotoViewer Is Nothing = False Then
                                    fPhotoViewer.Close()
                                    fPhotoViewer.Dispose()
                                    fPhotoViewer = Nothing
                                End If
                                fPhotoViewer = New frmPhotoViewer
                                fPhotoViewer.Show()
                            Case "viewer2"
                                If fViewer2 Is Nothing = False Then
                                    fViewer2.Close()
                                    fViewer2.Dispose()
                                    fViewer2 = Nothing
                                End If
                                fViewer2 = New frmViewer2
                                fViewer2.Show()
                        End Select
                    End If
            End Select

        Catch ex As Exception
            MsgBox("Error in ItemClicked()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' a layer with the specified handle has been removed
    Public Sub LayerRemoved(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerRemoved
        Try
            ' Acts only when the removed layer is the photo layer. While addingLoc is set, a
            ' location is being added and the layer may be removed and added again, so the state
            ' is kept.
            If Handle = shapeLH And addingLoc = False Then
                Select Case viewType
                    Case "photoviewer"
                        ' The viewer matching viewType is closed and released here, before the
                        ' shared settings below are cleared.
                        fPhotoViewer.Close()
                        fPhotoViewer.Dispose()
                        fPhotoViewer = Nothing
                    Case "viewer2"
                        fViewer2.Close()
                        fViewer2.Dispose()
                        fViewer2 = Nothing
                End Select
                ' The setup dialog is closed too, since its settings no longer match any layer.
                If fDBConnection Is Nothing = False Then
                    fDBConnection.Close()
                    fDBConnection.Dispose()
                    fDBConnection = Nothing
                End If
                If sf Is Nothing = False Then
                    sf = Nothing
                End If
                ' Each table is cleared only if its open flag says it was loaded. The flags
                ' themselves are left as they are.
                If LDTOpen Then
                    LocDT.Clear()
                    LocDT = Nothing
                End If
                If PDTOpen Then
                    PhotoDT.Clear()
                    PhotoDT = Nothing
                End If
                If CDTOpen Then
                    ComDT.Clear()
                    ComDT = Nothing
                End If
                ' Returns to the same empty state that Initialize starts from. The next toolbar
                ' click therefore reads the project again or runs setup.
                ifOpened = False
                dbName = ""
                m_dbType = ""
                sfName = ""
                connString = ""
                NumberSelected = 0
                shapeLH = -1
            End If
        Catch ex As Exception
            MsgBox("Error in LayerRemoved()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' Is called for the following event:
    ' a group of layers have been added to the legend
    Public Sub LayersAdded(ByVal Layers() As MapWindow.Interfaces.Layer) Implements MapWindow.Interfaces.IPlugin.LayersAdded
    End Sub

    ' the whole legend has been cleared
    Public Sub LayersCleared() Implements MapWindow.Interfaces.IPlugin.LayersCleared
    End Sub

    ' a layer has been selected in the legend
    Public Sub LayerSelected(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerSelected
        ' Nothing is done on layer selection. Only ShapesSelected reacts to the map.
        Try
        Catch ex As Exception
            MsgBox("Error in LayerSelected()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' a legend item has been double clicked
    Public Sub LegendDoubleClick(ByVal Handle As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendDoubleClick
    End Sub

    ' a mouse button was pressed on over the legend
    Public Sub LegendMouseDown(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseDown
    End Sub

    ' a mouse button was released over the legend
    Public Sub LegendMouseUp(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseUp
    End Sub

    ' The user has dragged a box across the map view
    Public Sub MapDragFinished(ByVal Bounds As System.Drawing.Rectangle, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapDragFinished
    End Sub

    ' the map extents have changed
    Public Sub MapExtentsChanged() Implements MapWindow.Interfaces.IPlugin.MapExtentsChanged
    End Sub

    ''' <summary>
    ''' Consumes one map click as a coordinate for a new photo location, but only after addingLoc
    ''' has been set.
    ''' </summary>
    Public Sub MapMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseDown
        Try
            If addingLoc Then
                ' The flag is cleared first, so only the first click is taken. Later clicks fall
                ' through to normal handling.
                addingLoc = False
                ' The toolbar button comes back on once the location has been picked.
                m_MapWin.Toolbar.ButtonItem("PhotoViewer").Enabled = True
                Dim xcoord, ycoord As Double
                ' Turns the clicked screen pixel into projected map coordinates. Those coordinates
                ' are what the location form receives.
                m_MapWin.View.PixelToProj(x, y, xcoord, ycoord)
                ' The viewer window is restored from its minimized state so the user can finish
                ' entering the new location.
                fPhotoViewer.WindowState = FormWindowState.Normal
                fLocationAdder.setGISCoordinate(xcoord, ycoord)
            End If
        Catch ex As Exception
            MsgBox("Error in MapMouseDown()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' a mouse button was released over the map
    Public Sub MapMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseUp
    End Sub

    ' the mouse was moved over the map
    Public Sub MapMouseMove(ByVal ScreenX As Integer, ByVal ScreenY As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseMove
    End Sub

    ' a message is sent from one plugin to another, or from MapWindow to the plugin
    Public Sub Message(ByVal msg As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.Message
    End Sub

    ' The plugin name
    Public ReadOnly Property Name() As String Implements MapWindow.Interfaces.IPlugin.Name
        Get
            Name = "Photo Viewer"
        End Get
    End Property

    ' the function is called when after a project is loaded
    Public Sub ProjectLoading(ByVal ProjectFile As String, ByVal SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectLoading
        Try
            ' Settings are re-read on project load only when a photo layer is already known.
            ' Otherwise the next toolbar click or selection reads them.
            If shapeLH <> -1 Then
                LoadProjectInfo(ProjectFile)
            End If
        Catch ex As Exception
            MsgBox("Error in ProjectLoading()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' the function is called just before a project is saved
    Public Sub ProjectSaving(ByVal ProjectFile As String, ByRef SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectSaving
        Try
            ' Every project save rewrites the PhotoViewer element from the current shared
            ' variables, even when nothing is open.
            SaveProjectInfo(ProjectFile)
        Catch ex As Exception
            MsgBox("Error in ProjectSaving()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' shapes have been selected on a layer
    Public Sub ShapesSelected(ByVal Handle As Integer, ByVal SelectInfo As MapWindow.Interfaces.SelectInfo) Implements MapWindow.Interfaces.IPlugin.ShapesSelected
        Dim testPK As frmPluginKey = New frmPluginKey("Photo Viewer", New System.Drawing.Icon(Me.GetType(), "camera.ico"))
        Try
            ' A null selection carries no layer, so there is nothing to show.
            If SelectInfo Is Nothing = True Then
                Exit Sub
            Else
                ' With no settings at all, the project is read once. If that still leaves nothing
                ' open, the selection is ignored.
                If ifOpened = False And sfName = "" And dbName = "" And connString = "" Then
                    LoadProjectInfo(m_MapWin.Project.FileName)
                    If ifOpened = False Then
                        Exit Sub
                    End If
                Else
                    ' Otherwise the photo layer is looked up by file name, and its handle is kept
                    ' as soon as the first match is found.
                    For count As Int64 = 0 To m_MapWin.Layers.NumLayers - 1
                        ' Layers takes a handle, which stops matching the position once a layer is
                        ' added again (as frmLocationAdder does).
                        If sfName = m_MapWin.Layers(m_MapWin.Layers.GetHandle(CInt(count))).FileName Then
                            shapeLH = m_MapWin.Layers.GetHandle(CInt(count))
                            Exit For
                        End If
                    Next
                    ' If the layer is missing but the map has other layers, the shapefile is added
                    ' back and the project is marked modified. On an empty map, the settings are
                    ' marked closed instead.
                    If m_MapWin.Layers.NumLayers > 0 Then
                        If shapeLH < 0 Then
                            shapeLH = m_MapWin.Layers.Add(sfName).Handle
                            m_MapWin.Project.Modified = True
                        End If
                    Else
                        ifOpened = False
                        Exit Sub
                    End If
                    ' The viewer form is created only when none exists yet, so a form already open
                    ' keeps its window.
                    If viewType = "photoviewer" Then
                        If fPhotoViewer Is Nothing = True Then
                            fPhotoViewer = New frmPhotoViewer
                        End If
                    Else
                        If viewType = "viewer2" Then
                            If fViewer2 Is Nothing = True Then
                                fViewer2 = New frmViewer2
                            End If
                        End If
                    End If
                    ifOpened = True
                End If
                ' Selections on any layer other than the photo layer are ignored.
                If shapeLH <> SelectInfo.LayerHandle Then
                    Exit Sub
                End If
                If viewType = "photoviewer" Then
                    fPhotoViewer.Cursor = Cursors.WaitCursor
                ElseIf viewType = "viewer2" Then
                    fViewer2.Cursor = Cursors.WaitCursor
                End If
                ' Handle equals shapeLH at this point, so sf is the photo layer's shapefile
                ' object.
                sf = m_MapWin.Layers(Handle).GetObject
                NumberSelected = SelectInfo.NumSelected

                ' A negative count is treated as no selection, and the viewer is not refreshed.
                If NumberSelected < 0 Then
                    NumberSelected = 0
                    Exit Sub
                End If

                ' The array is sized to the selection. For example, three selected points give
                ' nsIndex(0) to nsIndex(2), holding their shape indices. A count of 0 gives
                ' ReDim(-1), which is an empty array.
                ReDim nsIndex(NumberSelected - 1)
                For count As Int64 = 0 To NumberSelected - 1
                    nsIndex(count) = SelectInfo(CType(count, Integer)).ShapeIndex
                Next count

                ' Tells the viewer that this load came from a map selection, not from the toolbar.
                selecter = "shapes"
                Select Case viewType
                    Case "photoviewer"
                        fPhotoViewer.InitializePhotoViewer()
                        ' The photo viewer is shown only when the selection is non-empty and
                        ' produced at least one location. viewer2 needs only a non-empty
                        ' selection.
                        If fPhotoViewer.Locations.Count > 0 And NumberSelected > 0 Then
                            fPhotoViewer.Show()
                        End If
                    Case "viewer2"
                        fViewer2.InitializePhotoViewer()
                        If NumberSelected > 0 Then
                            fViewer2.Show()
                        End If
                End Select

            End If
        Catch ex As Exception
            MsgBox("Error in SelectedShapes()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' this is the last function called before the project is closed
    Public Sub Terminate() Implements MapWindow.Interfaces.IPlugin.Terminate
        ' Releases every form, table and setting this plugin holds, and removes its button. The
        ' steps run in an order that uses m_MapWin until the very end.
        Try
            If fDBConnection Is Nothing = False Then
                fDBConnection.Close()
                fDBConnection.Dispose()
                fDBConnection = Nothing
            End If
            If viewType = "photoviewer" Then
                If fPhotoViewer Is Nothing = False Then
                    fPhotoViewer.Close()
                    fPhotoViewer.Dispose()
                    fPhotoViewer = Nothing
                End If
            ElseIf viewType = "viewer2" Then
                If fViewer2 Is Nothing = False Then
                    fViewer2.Close()
                    fViewer2.Dispose()
                    fViewer2 = Nothing
                End If
            End If
            If sf Is Nothing = False Then
                sf = Nothing
            End If
            ' Removes the button that Initialize added under the name "PhotoViewer".
            m_MapWin.Toolbar.RemoveButton("PhotoViewer")
            ' The photo layer's tag is blanked only when the map still has layers and a photo
            ' layer handle is known.
            If m_MapWin.Layers.NumLayers > 0 Then
                If shapeLH >= 0 Then
                    m_MapWin.Layers(CInt(shapeLH)).Tag = ""
                End If
            End If
            ifOpened = False
            If LDTOpen Then
                ' Both the open flag and a non-null reference are required before a table is
                ' cleared.
                If Not LocDT Is Nothing Then
                    LocDT.Clear()
                    LocDT = Nothing
                End If
            End If
            If PDTOpen Then
                If Not PhotoDT Is Nothing Then
                    PhotoDT.Clear()
                    PhotoDT = Nothing
                End If
            End If
            If CDTOpen Then
                If Not ComDT Is Nothing Then
                    ComDT.Clear()
                    ComDT = Nothing
                End If
            End If
            If mySQLInfo Is Nothing = False Then
                mySQLInfo = Nothing
            End If
            ' Resets the column indexes that viewer2 uses, matching what LoadProjectInfo does for
            ' incomplete settings.
            IntializeIndexes()
            ifOpened = False
            dbName = ""
            m_dbType = ""
            sfName = ""
            connString = ""
            NumberSelected = 0
            shapeLH = -1
            ' The map reference is released last, because the steps above still need it.
            m_MapWin = Nothing
        Catch ex As Exception
            MsgBox("Error in Terminate()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

    ' The plugin version
    Public ReadOnly Property Version() As String Implements MapWindow.Interfaces.IPlugin.Version
        Get
            ' Reads the file version stamped on the plugin's assembly.
            Version = FileVersionInfo.GetVersionInfo(Me.GetType.Assembly.Location).FileVersion.ToString
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As String Implements MapWindow.Interfaces.IPlugin.SerialNumber
        Get
            SerialNumber = ""
        End Get
    End Property
#End Region

#Region "Private Methods"
    'Attempts to load the Photo Viewer data from the current project
    Private Sub LoadProjectInfo(ByVal ProjectFile As String)
        Try
            ' An unsaved project has no file to read. Returning here leaves the current settings
            ' as they are.
            If ProjectFile = "" Then Exit Sub
            'PluginInfo holds all of the data stored in the MWPlugin.config file
            Dim projectDbName As String = ""
            Dim pvShapeFile As String = ""
            Dim projectConnString As String = ""
            Dim projectImageLocation As String = ""
            ' Opens the plugin config that belongs to the given project file.
            Dim pluginData As New PluginInfo(ProjectFile)
            ' All settings are cleared before reading. The later tests such as sfName = "" rely on
            ' this, so each value comes only from this project.
            dbName = ""
            sfName = ""
            connString = ""
            imageLocation = ""
            viewType = ""
            IntializeIndexes()
            m_dbType = ""

            'Attempts to find the Photo Viewer element
            Dim photoViewerNode As XmlElement
            Try
                ' RetrieveElement throwing is treated as the element being absent. The settings
                ' then stay cleared, and the ifOpened value from before is kept.
                photoViewerNode = pluginData.RetrieveElement("PhotoViewer")
            Catch
                'The element doesn't exist
                Exit Sub
            End Try

            'If the Photo Viewer element exists, fill in the other variables
            ifOpened = False
            ' Any element counts as a start and sets ifOpened to True. Every missing or bad piece
            ' below sets it back to False.
            If photoViewerNode Is Nothing = False Then
                'An element exists, so assume we have a valid database and shapefile
                ifOpened = True 'now we have something worth leaving open
                Dim pVDatabaseNode As XmlElement = photoViewerNode("PVDatabaseInfo")
                Dim pVShapeFileNode As XmlElement = photoViewerNode("PVShapefileInfo")
                Dim pVPhotoLocationNode As XmlElement = photoViewerNode("PVImageInfo")

                Dim ChildData As XmlElement
                Dim ChildInfo As XmlElement

                'Finds the path of the database and adds it to the projectDbName variable
                If pVDatabaseNode Is Nothing = False Then
                    ' A missing DatabaseType means Access, and "OLEDB" in any letter case is read
                    ' as Access. Empty text closes the settings.
                    ChildData = pVDatabaseNode("DatabaseType")
                    If Not ChildData Is Nothing Then
                        m_dbType = ChildData.InnerText
                        If m_dbType.ToUpper = "OLEDB" Then
                            m_dbType = "Access"
                        End If
                    Else
                        m_dbType = "Access"
                    End If
                    If m_dbType = "" Then
                        ifOpened = False
                        projectDbName = ""
                        projectConnString = ""
                        mySQLInfo = Nothing
                    Else
                        ' Types other than Access and SQL match no case here. The Case Else
                        ' further below then clears their database settings.
                        Select Case m_dbType.ToUpper
                            Case "ACCESS"
                                mySQLInfo = Nothing
                                ' Access needs both the database name and the connection string.
                                ' Lacking either one closes the settings.
                                ChildData = pVDatabaseNode("DatabaseName")
                                If Not ChildData Is Nothing Then
                                    projectDbName = ChildData.InnerText
                                    ChildData = pVDatabaseNode("ConnectionString")
                                    If Not ChildData Is Nothing Then
                                        projectConnString = ChildData.InnerText
                                    Else
                                        ifOpened = False
                                        projectDbName = ""
                                        projectConnString = ""
                                    End If
                                Else
                                    ifOpened = False
                                    projectDbName = ""
                                    projectConnString = ""
                                End If
                            Case "SQL"
                                ' A SQL entry is read from its SQLInfo child when present.
                                ' Otherwise the connection string is parsed with
                                ' GetSQLFromConnString.
                                mySQLInfo = New SQLInfo
                                ChildInfo = pVDatabaseNode("SQLInfo")
                                If Not ChildInfo Is Nothing Then
                                    ChildData = ChildInfo("Address")
                                    If Not ChildData Is Nothing Then
                                        mySQLInfo.Address = ChildData.InnerText
                                        ChildData = ChildInfo("TrustedConn")
                                        If Not ChildData Is Nothing Then
                                            ' CBool accepts the "True" or "False" text that
                                            ' SaveProjectInfo writes. Any other text throws, and
                                            ' the outer Catch then closes the settings.
                                            mySQLInfo.TrustedConn = CBool(ChildData.InnerText)
                                            ChildData = ChildInfo("UserID")
                                            If Not ChildData Is Nothing Then
                                                mySQLInfo.UserID = ChildData.InnerText
                                            Else
                                                mySQLInfo.UserID = ""
                                            End If
                                            ChildData = ChildInfo("Password")
                                            If Not ChildData Is Nothing Then
                                                mySQLInfo.Password = ChildData.InnerText
                                            Else
                                                mySQLInfo.Password = ""
                                            End If
                                            ChildData = ChildInfo("SQLDatabase")
                                            If Not ChildData Is Nothing Then
                                                mySQLInfo.database = ChildData.InnerText
                                            Else
                                                ' Without an SQLDatabase element the database name
                                                ' falls back to "PhotoViewer".
                                                mySQLInfo.database = "PhotoViewer"
                                            End If
                                        Else
                                            ' A missing TrustedConn means a trusted login with no
                                            ' user or password. In that case the database name is
                                            ' left unset.
                                            mySQLInfo.TrustedConn = True
                                            mySQLInfo.UserID = ""
                                            mySQLInfo.Password = ""
                                        End If
                                        ChildData = pVDatabaseNode("ConnectionString")
                                        If Not ChildData Is Nothing Then
                                            ' A stored connection string is preferred. If there is
                                            ' none, one is built from the SQLInfo fields just
                                            ' read.
                                            projectConnString = ChildData.InnerText
                                        ElseIf Not mySQLInfo Is Nothing Then
                                            projectConnString = BuildSQLConnString()
                                        Else
                                            ifOpened = False
                                        End If
                                    Else
                                        ' Without an Address element the SQL details are dropped
                                        ' and the connection string is left empty.
                                        mySQLInfo = Nothing
                                        projectConnString = ""
                                    End If
                                Else
                                    ChildData = pVDatabaseNode("ConnectionString")
                                    If Not ChildData Is Nothing Then
                                        projectConnString = ChildData.InnerText
                                        mySQLInfo = GetSQLFromConnString(projectConnString)
                                    Else
                                        projectConnString = ""
                                        ifOpened = False
                                    End If
                                End If
                        End Select
                    End If
                Else
                    ifOpened = False
                    projectDbName = ""
                    projectConnString = ""
                    mySQLInfo = Nothing
                End If

                'Finds the path of the shapefile and adds it to the pvShapeFile variable
                If pVShapeFileNode Is Nothing = False Then
                    ChildData = pVShapeFileNode("ShapefileName")
                    If Not ChildData Is Nothing Then
                        pvShapeFile = ChildData.InnerText
                        ChildInfo = pVShapeFileNode("ViewType")
                        If Not ChildInfo Is Nothing Then
                            viewType = ChildInfo.InnerText
                            ' viewer2 needs seven column indexes. They are read in a fixed chain,
                            ' and a missing one resets all of them. For example, with PhotoID
                            ' absent, the four indexes already read are cleared again, so a
                            ' partial set is never kept.
                            If viewType = "viewer2" Then
                                Dim indexElement As XmlElement = pVShapeFileNode("Indexes")
                                If Not indexElement Is Nothing Then
                                    ChildData = indexElement("WatershedName")
                                    If Not ChildData Is Nothing Then
                                        ' CInt throws on non-numeric text, which the outer Catch
                                        ' reports before closing the settings.
                                        WSIndex = CInt(ChildData.InnerText)
                                        ChildData = indexElement("StreamName")
                                        If Not ChildData Is Nothing Then
                                            StreamIndex = CInt(ChildData.InnerText)
                                            ChildData = indexElement("SegmentID")
                                            If Not ChildData Is Nothing Then
                                                SegIndex = CInt(ChildData.InnerText)
                                                ChildData = indexElement("UnitID")
                                                If Not ChildData Is Nothing Then
                                                    UnitIndex = CInt(ChildData.InnerText)
                                                    ChildData = indexElement("PhotoID")
                                                    If Not ChildData Is Nothing Then
                                                        PhotoIndex = CInt(ChildData.InnerText)
                                                        ChildData = indexElement("XCoordinate")
                                                        If Not ChildData Is Nothing Then
                                                            xIndex = CInt(ChildData.InnerText)
                                                            ChildData = indexElement("YCoordinate")
                                                            If Not ChildData Is Nothing Then
                                                                yIndex = CInt(ChildData.InnerText)
                                                            Else
                                                                IntializeIndexes()
                                                            End If
                                                        Else
                                                            IntializeIndexes()
                                                        End If
                                                    Else
                                                        IntializeIndexes()
                                                    End If
                                                Else
                                                    IntializeIndexes()
                                                End If
                                            Else
                                                IntializeIndexes()
                                            End If
                                        Else
                                            IntializeIndexes()
                                        End If
                                    Else
                                        IntializeIndexes()
                                    End If
                                Else
                                    IntializeIndexes()
                                End If
                            End If
                        Else
                            ' Without a ViewType the settings are closed, because no viewer form
                            ' could be chosen.
                            viewType = ""
                            IntializeIndexes()
                            ifOpened = False
                        End If
                    Else
                        pvShapeFile = ""
                        viewType = ""
                        IntializeIndexes()
                        ifOpened = False
                    End If
                End If

                'Finds the path of the photo location and adds it to the projectImageLocation variable
                If pVPhotoLocationNode Is Nothing = False Then
                    ' The folder that holds the photos is required. Without it ifOpened becomes
                    ' False.
                    ChildData = pVPhotoLocationNode("ImageLocation")
                    If Not ChildData Is Nothing Then
                        projectImageLocation = ChildData.InnerText
                    Else
                        projectImageLocation = ""
                        ifOpened = False
                    End If
                Else
                    projectImageLocation = ""
                    ifOpened = False
                End If

                'Convert relative paths to full paths
                If pvShapeFile <> "" And sfName = "" Then
                    sfName = IO.Path.GetFullPath(pvShapeFile)
                Else
                    If sfName = "" Then
                        ifOpened = False
                    End If
                End If
                Select Case m_dbType.ToUpper
                    Case "ACCESS"
                        If projectDbName <> "" And dbName = "" Then
                            ' The stored database path is made absolute, and the same text inside
                            ' the connection string is swapped for it. For example, "db\pv.mdb"
                            ' inside "Data Source=db\pv.mdb" becomes the full path. Binary compare
                            ' makes the match case-sensitive.
                            dbName = IO.Path.GetFullPath(projectDbName)
                            connString = Replace(projectConnString, projectDbName, dbName, 1, -1, CompareMethod.Binary)
                        End If
                    Case "SQL"
                        ' A SQL connection string is used as stored, with no path rewriting.
                        connString = projectConnString
                        ' The project keeps no password, so a SQL login asks for it again: OK in the
                        ' SQL Server settings sets mySQLInfo and connString.
                        If Not mySQLInfo Is Nothing AndAlso Not mySQLInfo.TrustedConn AndAlso mySQLInfo.Password = "" Then
                            fSQLConfig = New frmConfiguration
                            fSQLConfig.ShowDialog()
                        End If
                        ' The connection is tested before anything else is set up. On failure the
                        ' method ends before the photo layer is looked up.
                        If CheckConnection(connString, m_dbType) = False Then
                            ifOpened = False
                            Exit Sub
                        End If
                    ' Any other type clears the database settings and leaves the plugin closed.
                    Case Else
                        dbName = ""
                        connString = ""
                        mySQLInfo = Nothing
                        ifOpened = False
                End Select
                ' imageLocation was cleared above, so only an empty stored folder reaches the Else
                ' branch.
                If projectImageLocation <> "" And imageLocation = "" Then
                    imageLocation = IO.Path.GetFullPath(projectImageLocation)
                Else
                    imageLocation = ""
                    ifOpened = False
                End If

                'Finds the index of the photo viewer shapefile, and adds it to the map if it isn't added already
                shapeLH = -1
                If sfName <> "" Then
                    For count As Integer = 0 To m_MapWin.Layers.NumLayers - 1
                        If sfName = m_MapWin.Layers(m_MapWin.Layers.GetHandle(count)).FileName Then
                            shapeLH = m_MapWin.Layers.GetHandle(count)
                        End If
                    Next

                    ' A missing photo layer is added only when the map already has layers. An
                    ' empty map leaves the plugin closed.
                    If m_MapWin.Layers.NumLayers > 0 Then
                        If shapeLH < 0 Then
                            shapeLH = m_MapWin.Layers.Add(sfName).Handle
                            m_MapWin.Project.Modified = True
                        End If
                    Else
                        ifOpened = False
                    End If
                    If shapeLH >= 0 Then
                        ' Locking the legend lets all style changes apply at once, with a single
                        ' refresh.
                        m_MapWin.View.LockLegend()
                        ' The colour of the top-left pixel becomes transparent, so the picture's
                        ' background does not hide the map.
                        m_MapImage.TransparencyColor = System.Convert.ToUInt32(m_MapImage.Value(0, 0))
                        m_MapImage.UseTransparencyColor = True
                        ' A user-defined point type makes each point draw m_MapImage at size 1
                        ' instead of a standard symbol.
                        m_MapWin.Layers(CInt(shapeLH)).PointType = MapWinGIS.tkPointType.ptUserDefined
                        m_MapWin.Layers(CInt(shapeLH)).UserPointType = m_MapImage
                        m_MapWin.Layers(CInt(shapeLH)).LineOrPointSize = 1.0F
                        m_MapWin.Layers(CInt(shapeLH)).Icon = m_LegendIcon
                        m_MapWin.Refresh()
                        m_MapWin.View.UnlockLegend()
                    End If
                    ' A new viewer form is created for the loaded settings. It is shown later by
                    ' ItemClicked or ShapesSelected.
                    If viewType = "photoviewer" Then
                        fPhotoViewer = New frmPhotoViewer
                    Else
                        If viewType = "viewer2" Then
                            fViewer2 = New frmViewer2
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ' After any error the plugin is marked closed, although settings read before the error
            ' stay in place.
            MsgBox("Error in LoadProjectInfo()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
            ifOpened = False
        End Try
    End Sub

    ' Saves photo viewer data to the current project
    Private Sub SaveProjectInfo(ByVal ProjectFile As String)
        ' The config object is created outside the Try. A failure there reaches the caller's own
        ' error handler instead of this one.
        Dim pluginData As New PluginInfo(ProjectFile)
        ' save the project info
        Try
            Dim elemFolder As XmlElement
            ' Builds the same tree that LoadProjectInfo reads: PhotoViewer, holding the database,
            ' shapefile and image sections.
            Dim photoViewerElem As XmlElement = pluginData.CreateElement("PhotoViewer")
            Dim DBInfoElem As XmlElement = pluginData.CreateElement("PVDatabaseInfo")
            Dim shapeFileElem As XmlElement = pluginData.CreateElement("PVShapefileInfo")
            Dim imageLocationElem As XmlElement = pluginData.CreateElement("PVImageInfo")

            'Rewrite the database name as a relative path
            Dim relativeDB As String = ""
            Dim relativeConn As String = ""
            ' A file database is stored relative to the project. For example, a full database path
            ' inside the connection string is replaced by the relative form, which reverses the
            ' rewrite done on load.
            If dbName <> "" Then
                relativeDB = GetRelativePath(dbName, ProjectFile)
                relativeConn = Replace(connString, dbName, relativeDB, 1, -1, CompareMethod.Binary)
            Else
                ' A server database has no file name, so its connection string is kept as it is.
                relativeDB = ""
                relativeConn = connString
            End If

            elemFolder = pluginData.CreateElement("DatabaseType")
            ' The type is written as held. "Access" and "SQL" are the values LoadProjectInfo
            ' recognises.
            elemFolder.InnerText = m_dbType
            DBInfoElem.AppendChild(elemFolder)
            elemFolder = pluginData.CreateElement("DatabaseName")
            elemFolder.InnerText = relativeDB
            DBInfoElem.AppendChild(elemFolder)
            elemFolder = pluginData.CreateElement("ConnectionString")
            ' A SQL login's password is not written in the project (nor below); LoadProjectInfo asks
            ' for it again.
            If m_dbType.ToUpper = "SQL" Then relativeConn = Text.RegularExpressions.Regex.Replace(relativeConn, "(password|pwd)=[^;]*", "$1=", Text.RegularExpressions.RegexOptions.IgnoreCase)
            elemFolder.InnerText = relativeConn
            DBInfoElem.AppendChild(elemFolder)

            ' The SQLInfo block is written only for SQL. An empty SQLInfo is created when none
            ' exists, so the element is always complete.
            If m_dbType.ToUpper = "SQL" Then
                Dim SQLnode As XmlElement = pluginData.CreateElement("SQLInfo")
                If mySQLInfo Is Nothing Then
                    mySQLInfo = New SQLInfo
                End If
                elemFolder = pluginData.CreateElement("Address")
                elemFolder.InnerText = mySQLInfo.Address
                SQLnode.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("TrustedConn")
                ' CStr gives "True" or "False", the text that CBool reads back on load.
                elemFolder.InnerText = CStr(mySQLInfo.TrustedConn)
                SQLnode.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("UserID")
                elemFolder.InnerText = mySQLInfo.UserID
                SQLnode.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("Password")
                ' The Password element is kept but left empty.
                elemFolder.InnerText = ""
                SQLnode.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("SQLDatabase")
                elemFolder.InnerText = mySQLInfo.database
                SQLnode.AppendChild(elemFolder)
                DBInfoElem.AppendChild(SQLnode)
            End If
            photoViewerElem.AppendChild(DBInfoElem)

            'Rewrite the shapefile path as a relative path
            Dim relativeSF As String
            ' The shapefile is stored relative to the project file, and an empty name stays empty.
            If sfName <> "" Then
                relativeSF = GetRelativePath(sfName, ProjectFile)
            Else
                relativeSF = ""
            End If

            elemFolder = pluginData.CreateElement("ShapefileName")
            elemFolder.InnerText = relativeSF
            shapeFileElem.AppendChild(elemFolder)

            elemFolder = pluginData.CreateElement("ViewType")
            elemFolder.InnerText = viewType
            shapeFileElem.AppendChild(elemFolder)
            ' Only viewer2 stores column indexes. They use the same element names and order that
            ' LoadProjectInfo reads.
            If viewType = "viewer2" Then
                Dim indexElement As XmlElement = pluginData.CreateElement("Indexes")

                elemFolder = pluginData.CreateElement("WatershedName")
                elemFolder.InnerText = CStr(WSIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("StreamName")
                elemFolder.InnerText = CStr(StreamIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("SegmentID")
                elemFolder.InnerText = CStr(SegIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("UnitID")
                elemFolder.InnerText = CStr(UnitIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("PhotoID")
                elemFolder.InnerText = CStr(PhotoIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("XCoordinate")
                elemFolder.InnerText = CStr(xIndex)
                indexElement.AppendChild(elemFolder)
                elemFolder = pluginData.CreateElement("YCoordinate")
                elemFolder.InnerText = CStr(yIndex)
                indexElement.AppendChild(elemFolder)
                shapeFileElem.AppendChild(indexElement)
            End If
            photoViewerElem.AppendChild(shapeFileElem)

            'Rewrite the photo location as a relative path
            Dim relativeImageLocation As String
            ' The photo folder is stored relative to the project, like the other paths.
            If imageLocation <> "" Then
                relativeImageLocation = GetRelativePath(imageLocation, ProjectFile)
            Else
                relativeImageLocation = ""
            End If

            elemFolder = pluginData.CreateElement("ImageLocation")
            elemFolder.InnerText = relativeImageLocation
            imageLocationElem.AppendChild(elemFolder)
            photoViewerElem.AppendChild(imageLocationElem)

            'Add the node to the plugin.config document
            pluginData.Add(photoViewerElem)
            ' Writes the config file. Until this runs, the built elements exist only in memory.
            pluginData.Save()
        Catch ex As Exception
            MsgBox("Error in SaveProjectInfo()" & vbCr & "Message = " & ex.Message, MsgBoxStyle.Exclamation, "Photo Viewer")
        End Try
    End Sub

#End Region

End Class
