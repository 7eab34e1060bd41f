' MikroRead's jobs through its own code, against the router stand-in that
' RouterFixture runs on 127.0.0.1:8728 with the data of stubs/RouterStandIn/Router.txt.
Public Class RouterFixture
    Implements IDisposable

    ''' <summary>
    ''' The router process starts as soon as the fixture is created, before the constructor body
    ''' probes it. xUnit creates one fixture for the whole "Router" collection, so every test in it
    ''' shares this process.
    ''' </summary>
    Public ReadOnly Router As Process = StartMono("RouterStandIn.exe")

    ''' <summary>
    ''' Runs a program of the test folder under Mono, as the start scripts do.
    ''' </summary>
    Public Shared Function StartMono(sProgram As String, Optional sArguments As String = "") As Process
        ' The program path is wrapped in double quotes so that a base directory with spaces stays
        ' one argument. sArguments follows after a space, so the default empty string leaves only
        ' a trailing space.
        Dim oStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sProgram) & """ " & sArguments)
        ' UseShellExecute must be False for the EnvironmentVariables set on the next line to reach
        ' the started process.
        oStart.UseShellExecute = False
        ' MONO_IOMAP=all lets Mono resolve Windows-style paths and mismatched file-name case on a
        ' case-sensitive file system.
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(oStart)
    End Function

    ''' <summary>
    ''' Waits until the stand-in takes a connection.
    ''' </summary>
    Public Sub New()
        ' Up to 100 probes with 200 ms pauses give the router roughly 20 seconds, plus connect
        ' time, to start listening.
        For iTry As Integer = 1 To 100
            Try
                ' Opening and at once closing a connection only proves that the port accepts. The
                ' next line then leaves the constructor.
                Using oProbe As New Net.Sockets.TcpClient("127.0.0.1", 8728)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                ' A process that has already exited will never listen, so the loop stops early and
                ' reports its exit code instead of using up every try.
                If Router.HasExited Then Throw New InvalidOperationException("RouterStandIn stopped with code " & Router.ExitCode)
                Threading.Thread.Sleep(200)
            End Try
        Next
        ' This is reached only when all 100 probes failed while the process kept running.
        Throw New TimeoutException("RouterStandIn does not listen on 127.0.0.1:8728")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The Using block disposes the Process object after the kill, or right away if the router
        ' had already stopped.
        Using Router
            If Not Router.HasExited Then Router.Kill()
        End Using
    End Sub
End Class

''' <summary>
''' The name ties this definition to every [Collection("Router")] class. Those classes share one
''' RouterFixture and do not run in parallel with each other.
''' </summary>
<CollectionDefinition("Router")>
Public Class RouterCollection
    Implements ICollectionFixture(Of RouterFixture)
End Class

''' <summary>
''' Membership in the collection gives these tests the running router, even though the class takes
''' no fixture argument.
''' </summary>
<Collection("Router")>
Public Class MikroReadTests
    Private Const User As String = "admin"
    Private Const Password As String = "standin"

    ''' <summary>
    ''' OnClick is protected, so reflection calls it to raise Click as a user click would, without
    ''' showing the form.
    ''' </summary>
    Private Shared Sub Click(oControl As Windows.Forms.Control)
        GetType(Windows.Forms.Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ConnectAndRead_LabelsShowTheRoutersData()
        Using f As New frmMicroRead
            Dim sResult As String = ""
            ' The form's own ConnectToRouter is used, so its refusal handling is part of what is
            ' tested.
            Assert.True(f.ConnectToRouter(f.moConnection, "127.0.0.1", User, Password, sResult))

            ' The next assertion checks the labels themselves, so the read values must come back
            ' through these Text arguments.
            Assert.True(ReadRouterInfoNow(f.moConnection, f.lblRouterModel.Text, f.lblSerialNumber.Text, f.lblFirmware.Text))
            Assert.Equal({"RB4011iGS+", "SI0000STAND", "7.14.3"}, {f.lblRouterModel.Text, f.lblSerialNumber.Text, f.lblFirmware.Text})
            Assert.True(AllowRemoteRequest(f.moConnection))
            Assert.True(ReadCouldNow(f.moConnection, f.lblCloud.Text, f.lblExternalIP.Text))
            Assert.Equal("Cloud Is Enabled" & vbCrLf & "Public Address Is: 203.0.113.7" & vbCrLf & "DNS Name Is: standin.router.invalid" & vbCrLf, f.lblCloud.Text)
            Assert.Equal("203.0.113.7", f.lblExternalIP.Text)
            Assert.True(ReadIpServiceNow(f.moConnection, f.lblIpServices.Text))
            ' Splitting on CRLF with RemoveEmptyEntries drops the empty piece after the final line
            ' break, so a count of six means six services.
            Dim sServices As String() = f.lblIpServices.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(6, sServices.Length)
            ' A service with no address still ends in "Address: " with a trailing space.
            Assert.Equal("telnet: Disabled / Port: 23 / Address: ", sServices(0))
            Assert.Equal("api: ENABLED / Port: 8728 / Address: 127.0.0.0/8", sServices(4))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectFails_RefusedAndWrongPasswordShowTheirMessages()
        Using f As New frmMicroRead
            Dim sResult As String = ""
            ' Nothing listens on 127.0.0.2: the stand-in takes 127.0.0.1 only.
            Assert.False(f.ConnectToRouter(f.moConnection, "127.0.0.2", User, Password, sResult))
            ' Only the lowercased word "refused" is checked, because the exact socket message
            ' varies.
            Assert.Contains("refused", sResult.ToLower)
            ' ConnectToRouter writes this text only when the message holds both "connection" and
            ' "refused".
            Assert.Equal("Connection Refused", f.lblRouterModel.Text)

            ' The second attempt reuses the same form and connection after the refused one.
            Assert.False(f.ConnectToRouter(f.moConnection, "127.0.0.1", User, "wrong", sResult))
            Assert.Equal("invalid user name or password (6)", sResult)
            ' With the log-on rejected, a read through this connection must fail.
            Assert.False(ReadRouterInfoNow(f.moConnection, f.lblRouterModel.Text, f.lblSerialNumber.Text, f.lblFirmware.Text))
        End Using
    End Sub

    <Fact>
    Public Sub MikrotikToDataTable_FillsEachModulesColumnsFromTheRoutersFields()
        Dim sResult As String = ""
        ' This test uses the module's ConnectToRouter and moConnection rather than a form, so no
        ' labels are involved.
        Assert.True(modMikrotik.ConnectToRouter(modMikrotik.moConnection, "127.0.0.1", User, Password, sResult))
        ' The lambda fills a fresh table for one module and returns the named columns of row 0 as
        ' strings. The module name is the assert message, so a failing read names its module.
        Dim sFirstRow = Function(oModule As Mikrotik_Module_enum, sColumns As String()) As String()
                            Dim dt As New Data.DataTable
                            Assert.True(MikrotikToDataTable(modMikrotik.moConnection, dt, oModule), oModule.ToString)
                            ' Rows(0) throws when a module returns no rows, which also fails the
                            ' test.
                            Return sColumns.Select(Function(s) dt.Rows(0)(s).ToString).ToArray
                        End Function
        Assert.Equal({"telnet", "23"}, sFirstRow(Mikrotik_Module_enum.IpService, {"name", "port"}))
        Assert.Equal({"admin"}, sFirstRow(Mikrotik_Module_enum.users, {"name"}))
        Assert.Equal({"Auto_Upgrade_Firmware_Script"}, sFirstRow(Mikrotik_Module_enum.Scripts, {"name"}))
        Assert.Equal({"192.0.2.1", "pool1", "yes"}, sFirstRow(Mikrotik_Module_enum.PPP_Profile, {"local-address", "remote-address", "change-tcp-mss"}))
        Assert.Equal({"ether1", "192.0.2.254"}, sFirstRow(Mikrotik_Module_enum.dhcp_client, {"interface", "gateway"}))
    End Sub

    <Fact>
    Public Sub Auto_SavesTheReadingsToTheIniAndCloses()
        ' The program reads Settings.ini from this same folder. The file is deleted first so that
        ' only the three log-on keys exist before the run.
        Dim sIni As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.ini")
        IO.File.Delete(sIni)
        WriteIni(sIni, "Mikrotik", "IP", "127.0.0.1")
        WriteIni(sIni, "Mikrotik", "User", User)
        ' The password is stored encrypted because GetSettings decrypts what it reads.
        WriteIni(sIni, "Mikrotik", "Password", EncryptString(Password))

        ' With "AUTO", the form loads the settings, connects, reads, saves, and then closes after
        ' its countdown of about four seconds.
        Using oProgram As Process = RouterFixture.StartMono("MikroRead.exe", "AUTO")
            Dim bExited As Boolean = oProgram.WaitForExit(60000)
            ' A program that has not exited is killed, so it does not keep running against the
            ' INI.
            If Not bExited Then oProgram.Kill()
            Assert.True(bExited, "MikroRead auto did not close")
        End Using

        ' The "missing" default makes an unwritten key fail with a readable value.
        Dim sSaved = Function(sKey As String) ReadIni(sIni, "Mikrotik", sKey, "missing")
        Assert.Equal("RB4011iGS+", sSaved("lblRouterInfo"))
        Assert.Equal("SI0000STAND", sSaved("lblSerialNumber"))
        Assert.Equal("7.14.3", sSaved("lblFirmware"))
        Assert.Equal("Enabled", sSaved("lblAllowRequestDNS"))
        Assert.Equal("203.0.113.7", sSaved("lblExternalIP"))
        ' Only the start is compared. The CRLF between the label's lines is saved as two spaces.
        Assert.StartsWith("Cloud Is Enabled  Public Address Is: 203.0.113.7", sSaved("lblCloud"))
        Assert.StartsWith("telnet: Disabled / Port: 23", sSaved("lblIpServices"))
        ' The value is written as yyyy-MM-dd HH:mm:ss. The two-minute window shows that this run
        ' wrote it.
        Assert.True(Date.Now - Date.Parse(sSaved("Mikrotik_LastRead")) < TimeSpan.FromMinutes(2))
    End Sub

    <Fact>
    Public Sub ClickingAReading_ShowsItInTheReadOutBox_StopTimerKeepsTheFormOpen()
        Using f As New frmMicroRead
            ' Each label gets its own name as text, so a handler that copies the wrong label
            ' fails.
            For Each oLabel As Windows.Forms.Label In {f.lblAllowRequestDNS, f.lblCloud, f.lblIpServices, f.lblRouterModel}
                oLabel.Text = "reading of " & oLabel.Name
                Click(oLabel)
                Assert.Equal("reading of " & oLabel.Name, f.txtReadOut.Text)
            Next

            ' The timer is enabled by hand, since only auto mode enables it.
            f.Timer1.Enabled = True
            Click(f.cmdStopTimer)
            Assert.False(f.Timer1.Enabled)
            Assert.False(f.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ClickingInternalIP_ShowsThisMachinesIPv4Addresses()
        Using f As New frmMicroRead
            f.ToolStripStatusLabel3.PerformClick()
            ' The pattern requires one or more dotted IPv4 addresses joined by ", ". An empty
            ' result, from no IPv4 address or a failed lookup, fails.
            Assert.Matches("^\d+\.\d+\.\d+\.\d+(, \d+\.\d+\.\d+\.\d+)*$", f.lblInternalIP.Text)
        End Using
    End Sub
End Class
