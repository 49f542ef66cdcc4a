''' <summary>
''' Starts the mwTauDem plug-in in a new host for each test and checks what reaches the host. Its
''' About menu item opens a form showing the assembly's major, minor and revision numbers, and the
''' item is gone once the host closes. clsEventDispatch progress, sent through its MapWinGIS
''' callback or its own Progress method, fills the host's status bar and ClearProgress hides it.
''' </summary>
Public Class MwTauDemTests
    Private Shared Function HostWithTauDem() As Host.MainForm
        Dim host As New Host.MainForm()
        host.StartPlugin(New mwTauDem.clsTauDemPlugin())
        Return host
    End Function

    <Fact> Public Sub MenuItemShowsAboutWithPartVersionAndTerminateRemovesIt()
        Dim host As Host.MainForm = HostWithTauDem()
        Assert.NotNull(host.Menus("mnuTauDemAbout"))
        Dim about As Object = Nothing
        OnlineDataTests.Answering(Sub() host.ItemClicked("mnuTauDemAbout"), Sub(f)
                                                                             about = f
                                                                             f.Close()
                                                                         End Sub)
        Assert.NotNull(about)
        Dim v As Version = GetType(mwTauDem.clsTauDemPlugin).Assembly.GetName().Version
        ' The build number is left out. The label is expected as Major.Minor.Revision.
        Assert.Equal("Version " & v.Major & "." & v.Minor & "." & v.Revision, about.lblVersion.Text)
        host.Close()
        Assert.Null(host.Menus("mnuTauDemAbout"))
    End Sub

    <Fact> Public Sub CallbackAndPublicProgressReachHostStatusBar()
        Dim host As Host.MainForm = HostWithTauDem()
        Dim d As New mwTauDem.clsEventDispatch()
        ' The cast calls the object's ICallback implementation, not its public Progress method.
        CType(d, MapWinGIS.ICallback).Progress("k", 40, "Filling pits")
        Assert.True(host.StatusBar.ShowProgressBar)
        Assert.Equal(40, host.Progress.Value)
        Assert.Equal("Filling pits", host.Status.Panels(0).Text)
        d.Progress("k", 70, "Flow directions")
        Assert.Equal(70, host.Progress.Value)
        Assert.Equal("Flow directions", host.Status.Panels(0).Text)
        d.ClearProgress()
        Assert.False(host.StatusBar.ShowProgressBar)
        host.Close()
    End Sub
End Class
