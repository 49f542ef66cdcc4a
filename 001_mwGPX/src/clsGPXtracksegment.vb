' Parses one GPX track segment element into track points plus extension and link data, and writes
' it back out as XML text. The constructor walks the element's children: trkpt children become
' clsGPXwaypoint objects, extensions and link go to the inherited helpers, and any other child
' name is matched by reflection to a public property of the same name. AppendTo streams the
' segment into a shared StringBuilder, and ToString wraps that call.
Imports System.Xml
Imports System.Text
Imports System.Reflection

Public Class clsGPXtracksegment
    Inherits clsGPXbase

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Any exception while handling one child is swallowed by the empty Catch, so the remaining
    ''' children are still read.
    ''' </summary>
    Public Sub New(ByVal aXML As XmlNode)
        For Each xNode As XmlNode In aXML.ChildNodes
            Try
                Select Case xNode.Name
                    Case "extensions"
                        Me.SetExtensions(xNode)
                    Case "link"
                        Me.AddLink(xNode)
                    Case "trkpt"
                        Me.trkptField.Add(New clsGPXwaypoint(xNode))
                    Case Else
                        ' A child such as <name> is stored only when a property with exactly that
                        ' name exists. Its InnerText is passed as a String, so a property of
                        ' another type makes SetValue throw, and that child is skipped.
                        Dim _PropertyInfo As System.Reflection.PropertyInfo = Me.GetType().GetProperty(xNode.Name)
                        If Not _PropertyInfo Is Nothing Then
                            _PropertyInfo.SetValue(Me, xNode.InnerText, Nothing)
                        End If
                End Select
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private trkptField As New System.Collections.Generic.List(Of clsGPXwaypoint)
    Public Property trkpt() As System.Collections.Generic.List(Of clsGPXwaypoint)
        Get
            Return Me.trkptField
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of clsGPXwaypoint))
            Me.trkptField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes extensions and links before the points, then each point appends its own XML to the
    ''' same builder in list order.
    ''' </summary>
    Public Sub AppendTo(ByVal aBuilder As StringBuilder)
        aBuilder.Append("<trkseg>" & vbLf)
        aBuilder.Append(Me.extensionsString)
        aBuilder.Append(Me.linkString)
        For Each aPoint As clsGPXwaypoint In Me.trkptField
            aPoint.AppendTo(aBuilder)
        Next
        aBuilder.Append("</trkseg>" & vbLf)
    End Sub
    
    Public Overrides Function ToString() As String
        Dim aBuilder As New StringBuilder()
        Me.AppendTo(aBuilder)
        Return aBuilder.ToString()
    End Function

End Class
