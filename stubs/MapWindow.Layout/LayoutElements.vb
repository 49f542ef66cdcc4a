' Stand-in for the layout library's elements (MapWindow.Layout.Elements) and the envelope of a map
' element (MapWindow.Geometries.Envelope). An element is a named box on the page, in hundredths of
' an inch; the layout control draws it as an outline with its caption.
Namespace MapWindow.Geometries
    Public Class Envelope
        Private ReadOnly m_MinX, m_MaxX, m_MinY, m_MaxY As Double

        Public Sub New(ByVal MinX As Double, ByVal MaxX As Double, ByVal MinY As Double, ByVal MaxY As Double)
            m_MinX = MinX : m_MaxX = MaxX : m_MinY = MinY : m_MaxY = MaxY
        End Sub

        Public ReadOnly Property MinX() As Double
            Get
                Return m_MinX
            End Get
        End Property
        Public ReadOnly Property MaxX() As Double
            Get
                Return m_MaxX
            End Get
        End Property
        Public ReadOnly Property MinY() As Double
            Get
                Return m_MinY
            End Get
        End Property
        Public ReadOnly Property MaxY() As Double
            Get
                Return m_MaxY
            End Get
        End Property
    End Class
End Namespace

Namespace MapWindow.Layout.Elements
    Public Class LayoutElement
        Public Property Name As String = ""
        Public Property Rectangle As System.Drawing.RectangleF
        ''' <summary>The control that shows the element; it is redrawn when the element changes.</summary>
        Friend Owner As System.Windows.Forms.Control

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        ''' <summary>The text drawn in the element's box.</summary>
        Protected Friend Overridable Function Caption() As String
            Return Name
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class LayoutText
        Inherits LayoutElement
        Private m_Text As String = ""

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
                Changed()
            End Set
        End Property

        Protected Friend Overrides Function Caption() As String
            Return m_Text
        End Function
    End Class

    ''' <summary>A map on the page; its envelope is the map area it shows. The layout file sets it.</summary>
    Public Class LayoutMap
        Inherits LayoutElement
        Protected Friend m_Envelope As New MapWindow.Geometries.Envelope(0, 0, 0, 0)

        Public ReadOnly Property Envelope() As MapWindow.Geometries.Envelope
            Get
                Return m_Envelope
            End Get
        End Property

        Protected Friend Overrides Function Caption() As String
            Dim e As MapWindow.Geometries.Envelope = m_Envelope
            Return String.Format("{0}{1}X {2:G6} to {3:G6}{1}Y {4:G6} to {5:G6}", Name, vbCrLf, e.MinX, e.MaxX, e.MinY, e.MaxY)
        End Function
    End Class
End Namespace
