''' <summary>
''' Browses the catalog of online services. Completed in issue (2/3); until then it holds only the
''' members that clsODPMWInterface calls.
''' </summary>
Public Class frmBrowseCatalog
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal MainPlugin As clsODPMWInterface)
    End Sub
End Class
