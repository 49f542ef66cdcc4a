' Stand-in for the host application's object model: menus, toolbar, status bar, layers, view,
' plug-ins and project, as the plug-ins call them.
Imports MapWindow.Interfaces

''' <summary>
''' Puts MainForm's menu bar, toolbar strip, status bar, map and project state behind the plug-in
''' interfaces. Menu items and toolbar buttons are kept in dictionaries keyed by name: adding a name
''' that already exists returns the item made before, looking up an unknown name gives Nothing, and
''' a menu whose parent name is unknown goes on the top-level bar. A click on a button, or on a menu
''' item with no children, passes its name to the host's ItemClicked. Removing a menu item first
''' removes each of its children by name, then detaches it from the strip that owns it. Setting the
''' view's extents records the old extents before applying the new ones, then tells the host.
''' BroadcastMessage lets the host hear a message before it goes to the plug-ins through
''' ForEachPlugin, with a handled flag passed by reference.
''' </summary>
Friend Class HostMenuItem
    Implements MenuItem
    Public ReadOnly Item As ToolStripItem
    Public Sub New(ByVal Item As ToolStripItem)
        Me.Item = Item
    End Sub
    Public Property Text() As String Implements MenuItem.Text
        Get
            Return Item.Text
        End Get
        Set(ByVal value As String)
            Item.Text = value
        End Set
    End Property
    Public Property Enabled() As Boolean Implements MenuItem.Enabled
        Get
            Return Item.Enabled
        End Get
        Set(ByVal value As Boolean)
            Item.Enabled = value
        End Set
    End Property
    Public Property Checked() As Boolean Implements MenuItem.Checked
        Get
            Dim m As ToolStripMenuItem = TryCast(Item, ToolStripMenuItem)
            Return m IsNot Nothing AndAlso m.Checked
        End Get
        Set(ByVal value As Boolean)
            Dim m As ToolStripMenuItem = TryCast(Item, ToolStripMenuItem)
            If m IsNot Nothing Then m.Checked = value
        End Set
    End Property
    Public Property Visible() As Boolean Implements MenuItem.Visible
        Get
            Return Item.Available
        End Get
        Set(ByVal value As Boolean)
            Item.Available = value
        End Set
    End Property
    Public ReadOnly Property Name() As String Implements MenuItem.Name
        Get
            Return Item.Name
        End Get
    End Property
End Class

Friend Class HostMenus
    Implements Menus
    Private ReadOnly m_Host As MainForm
    Private ReadOnly m_Items As New Dictionary(Of String, HostMenuItem)

    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub

    Public Function AddMenu(ByVal Name As String) As MenuItem Implements Menus.AddMenu
        Return AddMenu(Name, Nothing, Nothing, Nothing)
    End Function

    Public Function AddMenu(ByVal Name As String, ByVal ParentMenu As String) As MenuItem Implements Menus.AddMenu
        Return AddMenu(Name, ParentMenu, Nothing, Nothing)
    End Function

    ''' <summary>Adds a menu item under ParentMenu (top level when empty); "-" as Text makes a separator.</summary>
    Public Function AddMenu(ByVal Name As String, ByVal ParentMenu As String, ByVal Picture As Object, ByVal Text As String) As MenuItem Implements Menus.AddMenu
        If m_Items.ContainsKey(Name) Then Return m_Items(Name)
        Dim ti As ToolStripItem
        If Text = "-" Then
            ti = New ToolStripSeparator()
        Else
            ti = New ToolStripMenuItem(If(Text, Name))
            If TypeOf Picture Is System.Drawing.Image Then ti.Image = Picture
            If TypeOf Picture Is System.Drawing.Icon Then ti.Image = CType(Picture, Icon).ToBitmap()
            AddHandler ti.Click, Sub(s, e)
                                     If CType(ti, ToolStripMenuItem).DropDownItems.Count = 0 Then m_Host.ItemClicked(Name)
                                 End Sub
        End If
        ti.Name = Name
        If String.IsNullOrEmpty(ParentMenu) OrElse Not m_Items.ContainsKey(ParentMenu) Then
            m_Host.MenuBar.Items.Add(ti)
        Else
            CType(m_Items(ParentMenu).Item, ToolStripMenuItem).DropDownItems.Add(ti)
        End If
        Dim mi As New HostMenuItem(ti)
        m_Items(Name) = mi
        Return mi
    End Function

    Default Public ReadOnly Property Item(ByVal MenuName As String) As MenuItem Implements Menus.Item
        Get
            Dim mi As HostMenuItem = Nothing
            m_Items.TryGetValue(MenuName, mi)
            Return mi
        End Get
    End Property

    ''' <summary>Removes a menu item and its children; unknown names are ignored.</summary>
    Public Function Remove(ByVal Name As String) As Boolean Implements Menus.Remove
        Dim mi As HostMenuItem = Nothing
        If Not m_Items.TryGetValue(Name, mi) Then Return False
        Dim m As ToolStripMenuItem = TryCast(mi.Item, ToolStripMenuItem)
        If m IsNot Nothing Then
            For Each child As ToolStripItem In m.DropDownItems.Cast(Of ToolStripItem).ToArray()
                Remove(child.Name)
            Next
        End If
        If mi.Item.Owner IsNot Nothing Then mi.Item.Owner.Items.Remove(mi.Item)
        m_Items.Remove(Name)
        Return True
    End Function
End Class

Friend Class HostToolbarButton
    Implements ToolbarButton
    Public ReadOnly Button As ToolStripButton
    Private m_Picture As Object
    Public Sub New(ByVal Button As ToolStripButton)
        Me.Button = Button
    End Sub
    Public Property Text() As String Implements ToolbarButton.Text
        Get
            Return Button.Text
        End Get
        Set(ByVal value As String)
            Button.Text = value
        End Set
    End Property
    Public Property Tooltip() As String Implements ToolbarButton.Tooltip
        Get
            Return Button.ToolTipText
        End Get
        Set(ByVal value As String)
            Button.ToolTipText = value
        End Set
    End Property
    Public Property Picture() As Object Implements ToolbarButton.Picture
        Get
            Return m_Picture
        End Get
        Set(ByVal value As Object)
            m_Picture = value
            If TypeOf value Is System.Drawing.Icon Then Button.Image = CType(value, Icon).ToBitmap() Else Button.Image = TryCast(value, System.Drawing.Image)
        End Set
    End Property
    Public Property Enabled() As Boolean Implements ToolbarButton.Enabled
        Get
            Return Button.Enabled
        End Get
        Set(ByVal value As Boolean)
            Button.Enabled = value
        End Set
    End Property
    Public Property Visible() As Boolean Implements ToolbarButton.Visible
        Get
            Return Button.Available
        End Get
        Set(ByVal value As Boolean)
            Button.Available = value
        End Set
    End Property
    Public ReadOnly Property Name() As String Implements ToolbarButton.Name
        Get
            Return Button.Name
        End Get
    End Property
End Class

Partial Friend Class HostToolbar
    Implements Toolbar
    Private ReadOnly m_Host As MainForm
    Private ReadOnly m_Buttons As New Dictionary(Of String, HostToolbarButton)

    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub

    Public Function AddButton(ByVal Name As String) As ToolbarButton Implements Toolbar.AddButton
        If m_Buttons.ContainsKey(Name) Then Return m_Buttons(Name)
        Dim b As New ToolStripButton(Name) With {.Name = Name}
        AddHandler b.Click, Sub(s, e) m_Host.ItemClicked(Name)
        m_Host.ToolBarStrip.Items.Add(b)
        Dim tb As New HostToolbarButton(b)
        m_Buttons(Name) = tb
        Return tb
    End Function

    Public Function ButtonItem(ByVal Name As String) As ToolbarButton Implements Toolbar.ButtonItem
        Dim tb As HostToolbarButton = Nothing
        m_Buttons.TryGetValue(Name, tb)
        Return tb
    End Function

    Public Function RemoveButton(ByVal Name As String) As Boolean Implements Toolbar.RemoveButton
        Dim tb As HostToolbarButton = Nothing
        If Not m_Buttons.TryGetValue(Name, tb) Then Return False
        m_Host.ToolBarStrip.Items.Remove(tb.Button)
        m_Buttons.Remove(Name)
        Return True
    End Function
End Class

Partial Friend Class HostStatusBar
    Implements MapWindow.Interfaces.StatusBar
    Private ReadOnly m_Host As MainForm
    Private m_Show As Boolean
    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub
    Public Property ShowProgressBar() As Boolean Implements MapWindow.Interfaces.StatusBar.ShowProgressBar
        Get
            Return m_Show
        End Get
        Set(ByVal value As Boolean)
            m_Show = value
            m_Host.Progress.Visible = value
        End Set
    End Property
    Public Property ProgressBarValue() As Integer Implements MapWindow.Interfaces.StatusBar.ProgressBarValue
        Get
            Return m_Host.Progress.Value
        End Get
        Set(ByVal value As Integer)
            m_Host.Progress.Value = Math.Max(0, Math.Min(100, value))
        End Set
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As StatusBarPanel Implements MapWindow.Interfaces.StatusBar.Item
        Get
            Return m_Host.Status.Panels(Index)
        End Get
    End Property
    Public ReadOnly Property NumPanels() As Integer Implements MapWindow.Interfaces.StatusBar.NumPanels
        Get
            Return m_Host.Status.Panels.Count
        End Get
    End Property
End Class

Friend Class HostPlugins
    Implements Plugins
    Private ReadOnly m_Host As MainForm
    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub
    ''' <summary>Hands a message to the host itself, then to each plug-in until one handles it.</summary>
    Public Sub BroadcastMessage(ByVal Message As String) Implements Plugins.BroadcastMessage
        m_Host.Hear(Message)
        m_Host.ForEachPlugin(Sub(p, ByRef h) p.Message(Message, h))
    End Sub
End Class

Partial Friend Class HostProject
    Implements Project
    Private m_FileName As String = ""
    Private m_Modified As Boolean
    Public Property FileName() As String Implements Project.FileName
        Get
            Return m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property
    Public Property Modified() As Boolean Implements Project.Modified
        Get
            Return m_Modified
        End Get
        Set(ByVal value As Boolean)
            m_Modified = value
        End Set
    End Property
End Class

Partial Friend Class HostView
    Implements View
    Private ReadOnly m_Host As MainForm
    Public Sub New(ByVal Host As MainForm)
        m_Host = Host
    End Sub
    Public Property Extents() As MapWinGIS.Extents Implements View.Extents
        Get
            Return m_Host.Map.Extents
        End Get
        Set(ByVal value As MapWinGIS.Extents)
            RecordExtents()
            m_Host.Map.Extents = value
            m_Host.ExtentsChanged()
        End Set
    End Property
    Public Sub PixelToProj(ByVal PixelX As Double, ByVal PixelY As Double, ByRef ProjX As Double, ByRef ProjY As Double) Implements View.PixelToProj
        m_Host.Map.PixelToProj(PixelX, PixelY, ProjX, ProjY)
    End Sub
    Public Sub ProjToPixel(ByVal ProjX As Double, ByVal ProjY As Double, ByRef PixelX As Double, ByRef PixelY As Double) Implements View.ProjToPixel
        m_Host.Map.ProjToPixel(ProjX, ProjY, PixelX, PixelY)
    End Sub
End Class
