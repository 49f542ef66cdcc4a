' Stand-in for the host map application's main window. It implements IMapWin for the plug-ins:
' menus and toolbar buttons whose clicks go to ItemClicked, a layer list, a status bar, the map
' control stand-in whose mouse events go to MapMouseDown/Up/Move, and a project file of its own.
Imports MapWindow.Interfaces

Partial Public Class MainForm
    Inherits Form
    Implements IMapWin

    Public ReadOnly MenuBar As New MenuStrip()
    Public ReadOnly ToolBarStrip As New ToolStrip()
    Public ReadOnly Status As New System.Windows.Forms.StatusBar()
    Public ReadOnly Progress As New ProgressBar()
    Public ReadOnly LayerList As New CheckedListBox()
    Public ReadOnly Map As New AxMapWinGIS.AxMap()
    Public ReadOnly PluginList As New List(Of IPlugin)

    Private ReadOnly m_Menus As HostMenus
    Private ReadOnly m_Toolbar As HostToolbar
    Private ReadOnly m_StatusBar As HostStatusBar
    Private ReadOnly m_Layers As HostLayers
    Private ReadOnly m_View As HostView
    Private ReadOnly m_Plugins As HostPlugins
    Private ReadOnly m_Project As New HostProject()

    Public Sub New()
        Text = "Map host (stand-in)"
        Size = New Size(1100, 700)
        m_Menus = New HostMenus(Me)
        m_Toolbar = New HostToolbar(Me)
        m_StatusBar = New HostStatusBar(Me)
        m_Layers = New HostLayers(Me)
        m_View = New HostView(Me)
        m_Plugins = New HostPlugins(Me)

        Dim mnuFile As New ToolStripMenuItem("&File")
        mnuFile.DropDownItems.Add("&Add Layer...", Nothing, AddressOf AddLayer_Click)
        mnuFile.DropDownItems.Add("&Remove Layer", Nothing, AddressOf RemoveLayer_Click)
        mnuFile.DropDownItems.Add("Remove &Group", Nothing, AddressOf RemoveGroup_Click)
        mnuFile.DropDownItems.Add("Layer Pr&operties...", Nothing, AddressOf LayerProperties_Click)
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        mnuFile.DropDownItems.Add("&Open Project...", Nothing, AddressOf OpenProject_Click)
        mnuFile.DropDownItems.Add("&Save Project...", Nothing, AddressOf SaveProject_Click)
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        mnuFile.DropDownItems.Add("&Print...", Nothing, AddressOf Print_Click)
        mnuFile.DropDownItems.Add(New ToolStripSeparator())
        mnuFile.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        MenuBar.Items.Add(mnuFile)
        MenuBar.LayoutStyle = ToolStripLayoutStyle.Flow
        MenuBar.Items.Add(ViewMenu())

        Status.ShowPanels = True
        Status.Panels.Add(New StatusBarPanel() With {.AutoSize = StatusBarPanelAutoSize.Spring})
        Status.Panels.Add(New StatusBarPanel() With {.Width = 200})
        Progress.Dock = DockStyle.Bottom
        Progress.Height = 12
        Progress.Visible = False
        LayerList.Dock = DockStyle.Left
        LayerList.Width = 180
        Map.Dock = DockStyle.Fill

        Controls.Add(Map)
        Controls.Add(LayerList)
        Controls.Add(Progress)
        Controls.Add(Status)
        Controls.Add(ToolBarStrip)
        Controls.Add(MenuBar)
        MainMenuStrip = MenuBar

        AddHandler LayerList.SelectedIndexChanged, AddressOf LayerList_SelectedIndexChanged
        AddHandler LayerList.ItemCheck, AddressOf LayerList_ItemCheck
        AddHandler Map.MouseDown, Sub(s, e) ForEachPlugin(Sub(p, ByRef h) p.MapMouseDown(ButtonCode(e.Button), ShiftCode(), e.X, e.Y, h))
        AddHandler Map.MouseUp, Sub(s, e) ForEachPlugin(Sub(p, ByRef h) p.MapMouseUp(ButtonCode(e.Button), ShiftCode(), e.X, e.Y, h))
        AddHandler Map.MouseMove, AddressOf Map_MouseMove
        AddHandler Map.MouseDown, AddressOf Map_SelectDown
        AddHandler Map.MouseUp, AddressOf Map_SelectUp
        AddHandler Map.MouseUp, AddressOf Map_IdentifyUp
        ' A new size of the map shows more or less of it, as a zoom does.
        AddHandler Map.Resize, Sub() ExtentsChanged()
    End Sub

#Region "Plug-ins"
    Public Delegate Sub PluginCall(ByVal p As IPlugin, ByRef Handled As Boolean)

    ''' <summary>Calls each plug-in in turn until one sets Handled; returns Handled.</summary>
    Public Function ForEachPlugin(ByVal c As PluginCall) As Boolean
        Dim handled As Boolean = False
        For Each p As IPlugin In PluginList.ToArray()
            c(p, handled)
            If handled Then Exit For
        Next
        Return handled
    End Function

    ''' <summary>Loads an assembly and starts every class in it that implements IPlugin.</summary>
    Public Sub LoadPlugins(ByVal AssemblyPath As String)
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(AssemblyPath)
        For Each t As Type In asm.GetTypes()
            If GetType(IPlugin).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface Then
                ' Every plug-in class found is created and initialized at once. MapWindow instead
                ' starts only the plug-ins marked as loaded in its plug-in list.
                StartPlugin(CType(Activator.CreateInstance(t), IPlugin))
            End If
        Next
    End Sub

    Public Sub StartPlugin(ByVal p As IPlugin)
        PluginList.Add(p)
        p.Initialize(Me, Handle.ToInt32())
    End Sub

    Public Sub ItemClicked(ByVal ItemName As String)
        ForEachPlugin(Sub(p, ByRef h) p.ItemClicked(ItemName, h))
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Closing here never asks to save a modified project, as MapWindow does. The plug-ins are
        ' just terminated and dropped.
        MyBase.OnFormClosing(e)
        For Each p As IPlugin In PluginList.ToArray()
            p.Terminate()
        Next
        PluginList.Clear()
    End Sub
#End Region

#Region "Map events"
    Private Shared Function ButtonCode(ByVal b As MouseButtons) As Integer
        Select Case b
            Case MouseButtons.Left : Return 1
            Case MouseButtons.Right : Return 2
            Case MouseButtons.Middle : Return 4
        End Select
        Return 0
    End Function

    Private Shared Function ShiftCode() As Integer
        Dim k As Keys = Control.ModifierKeys
        Return If((k And Keys.Shift) <> 0, 1, 0) + If((k And Keys.Control) <> 0, 2, 0) + If((k And Keys.Alt) <> 0, 4, 0)
    End Function

    Private Sub Map_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim x, y As Double
        Map.PixelToProj(e.X, e.Y, x, y)
        Status.Panels(1).Text = String.Format("X: {0:0.###}  Y: {1:0.###}", x, y)
        ForEachPlugin(Sub(p, ByRef h) p.MapMouseMove(e.X, e.Y, h))
    End Sub

    Public Sub ExtentsChanged()
        Map.Invalidate()
        For Each p As IPlugin In PluginList.ToArray()
            p.MapExtentsChanged()
        Next
    End Sub
#End Region

#Region "Layers and project"
    Private Sub AddLayer_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog()
            dlg.Filter = "Layers (*.shp;*.asc;*.bmp;*.jpg;*.png;*.gif;*.tif)|*.shp;*.asc;*.bmp;*.jpg;*.png;*.gif;*.tif|All files|*.*"
            dlg.Multiselect = True
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                For Each f As String In dlg.FileNames
                    m_Layers.Add(f)
                Next
            End If
        End Using
    End Sub

    Private Sub RemoveLayer_Click(ByVal sender As Object, ByVal e As EventArgs)
        If m_Layers.CurrentLayer >= 0 Then m_Layers.Remove(m_Layers.CurrentLayer)
    End Sub

    Private Sub LayerList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim l As HostLayer = TryCast(LayerList.SelectedItem, HostLayer)
        If l IsNot Nothing AndAlso l.Handle <> m_Layers.CurrentLayer Then m_Layers.CurrentLayer = l.Handle
    End Sub

    Private Sub OpenProject_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog()
            dlg.Filter = "Host projects (*.hostprj)|*.hostprj|All files|*.*"
            If dlg.ShowDialog(Me) = DialogResult.OK Then OpenProject(dlg.FileName)
        End Using
    End Sub

    Private Sub SaveProject_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New SaveFileDialog()
            dlg.Filter = "Host projects (*.hostprj)|*.hostprj|All files|*.*"
            If dlg.ShowDialog(Me) = DialogResult.OK Then SaveProject(dlg.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the project file: the view's extents, the legend's groups in order, each with its layers
    ''' in order (not those that plug-ins hide from the legend: they make them again) and each plug-in's
    ''' settings string.
    ''' </summary>
    Public Sub SaveProject(ByVal FileName As String)
        m_Project.FileName = FileName
        IO.Directory.SetCurrentDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileName)))
        Dim doc As New Xml.XmlDocument()
        Dim root As Xml.XmlElement = doc.AppendChild(doc.CreateElement("HostProject"))
        Dim ext As MapWinGIS.Extents = m_View.Extents
        root.SetAttribute("Extents", String.Join(" ", {ext.xMin, ext.yMin, ext.xMax, ext.yMax}.Select(Function(d) Xml.XmlConvert.ToString(d))))
        For i As Integer = 0 To m_Layers.Groups.Count - 1
            Dim g As LegendControl.Group = m_Layers.Groups(i), gel As Xml.XmlElement = root.AppendChild(doc.CreateElement("Group"))
            gel.SetAttribute("Name", g.Text)
            For Each l As HostLayer In LayerList.Items.Cast(Of HostLayer)().Where(Function(x) x.GroupHandle = g.Handle)
                Dim el As Xml.XmlElement = gel.AppendChild(doc.CreateElement("Layer"))
                el.SetAttribute("File", l.FileName)
                el.SetAttribute("Name", l.Name)
            Next
        Next
        For Each p As IPlugin In PluginList
            Dim settings As String = ""
            p.ProjectSaving(FileName, settings)
            Dim el As Xml.XmlElement = root.AppendChild(doc.CreateElement("Plugin"))
            el.SetAttribute("Key", p.GetType().FullName)
            el.InnerText = If(settings, "")
        Next
        doc.Save(FileName)
        m_Project.Modified = False
    End Sub

    ''' <summary>Reads a project file: clears the layers and groups, makes the saved groups with their layers, sets the saved view and hands each plug-in its settings.</summary>
    Public Sub OpenProject(ByVal FileName As String)
        Dim doc As New Xml.XmlDocument()
        doc.Load(FileName)
        m_Layers.Clear()
        m_Project.FileName = FileName
        IO.Directory.SetCurrentDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileName)))
        Do While m_Layers.Groups.Count > 0
            m_Layers.Groups.Remove(m_Layers.Groups(0).Handle)
        Loop
        For Each g As Xml.XmlElement In doc.DocumentElement.SelectNodes("Group")
            Dim h As Integer = m_Layers.Groups.Add(g.GetAttribute("Name"))
            For Each el As Xml.XmlElement In g.SelectNodes("Layer")
                Dim l As Layer = m_Layers.Add(el.GetAttribute("File"), el.GetAttribute("Name"))
                If l IsNot Nothing Then l.MoveTo(Integer.MaxValue, h)
            Next
        Next
        If doc.DocumentElement.HasAttribute("Extents") Then
            Dim b() As Double = doc.DocumentElement.GetAttribute("Extents").Split(" "c).Select(AddressOf Xml.XmlConvert.ToDouble).ToArray()
            Dim ext As New MapWinGIS.Extents()
            ext.SetBounds(b(0), b(1), 0, b(2), b(3), 0)
            m_View.Extents = ext
        End If
        For Each p As IPlugin In PluginList.ToArray()
            Dim el As Xml.XmlElement = doc.DocumentElement.SelectSingleNode("Plugin[@Key='" & p.GetType().FullName & "']")
            p.ProjectLoading(FileName, If(el Is Nothing, "", el.InnerText))
        Next
        m_Project.Modified = False
    End Sub
#End Region

#Region "IMapWin"
    Public ReadOnly Property Menus() As Menus Implements IMapWin.Menus
        Get
            Return m_Menus
        End Get
    End Property
    Public ReadOnly Property Toolbar() As Toolbar Implements IMapWin.Toolbar
        Get
            Return m_Toolbar
        End Get
    End Property
    Public ReadOnly Property StatusBar() As MapWindow.Interfaces.StatusBar Implements IMapWin.StatusBar
        Get
            Return m_StatusBar
        End Get
    End Property
    Public ReadOnly Property Layers() As Layers Implements IMapWin.Layers
        Get
            Return m_Layers
        End Get
    End Property
    Public ReadOnly Property View() As View Implements IMapWin.View
        Get
            Return m_View
        End Get
    End Property
    Public ReadOnly Property Plugins() As Plugins Implements IMapWin.Plugins
        Get
            Return m_Plugins
        End Get
    End Property
    Public ReadOnly Property Project() As Project Implements IMapWin.Project
        Get
            Return m_Project
        End Get
    End Property
    Public Overrides Sub Refresh() Implements IMapWin.Refresh
        MyBase.Refresh()
        Map.Invalidate()
    End Sub
#End Region
End Class
