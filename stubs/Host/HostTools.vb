' Stand-in for the host map application's legend check boxes, identify tool, print, group removal and
' legend editor, as far as they tell the plug-ins through messages (009_OnlineDataPlugin's Message):
' "LayerCheckboxClicked" and "LayerVisibleChanged", "Identifier_Clicked_WMS", "PrintODPLayer%...",
' "GroupRemoved" and "LegendEditorClosed". The plug-ins' answers, "ODP_Identifier_Data_Return" and
' "PrintODPLayer%OK" or "PrintODPLayer%Failed%", come back through BroadcastMessage.
Imports MapWindow.Interfaces

Partial Public Class MainForm
    Private m_Identify As Boolean
    ''' <summary>The plug-ins' answer to the last print: "PrintODPLayer%OK", "PrintODPLayer%Failed%..." or "" (none).</summary>
    Public PrintAnswer As String = ""

    ''' <summary>The host's part of a broadcast: an identify result is shown, a print's answer kept.</summary>
    Friend Sub Hear(ByVal Message As String)
        If Message.StartsWith("ODP_Identifier_Data_Return ") Then MessageBox.Show(Me, Message.Substring(27), "Identify")
        If Message.StartsWith("PrintODPLayer%OK") OrElse Message.StartsWith("PrintODPLayer%Failed%") Then PrintAnswer = Message
    End Sub

    ''' <summary>A legend check box changed: once it has, the layer is shown or hidden and the plug-ins are told.</summary>
    Private Sub LayerList_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
        Dim l As HostLayer = CType(LayerList.Items(e.Index), HostLayer), shown As Boolean = (e.NewValue = CheckState.Checked)
        If l.Visible = shown Then Return
        BeginInvoke(New Action(Sub()
                                   If l.Visible = shown OrElse Not m_Layers.IsValidHandle(l.Handle) Then Return
                                   l.Visible = shown
                                   m_Plugins.BroadcastMessage("LayerCheckboxClicked " & shown & " Handle=" & l.Handle)
                                   m_Plugins.BroadcastMessage("LayerVisibleChanged " & shown & " Handle=" & l.Handle)
                               End Sub))
    End Sub

    ''' <summary>View > Identify: the next click on the map is told to the plug-ins.</summary>
    Private Sub Identify_Click(ByVal sender As Object, ByVal e As EventArgs)
        m_Identify = True
        Map.Cursor = Cursors.Help
    End Sub

    Private Sub Map_IdentifyUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not m_Identify OrElse e.Button <> MouseButtons.Left Then Return
        m_Identify = False
        Map.Cursor = Cursors.Default
        m_Plugins.BroadcastMessage("Identifier_Clicked_WMS " & e.X & " " & e.Y)
    End Sub

    ''' <summary>
    ''' File > Print: the map control takes the printable size of the default printer's page (in its
    ''' hundredths of an inch) while the plug-ins fetch for it and while it draws the view's extents on
    ''' one page; a plug-in's failure is shown instead.
    ''' </summary>
    Private Sub Print_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using doc As New Printing.PrintDocument() With {.PrintController = New Printing.StandardPrintController()}
            Dim ps As Printing.PageSettings = doc.DefaultPageSettings, ext As MapWinGIS.Extents = Map.Extents
            Map.Dock = DockStyle.None
            Map.Size = Size.Round(ps.PrintableArea.Size)
            ' Mono leaves the printable area empty: the paper less its hard margins stands for it.
            If Map.Width = 0 Then Map.Size = New Size(ps.PaperSize.Width - 2 * CInt(ps.HardMarginX), ps.PaperSize.Height - 2 * CInt(ps.HardMarginY))
            Try
                PrintAnswer = ""
                m_Plugins.BroadcastMessage(String.Format("PrintODPLayer%xMax{0}%xMin{1}%yMax{2}%yMin{3}%xRes{4}%yRes{5}", ext.xMax, ext.xMin, ext.yMax, ext.yMin, Map.Width, Map.Height))
                If PrintAnswer.StartsWith("PrintODPLayer%Failed%") Then
                    MessageBox.Show(Me, PrintAnswer.Substring(21), "Print")
                Else
                    AddHandler doc.PrintPage, Sub(s, p) Map.Draw(p.Graphics)
                    doc.Print()
                End If
            Finally
                Map.Dock = DockStyle.Fill
                Map.Invalidate()
            End Try
        End Using
    End Sub

    ''' <summary>File > Remove Group: the current layer's group goes with its layers, each removed as Remove Layer does.</summary>
    Private Sub RemoveGroup_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim g As LegendControl.Group = CType(m_Layers.Groups, HostGroups).Holding(m_Layers.CurrentLayer)
        If g Is Nothing Then Return
        For Each h As Integer In g.Layers.ToArray()
            If m_Layers.IsValidHandle(h) Then m_Layers.Remove(h)
        Next
        m_Layers.Groups.Remove(g.Handle)
        m_Plugins.BroadcastMessage("GroupRemoved Name=" & g.Text)
    End Sub

    ''' <summary>File > Layer Properties: the current layer's display settings in a property grid.</summary>
    Private Sub LayerProperties_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l As Layer = m_Layers.Item(m_Layers.CurrentLayer)
        If l Is Nothing Then Return
        Using f As New Form() With {.Text = "Layer Properties: " & l.Name, .Size = New Size(360, 300)}, grid As New PropertyGrid() With {.Dock = DockStyle.Fill}
            ' Mono's grid takes other browsable attributes only once it holds its own, which the first read makes.
            If grid.BrowsableAttributes.Count > 0 Then grid.BrowsableAttributes = New ComponentModel.AttributeCollection(New ComponentModel.CategoryAttribute("Display"))
            grid.SelectedObject = l
            f.CancelButton = New Button() With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}
            f.Controls.AddRange({grid, CType(f.CancelButton, Control)})
            f.ShowDialog(Me)
        End Using
        Map.Invalidate()
        m_Plugins.BroadcastMessage("LegendEditorClosed")
    End Sub
End Class
