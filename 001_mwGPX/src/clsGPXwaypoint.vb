Imports System.Xml
Imports System.Text

''' <summary>
''' Waypoint: one wpt, trkpt or rtept node with its position, its child elements, links,
''' extensions and a Groundspeak cache.
''' </summary>
Public Class clsGPXwaypoint
    Inherits clsGPXbase

    ''' <summary>
    ''' The element name as read, such as wpt, trkpt or rtept; AppendTo writes it back in both the
    ''' opening and closing tag, so a point is written as the same kind of element it was read from.
    ''' </summary>
    Private pTag As String

    ''' <summary>
    ''' Attributes and children are set by their names, as the cache does; links, extensions and
    ''' groundspeak:cache go to their own readers.
    ''' </summary>
    Public Sub New(ByVal aXML As XmlNode)
        pTag = aXML.Name
        ' On a GPX point these are lat and lon, so they arrive here by attribute name, while every
        ' other value below arrives as a child element.
        For Each aNode As XmlAttribute In aXML.Attributes
            XMLfunctions.SetSomething(Me, aNode.Name, aNode.InnerText)
        Next
        For Each xNode As XmlNode In aXML.ChildNodes
            ' Names are matched exactly, prefix included, so a cache element under any other
            ' prefix falls to Case Else; a second extensions or cache child replaces the first,
            ' while every link child is added.
            Select Case xNode.Name
                Case "extensions"
                    Me.SetExtensions(xNode)
                Case "link"
                    Me.AddLink(xNode)
                Case "groundspeak:cache"
                    cache = New clsGroundspeakCache(xNode)
                Case Else
                    XMLfunctions.SetSomething(Me, xNode.Name, xNode.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Doubles default to 0, so a point read without lat or lon is written back as lat="0" or
    ''' lon="0".
    ''' </summary>
    Public Property lat As Double
    Public Property lon As Double
    ''' <summary>
    ''' Kept as the text that was read, not parsed, so it is written back unchanged.
    ''' </summary>
    Public Property ele As String
    Public Property time As DateTime
    Public Property magvar As String
    Public Property geoidheight As String
    Public Property name As String
    Public Property cmt As String
    Public Property desc As String
    Public Property src As String
    Public Property sym As String
    Public Property [type] As String
    Public Property fix As String
    Public Property sat As String
    Public Property hdop As String
    Public Property vdop As String
    Public Property pdop As String
    Public Property ageofdgpsdata As String
    Public Property dgpsid As String
    Public Property cache As clsGroundspeakCache

    ''' <summary>Children are written in the order of the GPX schema, the cache last.</summary>
    Public Sub AppendTo(ByVal aBuilder As StringBuilder)
        ' Invariant culture keeps the decimal point a "." under any locale, so 52.5 is written as
        ' "52.5" and not as "52,5".
        aBuilder.Append("<" & pTag & " lat=" & Chr(34) & lat.ToString(Globalization.CultureInfo.InvariantCulture) & Chr(34) & _
                        " lon=" & Chr(34) & lon.ToString(Globalization.CultureInfo.InvariantCulture) & Chr(34) & ">" & vbLf)
        aBuilder.Append(XMLfragment("ele", ele))
        If time <> DateTime.MinValue Then aBuilder.Append(XMLfragment("time", timeZ(time)))
        aBuilder.Append(XMLfragment("magvar", magvar))
        aBuilder.Append(XMLfragment("geoidheight", geoidheight))
        aBuilder.Append(XMLfragment("name", name))
        aBuilder.Append(XMLfragment("cmt", cmt))
        aBuilder.Append(XMLfragment("desc", desc))
        aBuilder.Append(XMLfragment("src", src))
        ' Links go between src and sym, which is their place in the schema order.
        aBuilder.Append(Me.linkString)
        aBuilder.Append(XMLfragment("sym", sym))
        aBuilder.Append(XMLfragment("type", [type]))
        aBuilder.Append(XMLfragment("fix", fix))
        aBuilder.Append(XMLfragment("sat", sat))
        aBuilder.Append(XMLfragment("hdop", hdop))
        aBuilder.Append(XMLfragment("vdop", vdop))
        aBuilder.Append(XMLfragment("pdop", pdop))
        aBuilder.Append(XMLfragment("ageofdgpsdata", ageofdgpsdata))
        aBuilder.Append(XMLfragment("dgpsid", dgpsid))
        ' The kept extensions XML followed by a line feed, or nothing when no extensions were
        ' read.
        aBuilder.Append(Me.extensionsString)
        ' Written after the extensions, just before the closing tag.
        If cache IsNot Nothing Then aBuilder.Append(cache.ToString())
        aBuilder.Append("</" & pTag & ">" & vbLf)
    End Sub

End Class
