Imports System.Reflection

''' <summary>
''' The rules the jobs rest on: uptime text, number cleaning, product key decoding, and the drive,
''' process and service lists' minimums, colours and tab counts.
''' </summary>
<Collection("PcReader folder")>
Public Class RuleTests
    <Fact>
    Public Sub SecondsToText_FoldsUnitsAboveTheLargestShown()
        Assert.Equal("2 w, 1 d, 1 h, 1 m, 1 s", modValidate.SecondsToText(2 * 604800 + 90061, modValidate.UpToUnit.Weeks))
        Assert.Equal("1501 m, 1 s", modValidate.SecondsToText(90061, modValidate.UpToUnit.Minutes))
    End Sub

    <Fact>
    Public Sub MakeZeroIfNull_DropsCommasAndSpacesAndFallsBack()
        Assert.Equal(12345.0, modValidate.MakeZeroIfNull("1,234 5"))
        Assert.Equal(0.0, modValidate.MakeZeroIfNull("n/a"))
        Assert.Equal(7.0, modValidate.MakeZeroIfNull(Nothing, "7"))
    End Sub

    <Fact>
    Public Sub DecodeClass_PutsTheNOfANewerKeyInPlace()
        ' A key with N (Office 2013 and later, Windows 8 and later): bit 3 of the last byte is set.
        Dim myKey As Byte() = {&H37, &HA2, &HFC, &HE7, &H4F, &H82, &H22, &HED, &HA9, &HC9, &H4C, &HD7, &H88, &H2B, &H9}
        Dim myDigitalProductID As Byte() = Enumerable.Repeat(CByte(0), 10).Concat(myKey).ToArray
        Assert.Equal("VK2TN-Q7MXH-B4RJD-8CYWF-G3P69", New Decode_class(myDigitalProductID, 10).DecodeMyArray)
    End Sub

    <Fact>
    Public Sub Drives_ListOnlyThoseAboveTheMinimumAndPinkTheLowOnes()
        Using myForm As New frmPcReaderMain
            Dim myRoot As New DriveInfo("/")
            ' Between free and total space: listed, and pink as too little is free.
            Dim lLow As Long = (myRoot.TotalSize + myRoot.TotalFreeSpace) \ 2000000
            myForm.rbHardDrivesFindAuto.Checked = False
            myForm.rbHardDrivesFindManual.Checked = True
            myForm.txtHardDrivesDrives.Text = "/," & lLow & ";/,1000;/," & (myRoot.TotalSize \ 1000000 + 1)
            CallPrivate(myForm, "GetDrivesStats")
            Assert.Equal(2, myForm.lstHardDrives.Items.Count)
            Assert.Equal(FormatNumber(lLow * 1000000, 0, , , TriState.True), myForm.lstHardDrives.Items(0).SubItems(5).Text)
            Assert.Equal(Color.LightPink, myForm.lstHardDrives.Items(0).BackColor)
            Assert.Equal(SystemColors.Window, myForm.lstHardDrives.Items(1).BackColor)
            Assert.Equal("Drives Stats (1)", myForm.TabControl1.TabPages(1).Text)

            ' Each click of the read button reads again, with the drives the INI holds then.
            modIni.WriteIni(gsIniFileName, "HardDrives", "rbHardDrivesFindAuto", "False")
            For Each sDrives As String In {"/,1000", "/,1000;/,1000"}
                modIni.WriteIni(gsIniFileName, "HardDrives", "txtHardDrivesDrives", sDrives)
                CallPrivate(myForm, "cmdReadHardDrives_Click", Nothing, EventArgs.Empty)
            Next
            Assert.Equal(2, myForm.lstHardDrives.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Processes_PinkOnlyTooFewInstances()
        Using myForm As New frmPcReaderMain
            Dim sMine As String = Process.GetCurrentProcess.ProcessName
            myForm.txtProcesses.Text = sMine & ",1;" & sMine & ",1000;nosuchprocess,0"
            CallPrivate(myForm, "GetRunningProcesses")
            Assert.Equal({SystemColors.Window, Color.LightPink, SystemColors.Window},
                         myForm.lstProcesses.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor).ToArray)
            Assert.Equal("Processes (1)", myForm.TabControl1.TabPages(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Services_PinkEveryStoppedOneAndShowTheRestartTime()
        Using myForm As New frmPcReaderMain
            Dim dRestarted As New DateTime(2024, 5, 6, 7, 8, 9)
            CallPrivate(myForm, "AddMyServiceToTheList", "W32Time", True, True, True, dRestarted)
            CallPrivate(myForm, "AddMyServiceToTheList", "wuauserv", False, False, False, dRestarted)
            Assert.Equal("2024-05-06 07:08:09", myForm.lstServices.Items(0).SubItems(3).Text)
            Assert.Equal("", myForm.lstServices.Items(1).SubItems(3).Text)
            Assert.Equal({SystemColors.Window, Color.LightPink},
                         myForm.lstServices.Items.Cast(Of ListViewItem).Select(Function(i) i.BackColor).ToArray)
            Assert.Equal("Services (1)", myForm.TabControl1.TabPages(3).Text)
        End Using
    End Sub

    Private Sub CallPrivate(myForm As frmPcReaderMain, sMethod As String, ParamArray args() As Object)
        GetType(frmPcReaderMain).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(myForm, args)
    End Sub
End Class
