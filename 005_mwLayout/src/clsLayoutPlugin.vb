''' <summary>
''' The part's start in the host: one menu item that opens the atlas generator.
''' </summary>
Public Class clsLayoutPlugin
    Implements MapWindow.Interfaces.IPlugin

    ''' <summary>
    ''' Set in Initialize and used by Terminate and by each new GenerateLayouts form.
    ''' </summary>
    Private m_MapWin As MapWindow.Interfaces.IMapWin
    ''' <summary>
    ''' One form is kept for the plug-in's whole life and reused by each menu click.
    ''' </summary>
    Private m_Form As GenerateLayouts

    Public ReadOnly Property Author() As String Implements MapWindow.Interfaces.IPlugin.Author
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property BuildDate() As String Implements MapWindow.Interfaces.IPlugin.BuildDate
        Get
            ' The last-write time of the assembly file in the current culture's format, not a
            ' stamp recorded at build time.
            Return IO.File.GetLastWriteTime(Me.GetType().Assembly.Location).ToString()
        End Get
    End Property
    Public ReadOnly Property Description() As String Implements MapWindow.Interfaces.IPlugin.Description
        Get
            ' Text the host shows for this plug-in, together with Name below.
            Return "Writes one layout per polygon of a shapefile from a layout template"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements MapWindow.Interfaces.IPlugin.Name
        Get
            Return "Atlas Generator"
        End Get
    End Property
    Public ReadOnly Property SerialNumber() As String Implements MapWindow.Interfaces.IPlugin.SerialNumber
        Get
            ' No serial number is given; the host gets an empty string.
            Return ""
        End Get
    End Property
    Public ReadOnly Property Version() As String Implements MapWindow.Interfaces.IPlugin.Version
        Get
            ' Read from the assembly's own version metadata.
            Return Me.GetType().Assembly.GetName().Version.ToString()
        End Get
    End Property

    Public Sub Initialize(ByVal MapWin As MapWindow.Interfaces.IMapWin, ByVal ParentHandle As Integer) Implements MapWindow.Interfaces.IPlugin.Initialize
        m_MapWin = MapWin
        ' The key "mnuAtlasGenerator" must match the strings in Terminate and ItemClicked.
        m_MapWin.Menus.AddMenu("mnuAtlasGenerator").Text = "Atlas Generator"
    End Sub

    Public Sub Terminate() Implements MapWindow.Interfaces.IPlugin.Terminate
        ' The form is disposed only if it was ever made, and this happens before the menu item is
        ' removed.
        If m_Form IsNot Nothing Then m_Form.Dispose()
        m_MapWin.Menus.Remove("mnuAtlasGenerator")
    End Sub

    Public Sub ItemClicked(ByVal ItemName As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.ItemClicked
        ' Handled is set only for this plug-in's own item; any other item name leaves it
        ' unchanged.
        If ItemName = "mnuAtlasGenerator" Then
            Handled = True
            ' Close only hides the form, which keeps its template and choices for the next show.
            If m_Form Is Nothing OrElse m_Form.IsDisposed Then m_Form = New GenerateLayouts(m_MapWin)
            ' Show is modeless, so the map stays usable; Activate brings an already shown form to
            ' the front.
            m_Form.Show()
            m_Form.Activate()
        End If
    End Sub

    ''' <summary>
    ''' The interface requires this member and the ones below; the plug-in ignores every layer,
    ''' legend, map, message and project event and never sets Handled.
    ''' </summary>
    Public Sub LayerRemoved(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerRemoved
    End Sub
    Public Sub LayersAdded(ByVal Layers() As MapWindow.Interfaces.Layer) Implements MapWindow.Interfaces.IPlugin.LayersAdded
    End Sub
    Public Sub LayersCleared() Implements MapWindow.Interfaces.IPlugin.LayersCleared
    End Sub
    Public Sub LayerSelected(ByVal Handle As Integer) Implements MapWindow.Interfaces.IPlugin.LayerSelected
    End Sub
    Public Sub LegendDoubleClick(ByVal Handle As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendDoubleClick
    End Sub
    Public Sub LegendMouseDown(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseDown
    End Sub
    Public Sub LegendMouseUp(ByVal Handle As Integer, ByVal Button As Integer, ByVal Location As MapWindow.Interfaces.ClickLocation, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.LegendMouseUp
    End Sub
    Public Sub MapDragFinished(ByVal Bounds As System.Drawing.Rectangle, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapDragFinished
    End Sub
    Public Sub MapExtentsChanged() Implements MapWindow.Interfaces.IPlugin.MapExtentsChanged
    End Sub
    Public Sub MapMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseDown
    End Sub
    Public Sub MapMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseUp
    End Sub
    Public Sub MapMouseMove(ByVal ScreenX As Integer, ByVal ScreenY As Integer, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.MapMouseMove
    End Sub
    Public Sub Message(ByVal msg As String, ByRef Handled As Boolean) Implements MapWindow.Interfaces.IPlugin.Message
    End Sub
    Public Sub ProjectLoading(ByVal ProjectFile As String, ByVal SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectLoading
    End Sub
    Public Sub ProjectSaving(ByVal ProjectFile As String, ByRef SettingsString As String) Implements MapWindow.Interfaces.IPlugin.ProjectSaving
    End Sub
    Public Sub ShapesSelected(ByVal Handle As Integer, ByVal SelectInfo As MapWindow.Interfaces.SelectInfo) Implements MapWindow.Interfaces.IPlugin.ShapesSelected
    End Sub
End Class
