''' <summary>
''' The location-mode viewer ("Location,Photo"). Only the members that the other files name are
''' declared here so that the part compiles; its locations, photos and comments come with part 2
''' of the photo viewer.
''' </summary>
Public Class frmPhotoViewer
    Inherits System.Windows.Forms.Form

    Public Locations As New ArrayList
    Friend WithEvents cboxLocations As New System.Windows.Forms.ComboBox
    Friend WithEvents cboxPhotos As New System.Windows.Forms.ComboBox
    Friend WithEvents cbtnAddLoc As New System.Windows.Forms.Button
    Friend WithEvents cbtnAddPhoto As New System.Windows.Forms.Button
    Friend WithEvents cbtnLocComments As New System.Windows.Forms.Button
    Friend WithEvents cbtnPhotoComments As New System.Windows.Forms.Button
    Friend WithEvents lblNumLocations As New System.Windows.Forms.Label

    Public Sub InitializePhotoViewer()
    End Sub

    Public Sub LoadLocations()
    End Sub

    Public Sub LoadPhotos(ByVal locID As Integer)
    End Sub
End Class
