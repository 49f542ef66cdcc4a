' Stand-in for the host's legend library (LegendControl): a group of layers in the legend. The host
' keeps the handles of the group's layers, in legend order, in Layers.
Namespace LegendControl
    Public Class Group
        Private ReadOnly m_Handle As Integer
        Public Property Text As String
        Public ReadOnly Layers As New List(Of Integer)

        Public Sub New(ByVal Handle As Integer, ByVal Text As String)
            m_Handle = Handle
            Me.Text = Text
        End Sub

        Public ReadOnly Property Handle() As Integer
            Get
                Return m_Handle
            End Get
        End Property

        Public ReadOnly Property LayerCount() As Integer
            Get
                Return Layers.Count
            End Get
        End Property
    End Class
End Namespace
