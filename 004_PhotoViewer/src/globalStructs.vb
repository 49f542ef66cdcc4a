Module globalStructs
    'Structure to hold information needed for SQL connection strings
    Public Class SQLInfo
        ''' <summary>
        ''' Because SQLInfo is a class, assigning it shares one object instead of copying its
        ''' fields.
        ''' </summary>
        Public Address As String = ""
        Public UserID As String = ""
        Public Password As String = ""
        Public TrustedConn As Boolean = False
        ''' <summary>
        ''' database has no initializer, so it stays Nothing until set. String concatenation turns
        ''' that into an empty segment.
        ''' </summary>
        Public database As String
    End Class

    'Structure for holding field information in DBFields argument
    Structure DBFields
        Dim fldLocID As Integer
        Dim fldLocDesc As String
        Dim fldPhotoID As Integer
        Dim fldPhotoDesc As String
        Dim fldDate As String
        Dim fldDirection As String
        Dim fldNotes As String
        Dim fldPhotoFileName As String
    End Structure

    'Structure set up to display data in the coboboxes in ShowValues
    Structure Fields
        ''' <summary>
        ''' Declared Long, so it can hold IDs beyond the Integer range used by the other structures.
        ''' </summary>
        Public locationID As Long
        Public locationDesc As String
    End Structure

    'Structure set up to show the data read from datatable0
    ' The index in this array is row number, which is the lineID in this db,
    ' so we use the index number as the lineID. Checked
    Structure PhotosViewer2
        Public photoID As Integer
        Public photoDesc As String
        Public photoDate As String
        Public photoNotes As String
        Public photoFName As String
    End Structure

    'Structure to hold information for the combo boxes in frmviewer2
    Structure V2cboxInfo
        Dim ID As Integer
        Dim Name As String
    End Structure


End Module
