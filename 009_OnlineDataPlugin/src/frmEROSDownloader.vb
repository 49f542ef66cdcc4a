''' <summary>
''' The EROS imagery of the view, shown as the layer "EROS Online Dataset" (m_Item, in the group
''' "Online Data"). UpdateEROSImagery asks the EROS index service (the generated proxy
''' Index_Service_SOAP, at the address in My.Settings) for the WMS addresses of the products within
''' the view's box, downloads each one's image of the view, lays them over one another by weight, the
''' heaviest on top, and puts the result on the map as the layer's hidden image layer; where there is
''' no product the layer holds no image. The download runs on downloadthread; a view asked for while
''' it runs waits, tmrWaiting starting its download once the running one has ended.
''' </summary>
Public Class frmEROSDownloader
    Inherits System.Windows.Forms.Form

    Public m_Item As clsLoadedItem
    Public downloadthread As Threading.Thread
    Private m_MainPlugin As clsODPMWInterface
    ''' <summary>The newest view asked for and not yet fetched: minx, miny, maxx, maxy, width, height, EPSG code.</summary>
    Private m_Waiting() As String
    Private WithEvents tmrWaiting As New System.Windows.Forms.Timer With {.Interval = 250}
    ''' <summary>Set by Halt: the running download's imagery is not shown.</summary>
    Private m_Halted As Boolean

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
        m_MainPlugin = MainPlugin
        m_Item = New clsLoadedItem With {.FriendlyName = "EROS Online Dataset", .TargetGroup = "Online Data"}
    End Sub

    ''' <summary>Asks for the imagery of the view as the map shows it, first putting the layer on the map when it has none.</summary>
    Public Sub UpdateEROSImagery()
        If m_Item.mwLayerHandle = -1 Then
            ' A host that zooms to a first layer would ask for the imagery again while the layer has no handle yet.
            Dim ignoring As Boolean = m_MainPlugin.IgnoreExtentEvents
            m_MainPlugin.IgnoreExtentEvents = True
            Try
                clsScreenBasedFetcher.AddPlaceholderLayer(m_MainPlugin, m_Item)
                m_MainPlugin.m_MapWin.Layers.Item(m_Item.mwLayerHandle).MoveTo(0, m_MainPlugin.FindOrAddGroup(m_Item.TargetGroup))
            Finally
                m_MainPlugin.IgnoreExtentEvents = ignoring
            End Try
        End If
        m_Halted = False
        m_Waiting = clsScreenBasedFetcher.ViewRequest(m_MainPlugin).Concat({EPSG().ToString}).ToArray()
        StartWaitingDownload()
    End Sub

    ''' <summary>
    ''' The EPSG code of the project's coordinate system; a project without one takes EPSG:4326. One
    ''' that FindProj4 does not know gives 0, which the service refuses.
    ''' </summary>
    Private Function EPSG() As Integer
        Dim proj As MapWindow.Interfaces.Project = m_MainPlugin.m_MapWin.Project
        If proj.ProjectProjection = "" Then proj.ProjectProjection = m_MainPlugin.Comm.FindProj4("EPSG:4326")
        For Each code As Integer In New Integer() {4326, 4269, 3857}.Concat(Enumerable.Range(32601, 60)).Concat(Enumerable.Range(32701, 60)).Concat(Enumerable.Range(26901, 23))
            If m_MainPlugin.Comm.FindProj4("EPSG:" & code) = proj.ProjectProjection Then Return code
        Next
        Return 0
    End Function

    ''' <summary>Starts the download of the waiting view, or lets tmrWaiting try again while one runs.</summary>
    Private Sub StartWaitingDownload()
        If downloadthread IsNot Nothing AndAlso downloadthread.IsAlive Then
            tmrWaiting.Start()
            Exit Sub
        End If
        tmrWaiting.Stop()
        If m_Waiting Is Nothing Then Exit Sub
        Dim r() As String = m_Waiting
        m_Waiting = Nothing
        downloadthread = New Threading.Thread(Sub() Download(r)) With {.IsBackground = True}
        downloadthread.Start()
    End Sub

    Private Sub tmrWaiting_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWaiting.Tick
        StartWaitingDownload()
    End Sub

    ''' <summary>Starts the wait for the running download over, when a view is waiting.</summary>
    Public Sub ResetTimers()
        If tmrWaiting.Enabled Then
            tmrWaiting.Stop()
            tmrWaiting.Start()
        End If
    End Sub

    ''' <summary>Stops the fetching: the waiting view is dropped and the running download's imagery is not shown.</summary>
    Public Sub Halt()
        tmrWaiting.Stop()
        m_Waiting = Nothing
        m_Halted = True
    End Sub

    ''' <summary>On downloadthread: the imagery of the view r, handed to the map's thread.</summary>
    Private Sub Download(ByVal r() As String)
        Try
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim svc As New gov.usgs.cr.ags.Index_Service_SOAP()
            svc.Timeout = m_MainPlugin.ConfigOpts.ACTIONTIMEOUT
            If m_MainPlugin.Comm.Proxy() IsNot Nothing Then svc.Proxy = m_MainPlugin.Comm.Proxy()
            Dim products() As gov.usgs.cr.ags.WMSAttributes = svc.return_WMS_URLs(Double.Parse(r(0), ic), Double.Parse(r(1), ic), Double.Parse(r(2), ic), Double.Parse(r(3), ic), CInt(r(6)))
            Dim file As String = Nothing
            If products IsNot Nothing AndAlso products.Length > 0 Then
                Using bmp As New Bitmap(CInt(r(4)), CInt(r(5))), g As Graphics = Graphics.FromImage(bmp)
                    For Each p As gov.usgs.cr.ags.WMSAttributes In products.OrderBy(Function(a) a.weight)
                        Dim bytes() As Byte = m_MainPlugin.Comm.DownloadFileBytesNoPrg(p.wms_url & If(p.wms_url.Contains("?"), "&", "?") & "SRS=EPSG:" & r(6) & "&BBOX=" & String.Join(",", r, 0, 4) & "&WIDTH=" & r(4) & "&HEIGHT=" & r(5))
                        If bytes.Length > 0 AndAlso bytes(0) = AscW("<"c) Then Throw New Exception("Error Returned by Server: " & System.Text.Encoding.UTF8.GetString(bytes))
                        Using m As New IO.MemoryStream(bytes), img As Image = Image.FromStream(m)
                            g.DrawImage(img, New Rectangle(0, 0, bmp.Width, bmp.Height))
                        End Using
                    Next
                    file = clsODPMWInterface.GetTempFile() & ".png"
                    bmp.Save(file, System.Drawing.Imaging.ImageFormat.Png)
                End Using
                clsScreenBasedFetcher.WriteWorldFile(file, r)
            End If
            m_MainPlugin.m_MWForm.Invoke(New Action(Sub() ShowImagery(file, If(products Is Nothing, 0, products.Length))))
        Catch ex As Exception
            clsSafeInvokeHandler.Invoke(m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub

    ''' <summary>On the map's thread: File (Nothing where there is no product) becomes the layer's imagery.</summary>
    Private Sub ShowImagery(ByVal File As String, ByVal Products As Integer)
        Dim layers As MapWindow.Interfaces.Layers = m_MainPlugin.m_MapWin.Layers
        If m_Halted OrElse Not layers.IsValidHandle(m_Item.mwLayerHandle) Then Exit Sub
        If File Is Nothing Then
            m_MainPlugin.IgnoreRemovalEvents = True
            For Each h As Integer In m_Item.InvisibleLayersList
                If layers.IsValidHandle(h) Then layers.Remove(h)
            Next
            m_MainPlugin.IgnoreRemovalEvents = False
            m_Item.InvisibleLayersList.Clear()
            m_MainPlugin.m_StatusBar.Text = m_Item.FriendlyName & ": no imagery for this view"
        Else
            clsScreenBasedFetcher.ReplaceHiddenLayers(m_MainPlugin, m_Item, File)
            m_MainPlugin.m_StatusBar.Text = m_Item.FriendlyName & ": " & Products & " product(s)"
        End If
    End Sub
End Class
