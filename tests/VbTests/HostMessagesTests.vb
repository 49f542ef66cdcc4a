Imports OnlineDataPlugin

' The stand-in host's legend check boxes, Identify, Print, Remove Group and Layer Properties, as
' 009_OnlineDataPlugin hears of them, against the online services' stand-in (stubs/OgcServer).
Public Class HostMessagesTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance builds its own OnlineDataBrowseTests, whose constructor starts the
    ''' OGC server and the plug-in in a new host, so every test here begins with an empty map and
    ''' plug-in.
    ''' </summary>
    Private ReadOnly m_Online As New OnlineDataBrowseTests()
    ''' <summary>
    ''' This must stay below m_Online: field initialisers run in declaration order, so moving it
    ''' above would read m_Online while it is still Nothing.
    ''' </summary>
    Private ReadOnly m_Host As Host.MainForm = m_Online.m_Host

    ''' <summary>
    ''' Delegating to m_Online settles the plug-in's fetch threads before the host closes and the
    ''' server stops, so no fetch from this test runs on into the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Online.Dispose()
    End Sub

    ''' <summary>The stand-in's WMS parcels as an online layer, once its image is on the map and no other is asked for; it is the current layer.</summary>
    Private Function Parcels() As clsLoadedItem
        ' The item is the last one across AddedItems and AddedItemsSB, which is the layer just
        ' added.
        Dim item As clsLoadedItem = m_Online.AddLayer(m_Online.Browse("WMS"), "parcels")
        ' A count of 1 means the first GetMap image has arrived and sits as the hidden layer
        ' behind the online layer.
        OnlineDataBrowseTests.WaitFor(Function() item.InvisibleLayersList.Count = 1)
        ' Settle waits until no fetch thread is alive, so later steps start from a finished fetch
        ' and not one still in flight.
        OnlineDataBrowseTests.Settle(m_Online.m_Plugin)
        ' Menu commands such as Remove Group, Print and Layer Properties act on the current layer,
        ' so it is set to the online layer.
        m_Host.Layers.CurrentLayer = item.mwLayerHandle
        Return item
    End Function

    ''' <summary>Clicks the host's menu item with this text (its access key left out).</summary>
    Private Sub Menu(ByVal Text As String)
        ' Only the direct drop-down items of each top-level menu are searched, and First throws if
        ' none matches. Stripping "&" lets a caption such as "&Identify" match "Identify".
        m_Host.MenuBar.Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(i) i.Text.Replace("&", "") = Text).PerformClick()
    End Sub

    <Fact> Public Sub UncheckingAWmsLayerHidesItsImageAndCheckingItFetchesOneForTheView()
        ' first is the image layer shown for the online layer, before any change of view.
        Dim item As clsLoadedItem = Parcels(), first As MapWindow.Interfaces.Layer = m_Online.Hidden(item)
        ' The image layer is hidden from the legend: only the online layer has a check box.
        Assert.Equal({m_Host.Layers(item.mwLayerHandle)}, m_Host.LayerList.Items.Cast(Of Object))
        ' Index 0 is the online layer's box, since it is the only entry in the list.
        m_Host.LayerList.SetItemChecked(0, False)
        OnlineDataBrowseTests.WaitFor(Function() Not first.Visible)
        Assert.False(m_Host.Map.LayerVisible(first.Handle))
        ' The view changes while the layer is unchecked. The status check below expects no new
        ' fetch to start for a hidden layer.
        m_Host.View.Extents = OnlineDataBrowseTests.View(-111.96, 41.79, -111.79, 41.89)
        Assert.Equal("Loaded", m_Online.m_Plugin.AddedItemsSB.Status(item))
        m_Host.LayerList.SetItemChecked(0, True)
        ' A new hidden-layer handle shows that re-checking brought a fresh image.
        OnlineDataBrowseTests.WaitFor(Function() m_Online.Hidden(item).Handle <> first.Handle)
        Dim shown As MapWindow.Interfaces.Layer = m_Online.Hidden(item)
        Assert.True(m_Host.Map.LayerVisible(shown.Handle))
        ' The new image's xMin equals the view set while the layer was unchecked, to 6 decimals,
        ' so the fetch used the current view rather than the one held before hiding.
        Assert.Equal(-111.96, CType(shown.GetObject(), MapWinGIS.Image).Extents.xMin, 6)
    End Sub

    <Fact> Public Sub IdentifyOnAWmsLayerShowsTheParcelsAttributesOrAnErrorForAPlainTextReply()
        Dim item As clsLoadedItem = Parcels()
        Dim x, y As Double
        ' ProjToPixel turns the map point, which lies in Orchard, into the map control's pixel x
        ' and y. Those pixels are used for both clicks below.
        m_Host.View.ProjToPixel(-111.6, 41.68, x, y)
        Menu("Identify")
        ' A left-button mouse-up at that pixel is raised on the map while Identify is the chosen
        ' tool. The returned text is what the identify produced.
        Dim shown As String = PhotoViewerTests.Drive(Sub() PhotoViewerLocationTests.Raise(m_Host.Map, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0)))
        Assert.StartsWith("Identify: NAME=Orchard|PARCEL_ID=4| ", shown)

        ' A service that answers GetFeatureInfo in plain text, as many do by default.
        Dim plain As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        plain.Start()
        ' The thread answers a single connection. It reads up to 8192 bytes of the request without
        ' parsing them, then replies. As a background thread it cannot keep the test process alive
        ' if no request ever comes.
        Dim answer As New Threading.Thread(Sub()
                                               Using c As Net.Sockets.TcpClient = plain.AcceptTcpClient(), s As Net.Sockets.NetworkStream = c.GetStream()
                                                   s.Read(New Byte(8191) {}, 0, 8192)
                                                   Dim body As String = "NAME = Orchard" & vbCrLf
                                                   ' Content-Length uses body.Length, which equals the
                                                   ' byte count only because the encoding is ASCII:
                                                   ' "NAME = Orchard" plus CRLF is 16 characters and 16
                                                   ' bytes.
                                                   Dim reply() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                                                   s.Write(reply, 0, reply.Length)
                                               End Using
                                           End Sub) With {.IsBackground = True}
        answer.Start()
        item.GetMapRequest = Text.RegularExpressions.Regex.Replace(item.GetMapRequest, "^http://127\.0\.0\.1:\d+/", "http://127.0.0.1:" & CType(plain.LocalEndpoint, Net.IPEndPoint).Port & "/")
        Menu("Identify")
        shown = PhotoViewerTests.Drive(Sub() PhotoViewerLocationTests.Raise(m_Host.Map, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0)))
        ' The listener is stopped only after the identify has returned, so the reply is never cut
        ' off.
        plain.Stop()
        Assert.StartsWith("Identify: Error Getting Feature Information ", shown)
    End Sub

    <Fact> Public Sub PrintAsksTheServiceForAnImageOfThePageAndThePluginAnswersOk()
        ' PaperSize reports hundredths of an inch, so an A4 page gives 827 by 1169.
        Dim item As clsLoadedItem = Parcels(), page As Size
        ' The default printer (cups-pdf) prints all of its A4 page: 8.27 by 11.69 inches.
        Using doc As New Drawing.Printing.PrintDocument()
            page = New Size(doc.DefaultPageSettings.PaperSize.Width, doc.DefaultPageSettings.PaperSize.Height)
        End Using
        Menu("Print...")
        ' PrintAnswer holds the reply the host recorded from the plug-in for the print message.
        Assert.Equal("PrintODPLayer%OK", m_Host.PrintAnswer)
        Assert.Contains("&WIDTH=" & page.Width & "&HEIGHT=" & page.Height & "&", item.GetMapRequest)
        ' The fetched image file has one pixel per hundredth of an inch of the page. The Bitmap is
        ' disposed so the file is released.
        Using b As New Bitmap(CType(m_Online.Hidden(item).GetObject(), MapWinGIS.Image).Filename)
            Assert.Equal(page, b.Size)
        End Using
    End Sub

    <Fact> Public Sub RemoveGroupOnOnlineDataDropsThePluginsItemsForItsLayers()
        Dim wms As clsLoadedItem = Parcels()
        ' The WFS layer joins the same group, so Remove Group must drop both plug-in items.
        m_Online.AddLayer(m_Online.Browse("WFS"), "parcels")
        ' Adding the WFS layer may change the current layer, so it is set back to the WMS layer
        ' whose group is removed.
        m_Host.Layers.CurrentLayer = wms.mwLayerHandle
        Menu("Remove Group")
        Assert.Empty(m_Online.m_Plugin.AddedItems)
        Assert.Empty(m_Online.m_Plugin.AddedItemsSB.Items)
        ' Zero layers means the hidden image and shapefile layers went with the group, not only
        ' the visible online layers.
        Assert.Equal(0, m_Host.Layers.NumLayers)
        Assert.Equal(0, m_Host.Layers.Groups.Count)
    End Sub

    <Fact> Public Sub ALayerAboveAWmsLayerIsDrawnAfterItsNewImage()
        Dim wms As clsLoadedItem = Parcels()
        m_Online.AddLayer(m_Online.Browse("WFS"), "parcels")
        ' The WMS item is tracked in AddedItemsSB, which leaves the WFS item first in AddedItems.
        Dim wfs As clsLoadedItem = m_Online.m_Plugin.AddedItems(0)
        OnlineDataBrowseTests.WaitFor(Function() wfs.InvisibleLayersList.Count = 1)
        Dim first As Integer = m_Online.Hidden(wms).Handle
        ' The new view makes the WMS layer fetch a new image. That image enters the map as a new
        ' layer, and the check below expects it beneath the WFS layer's shapes.
        m_Host.View.Extents = OnlineDataBrowseTests.View(-111.96, 41.64, -111.51, 41.89)
        OnlineDataBrowseTests.WaitFor(Function() m_Online.Hidden(wms).Handle <> first)
        ' A higher LayerPosition is drawn later, so the WFS shapes stay on top of the replaced
        ' image.
        Assert.True(m_Host.Map.LayerPosition(m_Online.Hidden(wfs).Handle) > m_Host.Map.LayerPosition(m_Online.Hidden(wms).Handle))
    End Sub

    <Fact> Public Sub EnlargingTheMapFetchesAnImageOfItsNewSize()
        Dim item As clsLoadedItem = Parcels(), first As Integer = m_Online.Hidden(item).Handle
        ' Widening the host by 200 pixels widens the map control, which should trigger a fetch at
        ' the new size.
        m_Host.Width += 200
        OnlineDataBrowseTests.WaitFor(Function() m_Online.Hidden(item).Handle <> first)
        ' The WIDTH parameter must equal the map control's current width in pixels.
        Assert.Contains("&WIDTH=" & m_Host.Map.Width & "&", item.GetMapRequest)
    End Sub

    <Fact> Public Sub ClosingLayerPropertiesGivesTheWmsImageLayersTheTransparentColour()
        Dim item As clsLoadedItem = Parcels()
        ' The first action opens the Layer Properties form for the current layer. The second
        ' action edits it and closes it.
        OnlineDataTests.Answering(Sub() Menu("Layer Properties..."),
                                  Sub(f)
                                      ' The property grid's selected object is the online layer,
                                      ' not its hidden image layer.
                                      Dim l As MapWindow.Interfaces.Layer = f.Controls.OfType(Of PropertyGrid).Single().SelectedObject
                                      l.ImageTransparentColor = Color.LightGreen
                                      l.UseTransparentColor = True
                                      ' Closing the form is what passes the colour on to the
                                      ' hidden image layers.
                                      f.Close()
                                  End Sub)
        ' The image of a new view keeps the colour too.
        Dim first As Integer = m_Online.Hidden(item).Handle
        ' Each image after the first must keep the colour, so a new view forces a fresh image.
        m_Host.View.Extents = OnlineDataBrowseTests.View(-111.96, 41.64, -111.51, 41.89)
        OnlineDataBrowseTests.WaitFor(Function() m_Online.Hidden(item).Handle <> first)
        Dim image As MapWindow.Interfaces.Layer = m_Online.Hidden(item)
        Assert.True(image.UseTransparentColor)
        Assert.Equal(Color.LightGreen, image.ImageTransparentColor)
        ' The map leaves Orchard, drawn light green, clear.
        Dim x, y As Double
        m_Host.View.ProjToPixel(-111.6, 41.68, x, y)
        ' A new Bitmap is 32-bit ARGB and starts fully transparent. An alpha of 0 after drawing
        ' therefore means nothing opaque was painted at Orchard's pixel.
        Using b As New Bitmap(m_Host.Map.Width, m_Host.Map.Height), g As Graphics = Graphics.FromImage(b)
            m_Host.Map.Draw(g)
            Assert.Equal(0, b.GetPixel(CInt(x), CInt(y)).A)
        End Using
    End Sub
End Class
