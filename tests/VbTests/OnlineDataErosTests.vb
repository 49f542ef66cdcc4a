Imports OnlineDataPlugin

' 009_OnlineDataPlugin's EROS layer (frmEROSDownloader), driven through the stand-in host against the
' EROS index service and WMS stand-in (stubs/OgcServer) on a free loopback port.
Public Class OnlineDataErosTests
    Implements IDisposable

    ''' <summary>
    ''' Port 0 is passed, so the actual port is read back from m_Server.Port after Start. The data
    ''' folder is the "data" folder beside the OgcServer assembly, found by turning its CodeBase URI
    ''' into a local path.
    ''' </summary>
    Private ReadOnly m_Server As New OgcServer.OgcServer(0, IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(OgcServer.OgcServer).Assembly.CodeBase).LocalPath), "data"))
    Private ReadOnly m_Host As New Host.MainForm()
    Private ReadOnly m_Plugin As New clsODPMWInterface()

    Public Sub New()
        ' The server must be running before the address is built, because the address embeds
        ' m_Server.Port. The address is set before StartPlugin, so anything the plug-in reads from
        ' that setting at start already names the local server.
        m_Server.Start()
        SetIndexServiceAddress("http://127.0.0.1:" & m_Server.Port & "/Index_Service/Index_Service_SOAP.asmx")
        m_Host.StartPlugin(m_Plugin)
        ' The view is set after the plug-in has started. It covers the sample products, so the
        ' first EROS request has imagery to return.
        m_Host.View.Extents = View(-111.96, 41.79, -111.79, 41.89)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The plug-in is settled first, then the host is closed, and the server is stopped last.
        ' This keeps the server available for the plug-in's work while the host shuts down.
        OnlineDataBrowseTests.Settle(m_Plugin)
        m_Host.Close()
        m_Server.Stop()
    End Sub

    ''' <summary>Points the plug-in's setting (My.Settings, held for the process) at the address.</summary>
    Private Shared Sub SetIndexServiceAddress(ByVal Address As String)
        ' Default is a shared property, so it is read with Nothing as the target. The indexer then
        ' sets the value by setting name. No Save is called, so only the value held in memory
        ' changes.
        Dim settings As Object = GetType(clsODPMWInterface).Assembly.GetType("OnlineDataPlugin.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("OnlineDataPlugin_gov_usgs_cr_ags_Index_Service_SOAP") = Address
    End Sub

    Private Shared Function View(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As MapWinGIS.Extents
        Dim e As New MapWinGIS.Extents
        ' SetBounds takes xMin, yMin, zMin, xMax, yMax, zMax; both z values are 0 for this flat
        ' view.
        e.SetBounds(xMin, yMin, 0, xMax, yMax, 0)
        Return e
    End Function

    ''' <summary>Chooses EROS in Browse Catalog and presses Get Layers.</summary>
    Private Function BrowseEros() As frmEROSDownloader
        m_Host.ItemClicked("mnuBrowseCatalog")
        Dim f As frmBrowseCatalog = m_Plugin.form_Browse
        ' The Get Layers click is what creates m_Plugin.EROSItem, which BrowseEros returns.
        CType(f.Controls.Find("cmbType", True)(0), ComboBox).SelectedItem = DataSourceType.EROSSOAP
        CType(f.Controls.Find("btnGetLayers", True)(0), Button).PerformClick()
        Return m_Plugin.EROSItem
    End Function

    Private Shared Function Imagery(ByVal Host As Host.MainForm, ByVal Eros As frmEROSDownloader) As MapWinGIS.Image
        ' The imagery of the newest view: no download runs and no view waits for one.
        Dim waiting As Reflection.FieldInfo = GetType(frmEROSDownloader).GetField("m_Waiting", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' m_Waiting is private, so it is read by reflection. Returning only when exactly one
        ' hidden layer exists, the download thread has ended and nothing waits means the image
        ' belongs to the latest view.
        OnlineDataBrowseTests.WaitFor(Function() Eros.m_Item.InvisibleLayersList.Count = 1 AndAlso Not Eros.downloadthread.IsAlive AndAlso waiting.GetValue(Eros) Is Nothing)
        ' InvisibleLayersList holds objects, so the handle is converted with CInt before the host
        ' layer is looked up.
        Return Host.Layers.Item(CInt(Eros.m_Item.InvisibleLayersList(0))).GetObject()
    End Function

    <Fact> Public Sub ErosLayerShowsTheProductsOfTheViewAndANewImageWhenTheExtentsChange()
        Dim eros As frmEROSDownloader = BrowseEros()
        Dim legend As MapWindow.Interfaces.Layer = m_Host.Layers.Item(eros.m_Item.mwLayerHandle)
        Assert.Equal("EROS Online Dataset", legend.Name)
        Assert.Equal("Online Data", m_Host.Layers.Groups.ItemByHandle(legend.GroupHandle).Text)
        Dim first As MapWinGIS.Image = Imagery(m_Host, eros)
        Assert.Equal("EROS Online Dataset: 2 product(s)", m_Plugin.m_StatusBar.Text)
        ' The parcels (weight 2) lie over the elevation (weight 1), which fills the gap east of them.
        Using bmp As New Bitmap(first.Filename)
            ' Maps a map coordinate to a pixel: x is measured from xMin across the width, and y
            ' from yMax down the height, because bitmap rows run top-down. Example: with extents
            ' -111.96..-111.79 and 41.79..41.89, the point (-111.9, 41.85) lands at 0.06/0.17 ≈
            ' 35% of the width and 0.04/0.1 = 40% of the height.
            Dim px As Func(Of Double, Double, Color) = Function(x, y) bmp.GetPixel(CInt((x - first.Extents.xMin) / (first.Extents.xMax - first.Extents.xMin) * bmp.Width), CInt((first.Extents.yMax - y) / (first.Extents.yMax - first.Extents.yMin) * bmp.Height))
            Assert.Equal(Color.LightGreen.ToArgb(), px(-111.9, 41.85).ToArgb())
            ' Near the east edge (about 97% of the width) the parcels leave a gap, so this pixel
            ' comes from the elevation.
            Dim gap As Color = px(-111.795, 41.85)
            Assert.Equal(255, CInt(gap.A))
            ' One array comparison checks both G = R and B = R, meaning the pixel is grey.
            Assert.Equal({gap.R, gap.R}, {gap.G, gap.B})
        End Using
        ' The first hidden layer's handle is kept so the new image can be told apart from the old
        ' one after the view changes.
        Dim firstHandle As Integer = CInt(eros.m_Item.InvisibleLayersList(0))
        m_Host.View.Extents = View(-111.7, 41.6, -111.5, 41.7)
        ' Waiting for a different handle shows the image was replaced. Imagery then also waits for
        ' the download to finish.
        OnlineDataBrowseTests.WaitFor(Function() eros.m_Item.InvisibleLayersList.Count = 1 AndAlso CInt(eros.m_Item.InvisibleLayersList(0)) <> firstHandle)
        Dim second As MapWinGIS.Image = Imagery(m_Host, eros)
        ' The third argument is the precision, 6 decimal places. The new image starts at the new
        ' view's west and north edges.
        Assert.Equal(-111.7, second.Extents.xMin, 6)
        Assert.Equal(41.7, second.Extents.yMax, 6)
        ' The old image is removed from the host as well as from the item's list.
        Assert.False(m_Host.Layers.IsValidHandle(firstHandle))
    End Sub

    <Fact> Public Sub ErosLayerHoldsNoImageForAViewOutsideTheProducts()
        Dim eros As frmEROSDownloader = BrowseEros()
        Imagery(m_Host, eros)
        ' A view far from the sample products, so the index service finds no product for it.
        m_Host.View.Extents = View(10, 10, 11, 11)
        OnlineDataBrowseTests.WaitFor(Function() m_Plugin.m_StatusBar.Text = "EROS Online Dataset: no imagery for this view")
        Assert.Empty(eros.m_Item.InvisibleLayersList)
        ' The legend layer stays even though it holds no image.
        Assert.True(m_Host.Layers.IsValidHandle(eros.m_Item.mwLayerHandle))
    End Sub

    <Fact> Public Sub AFaultOfTheIndexServiceGoesToTheErrorLogAndLeavesNoImage()
        ' With this projection the index service answers with a fault. The test expects the
        ' fault's message to appear in the error log.
        m_Host.Project.ProjectProjection = m_Plugin.Comm.FindProj4("EPSG:32612")
        Dim eros As frmEROSDownloader = BrowseEros()
        Dim log As Control = m_Plugin.form_ErrorLog.Controls.Find("TextBox1", True)(0)
        OnlineDataBrowseTests.WaitFor(Function() log.Text.Contains("EPSG 32612 is not supported"))
        Assert.Empty(eros.m_Item.InvisibleLayersList)
    End Sub

    <Fact> Public Sub RemovingTheErosLayerHaltsItAndRemovesItsImage()
        Dim eros As frmEROSDownloader = BrowseEros()
        Imagery(m_Host, eros)
        ' The handle is read before removal, because the item is cleared afterwards.
        Dim hidden As Integer = CInt(eros.m_Item.InvisibleLayersList(0))
        m_Host.Layers.Remove(eros.m_Item.mwLayerHandle)
        Assert.Null(m_Plugin.EROSItem)
        Assert.False(m_Host.Layers.IsValidHandle(hidden))
    End Sub

    <Fact> Public Sub ProjectSavedAndOpenedAgainRestoresTheErosLayer()
        Imagery(m_Host, BrowseEros())
        ' The GUID in "N" form gives a unique file name of hex digits without hyphens.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "odp-eros-" & Guid.NewGuid().ToString("N") & ".hostprj")
        m_Host.SaveProject(file)
        Dim host2 As New Host.MainForm(), plugin2 As New clsODPMWInterface()
        host2.StartPlugin(plugin2)
        ' The second host gets the same view before opening, so the restored layer fetches imagery
        ' starting at xMin -111.96.
        host2.View.Extents = View(-111.96, 41.79, -111.79, 41.89)
        Try
            ' Any modal window shown while the project opens is closed; the titles are not
            ' checked.
            OnlineDataTests.Answering(Sub() host2.OpenProject(file), OnlineDataTests.Dismiss(New List(Of String)))
            Assert.NotNull(plugin2.EROSItem)
            Dim layer As MapWindow.Interfaces.Layer = host2.Layers.Item(plugin2.EROSItem.m_Item.mwLayerHandle)
            Assert.Equal("EROS Online Dataset", layer.Name)
            Assert.Equal("Online Data", host2.Layers.Groups.ItemByHandle(layer.GroupHandle).Text)
            Assert.Equal(-111.96, Imagery(host2, plugin2.EROSItem).Extents.xMin, 6)
        Finally
            ' This runs even when an assertion fails, so the second host never outlives the test.
            ' The first host is closed by Dispose.
            OnlineDataBrowseTests.Settle(plugin2)
            host2.Close()
        End Try
    End Sub
End Class
