Imports System.Xml

''' <summary>
''' The plug-ins' settings of one project, kept as XML elements in the file beside the project
''' (project.MWPlugin.config for project.ext). Without a project file nothing is read or saved.
''' </summary>
Public Class PluginInfo
    Private ReadOnly m_FileName As String = ""
    Private ReadOnly m_Doc As New XmlDocument

    Public Sub New(ByVal ProjectFile As String)
        If ProjectFile <> "" Then m_FileName = IO.Path.ChangeExtension(ProjectFile, ".MWPlugin.config")
        If m_FileName <> "" AndAlso IO.File.Exists(m_FileName) Then
            m_Doc.Load(m_FileName)
        Else
            m_Doc.AppendChild(m_Doc.CreateElement("MWPlugins"))
        End If
    End Sub

    Public Function CreateElement(ByVal Name As String) As XmlElement
        Return m_Doc.CreateElement(Name)
    End Function

    ''' <summary>The plug-in element of that name, Nothing when there is none.</summary>
    Public Function RetrieveElement(ByVal Name As String) As XmlElement
        Return m_Doc.DocumentElement(Name)
    End Function

    ''' <summary>Adds the element, in place of an element of the same name.</summary>
    Public Sub Add(ByVal Element As XmlElement)
        Dim old As XmlElement = RetrieveElement(Element.Name)
        If old Is Nothing Then
            m_Doc.DocumentElement.AppendChild(Element)
        Else
            m_Doc.DocumentElement.ReplaceChild(Element, old)
        End If
    End Sub

    Public Sub Save()
        If m_FileName <> "" Then m_Doc.Save(m_FileName)
    End Sub
End Class
