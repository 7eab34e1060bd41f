' Stands in for a server's management console (a device): its log-on and health pages over HTTP on
' 127.0.0.1, in the page flow of raldaNex 2, 3, 4 or 5, with the log-on and readings of Console.txt.
' Start: ConsoleStandIn.exe [port [version]], port 8081 and version 5 when left out.
' Pages after log-on answer only with the session cookie the log-on set; a wrong user or password
' gets the log-on page again.
Module ManagementConsole
    Private moData As New Dictionary(Of String, String)
    Private ReadOnly moSessions As New HashSet(Of String)
    Private miVersion As Integer

    ''' <summary>
    ''' Health lines: label, Console.txt name, element id on raldaNex 3 to 5. raldaNex 2 and 3 show the
    ''' first five, raldaNex 3 with driveStatus for the drives.
    ''' </summary>
    Private ReadOnly msHealth As String(,) = {
        {"Fans", "fans", "fansStatus"}, {"Temperatures", "temperatures", "temperaturesStatus"},
        {"Power Supply Redundancy", "vrms", "pwrSupplyRedcyStatus"}, {"Power Supplies", "powersupplies", "pwrSuppliesStatus"},
        {"Storage", "drives", "storageStatus"}, {"Network", "network", "networkStatus"},
        {"Processors", "processors", "processorsStatus"}, {"Memory", "memory", "memoryStatus"},
        {"System Board", "bios", "extHealthStatus"}}

    Sub Main(args As String())
        For Each sLine As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Console.txt"))
            If sLine.Contains("=") And Not sLine.StartsWith("#") Then moData(sLine.Substring(0, sLine.IndexOf("="))) = sLine.Substring(sLine.IndexOf("=") + 1)
        Next
        If args.Length = 4 AndAlso args(0) = "seed" Then
            SeedIni(args(1), args(2), args(3), moData("user"), moData("password"))
            Return
        End If
        Dim iPort As Integer = If(args.Length > 0, CInt(args(0)), 8081)
        miVersion = If(args.Length > 1, CInt(args(1)), 5)
        Dim oListener As New Net.HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
        oListener.Start()
        Console.WriteLine("Console stand-in (raldaNex " & miVersion & ") listening on http://127.0.0.1:" & iPort)
        Do
            Dim oContext As Net.HttpListenerContext = oListener.GetContext()
            Answer(oContext.Request, oContext.Response)
            oContext.Response.Close()
        Loop
    End Sub

    Private Sub Answer(oRequest As Net.HttpListenerRequest, oResponse As Net.HttpListenerResponse)
        Dim sPath As String = oRequest.Url.AbsolutePath
        Dim sLogOnPath As String = If(miVersion = 2, "/login.htm", "/html/login.html")
        Dim sMainPath As String = If(miVersion = 2, "/index.htm", "/html/application.html")
        Dim oSession As Net.Cookie = oRequest.Cookies("session")
        Dim sPage As String
        If sPath = sLogOnPath AndAlso oRequest.HttpMethod = "POST" AndAlso LogOnMatches(oRequest) Then
            Dim sSession As String = Guid.NewGuid.ToString("N")
            moSessions.Add(sSession)
            oResponse.AppendHeader("Set-Cookie", "session=" & sSession & "; Path=/")
            oResponse.Redirect(sMainPath)
            Return
        ElseIf sPath = sLogOnPath OrElse (sPath = "/" And miVersion = 2) Then
            sPage = LogOnPage()
        ElseIf sPath = "/" Then
            sPage = "<frameset rows=""100%""><frame name=""main"" src=""" & sLogOnPath & """></frameset>"
        ElseIf oSession Is Nothing OrElse Not moSessions.Contains(oSession.Value) Then
            oResponse.Redirect("/")
            Return
        ElseIf sPath = sMainPath Then
            sPage = MainPage()
        ElseIf sPath = "/dhealth.htm" Or sPath = "/html/info_system.html" Then
            sPage = HealthPage()
        Else
            oResponse.StatusCode = 404
            sPage = "<h1>Not Found</h1>"
        End If
        Dim myBytes As Byte() = Text.Encoding.UTF8.GetBytes("<html><head><title>raldaNex " & miVersion & "</title></head>" & sPage & "</html>")
        oResponse.ContentType = "text/html; charset=utf-8"
        oResponse.OutputStream.Write(myBytes, 0, myBytes.Length)
    End Sub

    Private Function LogOnMatches(oRequest As Net.HttpListenerRequest) As Boolean
        Dim myFields As New Dictionary(Of String, String)
        Using oReader As New IO.StreamReader(oRequest.InputStream)
            For Each sPair As String In oReader.ReadToEnd().Split("&"c)
                Dim sParts As String() = sPair.Replace("+", " ").Split("="c)
                If sParts.Length = 2 Then myFields(Uri.UnescapeDataString(sParts(0))) = Uri.UnescapeDataString(sParts(1))
            Next
        End Using
        Dim sUserField As String = If(miVersion = 2, "UN", "username")
        Dim sPasswordField As String = If(miVersion = 2, "PW", "password")
        Return myFields.ContainsKey(sUserField) AndAlso myFields(sUserField) = moData("user") AndAlso myFields.ContainsKey(sPasswordField) AndAlso myFields(sPasswordField) = moData("password")
    End Function

    Private Function LogOnPage() As String
        Select Case miVersion
            Case 2
                Return "<body><form method=""post"" action=""/login.htm"">User <input id=""UN"" name=""UN""> Password <input id=""PW"" name=""PW"" type=""password""> <input type=""submit"" value=""Log On""></form></body>"
            Case 5
                Return "<body><form class=""login-form"" method=""post"" action=""/html/login.html""><input id=""username"" name=""username""><input id=""password"" name=""password"" type=""password""><button id=""login-form__submit"" type=""submit"">Log In</button></form></body>"
            Case Else
                Return "<body><form id=""ID_LOGON"" method=""post"" action=""/html/login.html""><input id=""usernameInput"" name=""username""><input id=""passwordInput"" name=""password"" type=""password""><button type=""submit"">Log In</button></form></body>"
        End Select
    End Function

    Private Function MainPage() As String
        Select Case miVersion
            Case 2
                Return "<body><h1>raldaNex 2</h1><a href=""/dhealth.htm"">System Health</a></body>"
            Case 5
                Return "<body><span id=""app_version"">raldaNex 5</span></body>"
            Case Else
                Return "<body><div id=""appHeader"">raldaNex " & miVersion & "</div></body>"
        End Select
    End Function

    Private Function HealthPage() As String
        Dim sLines As String = ""
        For i As Integer = 0 To If(miVersion <= 3, 4, 8)
            Dim sLabel As String = msHealth(i, 0)
            Dim sReading As String = Net.WebUtility.HtmlEncode(moData(msHealth(i, 1)))
            Dim sId As String = If(miVersion = 3 And i = 4, "driveStatus", msHealth(i, 2))
            If miVersion = 2 Then
                sLines &= "<tr><td>" & sLabel & "</td><td>" & sReading & "</td></tr>"
            ElseIf miVersion = 3 Then
                sLines &= "<div id=""" & sId & """><span>" & sReading & "</span><span>" & sLabel & "</span></div>"
            Else
                sLines &= "<div id=""" & sId & """><span class=""icon""></span><span>" & sLabel & "</span><span>" & sReading & "</span></div>"
            End If
        Next
        If miVersion = 2 Then
            Return "<body><table><tbody><tr><td>raldaNex 2</td></tr></tbody></table><table><tbody><tr><td>System Health</td></tr></tbody></table><table><tbody>" & sLines & "</tbody></table></body>"
        End If
        Return "<body>" & sLines & "</body>"
    End Function
End Module
