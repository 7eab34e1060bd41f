' RALDANEX's log-on and reading: RALDANEX.exe runs under Mono with the browser engine stand-in
' (MONO_BROWSER_ENGINE=webkit) against the console stand-ins ConsoleFixture runs on 127.0.0.1, one for
' each page flow, with the log-on and readings of stubs/ConsoleStandIn/Console.txt.
Public Class ConsoleFixture
    Implements IDisposable

    Public ReadOnly Data As New Dictionary(Of String, String)
    Private ReadOnly moConsoles As New List(Of Process)

    Public Shared Function Port(iVersion As Integer) As Integer
        Return 18180 + iVersion
    End Function

    Public Sub New()
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        For Each sLine As String In IO.File.ReadAllLines(IO.Path.Combine(sDir, "Console.txt")).Where(Function(s) s.Contains("=") And Not s.StartsWith("#"))
            Data(sLine.Substring(0, sLine.IndexOf("="))) = sLine.Substring(sLine.IndexOf("=") + 1)
        Next
        For iVersion As Integer = 2 To 5
            Dim oStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(sDir, "ConsoleStandIn.exe") & """ " & Port(iVersion) & " " & iVersion)
            oStart.UseShellExecute = False
            moConsoles.Add(Process.Start(oStart))
        Next
        ' Ready once each takes a connection.
        For iVersion As Integer = 2 To 5
            For iTry As Integer = 1 To 100
                Try
                    Using oProbe As New Net.Sockets.TcpClient("127.0.0.1", Port(iVersion))
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(200)
                End Try
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oConsole As Process In moConsoles
            If Not oConsole.HasExited Then oConsole.Kill()
            oConsole.WaitForExit(10000)
            oConsole.Dispose()
        Next
    End Sub
End Class

<CollectionDefinition("Console")>
Public Class ConsoleCollection
    Implements ICollectionFixture(Of ConsoleFixture)
End Class

''' <summary>
''' The tests share RALDANEX.exe, its Settings.ini and its log in this folder, so they run one at a time.
''' </summary>
<Collection("Console")>
Public Class RALDANEXTests
    Private ReadOnly moConsole As ConsoleFixture
    Private ReadOnly msDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly msIni As String = IO.Path.Combine(msDir, "Settings.ini")
    ''' <summary>The INI readings (gsRaldanexReading_ + name) and their names in Console.txt.</summary>
    Private ReadOnly msReadings As String(,) = {{"Fans", "fans"}, {"Temperatures", "temperatures"}, {"Vrms", "vrms"}, {"PowerSupplies", "powersupplies"}, {"Drives", "drives"}, {"Network", "network"}, {"Processors", "processors"}, {"Memory", "memory"}, {"Bios", "bios"}}

    Public Sub New(oConsole As ConsoleFixture)
        moConsole = oConsole
    End Sub

    ''' <summary>
    ''' Points INI [RALDANEX] at the console of that version with the user and the encrypted password,
    ''' runs RALDANEX.exe and returns True when it closes by itself. When its log shows sEndOn first,
    ''' the run is ended there and the result is False.
    ''' </summary>
    Private Function RunRaldanex(iVersion As Integer, sPassword As String, Optional sEndOn As String = Nothing) As Boolean
        WriteIni(msIni, "RALDANEX", "txtRALDANEXAddress", "http://127.0.0.1:" & ConsoleFixture.Port(iVersion))
        WriteIni(msIni, "RALDANEX", "txtRALDANEXUser", moConsole.Data("user"))
        WriteIni(msIni, "RALDANEX", "txtRALDANEXPassword", EncryptString(sPassword))
        WriteIni(msIni, "RALDANEX", "cboiLoVersion", "raldaNex " & iVersion)
        Dim sLog As String = IO.Path.Combine(msDir, "RALDANEX_Log.txt")
        Dim iLogStart As Integer = If(IO.File.Exists(sLog), IO.File.ReadAllText(sLog).Length, 0)
        Dim oStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(msDir, "RALDANEX.exe") & """")
        oStart.UseShellExecute = False
        oStart.EnvironmentVariables("MONO_BROWSER_ENGINE") = "webkit"
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using oProgram As Process = Process.Start(oStart)
            Dim dGiveUp As DateTime = Now.AddSeconds(150)
            Do Until oProgram.WaitForExit(500) OrElse Now > dGiveUp
                If sEndOn IsNot Nothing AndAlso IO.File.Exists(sLog) AndAlso IO.File.ReadAllText(sLog).Substring(iLogStart).Contains(sEndOn) Then Exit Do
            Loop
            If oProgram.HasExited Then Return True
            oProgram.Kill()
            oProgram.WaitForExit()
            Return False
        End Using
    End Function

    Private Function Reading(sName As String) As String
        Return ReadIni(msIni, "RALDANEX", "gsRaldanexReading_" & sName, "missing")
    End Function

    <Theory>
    <InlineData(2)>
    <InlineData(3)>
    <InlineData(4)>
    <InlineData(5)>
    Public Sub LogsOnReadsTheHealthPageSavesItAndCloses(iVersion As Integer)
        Dim dStart As DateTime = Now.AddSeconds(-1)
        Assert.True(RunRaldanex(iVersion, moConsole.Data("password")), "RALDANEX did not close by itself")
        For i As Integer = 0 To 8
            ' raldaNex 2 and 3 show no network, processors, memory or system board lines.
            Assert.Equal(If(i < 5 Or iVersion >= 4, moConsole.Data(msReadings(i, 1)), ""), Reading(msReadings(i, 0)))
        Next
        Dim sLastRead As String = ReadIni(msIni, "RALDANEX", "raldaNexLastRead", "")
        Assert.EndsWith(", Ok", sLastRead)
        Assert.InRange(DateTime.ParseExact(sLastRead.Substring(0, 19), "yyyy-MM-dd HH:mm:ss", Nothing), dStart, Now)
    End Sub

    <Fact>
    Public Sub WrongPassword_LogOnFailsAndTheIniKeepsItsReadings()
        For i As Integer = 0 To 8
            WriteIni(msIni, "RALDANEX", "gsRaldanexReading_" & msReadings(i, 0), "earlier " & i)
        Next
        WriteIni(msIni, "RALDANEX", "raldaNexLastRead", "earlier, Ok")
        ' The form stays open for its closing countdown after a failed log-on.
        Assert.False(RunRaldanex(4, "wrong", "Failed to get to the page of RALDANEX V3 or V4"), "RALDANEX closed without logging the failed log-on")
        For i As Integer = 0 To 8
            Assert.Equal("earlier " & i, Reading(msReadings(i, 0)))
        Next
        Assert.Equal("earlier, Ok", ReadIni(msIni, "RALDANEX", "raldaNexLastRead", ""))
    End Sub
End Class

''' <summary>
''' modREST's conversions: a table to the web service's text, and a JSON answer read from the address
''' given into a table.
''' </summary>
Public Class RestTests
    <Fact>
    Public Sub DataTableToText_KeepsEveryColumn_RESTGetToDataTable_ReadsTheGivenAddress()
        Dim dt As New Data.DataTable
        dt.Columns.Add("ID")
        dt.Columns.Add("Name")
        dt.Rows.Add("1", "Fans")
        dt.Rows.Add("2", "Drives")
        Assert.Equal("1^%^%Fans^^%^2^%^%Drives", DataTableToText(dt))

        Dim sJson As String = IO.Path.GetTempFileName
        Try
            IO.File.WriteAllText(sJson, "[{""id"":""1"",""name"":""Smith, John [Oslo]""},{""id"":""2"",""name"":""Doe""}]")
            Dim dtRead As Data.DataTable = RESTGetToDataTable(New Uri(sJson).AbsoluteUri)
            Assert.Equal({"1", "Smith, John [Oslo]", "2", "Doe"}, dtRead.Rows.Cast(Of Data.DataRow).SelectMany(Function(r) r.ItemArray).Select(Function(o) o.ToString).ToArray)
        Finally
            IO.File.Delete(sJson)
        End Try
    End Sub
End Class
