' Stand-in for the host application's zoom tools: the View menu zooms in and out by half about the
' view's centre, through IMapWin.View, so the plug-ins hear MapExtentsChanged. Its Identify item is
' in HostTools.vb.
Partial Public Class MainForm
    Private Function ViewMenu() As ToolStripMenuItem
        Dim mnuView As New ToolStripMenuItem("&View")
        mnuView.DropDownItems.Add(New ToolStripMenuItem("Zoom &In", Nothing, Sub() Zoom(0.5), Keys.Control Or Keys.Oemplus))
        mnuView.DropDownItems.Add(New ToolStripMenuItem("Zoom &Out", Nothing, Sub() Zoom(2), Keys.Control Or Keys.OemMinus))
        mnuView.DropDownItems.Add("&Identify", Nothing, AddressOf Identify_Click)
        Return mnuView
    End Function

    Private Sub Zoom(ByVal Factor As Double)
        Dim e As MapWinGIS.Extents = m_View.Extents, z As New MapWinGIS.Extents
        Dim cx As Double = (e.xMin + e.xMax) / 2, cy As Double = (e.yMin + e.yMax) / 2
        Dim hw As Double = (e.xMax - e.xMin) * Factor / 2, hh As Double = (e.yMax - e.yMin) * Factor / 2
        z.SetBounds(cx - hw, cy - hh, 0, cx + hw, cy + hh, 0)
        m_View.Extents = z
    End Sub
End Class
