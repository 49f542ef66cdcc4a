Module modGloVariables
    ''' <summary>Handles of the grid and image layers that are waiting to be reprojected.</summary>
    Public ReprojectRasterList As New ArrayList
End Module
