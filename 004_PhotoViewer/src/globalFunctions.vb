' Shared helpers for the viewer: OleDb table reads and writes, connection checks, SQL connection
' string parsing and building, layer index reset, shapefile field lookup and relative path
' computation. The SQL helpers share the global mySQLInfo. GetSQLFromConnString fills a SQLInfo
' from a string, BuildSQLConnString turns mySQLInfo back into one, and TestWin98Compatibility,
' reached through CheckConnection for "SQL", may rewrite both mySQLInfo and the caller's string
' while retrying. Errors are shown in message boxes and turned into Nothing, False, 0, -1 or ""
' rather than thrown.
Imports MapWinGIS
Imports System.Data.OleDb
Imports System.IO
Module globalFunctions

    ' ********************************************************************
    '     OpenTable
    ' ********************************************************************
    Public Function OpenTable(ByVal tableName As String, ByVal query As String, ByVal connectionString As String) As DataTable
        ' Fills a new DataTable named tableName from query. Any failure shows the query and the
        ' message, then falls through to return Nothing, so callers must check for Nothing.
        Try
            Using adapter As New OleDbDataAdapter(query, connectionString)
                Using resultsTable As New DataTable(tableName)
                    adapter.Fill(resultsTable)
                    Return resultsTable
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Error in OpenTable()" + _
                vbCr + "Used query: " & query & _
                vbCr + "Message = " + ex.Message, vbExclamation, "Photo Viewer:globalFunctions")
        End Try
        Return Nothing
    End Function

    ' ********************************************************************
    '     UpdateTable
    ' ********************************************************************
    Public Function UpdateTable(ByVal dataTable As DataTable, ByVal query As String, ByVal connectionString As String) As Integer
        ' The command builder derives the insert, update and delete commands from the select
        ' query, so query must select from the single table behind dataTable and include its key.
        ' The result is the number of rows written. On failure the message is shown and the
        ' function ends without a Return, which gives 0.
        Try
            Using adapter As New OleDbDataAdapter(query, connectionString)
                Using myCmdBuilder As New OleDbCommandBuilder(adapter)
                    Return adapter.Update(dataTable)
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Error in UpdateTable()" + _
                vbCr + "Message = " + ex.Message, vbExclamation, "Photo Viewer:globalFunctions")
        End Try
    End Function

    ' ********************************************************************
    '     CheckConnection
    ' ********************************************************************
    Public Function CheckConnection(ByRef ConnString As String, ByVal myDBType As String) As Boolean
        ' PURPOSE: Checks for a valid connection for either an Access or SQL datasource

        If ConnString = "" Then Return False

        ' Any myDBType other than SQL or ACCESS falls out of the Select and returns False. For
        ' SQL, TestWin98Compatibility may rewrite ConnString in place, which is why it is ByRef in
        ' both functions.
        Try
            Select Case myDBType.ToUpper()
                Case "SQL"
                    If TestWin98Compatibility(ConnString) = False Then
                        Return False
                    Else
                        Return True
                    End If
                Case "ACCESS"
                    Dim myConn As OleDbConnection
                    myConn = New OleDbConnection
                    myConn.ConnectionString = ConnString
                    ' Access is checked only by opening and closing once; a failed Open lands in
                    ' the handler below.
                    myConn.Open()
                    myConn.Close()
                    Return True
            End Select
        Catch ex As Exception
            MsgBox("Invalid Connection" & vbCr & ex.Message)
            Return False
        End Try
    End Function

    ' ********************************************************************
    '     TestWin98Compatibility
    ' ********************************************************************
    Public Function TestWin98Compatibility(ByRef connstring As String) As Boolean
        Dim myconn As OleDbConnection
        Dim InitialConnString As String
        Dim InitialtSQL As SQLInfo
        myconn = New OleDbConnection(connstring)
        InitialConnString = connstring
        ' A copy: SQLInfo is a class, and the attempts below change the fields of mySQLInfo itself.
        If Not mySQLInfo Is Nothing Then InitialtSQL = New SQLInfo With {.Address = mySQLInfo.Address, .UserID = mySQLInfo.UserID, .Password = mySQLInfo.Password, .TrustedConn = mySQLInfo.TrustedConn, .database = mySQLInfo.database}
        ' There are up to three attempts: the given string, then one rebuilt from mySQLInfo, then
        ' the rebuilt one moved to port 22. Each failure disposes the connection before the next
        ' try. The first fallback reads mySQLInfo, so it must be set whenever the given string may
        ' fail.
        Try
            myconn.Open()
        Catch exInfo As Exception
            myconn.Close()
            myconn.Dispose()
            myconn = Nothing

            'convert database to specify the address AND port
            If mySQLInfo.Address = "(local)" Then
                mySQLInfo.Address = "127.0.0.1,1433"
                If mySQLInfo.TrustedConn = True Then
                    mySQLInfo.TrustedConn = False
                    mySQLInfo.UserID = "sa"
                    mySQLInfo.Password = "<sa-password>"
                End If
            End If
            ' The string is rebuilt even when the address was not local, so this attempt also
            ' applies the layout with the longer Command Timeout.
            connstring = "Provider=SQLOLEDB;SERVER=" & mySQLInfo.Address & ";Database=" & mySQLInfo.database & ";Trusted_Connection="
            If mySQLInfo.TrustedConn = True Then
                connstring = connstring & "Yes"
            Else
                connstring = connstring & "No"
            End If
            connstring = connstring & ";uid=" & mySQLInfo.UserID & ";pwd=" & mySQLInfo.Password & ";Connect Timeout=15;Command Timeout=240"
            myconn = New OleDbConnection(connstring)
            Try
                myconn.Open()
            Catch ex1 As Exception
                myconn.Close()
                myconn.Dispose()
                myconn = Nothing

                'convert database to use port 22
                connstring = Replace(connstring, "127.0.0.1,1433", "127.0.0.1,22")
                mySQLInfo.Address = "127.0.0.1,22"
                myconn = New OleDbConnection(connstring)
                Try
                    myconn.Open()
                Catch ex2 As Exception
                    myconn.Close()
                    MsgBox("Error Connecting To Database:" & vbCr & _
                    "Initial Connection  Attempted, Error = " & exInfo.Message & vbCr & vbCr & _
                    "Attempted To Fix Connection String, Error = " & ex1.Message & vbCr & vbCr & _
                    "Attempted To Fix Connection String Again, Error = " & ex2.Message & vbCr & vbCr & _
                    "Please verify that your database exists and is accessible")
                    ' After all three attempts fail, the caller's connstring and the settings
                    ' are put back unchanged.
                    connstring = InitialConnString
                    mySQLInfo = InitialtSQL
                    Return False
                End Try
            End Try
        End Try

        ' On success, connstring and mySQLInfo keep the values that last worked, so the caller's
        ' string reflects any rewrite.
        myconn.Close()

        Return True
    End Function

    ' ********************************************************************
    '     GetSQLFromConnString
    ' ********************************************************************
    Public Function GetSQLFromConnString(ByVal ConnString As String) As SQLInfo
        Dim ReturnVal As New SQLInfo
        Dim TmpArray() As String
        Dim TmpArray2() As String
        Dim i As Integer
        Dim ConnValid As Boolean
        Dim ServAvail As Boolean
        Dim TrustAvail As Boolean
        Dim DBAvail As Boolean

        ServAvail = False
        TrustAvail = False
        ConnValid = False
        DBAvail = False

        Try
            If ConnString = "" Then
                ReturnVal = Nothing
            Else
                TmpArray = Split(ConnString, ";")
                For i = 0 To UBound(TmpArray)
                    If InStr(TmpArray(i), "Provider=SQLOLEDB") <> 0 Then ConnValid = True
                    If InStr(TmpArray(i), "SERVER") <> 0 Or InStr(TmpArray(i), "Data Source") <> 0 Then
                        ServAvail = True
                        TmpArray2 = Split(TmpArray(i), "=")
                        ReturnVal.Address = TmpArray2(1)
                    End If
                    If InStr(TmpArray(i), "Trusted_Connection=") <> 0 Or InStr(TmpArray(i), "Integrated Security") <> 0 Then
                        TrustAvail = True
                        TmpArray2 = Split(TmpArray(i), "=")
                        ' Only the value Yes counts as trusted; any other value, such as SSPI,
                        ' gives False.
                        If TmpArray2(1) = "Yes" Then
                            ReturnVal.TrustedConn = True
                        Else
                            ReturnVal.TrustedConn = False
                        End If
                    End If
                    If InStr(TmpArray(i), "Database=") <> 0 Then
                        DBAvail = True
                        TmpArray2 = Split(TmpArray(i), "=")
                        ReturnVal.database = TmpArray2(1)
                    End If
                    ' InStr returns a position, so a nonzero result acts as True. The segment must
                    ' contain an "=", or reading index 1 throws and the whole result becomes
                    ' Nothing.
                    If (InStr(TmpArray(i), "uid")) Then
                        ServAvail = True
                        TmpArray2 = Split(TmpArray(i), "=")
                        ReturnVal.UserID = TmpArray2(1)
                    End If
                    ' TestWin98Compatibility writes "pwd=", BuildSQLConnString "password=".
                    If InStr(TmpArray(i), "pwd") Or InStr(TmpArray(i), "password") Then
                        ServAvail = True
                        TmpArray2 = Split(TmpArray(i), "=")
                        ReturnVal.Password = TmpArray2(1)
                    End If
                Next
                ' Provider, server, trusted flag and database must all be present, or the result
                ' is Nothing even if the rest parsed. A uid or password segment alone also sets
                ' ServAvail, so a string with those but no SERVER still passes this check with an
                ' empty Address.
                If (ServAvail = False) Or (TrustAvail = False) Or (ConnValid = False) Or (DBAvail = False) Then ReturnVal = Nothing
            End If
        Catch ex As Exception
            MsgBox("Error in GetSQLFromConnString()" + _
                vbCr + "Message = " + ex.Message, vbExclamation, "Photo Viewer:globalFunctions")
            ReturnVal = Nothing
        End Try
        Return (ReturnVal)
    End Function

    ' ********************************************************************
    '     BuildSQLConnString
    ' ********************************************************************
    Public Function BuildSQLConnString() As String
        Dim tmpVal As String

        Try
            ' With mySQLInfo set, the result uses the same key layout that GetSQLFromConnString
            ' reads. With mySQLInfo Nothing, the result is "".
            If mySQLInfo Is Nothing Then
                tmpVal = ""
            Else
                tmpVal = "Provider=SQLOLEDB;SERVER=" & mySQLInfo.Address & ";Database=" & mySQLInfo.database & ";Trusted_Connection="
                If mySQLInfo.TrustedConn = True Then
                    tmpVal = tmpVal & "Yes"
                Else
                    tmpVal = tmpVal & "No"
                End If
                tmpVal = tmpVal & ";uid=" & mySQLInfo.UserID & ";password=" & mySQLInfo.Password & ";Connect Timeout=15"
            End If
        Catch ex As Exception
            tmpVal = ""
        End Try
        Return tmpVal
    End Function

    ' ********************************************************************
    '     Intialize Indexes
    ' ********************************************************************
    Public Sub IntializeIndexes()
        'Set layer indexes to -1 (no layers open)
        WSIndex = -1
        StreamIndex = -1
        SegIndex = -1
        UnitIndex = -1
        PhotoIndex = -1
        'Locations
        xIndex = -1
        yIndex = -1
    End Sub

    ' ********************************************************************
    '     Find Table Field Index
    ' ********************************************************************
    Public Function FindSFIndex(ByVal name As String) As Integer
        ' DESCRIPTION:   Find the shapefile index of a specific field.
        ' PARAMETERS:
        '   name: The field to find.
        ' RETURNS: Index of specified field, else -1 signifies failure.

        Try
            ' The shapefile at sfName is opened and closed on every call, on both the found and
            ' not-found paths. The match ignores case, so "PhotoID" finds a field named "photoid".
            Dim sf As Shapefile = New Shapefile()
            sf.Open(sfName, Nothing)
            For i As Integer = 0 To sf.NumFields - 1
                If LCase(sf.Field(i).Name) = LCase(name) Then
                    sf.Close()
                    Return i
                End If
            Next
            sf.Close()
            Return -1
        Catch ex As Exception
            MsgBox("Error in FindSFIndex()" + _
                vbCr + "Message = " + ex.Message, vbExclamation, "Photo Viewer:globalFunctions")
        End Try
        Return -1
    End Function

    ' ********************************************************************
    '     GetRelativePath
    ' ********************************************************************
    Public Function GetRelativePath(ByVal Filename As String, ByVal ProjectFile As String) As String
        ' An empty input gives "". When the two paths are on different roots, Filename is returned
        ' unchanged, since no relative path links separate drives.
        If Len(Filename) = 0 Or Len(ProjectFile) = 0 Then Return ""

        Dim RelPath As String
        Try
            If Path.GetPathRoot(Filename).ToLower <> Path.GetPathRoot(ProjectFile).ToLower Then Return Filename

            Dim FilePath() As String = {Filename}
            Dim ProjectPath() As String = {ProjectFile}
            Dim n As Integer = 0
            Dim i As Integer
            Dim j As Integer
            ' Each array holds the path followed by its parent folders in lower case. At the root,
            ' GetParent gives Nothing, so the .FullName access throws and is swallowed, the slot
            ' stays Nothing, and VB compares Nothing as equal to "", which ends the loop.
            Do
                n += 1
                ReDim Preserve FilePath(n)
                Try
                    FilePath(n) = Directory.GetParent(FilePath(n - 1)).FullName.ToLower
                Catch
                End Try
            Loop While FilePath(n) <> ""

            n = 0
            Do
                n += 1
                ReDim Preserve ProjectPath(n)
                Try
                    ProjectPath(n) = Directory.GetParent(ProjectPath(n - 1)).FullName.ToLower
                Catch
                End Try
            Loop While ProjectPath(n) <> ""

            ' The first pair of equal entries is the nearest common folder; i indexes it in
            ' FilePath and j in ProjectPath.
            For i = 0 To UBound(FilePath)
                For j = 0 To UBound(ProjectPath)
                    If FilePath(i) = ProjectPath(j) Then GoTo MatchFound
                Next
            Next
MatchFound:

            ' ProjectPath(1) is the project's own folder, so j-1 steps up are needed. Example:
            ' Filename C:\a\b\f.txt and ProjectFile C:\a\p\proj meet at c:\a with i = 2 and j = 2.
            ' That gives one "..\", then "b\f.txt" cut after "c:\a" and its separator, so the
            ' result is "..\b\f.txt".
            For k As Integer = 1 To j - 1
                RelPath = RelPath & ".." & Path.DirectorySeparatorChar
            Next
            Dim Index As Integer
            ' Root folders such as c:\ already end in the separator, so no extra character is
            ' skipped after them.
            If FilePath(i).EndsWith(Path.DirectorySeparatorChar) Then
                Index = 0
            Else
                Index = 1
            End If
            RelPath = RelPath & Filename.Substring(Len(FilePath(i)) + Index)
        Catch ex As Exception
            RelPath = ""
        End Try
        Return RelPath
    End Function
End Module
