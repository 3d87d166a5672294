' Stand-in for the maker's web server www.rc-esc.example: a small file server on 127.0.0.1.
' Usage: WebServer.exe PORT FOLDER. It answers a GET, in proxy form (GET http://host/path) as in plain form
' (GET /path), with the file at that path under FOLDER, or 404.
Module Program

    Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Console.WriteLine("Serving " & args(1) & " on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim request() As String = reader.ReadLine().Split(" "c)
                Do Until reader.ReadLine() = ""
                Loop
                Dim target As String = request(1)
                If target.StartsWith("http://") Then target = target.Substring(target.IndexOf("/"c, 7))
                Dim file As String = Path.Combine(args(1), Uri.UnescapeDataString(target).TrimStart("/"c))
                Dim body() As Byte = Text.Encoding.ASCII.GetBytes("Not Found")
                Dim status As String = "404 Not Found"
                If request(0) = "GET" AndAlso IO.File.Exists(file) Then
                    body = IO.File.ReadAllBytes(file)
                    status = "200 OK"
                End If
                Dim head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

End Module
