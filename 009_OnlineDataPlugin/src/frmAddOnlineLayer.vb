''' <summary>
''' Adds an online layer by its address. It holds only the members that clsODPMWInterface calls.
''' </summary>
Public Class frmAddOnlineLayer
    Inherits System.Windows.Forms.Form
End Class
