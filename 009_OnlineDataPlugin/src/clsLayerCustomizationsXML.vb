Imports System.Xml

''' <summary>
''' Writes a layer's display settings into a project's settings string: a LayerProps element with
''' the layer's name, visibility, colours and sizes, and its DynamicVisibility child element.
''' </summary>
Public Class clsLayerCustomizationsXML
    ''' <summary>
    ''' Doc creates the new elements, which end up under Parent; the project load step reads them
    ''' back.
    ''' </summary>
    Public Shared Sub SaveLayerCustomizations(ByVal Layer As MapWindow.Interfaces.Layer, ByVal Parent As XmlElement, ByVal Doc As XmlDocument, ByVal MainPlugin As clsODPMWInterface)
        ' The invariant culture keeps "." as the decimal sign whatever the user's locale.
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim props As XmlElement = Doc.CreateElement("LayerProps")
        props.SetAttribute("Name", Layer.Name)
        props.SetAttribute("Visible", Layer.Visible.ToString)
        props.SetAttribute("Expanded", Layer.Expanded.ToString)
        ' Colours are stored as HTML colour strings, which ColorTranslator can read back.
        props.SetAttribute("Color", ColorTranslator.ToHtml(Layer.Color))
        props.SetAttribute("OutlineColor", ColorTranslator.ToHtml(Layer.OutlineColor))
        props.SetAttribute("DrawFill", Layer.DrawFill.ToString)
        props.SetAttribute("LineOrPointSize", Layer.LineOrPointSize.ToString(ic))
        props.SetAttribute("LabelsVisible", Layer.LabelsVisible.ToString)
        props.SetAttribute("UseTransparentColor", Layer.UseTransparentColor.ToString)
        props.SetAttribute("ImageTransparentColor", ColorTranslator.ToHtml(Layer.ImageTransparentColor))

        ' UseDynamicVisibility is always written, even when the layer has no extents.
        Dim dyn As XmlElement = Doc.CreateElement("DynamicVisibility")
        dyn.SetAttribute("UseDynamicVisibility", Layer.UseDynamicVisibility.ToString)
        Dim ext As MapWinGIS.Extents = Layer.DynamicVisibilityExtents
        ' Without extents the element carries no bounds at all.
        If Not ext Is Nothing Then
            ' "R" keeps the full precision of each bound, so the same extents come back on load.
            dyn.SetAttribute("xMin", ext.xMin.ToString("R", ic))
            dyn.SetAttribute("yMin", ext.yMin.ToString("R", ic))
            dyn.SetAttribute("xMax", ext.xMax.ToString("R", ic))
            dyn.SetAttribute("yMax", ext.yMax.ToString("R", ic))
        End If
        props.AppendChild(dyn)
        ' The finished element is appended last, with its DynamicVisibility child already inside.
        Parent.AppendChild(props)
    End Sub
End Class
