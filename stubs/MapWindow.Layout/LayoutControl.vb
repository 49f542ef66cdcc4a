' Stand-in for the layout library's page control (MapWindow.Layout.LayoutControl). It loads and
' saves layouts in a plain XML format of its own (sample.mwl beside this file), holds their
' elements and draws the printer's page with each element as an outlined box with its caption.
' No map is rendered. Format: <Layout> holding <Map>, <Text> and other elements, each with Name,
' X, Y, Width, Height (hundredths of an inch); a Map adds MinX, MaxX, MinY, MaxY, a Text adds Text.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports MapWindow.Layout.Elements

Namespace MapWindow.Layout
    Public Class LayoutControl
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly m_Elements As New List(Of LayoutElement)
        Private m_Zoom As Single = 1

        Public Property Filename As String = ""
        Public Property PrinterSettings As New PrinterSettings()
        Public Property DrawingQuality As SmoothingMode = SmoothingMode.HighQuality
        Public Property ShowMargin As Boolean
        Public Property MapPanMode As Boolean
        Public Property MapControl As Control
        Public Property LayoutDocToolStrip As ToolStrip
        Public Property LayoutInsertToolStrip As ToolStrip
        Public Property LayoutMapToolStrip As ToolStrip
        Public Property LayoutZoomToolStrip As ToolStrip
        Public Property LayoutMenuStrip As MenuStrip
        Public Property LayoutListBox As ListBox
        Public Property LayoutPropertyGrip As PropertyGrid

        Public Sub New()
            BackColor = SystemColors.AppWorkspace
            DoubleBuffered = True
        End Sub

        Public ReadOnly Property LayoutElements() As List(Of LayoutElement)
            Get
                Return m_Elements
            End Get
        End Property

        ''' <summary>Screen pixels per hundredth of an inch of the page.</summary>
        Public Property Zoom() As Single
            Get
                Return m_Zoom
            End Get
            Set(ByVal value As Single)
                m_Zoom = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The map elements of a loaded layout; a derived control makes its own kind.</summary>
        Protected Overridable Function CreateMap() As LayoutMap
            Return New LayoutMap()
        End Function

        ''' <summary>Reads a layout file. The format holds no paper settings, and the control keeps
        ''' no unsaved work to prompt for, so the two flags have nothing to act on here.</summary>
        Public Sub LoadLayout(ByVal FileName As String, ByVal LoadPaperSettings As Boolean, ByVal PromptSave As Boolean)
            Dim root As XElement = XDocument.Load(FileName).Root
            m_Elements.Clear()
            For Each x As XElement In root.Elements()
                Dim el As LayoutElement
                Select Case x.Name.LocalName
                    Case "Map"
                        Dim m As LayoutMap = CreateMap()
                        m.m_Envelope = New MapWindow.Geometries.Envelope(CDbl(x.Attribute("MinX")), CDbl(x.Attribute("MaxX")), CDbl(x.Attribute("MinY")), CDbl(x.Attribute("MaxY")))
                        el = m
                    Case "Text"
                        el = New LayoutText With {.Text = CStr(x.Attribute("Text"))}
                    Case Else
                        el = New LayoutElement
                End Select
                el.Name = CStr(x.Attribute("Name"))
                el.Rectangle = New RectangleF(CSng(x.Attribute("X")), CSng(x.Attribute("Y")), CSng(x.Attribute("Width")), CSng(x.Attribute("Height")))
                el.Owner = Me
                m_Elements.Add(el)
            Next
            Me.Filename = FileName
            Invalidate()
        End Sub

        ''' <summary>Writes the elements to a layout file; Filename stays the loaded one.</summary>
        Public Sub SaveLayout(ByVal FileName As String)
            Dim root As New XElement("Layout")
            For Each el As LayoutElement In m_Elements
                Dim r As RectangleF = el.Rectangle
                Dim x As New XElement(If(TypeOf el Is LayoutMap, "Map", If(TypeOf el Is LayoutText, "Text", "Element")),
                    New XAttribute("Name", el.Name), New XAttribute("X", r.X), New XAttribute("Y", r.Y),
                    New XAttribute("Width", r.Width), New XAttribute("Height", r.Height))
                If TypeOf el Is LayoutMap Then
                    Dim e As MapWindow.Geometries.Envelope = CType(el, LayoutMap).Envelope
                    x.Add(New XAttribute("MinX", e.MinX), New XAttribute("MaxX", e.MaxX), New XAttribute("MinY", e.MinY), New XAttribute("MaxY", e.MaxY))
                ElseIf TypeOf el Is LayoutText Then
                    x.Add(New XAttribute("Text", CType(el, LayoutText).Text))
                End If
                root.Add(x)
            Next
            root.Save(FileName)
        End Sub

        ''' <summary>The page in hundredths of an inch: the printer's paper, turned for landscape.</summary>
        Private Function PageSize() As SizeF
            Dim p As PageSettings = PrinterSettings.DefaultPageSettings
            If p.Landscape Then Return New SizeF(p.PaperSize.Height, p.PaperSize.Width)
            Return New SizeF(p.PaperSize.Width, p.PaperSize.Height)
        End Function

        ''' <summary>Sets the zoom so that the whole page fits the control.</summary>
        Public Sub ZoomFitToScreen()
            Dim page As SizeF = PageSize()
            Zoom = Math.Max(0.01F, Math.Min((ClientSize.Width - 20) / page.Width, (ClientSize.Height - 20) / page.Height))
        End Sub

        ''' <summary>A page rectangle in screen pixels, with the page centred in the control.</summary>
        Private Function ToScreen(ByVal r As RectangleF, ByVal page As SizeF) As RectangleF
            Dim ox As Single = Math.Max(0, (ClientSize.Width - page.Width * m_Zoom) / 2)
            Dim oy As Single = Math.Max(0, (ClientSize.Height - page.Height * m_Zoom) / 2)
            Return New RectangleF(ox + r.X * m_Zoom, oy + r.Y * m_Zoom, r.Width * m_Zoom, r.Height * m_Zoom)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = DrawingQuality
            Dim page As SizeF = PageSize()
            Dim p As RectangleF = ToScreen(New RectangleF(PointF.Empty, page), page)
            g.FillRectangle(Brushes.White, p)
            g.DrawRectangle(Pens.Black, p.X, p.Y, p.Width, p.Height)
            If ShowMargin Then
                Dim m As Margins = PrinterSettings.DefaultPageSettings.Margins
                Dim r As RectangleF = ToScreen(New RectangleF(m.Left, m.Top, page.Width - m.Left - m.Right, page.Height - m.Top - m.Bottom), page)
                Using dash As New Pen(Color.Gray) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(dash, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
            For Each el As LayoutElement In m_Elements
                Dim r As RectangleF = ToScreen(el.Rectangle, page)
                g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                g.DrawString(el.Caption(), Font, Brushes.Black, r)
            Next
        End Sub
    End Class
End Namespace
