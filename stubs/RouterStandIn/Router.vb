' Stands in for a MikroTik router (a device): answers the RouterOS API on 127.0.0.1, port 8728
' or the one given, from the menus seeded from Router.txt. Start: RouterStandIn.exe [port]
Module Router
    Private moMenus As New Dictionary(Of String, List(Of Dictionary(Of String, String)))
    Private miLastId As Integer = 0

    Sub Main(args As String())
        LoadMenus(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Router.txt"))
        If args.Length = 2 AndAlso args(0) = "seed" Then
            SeedIni(args(1), moMenus("/user")(0))
            Return
        End If
        Dim iPort As Integer = If(args.Length > 0, CInt(args(0)), 8728)
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, iPort)
        oListener.Start()
        Console.WriteLine("Router stand-in listening on 127.0.0.1:" & iPort)
        Do
            Dim oClient As Net.Sockets.TcpClient = oListener.AcceptTcpClient()
            Dim oThread As New Threading.Thread(Sub() Serve(oClient))
            oThread.IsBackground = True
            oThread.Start()
        Loop
    End Sub

    Private Sub LoadMenus(sFile As String)
        Dim myRows As List(Of Dictionary(Of String, String)) = Nothing
        For Each sLine As String In IO.File.ReadAllLines(sFile)
            If sLine.StartsWith("[") Then
                myRows = New List(Of Dictionary(Of String, String))
                moMenus(sLine.Trim("["c, "]"c)) = myRows
            ElseIf sLine.Contains("=") And Not sLine.StartsWith("#") Then
                Dim myRow As New Dictionary(Of String, String) From {{".id", NewId()}}
                For Each sPair As String In sLine.Split("|"c)
                    myRow(sPair.Substring(0, sPair.IndexOf("=")).Trim) = sPair.Substring(sPair.IndexOf("=") + 1).Trim
                Next
                myRows.Add(myRow)
            End If
        Next
    End Sub

    Private Function NewId() As String
        miLastId += 1
        Return "*" & Hex(miLastId)
    End Function

    ''' <summary>
    ''' One client: sentences in, replies out, until it closes.
    ''' </summary>
    Private Sub Serve(oClient As Net.Sockets.TcpClient)
        Try
            Using oClient
                Dim oStream As IO.Stream = oClient.GetStream
                Dim bLoggedIn As Boolean = False
                Do
                    Dim sWords As List(Of String) = ReadSentence(oStream)
                    If sWords Is Nothing Then Exit Do
                    If sWords.Count = 0 Then Continue Do
                    SyncLock moMenus
                        For Each sReply As String() In Answer(sWords, bLoggedIn)
                            WriteSentence(oStream, sReply)
                        Next
                    End SyncLock
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("Client dropped: " & ex.Message)
        End Try
    End Sub

    Private Function Answer(sWords As List(Of String), ByRef bLoggedIn As Boolean) As List(Of String())
        Dim myArgs As New Dictionary(Of String, String)
        Dim myQuery As New Dictionary(Of String, String)
        For Each sWord As String In sWords.Skip(1)
            Dim iEquals As Integer = sWord.IndexOf("=", 1)
            If iEquals < 0 Then Continue For
            ' A real router also takes query words with operators, such as ?>name=value or ?-name.
            ' This stub handles them differently: ?-name has no = after its first character, so it
            ' is skipped. ?>name=value becomes an equality test on a property literally called
            ' >name, which no row holds.
            If sWord.StartsWith("?") Then
                myQuery(sWord.Substring(1, iEquals - 1)) = sWord.Substring(iEquals + 1)
            Else
                myArgs(sWord.Substring(1, iEquals - 1)) = sWord.Substring(iEquals + 1)
            End If
        Next

        If sWords(0) = "/login" Then
            bLoggedIn = moMenus("/user").Exists(Function(r) r("name") = Attribute(myArgs, "name") And r("password") = Attribute(myArgs, "password"))
            Return IIf(bLoggedIn, Done(), Trap("invalid user name or password (6)"))
        End If
        If Not bLoggedIn Then Return Trap("not logged in")

        Dim iSlash As Integer = sWords(0).LastIndexOf("/")
        Dim sMenu As String = sWords(0).Substring(0, Math.Max(iSlash, 0))
        If Not moMenus.ContainsKey(sMenu) Then Return Trap("no such command prefix")
        Dim myRows As List(Of Dictionary(Of String, String)) = moMenus(sMenu)
        ' Without an .id, set and run act on every row (the settings menus have one).
        Dim sId As String = Attribute(myArgs, ".id")
        Dim myTargets As List(Of Dictionary(Of String, String)) = myRows.FindAll(Function(r) sId Is Nothing OrElse r(".id") = sId)
        myArgs.Remove(".id")

        Select Case sWords(0).Substring(iSlash + 1)
            Case "print"
                Dim myReply As New List(Of String())
                ' A real router limits each !re to the properties named in =.proplist=. This stub
                ' leaves .proplist unused in myArgs and returns every property of each matching
                ' row, .id included.
                For Each myRow In myRows.Where(Function(r) myQuery.All(Function(q) Attribute(r, q.Key) = q.Value))
                    myReply.Add({"!re"}.Concat(myRow.Select(Function(kv) "=" & kv.Key & "=" & kv.Value)).ToArray)
                Next
                Return myReply.Concat(Done()).ToList
            Case "add"
                Dim myRow As New Dictionary(Of String, String)(myArgs)
                myRow(".id") = NewId()
                myRows.Add(myRow)
                Return New List(Of String()) From {New String() {"!done", "=ret=" & myRow(".id")}}
            Case "set", "remove", "run"
                If myTargets.Count = 0 Then Return Trap("no such item")
                For Each myRow In myTargets
                    For Each kv In myArgs
                        If sWords(0).EndsWith("/set") Then myRow(kv.Key) = kv.Value
                    Next
                    If sWords(0).EndsWith("/remove") Then myRows.Remove(myRow)
                Next
                Return Done()
        End Select
        Return Trap("no such command")
    End Function

    Private Function Attribute(myWords As Dictionary(Of String, String), sName As String) As String
        Dim sValue As String = Nothing
        myWords.TryGetValue(sName, sValue)
        Return sValue
    End Function

    Private Function Done() As List(Of String())
        Return New List(Of String()) From {New String() {"!done"}}
    End Function

    Private Function Trap(sMessage As String) As List(Of String())
        Return New List(Of String()) From {New String() {"!trap", "=message=" & sMessage}, New String() {"!done"}}
    End Function
End Module
