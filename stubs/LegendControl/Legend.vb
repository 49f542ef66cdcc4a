' Stand-in for the host's legend control (LegendControl.Legend). Only its type is used here: the
' legend that a stand-alone caller hands to the layout control with its map.
Namespace LegendControl
    Public Class Legend
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
