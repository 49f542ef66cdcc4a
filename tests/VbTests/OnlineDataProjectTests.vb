Imports OnlineDataPlugin

' 009_OnlineDataPlugin's errors of a service and its projects, through the stand-in host and the
' online services' stand-in of OnlineDataBrowseTests.
Partial Public Class OnlineDataBrowseTests
    Private Function ErrorLog() As String
        Return m_Plugin.form_ErrorLog.Controls.Find("TextBox1", True)(0).Text
    End Function

    <Fact> Public Sub AServiceThatRefusesTheConnectionIsListedInTheErrorLog()
        ' With the server stopped, the connection to it is refused, and the log is expected to say
        ' so.
        m_Server.Stop()
        Browse("WMS")
        Assert.Contains("refused", ErrorLog())
    End Sub

    <Fact> Public Sub SaveOpenAndSaveAgainInOneHostKeepsTheOnlineLayersOnceInTheirGroup()
        AddLayer(Browse("WMS"), "parcels")
        AddLayer(Browse("WFS"), "parcels")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "odp-" & Guid.NewGuid().ToString("N") & ".hostprj")
        m_Host.SaveProject(file)
        ' The project is reopened in the same host that saved it, which already holds both layers.
        OnlineDataTests.Answering(Sub() m_Host.OpenProject(file), OnlineDataTests.Dismiss(New List(Of String)))
        ' Each online layer is listed once, in its group.
        Assert.Equal(2, m_Host.LayerList.Items.Count)
        Assert.All(m_Host.LayerList.Items.Cast(Of MapWindow.Interfaces.Layer), Sub(l) Assert.Equal("Online Data", m_Host.Layers.Groups.ItemByHandle(l.GroupHandle).Text))
        m_Host.SaveProject(file)
        Dim doc As New Xml.XmlDocument(), settings As New Xml.XmlDocument()
        doc.Load(file)
        ' The plug-in's settings are XML kept as text inside its Plugin element, so they are
        ' parsed as a second document.
        settings.LoadXml(doc.SelectSingleNode("//Plugin[@Key='OnlineDataPlugin.clsODPMWInterface']").InnerText)
        ' The stored items must be exactly these two data types, in this order.
        Assert.Equal({"OGCWFS", "OGCWMS"}, settings.SelectNodes("//CatalogItem/@DataType").Cast(Of Xml.XmlNode).Select(Function(a) a.Value))
        Assert.Equal("", ErrorLog())
    End Sub
End Class
