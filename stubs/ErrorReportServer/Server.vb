' Stand-in for the error report page that 009_OnlineDataPlugin's error log posts to by its
' hard-coded address, reached through http_proxy. A small HTTP server on 127.0.0.1 that takes
' POST /sitetools/AutoReportError.php with the form fields prog, ex and comments, keeps each report
' (Reports), prints it on stderr, and answers with the report's number and size. Any other request goes on
' to the upstream proxy when one is given (so other parts' stand-ins behind http_proxy still
' answer), else it gets 404. Usage: mono ErrorReportServer.exe [PORT [UPSTREAM]]; port 0 (the
' default) picks a free one, and the port is printed on the first line.
Imports System.Collections.Specialized
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class Server
    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Upstream As Uri
    Public ReadOnly Reports As New List(Of NameValueCollection)

    Public Sub New(ByVal Port As Integer, ByVal Upstream As String)
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        If Not String.IsNullOrEmpty(Upstream) Then m_Upstream = New Uri(Upstream)
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        m_Listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Stop()
    End Sub

    Private Sub Serve()
        Do
            Dim client As TcpClient
            Try
                client = m_Listener.AcceptTcpClient()
            Catch ex As Exception
                Return ' stopped
            End Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim r As HttpRequest = HttpRequest.Read(stream)
                ' Through a proxy the target is the whole URL, else the path alone.
                Dim url As New Uri(New Uri("http://localhost/"), If(r.Line.Length > 1, r.Line(1), "/"))
                If r.Line(0) = "POST" AndAlso url.AbsolutePath = "/sitetools/AutoReportError.php" Then
                    Reply(stream, "200 OK", Receive(Encoding.UTF8.GetString(r.Body)))
                ElseIf m_Upstream IsNot Nothing Then
                    Forward(stream, Encoding.ASCII.GetBytes(r.Head).Concat(r.Body).ToArray())
                Else
                    Reply(stream, "404 Not Found", "")
                End If
            End Using
        Loop
    End Sub

    Private Function Receive(ByVal Form As String) As String
        Dim report As NameValueCollection = Web.HttpUtility.ParseQueryString(Form)
        SyncLock Reports
            Reports.Add(report)
            Console.Error.WriteLine("Error report {0} from {1} ({2}): {3}", Reports.Count, report("prog"), report("comments"), report("ex"))
            Return String.Format("Report {0} received: {1} characters.", Reports.Count, If(report("ex"), "").Length)
        End SyncLock
    End Function

    Private Shared Sub Reply(ByVal stream As NetworkStream, ByVal Status As String, ByVal Text As String)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(Text)
        Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & Status & vbCrLf & "Content-Type: text/plain; charset=UTF-8" & vbCrLf & _
            "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>Sends the request to the upstream proxy and hands its whole answer back.</summary>
    Private Sub Forward(ByVal stream As NetworkStream, ByVal Request() As Byte)
        Using up As New TcpClient(m_Upstream.Host, m_Upstream.Port)
            up.GetStream().Write(Request, 0, Request.Length)
            up.GetStream().CopyTo(stream)
        End Using
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim s As New Server(If(args.Length > 0, Integer.Parse(args(0)), 0), If(args.Length > 1, args(1), Nothing))
        s.Start()
        Console.WriteLine(s.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
