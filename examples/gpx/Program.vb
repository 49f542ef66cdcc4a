Imports System.Text
Imports System.Xml
Imports mwGPX

''' <summary>Reads a GPX file's waypoints and track segments and prints them back as GPX.</summary>
Module Program
    Function Main(ByVal aArgs() As String) As Integer
        If aArgs.Length <> 1 Then
            Console.Error.WriteLine("usage: ./run example gpx FILE.gpx")
            Return 2
        End If
        Dim lDoc As New XmlDocument()
        lDoc.Load(aArgs(0))
        ' The root keeps the file's namespace declarations, so prefixed elements such as
        ' groundspeak:cache still parse.
        Dim lBuilder As New StringBuilder("<gpx")
        For Each lAttribute As XmlAttribute In lDoc.DocumentElement.Attributes
            lBuilder.Append(" " & lAttribute.OuterXml)
        Next
        lBuilder.Append(">" & vbLf)
        For Each lNode As XmlNode In lDoc.GetElementsByTagName("wpt")
            Dim lWaypoint As New clsGPXwaypoint(lNode)
            lWaypoint.AppendTo(lBuilder)
        Next
        lBuilder.Append("<trk>" & vbLf)
        For Each lNode As XmlNode In lDoc.GetElementsByTagName("trkseg")
            Dim lSegment As New clsGPXtracksegment(lNode)
            lSegment.AppendTo(lBuilder)
        Next
        lBuilder.Append("</trk>" & vbLf & "</gpx>")
        Console.WriteLine(lBuilder.ToString())
        Return 0
    End Function
End Module
