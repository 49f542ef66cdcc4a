''' <summary>
''' A map element of a layout whose envelope (the map area it shows) can be set, as the atlas
''' generator does for each shape.
''' </summary>
Public Class LayoutMapMW4
    Inherits MapWindow.Layout.Elements.LayoutMap

    Public Shadows Property Envelope() As MapWindow.Geometries.Envelope
        Get
            Return m_Envelope
        End Get
        Set(ByVal value As MapWindow.Geometries.Envelope)
            m_Envelope = value
            Changed()
        End Set
    End Property
End Class
