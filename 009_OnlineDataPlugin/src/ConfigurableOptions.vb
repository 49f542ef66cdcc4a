''' <summary>
''' The user's settings and preferences, edited in frmConfigOpts. ACTIONTIMEOUT is in milliseconds;
''' an empty PROXYSERVER means the default proxy.
''' </summary>
Public Class ConfigurableOptions
    Public MAXFIELDVALUELENGTH As Integer = 255
    Public PREVIEWMAXFEATURES As Integer = 100
    Public ACTIONTIMEOUT As Integer = 30000
    Public PROXYSERVER As String = ""
    Public PROXYPORT As Integer = 80
    Public PROXYUSERNAME As String = ""
    Public PROXYPASSWORD As String = ""
End Class
