Imports System.Xml
Imports System.Text

''' <summary>
''' Links and extensions that a GPX element may carry, kept as read and written back as text.
''' </summary>
Public Class clsGPXbase

    Private pExtensions As String = ""
    Private pLinks As New Generic.List(Of clsGPXlink)

    Public Sub New()
    End Sub

    ''' <summary>Keep the whole extensions node as it was read.</summary>
    Public Sub SetExtensions(ByVal aXML As XmlNode)
        pExtensions = aXML.OuterXml
    End Sub

    ''' <summary>Keep a link node: its href attribute and its text and type children.</summary>
    Public Sub AddLink(ByVal aXML As XmlNode)
        Dim lLink As New clsGPXlink
        For Each aNode As XmlAttribute In aXML.Attributes
            XMLfunctions.SetSomething(lLink, aNode.Name, aNode.InnerText)
        Next
        For Each xNode As XmlNode In aXML.ChildNodes
            XMLfunctions.SetSomething(lLink, xNode.Name, xNode.InnerText)
        Next
        pLinks.Add(lLink)
    End Sub

    Public ReadOnly Property extensionsString() As String
        Get
            If pExtensions.Length = 0 Then Return ""
            Return pExtensions & vbLf
        End Get
    End Property

    Public ReadOnly Property linkString() As String
        Get
            Dim lBuilder As New StringBuilder()
            For Each lLink As clsGPXlink In pLinks
                lBuilder.Append("<link href=" & Chr(34) & Security.SecurityElement.Escape(lLink.href) & Chr(34) & ">" & vbLf)
                lBuilder.Append(XMLfragment("text", lLink.text))
                lBuilder.Append(XMLfragment("type", lLink.type))
                lBuilder.Append("</link>" & vbLf)
            Next
            Return lBuilder.ToString()
        End Get
    End Property

End Class

''' <summary>One link element: href attribute, text and type children.</summary>
Public Class clsGPXlink
    Public href As String
    Public text As String
    Public [type] As String
End Class
