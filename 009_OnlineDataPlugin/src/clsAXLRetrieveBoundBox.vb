Public Class clsAXLRetrieveBoundBox
    Private m_AXLResource As String
    Private m_MainPlugin As clsODPMWInterface
    Private m_OriginatingForm As System.Windows.Forms.Form
    Public Sub New(ByVal OriginatingForm As Form, ByVal Resource As String, ByVal MainPlugin As clsODPMWInterface)
        Me.m_OriginatingForm = OriginatingForm
        Me.m_AXLResource = Resource
        Me.m_MainPlugin = MainPlugin
    End Sub
    Public Sub ArcXMLRetrieveBoundingBox()
        ' Any failure, including a lookup result that is not Extents, goes to the error log, and
        ' the form does not receive "boundboxRetrieved" for this resource.
        Try
            Dim BB As MapWinGIS.Extents
            BB = CType(Me.m_MainPlugin.Comm.GetESRIBoundingBoxFromResourceLink(Me.m_AXLResource), MapWinGIS.Extents)
            clsSafeInvokeHandler.Invoke(Me.m_OriginatingForm, "boundboxRetrieved", Me.m_AXLResource, BB)
        Catch ex As Exception
            clsSafeInvokeHandler.Invoke(Me.m_MainPlugin.form_ErrorLog, "Add", New Object() {ex})
        End Try
    End Sub

End Class
