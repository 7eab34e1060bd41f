' Stand-in for the web servers of ip.example and crm.example: one small HTTPS server on
' 127.0.0.1:443 (the hosts entries point both names here) with the certificate stubs/certs/standin.pfx,
' answering each request by its Host header: ip.example by IpPage, crm.example by Crm.
Public Module Program
    Public Sub Main()
        Dim certificate As New Security.Cryptography.X509Certificates.X509Certificate2(CertificatePath(), "")
        Dim listener As New TcpListener(IPAddress.Loopback, 443)
        ' Several stand-ins (one per test run) may share the port.
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Console.WriteLine("WebStandIn listening on https://127.0.0.1:443 for ip.example and crm.example")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client, certificate))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ' stubs/certs/standin.pfx, found from the folder of this exe or any folder above it.
    Private Function CertificatePath() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do While folder IsNot Nothing
            Dim candidate As String = Path.Combine(folder, "stubs", "certs", "standin.pfx")
            If File.Exists(candidate) Then Return candidate
            If File.Exists(Path.Combine(folder, "certs", "standin.pfx")) Then Return Path.Combine(folder, "certs", "standin.pfx")
            folder = If(folder = Path.GetPathRoot(folder), Nothing, Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar)))
        Loop
        Throw New FileNotFoundException("stubs/certs/standin.pfx not found: run stubs/install.sh")
    End Function

    Private Sub Serve(client As TcpClient, certificate As Security.Cryptography.X509Certificates.X509Certificate2)
        Try
            Using ssl As New Net.Security.SslStream(client.GetStream())
                ssl.AuthenticateAsServer(certificate, False, Security.Authentication.SslProtocols.Tls Or Security.Authentication.SslProtocols.Tls11 Or Security.Authentication.SslProtocols.Tls12, False)
                Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim requestLine() As String = ReadLine(ssl).Split(" "c)
                Dim line As String = ReadLine(ssl)
                Do While line <> ""
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then headers(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                    line = ReadLine(ssl)
                Loop
                If headers.ContainsKey("Expect") Then Send(ssl, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                ' Only a body sized by Content-Length is read. A chunked request body, which an
                ' HTTP/1.1 server must accept, is not read here. With no Content-Length the upper
                ' bound is -1, so the body is empty.
                Dim body(If(headers.ContainsKey("Content-Length"), CInt(headers("Content-Length")), 0) - 1) As Byte
                Dim got As Integer = 0
                Do While got < body.Length
                    Dim n As Integer = ssl.Read(body, got, body.Length - got)
                    If n = 0 Then Exit Do
                    got += n
                Loop
                Dim host As String = If(headers.ContainsKey("Host"), headers("Host").Split(":"c)(0).ToLowerInvariant(), "")
                Dim pathOnly As String = requestLine(1).Split("?"c)(0)
                Dim status As String = "200 OK"
                Dim answer As String
                Try
                    If host = "ip.example" Then
                        answer = IpPage.Answer(pathOnly, CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString())
                    ElseIf host = "crm.example" Then
                        answer = Crm.Answer(pathOnly, ParseForm(Encoding.UTF8.GetString(body)))
                    Else
                        answer = Nothing
                    End If
                    If answer Is Nothing Then status = "404 Not Found" : answer = "Not Found"
                Catch ex As Exception
                    status = "500 Internal Server Error" : answer = ex.Message
                End Try
                Console.WriteLine(host & " " & requestLine(0) & " " & pathOnly & " -> " & status)
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(answer)
                ' One request is answered per connection, and the Connection: close header matches
                ' the Close in Finally. Keep-alive, which HTTP/1.1 servers keep by default, is not
                ' offered.
                Send(ssl, "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                     "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                ssl.Write(bytes, 0, bytes.Length)
                ssl.Flush()
            End Using
        Catch ex As Exception
            Console.WriteLine("connection failed: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    Private Function ReadLine(stream As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b As Integer = stream.ReadByte()
            If b < 0 OrElse b = 10 Then Exit Do
            If b <> 13 Then bytes.Add(CByte(b))
        Loop
        Return Encoding.UTF8.GetString(bytes.ToArray())
    End Function

    Private Sub Send(stream As Stream, text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ' An application/x-www-form-urlencoded body, as WebClient.UploadValues posts it.
    Private Function ParseForm(body As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each pair As String In body.Split("&"c)
            If pair = "" Then Continue For
            Dim parts() As String = pair.Split(New Char() {"="c}, 2)
            form(Decode(parts(0))) = If(parts.Length > 1, Decode(parts(1)), "")
        Next
        Return form
    End Function

    Private Function Decode(text As String) As String
        Return Uri.UnescapeDataString(text.Replace("+", " "))
    End Function
End Module
