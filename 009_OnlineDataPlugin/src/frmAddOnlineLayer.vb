''' <summary>
''' Adds an online layer by its address. Completed in issue (3/3); until then it holds only the
''' members that clsODPMWInterface calls.
''' </summary>
Public Class frmAddOnlineLayer
    Inherits System.Windows.Forms.Form
End Class
