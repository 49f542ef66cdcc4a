''' <summary>
''' Callback signature that reports progress to a listener as one Integer.
''' </summary>
Public Delegate Sub ProgressUpdate(ByVal Progress As Integer)
