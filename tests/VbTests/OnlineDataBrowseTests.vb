Imports OnlineDataPlugin

' 009_OnlineDataPlugin's Browse Catalog and fetchers, driven through the stand-in host against the
' online services' stand-in (stubs/OgcServer) on a free loopback port.
Partial Public Class OnlineDataBrowseTests
    Implements IDisposable

    Private ReadOnly m_Server As New OgcServer.OgcServer(0, IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(OgcServer.OgcServer).Assembly.CodeBase).LocalPath), "data"))
    Friend ReadOnly m_Host As New Host.MainForm()
    Friend ReadOnly m_Plugin As New clsODPMWInterface()

    Public Sub New()
        m_Server.Start()
        m_Host.StartPlugin(m_Plugin)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Settle(m_Plugin)
        m_Host.Close()
        m_Server.Stop()
    End Sub

    ''' <summary>Opens Browse Catalog and reads the stand-in's layers as a service of the type.</summary>
    Friend Function Browse(ByVal Type As String) As frmBrowseCatalog
        m_Host.ItemClicked("mnuBrowseCatalog")
        Dim f As frmBrowseCatalog = m_Plugin.form_Browse
        f.Controls.Find("txtAddress", True)(0).Text = "http://127.0.0.1:" & m_Server.Port & "/ows"
        CType(f.Controls.Find("cmbType", True)(0), ComboBox).SelectedItem = [Enum].Parse(GetType(DataSourceType), Type)
        CType(f.Controls.Find("btnGetLayers", True)(0), Button).PerformClick()
        Return f
    End Function

    ''' <summary>Chooses the layer named Name in the form and adds it.</summary>
    Friend Function AddLayer(ByVal f As frmBrowseCatalog, ByVal Name As String) As clsLoadedItem
        CType(f.Controls.Find("lstLayers", True)(0), ListBox).SelectedIndex = f.CatalogItems.FindIndex(Function(c) c.Name = Name)
        CType(f.Controls.Find("btnAddLayer", True)(0), Button).PerformClick()
        Return m_Plugin.AddedItems.Cast(Of clsLoadedItem).Concat(m_Plugin.AddedItemsSB.Items.Cast(Of clsLoadedItem)).Last()
    End Function

    ''' <summary>Lets the fetchers' threads hand their results to the map until Done holds (at most 20 s).</summary>
    Friend Shared Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until Done() OrElse sw.ElapsedMilliseconds > 20000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(Done())
    End Sub

    ''' <summary>
    ''' Lets the plug-in's fetching threads end, answering their calls to the host's form, so that no
    ''' fetch outlives its test: one left waiting on that form would be answered in a later test's
    ''' pumping, or aborted when the test domain unloads.
    ''' </summary>
    Friend Shared Sub Settle(ByVal Plugin As clsODPMWInterface)
        Dim fetcherThread As Reflection.FieldInfo = GetType(clsDataFetcher).GetField("m_Thread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        WaitFor(Function() Not Plugin.AddedItems.Cast(Of clsLoadedItem).Where(Function(i) i.DataFetcher IsNot Nothing).Select(Function(i) CType(fetcherThread.GetValue(i.DataFetcher), Threading.Thread)) _
                    .Concat({Plugin.AddedItemsSB.rqThread, If(Plugin.EROSItem Is Nothing, Nothing, Plugin.EROSItem.downloadthread)}).Any(Function(t) t IsNot Nothing AndAlso t.IsAlive))
    End Sub

    Friend Function Hidden(ByVal Item As clsLoadedItem) As MapWindow.Interfaces.Layer
        Return m_Host.Layers.Item(CInt(Item.InvisibleLayersList(0)))
    End Function

    Friend Shared Function View(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) As MapWinGIS.Extents
        Dim e As New MapWinGIS.Extents
        e.SetBounds(xMin, yMin, 0, xMax, yMax, 0)
        Return e
    End Function

    <Fact> Public Sub WmsCapabilitiesAreListedAsCatalogItems()
        Dim items As List(Of clsCatalogItem) = Browse("WMS").CatalogItems
        Assert.Equal({"parcels", "elevation"}, items.Select(Function(c) c.Name))
        Dim parcels As clsCatalogItem = items(0), elevation As clsCatalogItem = items(1)
        Assert.Equal(OnlineDataType.OGCWMS, parcels.DataType)
        Assert.Equal("Parcels", parcels.Title)
        Assert.Equal("4 shapes with the fields NAME, PARCEL_ID.", parcels.Abstract)
        Assert.Equal("http://127.0.0.1:" & m_Server.Port & "/ows", parcels.ResourceLink)
        ' The SRS given by the enclosing layer too is listed once.
        Assert.Equal({"EPSG:4326"}, parcels.SupportedSRSes.Cast(Of String))
        Assert.Equal({-111.95, 41.65, -111.52, 41.88}, {parcels.BoundingBox.MinX, parcels.BoundingBox.MinY, parcels.BoundingBox.MaxX, parcels.BoundingBox.MaxY})
        Assert.Equal({0.0, 0.0}, {parcels.ScaleHintMin, parcels.ScaleHintMax})
        Assert.Equal(0.005, elevation.ScaleHintMin, 9)
        Assert.Equal(5.0, elevation.ScaleHintMax, 9)
    End Sub

    <Fact> Public Sub WmsLayerGetsAnImageOfTheViewAndANewOneWhenTheExtentsChange()
        Dim item As clsLoadedItem = AddLayer(Browse("WMS"), "parcels")
        WaitFor(Function() item.InvisibleLayersList.Count = 1)
        Dim first As MapWindow.Interfaces.Layer = Hidden(item)
        Assert.Equal(MapWindow.Interfaces.eLayerType.Image, first.LayerType)
        Assert.Equal("Loaded", m_Plugin.AddedItemsSB.Status(item))
        ' The first layer on an empty map brings the view to the layer's box.
        Assert.Equal(-111.95, m_Host.View.Extents.xMin, 6)
        m_Host.View.Extents = View(-111.96, 41.79, -111.79, 41.89)
        WaitFor(Function() Hidden(item).Handle <> first.Handle)
        Assert.False(IO.File.Exists(first.FileName))
        Dim img As MapWinGIS.Image = Hidden(item).GetObject()
        Assert.Equal(-111.96, img.Extents.xMin, 6)
        Assert.Equal(41.89, img.Extents.yMax, 6)
        ' North Field is drawn where it lies in the new view, and the gap east of it is left clear.
        Using bmp As New Bitmap(img.Filename)
            Dim px As Func(Of Double, Double, Color) = Function(x, y) bmp.GetPixel(CInt((x - img.Extents.xMin) / (img.Extents.xMax - img.Extents.xMin) * bmp.Width), CInt((img.Extents.yMax - y) / (img.Extents.yMax - img.Extents.yMin) * bmp.Height))
            Assert.Equal(Color.LightGreen.ToArgb(), px(-111.9, 41.85).ToArgb())
            Assert.Equal(0, px(-111.795, 41.85).A)
        End Using
    End Sub

    <Fact> Public Sub AFetchAbortedAsTheHostClosesCallsNoFormAndEnds()
        ' At the host's exit Mono aborts the fetching thread, which waits on the host's form that no
        ' longer answers (this thread does not pump): the error it then reports must not wait on a form too.
        Dim item As clsLoadedItem = AddLayer(Browse("WMS"), "parcels")
        Dim fetcher As Threading.Thread = m_Plugin.AddedItemsSB.rqThread
        Assert.True(Threading.SpinWait.SpinUntil(Function() CStr(m_Plugin.AddedItemsSB.Status(item)) = "Fetching", 5000))
        fetcher.Abort()
        Assert.True(fetcher.Join(5000))
    End Sub

    <Fact> Public Sub GetFeatureInfoWmsAtAFeatureReturnsItsAttributes()
        Dim item As clsLoadedItem = AddLayer(Browse("WMS"), "parcels")
        WaitFor(Function() item.GetMapRequest <> "")
        Dim x, y As Double
        m_Host.View.ProjToPixel(-111.6, 41.68, x, y)
        Assert.Equal("NAME=Orchard|PARCEL_ID=4|", m_Plugin.TestGetFeatureInfoWMS(item.GetMapRequest, CInt(x), CInt(y)))
        m_Host.View.ProjToPixel(-111.79, 41.7, x, y)
        Assert.Equal("Error: No feature found.", m_Plugin.TestGetFeatureInfoWMS(item.GetMapRequest, CInt(x), CInt(y)))
    End Sub

    <Fact> Public Sub WfsLayerBecomesAShapefileLayerWithEachFeatureOnce()
        Dim item As clsLoadedItem = AddLayer(Browse("WFS"), "parcels")
        WaitFor(Function() item.DataFetcher.Status.StartsWith("Loaded"))
        ' The features that cross the tiles' edges come in more than one tile.
        Assert.Equal("Loaded: 4 features", item.DataFetcher.Status)
        Assert.Equal(MapWindow.Interfaces.eLayerType.PolygonShapefile, Hidden(item).LayerType)
        Dim sf As MapWinGIS.Shapefile = Hidden(item).GetObject()
        Assert.Equal("NAME", sf.Field(0).Name)
        Assert.Equal({"North Field", "South Field", "East Pasture", "Orchard"}.OrderBy(Function(s) s), Enumerable.Range(0, sf.NumShapes).Select(Function(i) CStr(sf.CellValue(0, i)).Trim()).OrderBy(Function(s) s))
        Assert.Equal(-111.52, sf.Extents.xMax, 6)
        Assert.Equal("Online Data", m_Host.Layers.Groups.ItemByHandle(m_Host.Layers.Item(item.mwLayerHandle).GroupHandle).Text)
    End Sub

    <Fact> Public Sub WcsCoverageBecomesAGridLayerOfTheService()
        Dim item As clsLoadedItem = AddLayer(Browse("WCS"), "elevation")
        WaitFor(Function() item.DataFetcher.Status = "Loaded")
        Dim lines() As String = IO.File.ReadAllLines(Hidden(item).FileName)
        Assert.Equal(MapWindow.Interfaces.eLayerType.Grid, Hidden(item).LayerType)
        Assert.Equal("xllcorner -112", lines(2))
        Assert.StartsWith("1949 ", lines(6))
    End Sub

    <Fact> Public Sub ArcXmlFeatureLayerTakesTheServiceBoxAndBecomesAShapefileLayer()
        Dim f As frmBrowseCatalog = Browse("ArcXML")
        Assert.Equal({"ArcXMLFeature", "ArcXMLImage"}, f.CatalogItems.Select(Function(c) c.DataType.ToString))
        WaitFor(Function() f.CatalogItems.All(Function(c) c.BoundingBox IsNot Nothing))
        Assert.Equal({-112.0, 41.9}, {f.CatalogItems(0).BoundingBox.MinX, f.CatalogItems(0).BoundingBox.MaxY})
        Dim item As clsLoadedItem = AddLayer(f, "parcels")
        Assert.Equal(0, item.CatalogItem.ArcXMLFeatID)
        WaitFor(Function() item.DataFetcher.Status.StartsWith("Loaded"))
        Assert.Equal("Loaded: 4 features", item.DataFetcher.Status)
        Assert.Equal(4, CType(Hidden(item).GetObject(), MapWinGIS.Shapefile).NumShapes)
    End Sub
End Class
