Imports System.Net.Sockets

''' <summary>
''' Each job through PcReader.exe as it runs, read back from the INI and XML it writes.
''' </summary>
<Collection("PcReader folder")>
Public Class JobTests
    <Fact>
    Public Sub Computer_WritesThisComputerFromTheStandInsAndThisMachine()
        ' RegistrySeed runs to its end before WebStandIn or PcReader start.
        Using mySeed As Process = StartMono(StubProgram("RegistrySeed"), "")
            mySeed.WaitForExit()
        End Using
        ' WebStandIn must stay up during the run. Finally kills and disposes it whether or not the
        ' run succeeds.
        Dim myWeb As Process = StartMono(StubProgram("WebStandIn"), "")
        Try
            ' The job runs only after something accepts connections on port 443, or after the wait
            ' gives up.
            WaitForPort443()
            RunPcReader("COMPUTER")
        Finally
            If Not myWeb.HasExited Then myWeb.Kill()
            myWeb.Dispose()
        End Try

        ' From wmi.txt, registry.txt (Office key decoded) and this machine.
        Assert.Equal("x64-based PC", Ini("ThisComputer", "lblSystemType"))
        Assert.Equal("OptiPlex 7070", Ini("ThisComputer", "lblComputerModel"))
        Assert.StartsWith("RVH6W-8N2PT-KJ3CX-GQ9M4-7DYBF, ", Ini("ThisComputer", "lblWindowsKey"))
        Assert.Equal("32", Ini("ThisComputer", "lblOfficeArcitecture"))
        Assert.Equal("H7KQW-3MCXP-9TBV2-DJYG4-RF68X", Ini("ThisComputer", "lblOfficeKey"))
        Assert.Equal("Microsoft Office Professional Plus 2010", Ini("ThisComputer", "lblOfficeVersion"))
        ' Only the end of the CPU text is fixed, and its core count must equal this machine's
        ' processor count.
        Assert.Matches(" GHz, on " & Environment.ProcessorCount & " cores\.$", Ini("ThisComputer", "lblCpuSpeed"))
        Assert.Equal(My.Computer.Name, Ini("ThisComputer", "lblComputerName"))
        ' The first field of /proc/uptime is the seconds since boot. It uses a dot, hence the
        ' invariant culture.
        Dim dUptime As Double = Double.Parse(File.ReadAllText("/proc/uptime").Split(" "c)(0), Globalization.CultureInfo.InvariantCulture)
        ' The saved uptime groups digits with commas and adds a part in parentheses. The text
        ' before "(", without commas, is the seconds, allowed from 120 seconds behind now to 2
        ' seconds ahead.
        Assert.InRange(CDbl(Ini("ThisComputer", "lblUpTimeInSeconds").Split("("c)(0).Replace(",", "")), dUptime - 120, dUptime + 2)
        Assert.Equal("127.0.0.1", Ini("ThisComputer", "lblExternalIP"))

        ' Each XML row comes back as a string array, printer name first.
        Dim myPrinters As List(Of String()) = XmlRows("Printers.xml")
        Assert.Equal({"HP LaserJet M404 (Default)", "192.168.10.21"}, myPrinters(0))
        Assert.Equal("Microsoft Print to PDF", myPrinters(1)(0))
    End Sub

    <Fact>
    Public Sub HardDrives_ListsMountPointsByHandAndNoDriveLettersAutomatically()
        ' rbHardDrivesFindAuto=False makes the job use the hand-entered list: mount point "/" with
        ' 1000, which column 5 shows as 1,000,000,000.
        RunPcReader("HARDDRIVES", "HardDrives", "rbHardDrivesFindAuto=False", "HardDrives", "txtHardDrivesDrives=/,1000")
        Dim myRoot As New DriveInfo("/")
        Dim myRow As String() = XmlRows("HardDrives.xml").Single
        ' FormatNumber with 0 decimals and digit grouping matches the program's text, so 1000000
        ' becomes "1,000,000".
        Assert.Equal({"/", FormatNumber(myRoot.TotalSize, 0, , , TriState.True), "1,000,000,000"}, {myRow(0), myRow(3), myRow(5)})

        ' The letters c to z do not exist here.
        RunPcReader("HARDDRIVES", "HardDrives", "rbHardDrivesFindAuto=True", "HardDrives", "txtHardDrivesMinimum=1")
        ' With automatic finding and no drive letters here, the XML has no rows.
        Assert.Empty(XmlRows("HardDrives.xml"))
    End Sub

    <Fact>
    Public Sub Processes_CountsThisMachinesProcesses()
        ' Process 1 always exists on Linux, so its name is a process certain to be running.
        Dim sFirst As String = Process.GetProcessById(1).ProcessName
        ' The setting lists name,number pairs separated by semicolons.
        RunPcReader("PROCESSES", "ProcessMonitor", "txtProcesses=" & sFirst & ",1;nosuchprocess,2")
        Dim myRows As List(Of String()) = XmlRows("Processes.xml")
        Assert.Equal({sFirst, "True"}, myRows(0).Take(2).ToArray)
        ' Column 2 is a count of running instances, so it must be at least one.
        Assert.True(CInt(myRows(0)(2)) >= 1)
        ' A process that is not running gives False and 0 and keeps its configured 2 in the last
        ' column.
        Assert.Equal({"nosuchprocess", "False", "0", "2"}, myRows(1))
    End Sub

    <Fact>
    Public Sub Services_StartsAStoppedServiceMarkedYAndLeavesOneMarkedN()
        ' Both services start out Stopped in the services.txt that the run reads.
        File.WriteAllLines(Path.Combine(Folder, "services.txt"), {"W32Time=Stopped", "wuauserv=Stopped"})
        RunPcReader("SERVICES", "ServicesMonitor", "txtServicesMonitor=W32Time,Y;wuauserv,N")
        Dim myRows As List(Of String()) = XmlRows("Services.xml")
        Assert.Equal({"W32Time", "True", "True"}, myRows(0).Take(3).ToArray)
        ' The fourth column holds when the service was started. TryParse into a throwaway Date
        ' only checks that it parses.
        Assert.True(Date.TryParse(myRows(0)(3), New Date))
        ' The service marked N stays stopped and is not started, so its date column is empty.
        Assert.Equal({"wuauserv", "False", "False", ""}, myRows(1))
        ' The run writes the new states back, so only W32Time becomes Running.
        Assert.Equal({"W32Time=Running", "wuauserv=Stopped"}, File.ReadAllLines(Path.Combine(Folder, "services.txt")))
    End Sub

    Private Sub WaitForPort443()
        ' Up to 40 tries 250 ms apart give about 10 seconds. After the last failed try this
        ' returns without an error, and the job runs anyway.
        For i As Integer = 1 To 40
            Try
                ' Returning inside Using still disposes the client before the method exits.
                Using myClient As New TcpClient("127.0.0.1", 443)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(250)
            End Try
        Next
    End Sub
End Class
