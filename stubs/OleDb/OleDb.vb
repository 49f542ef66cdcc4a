' Stand-in for System.Data.OleDb (OleDbConnection, OleDbDataAdapter, OleDbCommand with its ?
' parameters, OleDbCommandBuilder), which Mono does not implement. A part compiles this file into its
' own assembly, so its code and SQL stay as they are. Each OLE DB provider is handed on to a real engine:
'   Provider=Microsoft.Jet.OLEDB.4.0 (or Microsoft.ACE.OLEDB.*); Data Source=file  -> SQLite, the file
'   being an SQLite database (System.Data.SQLite);
'   Provider=SQLOLEDB; SERVER=host[,port]; Database; uid/User ID; pwd/password   -> MariaDB
'   (MySqlConnector); "(local)" is this machine, a trusted connection logs in as the current user.
Imports System.Data.Common

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String = ""
        Private m_Conn As DbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' Unlike OleDbConnection, which throws when Open is called on a connection that is already
        ''' open, this stub closes the current engine connection and opens a new one.
        ''' </summary>
        Public Sub Open()
            Close()
            m_Conn = Engine(ConnectionString)
            m_Conn.Open()
        End Sub

        Public Sub Close()
            If m_Conn IsNot Nothing Then m_Conn.Dispose()
            m_Conn = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>The engine's own connection for an OLE DB connection string (not opened).</summary>
        Friend Shared Function Engine(ByVal connectionString As String) As DbConnection
            Dim b As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            Dim v As Func(Of String, String) = Function(k) If(b.ContainsKey(k), CStr(b(k)), "")
            Dim provider As String = v("Provider").ToUpperInvariant()
            If provider.StartsWith("MICROSOFT.JET.OLEDB") OrElse provider.StartsWith("MICROSOFT.ACE.OLEDB") Then
                Dim s As New Global.System.Data.SQLite.SQLiteConnectionStringBuilder() With {.DataSource = v("Data Source"), .FailIfMissing = True}
                Dim lite As New Global.System.Data.SQLite.SQLiteConnection(s.ConnectionString)
                ' Access reads "text" as a string literal; SQLite does so once its DQS option is on.
                AddHandler lite.StateChange, Sub(o, e)
                                                 If e.CurrentState = ConnectionState.Open Then lite.SetConfigurationOption(Global.System.Data.SQLite.SQLiteConfigDbOpsEnum.SQLITE_DBCONFIG_DQS_DML, True)
                                             End Sub
                Return lite
            ElseIf provider = "SQLOLEDB" Then
                Dim server() As String = v("Server").Split(","c)
                Dim m As New Global.MySqlConnector.MySqlConnectionStringBuilder() With {.Database = v("Database")}
                m.Server = If(server(0) = "(local)" OrElse server(0) = "." OrElse server(0) = "", "localhost", server(0))
                If server.Length > 1 Then m.Port = CUInt(server(1))
                If v("Trusted_Connection").ToUpperInvariant() = "YES" Then
                    m.UserID = Environment.UserName
                Else
                    m.UserID = If(b.ContainsKey("uid"), v("uid"), v("User ID"))
                    m.Password = If(b.ContainsKey("pwd"), v("pwd"), v("password"))
                End If
                If b.ContainsKey("Connect Timeout") Then m.ConnectionTimeout = CUInt(v("Connect Timeout"))
                Return New Global.MySqlConnector.MySqlConnection(m.ConnectionString)
            End If
            Throw New ArgumentException("The OLE DB provider '" & v("Provider") & "' is not available here")
        End Function
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Private ReadOnly m_Query As String
        Private ReadOnly m_ConnectionString As String
        Private ReadOnly m_Values As New List(Of Object)
        Friend Builder As OleDbCommandBuilder

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            m_Query = selectCommandText
            m_ConnectionString = selectConnectionString
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.New(selectCommand.CommandText, selectCommand.Connection.ConnectionString)
            m_Values = selectCommand.Parameters.Values
        End Sub

        ''' <summary>Runs the select query and appends its rows (unchanged) to the table, adding missing columns.</summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim n As Integer = 0
            Using c As DbConnection = OleDbConnection.Engine(m_ConnectionString)
                c.Open()
                Using cmd As DbCommand = c.CreateCommand()
                    cmd.CommandText = m_Query
                    For Each v As Object In m_Values
                        Dim p As DbParameter = cmd.CreateParameter()
                        p.Value = v
                        cmd.Parameters.Add(p)
                    Next
                    Using r As DbDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To r.FieldCount - 1
                            If Not dataTable.Columns.Contains(r.GetName(i)) Then dataTable.Columns.Add(r.GetName(i), r.GetFieldType(i))
                        Next
                        Do While r.Read()
                            Dim row As DataRow = dataTable.NewRow()
                            For i As Integer = 0 To r.FieldCount - 1
                                row(r.GetName(i)) = r.GetValue(i)
                            Next
                            dataTable.Rows.Add(row)
                            row.AcceptChanges()
                            n += 1
                        Loop
                    End Using
                End Using
            End Using
            Return n
        End Function

        ''' <summary>Inserts the table's added rows into the select query's table, as the command builder's
        ''' insert command does, and accepts them. Without a command builder there is no insert command.</summary>
        Public Function Update(ByVal dataTable As DataTable) As Integer
            Dim added As DataRow() = dataTable.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState = DataRowState.Added).ToArray()
            ' Unlike DbDataAdapter.Update, which also applies modified and deleted rows, this stub
            ' writes only added rows and throws NotSupportedException as soon as any row is
            ' modified or deleted.
            If dataTable.Rows.Cast(Of DataRow)().Any(Function(r) r.RowState = DataRowState.Modified OrElse r.RowState = DataRowState.Deleted) Then
                Throw New NotSupportedException("Only added rows are written")
            End If
            If added.Length = 0 Then Return 0
            If Builder Is Nothing Then Throw New InvalidOperationException("Update requires a valid InsertCommand when passed DataRow collection with new rows.")
            ' The insert's table name is the first word after "from" in the select text.
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(m_Query, "\bfrom\s+(\w+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim cols As String() = dataTable.Columns.Cast(Of DataColumn)().Select(Function(col) col.ColumnName).ToArray()
            Using c As DbConnection = OleDbConnection.Engine(m_ConnectionString)
                c.Open()
                For Each row As DataRow In added
                    Using cmd As DbCommand = c.CreateCommand()
                        cmd.CommandText = "insert into " & m.Groups(1).Value & " (" & String.Join(", ", cols) & ") values (" &
                            String.Join(", ", cols.Select(Function(col, i) "@p" & i)) & ")"
                        For i As Integer = 0 To cols.Length - 1
                            Dim p As DbParameter = cmd.CreateParameter()
                            p.ParameterName = "@p" & i
                            p.Value = row(i)
                            cmd.Parameters.Add(p)
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                    row.AcceptChanges()
                Next
            End Using
            Return added.Length
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A select command for an adapter, its values in Parameters in the order of its ? marks.</summary>
    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)
        ''' <summary>
        ''' The parameter name is ignored and values bind in the order they are added. Unlike
        ''' OleDbParameterCollection.AddWithValue, which returns the new OleDbParameter, this
        ''' returns nothing.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Implements IDisposable
        Public Sub New(ByVal adapter As OleDbDataAdapter)
            ' The builder only marks the adapter so that Update may insert rows. Unlike
            ' OleDbCommandBuilder, it creates no command objects.
            adapter.Builder = Me
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
