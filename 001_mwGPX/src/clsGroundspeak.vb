' Parses Groundspeak cache data from a GPX waypoint into clsGroundspeakCache, with a nested list
' of clsGroundspeakLog entries, and writes both back as XML strings. Each constructor passes every
' attribute, and every child element with its "groundspeak:" prefix removed, to
' XMLfunctions.SetSomething by name, so field names must match the element names. Renames are
' applied first for names that do not fit a field. ToString rebuilds the markup, escaping text
' values with SecurityElement.Escape.
Imports System.Xml
Public Class clsGroundspeakCache

    Public Sub New(ByVal aXML As XmlNode)
        For Each aNode As XmlAttribute In aXML.Attributes
            XMLfunctions.SetSomething(Me, aNode.Name, aNode.InnerText)
        Next
        Dim aName As String
        For Each xNode As XmlNode In aXML.ChildNodes
            ' "groundspeak:placed_by" becomes "placed_by", which matches the placed_by field.
            aName = xNode.Name.Replace("groundspeak:", "")
            Select Case aName
                Case "type"
                    ' Maps "type" to the cachetype field.
                    aName = "cachetype"
                Case "logs"
                    Dim aLogNode As XmlNode
                    For Each aLogNode In xNode.ChildNodes
                        logs.Add(New clsGroundspeakLog(aLogNode))
                    Next
                    ' Log children are parsed into the logs list here. Clearing aName keeps the
                    ' whole logs element from also going through SetSomething.
                    aName = Nothing
            End Select
            If Not aName Is Nothing AndAlso aName.Length > 0 Then _
                XMLfunctions.SetSomething(Me, aName, xNode.InnerText)

        Next
    End Sub
    Public id As String
    Public available As Boolean
    Public archived As Boolean
    Public name As String
    Public placed_by As String
    Public owner As String
    Public cachetype As String
    Public container As String
    Public difficulty As Single
    Public terrain As Single
    Public country As String
    Public [state] As String
    Public short_description As String
    Public long_description As String
    Public encoded_hints As String
    Public logs As New System.Collections.Generic.List(Of clsGroundspeakLog)
    Public travelbugs As String

    Public Overrides Function ToString() As String
        ' Difficulty and terrain use the invariant culture, so 1.5 is written as "1.5" on any
        ' locale. Archived is joined as a Boolean and writes True or False. The logs list is
        ' concatenated through each entry's ToString.
        Return "<groundspeak:cache id =" & Chr(34) & Security.SecurityElement.Escape(id) & Chr(34) & " archived = " & Chr(34) & archived & Chr(34) & _
            ">" & vbLf & "<name>" & Security.SecurityElement.Escape(name) & "</name>" & vbLf & "<placed_by>" & Security.SecurityElement.Escape(placed_by) & "</placed_by>" & _
            vbLf & "<owner>" & Security.SecurityElement.Escape(owner) & "</owner>" & vbLf & "<type>" & Security.SecurityElement.Escape(cachetype) & "</type>" & vbLf & _
            "<container>" & Security.SecurityElement.Escape(container) & "</container>" & vbLf & "<difficulty>" & difficulty.ToString(Globalization.CultureInfo.InvariantCulture) & "</difficulty>" & _
            vbLf & "<terrain>" & terrain.ToString(Globalization.CultureInfo.InvariantCulture) & "</terrain>" & vbLf & "<short_description>" & Security.SecurityElement.Escape(short_description) & "</short_description>" & _
            vbLf & "<long_description>" & Security.SecurityElement.Escape(long_description) & "</long_description>" & vbLf & "<encoded_hints>" & _
            Security.SecurityElement.Escape(encoded_hints) & "</encoded_hints>" & vbLf & "<logs>" & String.Join("", logs) & "</logs>" & _
            vbLf & "<travelbugs>" & Security.SecurityElement.Escape(travelbugs) & "</travelbugs>" & vbLf & "</groundspeak:cache>" & vbLf
    End Function
End Class
Public Class clsGroundspeakLog
    ''' <summary>
    ''' Every name is prefixed with "log", so the id attribute sets logid and
    ''' &lt;groundspeak:date&gt; sets logdate.
    ''' </summary>
    Public Sub New(ByVal aXML As XmlNode)
        For Each aNode As XmlAttribute In aXML.Attributes
            XMLfunctions.SetSomething(Me, "log" & aNode.Name, aNode.InnerText)
        Next
        Dim aName As String
        For Each xNode As XmlNode In aXML.ChildNodes
            aName = xNode.Name.Replace("groundspeak:", "")
            ' The finder element's first attribute holds the finder id. Its text still goes to
            ' logfinder on the next line.
            If aName = "finder" Then logfinderid = xNode.Attributes(0).InnerText
            XMLfunctions.SetSomething(Me, "log" & aName, xNode.InnerText)
        Next
    End Sub
    Public logid As String
    Public logdate As String
    Public logtype As String
    Public logfinder As String
    Public logfinderid As String
    Public logtext As String

    Public Overrides Function ToString() As String
        ' Unlike the cache output, every child element here keeps the groundspeak: prefix.
        Return "<groundspeak:log id=" & Chr(34) & Security.SecurityElement.Escape(logid) & Chr(34) & ">" & vbLf & _
                "<groundspeak:date>" & Security.SecurityElement.Escape(logdate) & "</groundspeak:date>" & vbLf & _
                "<groundspeak:type>" & Security.SecurityElement.Escape(logtype) & "</groundspeak:type>" & vbLf & _
                "<groundspeak:finder id=" & Chr(34) & Security.SecurityElement.Escape(logfinderid) & Chr(34) & ">" & Security.SecurityElement.Escape(logfinder) & "</groundspeak:finder>" & vbLf & _
                "<groundspeak:text>" & Security.SecurityElement.Escape(logtext) & "</groundspeak:text>" & vbLf & "</groundspeak:log>" & vbLf
    End Function
End Class
