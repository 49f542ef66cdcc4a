' Part of the local stand-in servers (stubs/OgcServer, stubs/ErrorReportServer), compiled into
' each: reads one HTTP request, its request line and headers and the body that Content-Length gives.
Imports System.Net.Sockets
Imports System.Text

Friend Class HttpRequest
    ''' <summary>The request line and headers, up to and with the blank line.</summary>
    Public Head As String
    Public Body() As Byte
    ''' <summary>The request line's words: method, target (the whole URL through a proxy, else the path) and version.</summary>
    Public Line() As String

    Public Shared Function Read(ByVal stream As NetworkStream) As HttpRequest
        Dim head As New StringBuilder()
        Do
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit Do
            head.Append(ChrW(b))
        Loop Until head.Length >= 4 AndAlso head.ToString(head.Length - 4, 4) = vbCrLf & vbCrLf
        Dim r As New HttpRequest With {.Head = head.ToString()}
        Dim length As Integer = 0
        For Each line As String In r.Head.Split(New String() {vbCrLf}, StringSplitOptions.None)
            If line.ToLowerInvariant().StartsWith("content-length:") Then length = Integer.Parse(line.Substring(15).Trim())
        Next
        ReDim r.Body(length - 1)
        Dim got As Integer = 0
        Do While got < length
            Dim n As Integer = stream.Read(r.Body, got, length - got)
            If n = 0 Then Exit Do
            got += n
        Loop
        r.Line = r.Head.Split(" "c)
        Return r
    End Function
End Class
