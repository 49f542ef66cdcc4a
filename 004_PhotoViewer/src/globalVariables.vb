Imports System.Data.OleDb
Imports MapWinGIS
Module globalVariables

    Public fPhotoViewer As frmPhotoViewer
    Public fViewer2 As frmViewer2
    Public fselectLayer As frmSelectLayer
    Public fDBConnection As frmDBConnection
    Public fCommentViewer As frmCommentViewer
    Public fCommentAdder As frmCommentAdder
    Public fLocationAdder As frmLocationAdder
    Public fPhotoAdder As frmPhotoAdder
    Public fSQLConfig As frmConfiguration
    ''' <summary>
    ''' CheckConnection accepts "SQL" or "ACCESS" in any case.
    ''' </summary>
    Public m_dbType As String
    Public connString As String
    Public dbQuery As String
    Public dbName As String
    Public LocDT As DataTable
    Public PhotoDT As DataTable
    Public ComDT As DataTable
    Public LDTOpen As Boolean
    Public PDTOpen As Boolean
    Public CDTOpen As Boolean
    ''' <summary>
    ''' TestWin98Compatibility changes Address, and may change the credentials, on this shared
    ''' object when it falls back to the loopback address.
    ''' </summary>
    Public mySQLInfo As SQLInfo

    'globals set on form load and never changed
    Public WSIndex As Integer
    ''' <summary>
    ''' IntializeIndexes sets all of these to -1, meaning no layer is open.
    ''' </summary>
    Public StreamIndex As Integer
    Public SegIndex As Integer
    Public UnitIndex As Integer
    Public PhotoIndex As Integer
    'Globals for locations
    Public xIndex As Integer
    ''' <summary>
    ''' -1 means the location field is not found, which matches what FindSFIndex returns.
    ''' </summary>
    Public yIndex As Integer

    Public m_MapWin As MapWindow.Interfaces.IMapWin
    Public Const cbtnPhotoViewer As String = "PhotoViewer"

    'variables to set the size of the PhotoViewer
    Public viewerX As Integer
    Public viewerY As Integer
    ''' <summary>
    ''' FindSFIndex opens the shapefile at this path to look up field positions.
    ''' </summary>
    Public sfName As String
    Public ifOpened As Boolean
    Public photoAdded As Boolean
    Public addingLoc As Boolean
    Public shapeLH As Long
    Public NumberSelected As Long
    Public sf As Shapefile
    'nsIndex holds the indexes for the selected shapes, so we can delete the selection when we close the viewer
    Public nsIndex() As Long
    'selecter is the global variable used for selecting which type of map click events we are taking
    Public selecter As String
    'choice holds the property of the shape, the locationID allows for connection to the other datatables
    Public choice As String
    Public addFrom As String

    Public viewComment As String
    Public viewType As String

    Public imageLocation As String
    ' Default location for viewer (updated on manual move)
    Public g_pboxViewerHome As System.Drawing.Point
End Module
