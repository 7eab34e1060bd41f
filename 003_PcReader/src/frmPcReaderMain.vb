' Gathers an inventory of the local machine: operating system, processor, memory, Office and
' product keys, external address, printers, drives, watched processes and services. Values go to
' an INI section keyed by label name, and each list view is saved as an XML file beside the
' program. On load it reads the product keys first, then runs either the readers named on the
' command line or all four in order, then closes; a timer ends the process after a countdown. The
' drive, process and service readers each take a "name,value;" watch list from the INI file, fill
' a ListView, color failing rows pink and put the count of failing rows in their tab's title. All
' work runs synchronously on the UI thread, SetStatus repaints so progress shows, and most methods
' catch and log their own exceptions so one failing step does not stop the others.
Imports System.Net
Imports System.Management.Automation

Public Class frmPcReaderMain
    ''' <summary>
    ''' Module name passed to WriteToErrorLog by most methods; some pass Me.Name instead, so log
    ''' entries from this form appear under two names.
    ''' </summary>
    Private msModuleName As String = "frmMain"

    ''' <summary>
    ''' Address and decoded page text for LoadSiteContents2, which fills msExternalIpReturnString
    ''' from msExternalIpSiteUrl.
    ''' </summary>
    Private msExternalIpSiteUrl As String = ""
    Private msExternalIpReturnString As String = ""
    ''' <summary>
    ''' External address, provider and city set by the page parsers; GetExternalIPInfo sets only
    ''' msExternalIP, which the read-computer handler copies to lblExternalIP.
    ''' </summary>
    Private msExternalIP As String = ""
    Private msISP As String = ""
    Private msIspCity As String = ""
    Private WithEvents MyExternalIPWebBrowser As New WebBrowser

    ''' <summary>
    ''' Counts GetDrivesStats entries during one hard-drive read; cmdReadHardDrives_Click resets it
    ''' to 0 before each read.
    ''' </summary>
    Private iReadHDTimes As Integer = 0
    ''' <summary>
    ''' Public, and the form itself is passed to ServiceControl; cmdServicesMonitor_Click sets it
    ''' back to 5 before checking each service.
    ''' </summary>
    Public miServiceStartRetyCount As Integer = 5
    ''' <summary>
    ''' Countdown lowered by 1 on each Timer1 tick; at 0 the tick handler ends the process, so the
    ''' program lasts 30 ticks after load enables the timer.
    ''' </summary>
    Private miSecondsToClose As Integer = 30

    ''' <summary>
    ''' The readers run synchronously on the UI thread, so the forced Invalidate and Refresh are
    ''' what make the message paint before the long work starts. Returns True on success and False
    ''' if updating the label threw.
    ''' </summary>
    Public Function SetStatus(ByVal sText As String, Optional ByVal cBackColor As Color = Nothing) As Boolean
        SetStatus = False

        Try
            lblStatus.Text = sText
            ' An omitted color arrives as Nothing, which for the Color structure is Color.Empty,
            ' so the default ButtonFace background is used; any real color, such as Color.Yellow,
            ' is applied as given.
            If cBackColor = Nothing Then
                lblStatus.BackColor = System.Drawing.SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If
            lblStatus.Invalidate()
            Me.Refresh()

            SetStatus = True

        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try

    End Function

    ''' <summary>
    ''' Writes a two-line batch file that runs the shell's ver command into the Documents folder,
    ''' runs it, parses the version number from its output and deletes the file. Returns "" if the
    ''' file cannot be written or any step throws.
    ''' </summary>
    Private Function GetWindowsVersion() As String
        Dim sVersion As String = ""

        Try
            Dim sBatText As String = ""
            Dim sFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\GetMyVersion.bat"
            ' echo off keeps the command echo out of the captured text, leaving only ver's output
            ' to parse.
            If WriteTextToFile("@echo off" & vbCrLf & "ver", sFilePath) Then
                RunMyProcessAndReturnText(sFilePath, "", sBatText, 5, False)
                ' InStr is 1-based and Substring is 0-based, so +2 lands on the character after
                ' "on ". For output "[Version 1.2]": "on " is at 7, Left is 9 (the "1"), "]" is at
                ' 13, Right is 13-9=4, and Substring(9, 3) gives "1.2".
                Dim Left As Integer = InStr(sBatText, "on ") + 2
                Dim Right As Integer = InStrRev(sBatText, "]") - Left
                sVersion = sBatText.Substring(Left, Right - 1)
                ' Reached only after a successful parse; if the substring throws, the catch runs
                ' and the batch file is not deleted.
                System.IO.File.Delete(sFilePath)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetWindowsVersion", ex.Message, Erl)
        End Try

        Return sVersion

    End Function

    Private Function GetWindowsVersionFromRegistry() As String
        Dim sVersion As String = ""

        Try

        Catch EX As Exception
            WriteToErrorLog(msModuleName, "GetWindowsVersion", EX.Message, Erl)
        End Try

        Return sVersion

    End Function

    ''' <summary>
    ''' Reads machine facts in a fixed order and writes each to the ThisComputer INI section, keyed
    ''' by the name of the label that shows it. An exception skips the remaining writes, but the
    ''' Finally still resets the status line.
    ''' </summary>
    Private Sub cmdReadThisComputer_Click(sender As Object, e As EventArgs) Handles cmdReadThisComputer.Click
        Dim mySystemInfo As New SystemInfo_Class

        Try
            ' Yellow marks work in progress; the Finally sets the finished message with the
            ' default color.
            SetStatus("Reading This Computer...", Color.Yellow)

10:         WriteIniValue("ThisComputer", "lblOperatingSystem", My.Computer.Info.OSFullName)

20:         WriteIniValue("ThisComputer", "lblOsVersion", GetWindowsVersion)

40:         WriteIniValue("ThisComputer", "lblSystemType", mySystemInfo.SystemType)

60:
            ' The bracketed date is the boot time: 3600 seconds gives one hour before now.
            Dim mySecondsSinceBoot As Long = SecondsSinceLastBoot()

70:         WriteIniValue("ThisComputer", "lblUpTimeInSeconds", FormatNumber(mySecondsSinceBoot, 0, , , vbTrue) & ", ( " & Format(DateAdd(DateInterval.Second, -mySecondsSinceBoot, Now), "yyyy-MM-dd HH:mm:ss ddd") & " )")

80:         WriteIniValue("ThisComputer", "lblUpTime", modValidate.SecondsToText(mySecondsSinceBoot, modValidate.UpToUnit.Weeks))

90:         WriteIniValue("ThisComputer", "lblWindowsKey", "")

100:
            ' These three are filled through GetOfficeInfo's arguments. The call passing True is
            ' made first and on success marks the install as 32-bit; the False call runs only if
            ' no key came back and marks it 64-bit. If neither call succeeds, all three stay ""
            ' and are written as empty values.
            Dim sVersion As String = ""
110:
            Dim sCode As String = ""
120:
            Dim sBits As String = ""
130:        If GetOfficeInfo(sVersion, sCode, True) Then
140:            sBits = "32"
150:
            End If

160:        If sCode.Trim = "" Then
170:            If GetOfficeInfo(sVersion, sCode, False) Then
180:                sBits = "64"
190:
                End If
200:
            End If

            ' Combines the key read by GetKeyFromBios with the one matched by GetWindowsKey, both
            ' filled during load, as "first, second". It replaces the empty value written earlier
            ' under the same INI name.
            WriteIniValue("ThisComputer", "lblWindowsKey", txtKeyFromBios.Text & ", " & txtWinProductKey.Text)

210:        WriteIniValue("ThisComputer", "lblOfficeArcitecture", sBits)

220:        WriteIniValue("ThisComputer", "lblOfficeKey", sCode)

230:        WriteIniValue("ThisComputer", "lblOfficeVersion", sVersion)

240:
250:        WriteIniValue("ThisComputer", "lblComputerName", My.Computer.Name)

260:        WriteIniValue("ThisComputer", "lblComputerModel", mySystemInfo.Model)

270:        WriteIniValue("ThisComputer", "lblManufacturer", mySystemInfo.Manufacturer)

280:        WriteIniValue("ThisComputer", "lblCpuName", My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0").GetValue("ProcessorNameString").ToString.Trim)

290:        WriteIniValue("ThisComputer", "lblCpuIdentifier", My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0").GetValue("Identifier").ToString.Trim)

300:
            ' ~MHz is the processor's rated clock in megahertz; the speed line divides it by 1000,
            ' so 2900 is shown as "2.90 GHz".
            Dim dNumberInMhz As Double = MakeZeroIfNull(My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0").GetValue("~mhz").ToString.Trim, "")

310:
            ' Counts the subkeys under CentralProcessor, one per processor entry numbered from 0,
            ' so entries 0 to 7 give "on 8 cores." after the speed.
            Dim dCoreNumber As Double = MakeZeroIfNull(My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor").SubKeyCount, "")

320:        WriteIniValue("ThisComputer", "lblCpuSpeed", FormatNumber(dNumberInMhz / 1000, 2, , , vbTrue) & " GHz, on " & dCoreNumber & " cores.")

330:        WriteIniValue("ThisComputer", "lblTotalMemory", FormatNumber((MakeZeroIfNull(My.Computer.Info.TotalPhysicalMemory, "")), 0, , , vbTrue))

340:        WriteIniValue("ThisComputer", "lblFreeMemory", FormatNumber((MakeZeroIfNull(My.Computer.Info.AvailablePhysicalMemory, "")), 0, , , vbTrue))

350:
360:
370:
380:
390:        WriteIniValue("ThisComputer", "lblIpAddresses", GetIPv4Addresses)

400:
410:
420:
430:
440:        GetPrintersLocal()

450:        ListViewToXML(lstPrinters, My.Application.Info.DirectoryPath & "\Printers.xml", "Table1")

            ' Restores the parser choice saved in the Configuration section, defaulting to the
            ' first entry; ExtractTextFromWebSite reads the combo's text to pick a parser.
            cboExternalIpSearcher.SelectedIndex = MakeZeroIfNull(ReadIni(gsIniFileName, "Configuration", "cboExternalIpSearcher", 0), "")

            ' Sets msExternalIP before it is copied to the label; if the download or parse fails
            ' the error is logged and the earlier value, "" at start, is used.
            GetExternalIPInfo()

            lblExternalIP.Text = msExternalIP
            ' These save whatever the provider, city and address labels show at this moment, so a
            ' label not filled during this run is saved with its current text.
            WriteIniValue("ThisComputer", "lblISP", lblISP.Text)
            WriteIniValue("ThisComputer", "lblIspCity", lblIspCity.Text)
            WriteIniValue("ThisComputer", "lblExternalIP", lblExternalIP.Text)

        Catch ex As Exception
            WriteToErrorLog(Me.Name, "ReadThisComputer", ex.Message, Erl)
        Finally
            mySystemInfo = Nothing
            SetStatus("Finished Reading This Computer.")
        End Try

    End Sub

#Region "Internet Speed"
    ''' <summary>
    ''' Downloads the lookup page as text and takes the address between the "lblIP" marker and the
    ''' next "&lt;".
    ''' </summary>
    Private Sub GetExternalIPInfo()
        Try
            Dim myClient As New System.Net.WebClient
            Dim ipnfo As String = myClient.DownloadString("https://ip.example/ip/")
            Dim Left As Integer = InStr(ipnfo, "lblIP") + 6
            Dim Right As Integer = InStr(Left + 1, ipnfo, "<") - 1
            msExternalIP = ipnfo.Substring(Left, Right - Left).Trim()
            lblExternalIP.Text = msExternalIP
        Catch ex As Exception
            WriteToErrorLog(Me.Name, "GetExternalIPInfo", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads msExternalIpSiteUrl as raw bytes and decodes them as UTF-8 into
    ''' msExternalIpReturnString for the parsers to read. A failure is logged and leaves the earlier
    ''' string in place.
    ''' </summary>
    Public Sub LoadSiteContents2()
        Try

            Using myWebClient As New Net.WebClient
                ' These three are process-wide settings, so they stay in force for every later web
                ' request the program makes, not only this download; the protocol is left to the
                ' system.
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = SecurityProtocolType.SystemDefault
                ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim tByte As Byte() = myWebClient.DownloadData(msExternalIpSiteUrl)

                Dim encoding As New System.Text.UTF8Encoding

                msExternalIpReturnString = encoding.GetString(tByte)

            End Using

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadSiteContents", ex.Message, Erl)
        End Try

    End Sub

    ''' <summary>
    ''' Sends page text to one of two parsers by the combo's visible text: exactly "Opt.1" selects
    ''' the table parser, any other text the bold-tag parser. Returns that parser's result, or False
    ''' if the dispatch throws.
    ''' </summary>
    Private Function ExtractTextFromWebSite(sText As String) As Boolean
        ExtractTextFromWebSite = False
        Try


            If cboExternalIpSearcher.Text = "Opt.1" Then
                ExtractTextFromWebSite = ExtractFromFirstChoice(sText)
            Else
                ExtractTextFromWebSite = ExtractFromSpyder(sText)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ExtractTextFromWebSite", ex.Message, Erl)
        End Try
    End Function


    ''' <summary>
    ''' Parses a page laid out as label cells followed by value cells. For each label it finds the
    ''' next "&lt;td", then that tag's "&gt;", then reads to the closing tag. Fills msExternalIP,
    ''' msISP, msIspCity and gsLocation and returns True only if all four parse; an exception is
    ''' logged and leaves any fields already set.
    ''' </summary>
    Private Function ExtractFromFirstChoice(sHold As String) As Boolean
        ExtractFromFirstChoice = False
        Try

            Dim Left As Integer = InStr(sHold, "IP Address</td>")
            Left = InStr(Left, sHold, "<td") + 1
            Left = InStr(Left, sHold, ">")
            Dim Right As Integer = InStr(Left + 1, sHold, "</td>") - 1
            msExternalIP = sHold.Substring(Left, Right - Left).Trim()

            Left = InStr(sHold, "Org</td>")
            Left = InStr(Left, sHold, "<td") + 1
            Left = InStr(Left, sHold, ">")
            Right = InStr(Left + 1, sHold, "<") - 1
            msISP = sHold.Substring(Left, Right - Left).Trim()

            Left = InStr(sHold, "City</td>")
            Left = InStr(Left, sHold, "<td") + 1
            Left = InStr(Left, sHold, ">")
            Right = InStr(Left, sHold, "<") - 1
            ' City runs to the next "<", and the time of reading is appended after a comma as
            ' yyyy-MM-dd HH:mm:ss.
            msIspCity = sHold.Substring(Left, Right - Left).Trim() & ", " & Format(Now(), "yyyy-MM-dd HH:mm:ss")

            Left = InStr(sHold, "Longitude</td>")
            Left = InStr(Left, sHold, "<td") + 1
            Left = InStr(Left, sHold, ">")
            Right = InStr(Left + 1, sHold, "</td>") - 1
            ' Removing spaces turns a cell such as "12.3, 45.6" into "12.3,45.6" before it is
            ' placed in the map address stored in gsLocation.
            Dim myLongitude As String = sHold.Substring(Left, Right - Left).Trim().Replace(" ", "")

            gsLocation = "https://www.google.com/maps/@" & myLongitude & ",15z"

            ExtractFromFirstChoice = True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ExtractFromSpyder", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Parses a page where values follow bold labels. The address is the text after "IP", past the
    ''' intro marker, up to "&lt;/b&gt;". The provider is the text after the next "&lt;/b&gt;", and
    ''' the city is the text after the "&lt;/b&gt;" that follows "City:". Returns True only when all
    ''' three parse.
    ''' </summary>
    Private Function ExtractFromSpyder(sHold As String) As Boolean
        ExtractFromSpyder = False
        Try
            Dim Left As Integer = InStr(sHold, "Your IP address and ISP") + 8
            Left = InStr(Left, sHold, "IP") + 1
            Dim Right As Integer = InStr(Left + 1, sHold, "</b>") - 1
            msExternalIP = sHold.Substring(Left, Right - Left).Trim()
            ' Right is the 0-based index of the first "</b>", which is 1-based Right+1, so
            ' searching from Right+5 starts past that whole tag; +3 then turns the next "</b>" hit
            ' into the 0-based index just after it.
            Left = InStr(Right + 5, sHold, "</b>") + 3
            Right = InStr(Left + 1, sHold, "<") - 1
            msISP = sHold.Substring(Left, Right - Left).Trim()

            Left = InStr(sHold, "City:") + 5
            Left = InStr(Left + 1, sHold, "</b>") + 3
            Right = InStr(Left, sHold, "<") - 1
            ' As in the table parser, the city is stamped with the time of reading.
            msIspCity = sHold.Substring(Left, Right - Left).Trim & ", " & Format(Now(), "yyyy-MM-dd HH:mm:ss")

            ExtractFromSpyder = True

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ExtractFromSpyder", ex.Message, Erl)
        End Try
    End Function

#End Region

#Region "Printers"

    ''' <summary>
    ''' Fills the printer list from GetPrinters, whose result separates records with ♦ and separates
    ''' each record's name from its second column with ♥. Empty records, such as the one after a
    ''' trailing ♦, are skipped. A record without ♥ throws on the second field, is logged and ends
    ''' the loop, keeping earlier rows. A blank result leaves the old rows, which are still sorted
    ''' on the first column.
    ''' </summary>
    Private Sub GetPrintersLocal()
        Try
            Dim myPrinters As String = GetPrinters()
            If myPrinters.Trim <> "" Then
                lstPrinters.Items.Clear()
                Dim myA1 As String() = myPrinters.Split("♦")
                For Each S1 In myA1
                    If S1 <> "" Then
                        Dim myA2 As String() = S1.Split("♥")
                        Dim oItem As New ListViewItem
                        oItem.Text = myA2(0)
                        oItem.SubItems.Add(myA2(1))
                        lstPrinters.Items.Add(oItem)
                    End If
                Next
            End If
            SortMyListViewByColumn(lstPrinters, 0, False)
        Catch ex As Exception
            WriteToErrorLog(Me.Name, "GetPrintersLocal", ex.Message, Erl)
        Finally
        End Try
    End Sub

#End Region

#Region "Hard Drives"
    ''' <summary>
    ''' Loads the drive settings from the HardDrives INI section (auto mode and a minimum of 1000 by
    ''' default), resets the retry counter, reads the drives and saves the list to HardDrives.xml
    ''' beside the program. The Finally resets the status even when reading fails.
    ''' </summary>
    Private Sub cmdReadHardDrives_Click(sender As Object, e As EventArgs) Handles cmdReadHardDrives.Click
        Try
            SetStatus("Reading Hard Drives...", Color.Yellow)
            Dim bCheck As Boolean = ReadIni(gsIniFileName, "HardDrives", "rbHardDrivesFindAuto", True)
            ' Setting both buttons keeps the pair consistent; the auto button's CheckedChanged
            ' handler then enables the matching text box.
            rbHardDrivesFindAuto.Checked = bCheck
            rbHardDrivesFindManual.Checked = Not (bCheck)
            txtHardDrivesMinimum.Text = ReadIni(gsIniFileName, "HardDrives", "txtHardDrivesMinimum", 1000)
            txtHardDrivesDrives.Text = ReadIni(gsIniFileName, "HardDrives", "txtHardDrivesDrives", "")

            iReadHDTimes = 0
            GetDrivesStats()

            ListViewToXML(lstHardDrives, My.Application.Info.DirectoryPath & "\HardDrives.xml", "Table1")

        Catch ex As Exception
            WriteToErrorLog(Me.Name, "cmdReadHardDrives_Click", ex.Message, Erl)
        Finally
            SetStatus("Finished Reading Hard Drives.")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the drive list, either by probing every letter from C to Z against the single
    ''' minimum in the text box or from the manual "letter,minimum;" list. If C: then has less free
    ''' space than its minimum, the list is read once more.
    ''' </summary>
    Private Sub GetDrivesStats()
        Try
            iReadHDTimes += 1
            ' The read button sets the counter back to 0, so each read makes at most one retry
            ' below and the self-call cannot recurse without end.
            If iReadHDTimes > 2 Then Exit Sub

            lstHardDrives.Items.Clear()
            If rbHardDrivesFindAuto.Checked Then
                ' The text is converted to the Long parameter at each call, so a non-numeric
                ' minimum throws on C, is logged here, and stops the probing.
                AddDriveToList("c", txtHardDrivesMinimum.Text)
                AddDriveToList("d", txtHardDrivesMinimum.Text)
                AddDriveToList("e", txtHardDrivesMinimum.Text)
                AddDriveToList("f", txtHardDrivesMinimum.Text)
                AddDriveToList("g", txtHardDrivesMinimum.Text)
                AddDriveToList("h", txtHardDrivesMinimum.Text)
                AddDriveToList("i", txtHardDrivesMinimum.Text)
                AddDriveToList("j", txtHardDrivesMinimum.Text)
                AddDriveToList("k", txtHardDrivesMinimum.Text)
                AddDriveToList("l", txtHardDrivesMinimum.Text)
                AddDriveToList("m", txtHardDrivesMinimum.Text)
                AddDriveToList("n", txtHardDrivesMinimum.Text)
                AddDriveToList("o", txtHardDrivesMinimum.Text)
                AddDriveToList("p", txtHardDrivesMinimum.Text)
                AddDriveToList("q", txtHardDrivesMinimum.Text)
                AddDriveToList("r", txtHardDrivesMinimum.Text)
                AddDriveToList("s", txtHardDrivesMinimum.Text)
                AddDriveToList("t", txtHardDrivesMinimum.Text)
                AddDriveToList("u", txtHardDrivesMinimum.Text)
                AddDriveToList("v", txtHardDrivesMinimum.Text)
                AddDriveToList("w", txtHardDrivesMinimum.Text)
                AddDriveToList("x", txtHardDrivesMinimum.Text)
                AddDriveToList("y", txtHardDrivesMinimum.Text)
                AddDriveToList("z", txtHardDrivesMinimum.Text)
            Else
                ' An empty manual list leaves the drive list cleared and skips the C: check.
                If txtHardDrivesDrives.Text.Trim = "" Then Exit Sub
                GetDrivesManually()
            End If

            For Each myI As ListViewItem In lstHardDrives.Items
                If myI.Text.ToUpper.Contains("C:") Then
                    ' Columns 4 and 5 hold the free space and the minimum as formatted numbers
                    ' written by AddDriveToList; they pass through MakeZeroIfNull before the Long
                    ' comparison.
                    Dim myFreeSpace As Long = MakeZeroIfNull(myI.SubItems(4).Text, "")
                    Dim myMinimumSpace As Long = MakeZeroIfNull(myI.SubItems(5).Text, "")
                    If myFreeSpace < myMinimumSpace Then
                        GetDrivesStats()
                    End If
                End If
            Next

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetDrivesStats", ex.Message, Erl)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Parses the manual list "letter,minimum;letter,minimum": "c,500;d,2000" adds C with 500 and D
    ''' with 2000. A ";" is appended if missing, so the split ends with an empty entry, which is
    ''' skipped. An entry without a comma or with a non-numeric minimum throws, is logged and ends
    ''' the loop, keeping earlier drives.
    ''' </summary>
    Private Sub GetDrivesManually()
        Try
            Dim sText As String = txtHardDrivesDrives.Text.Trim
            If sText.Substring(Len(sText) - 1) = ";" Then
                'Do Nothing
            Else
                sText &= ";"
            End If

            Dim myA1 As String() = sText.Split(";")

            For Each a1 In myA1
                Dim myA2 As String() = a1.Split(",")
                If myA2(0) <> "" Then
                    AddDriveToList(myA2(0), CLng(myA2(1)))
                End If

            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetDrivesManually", ex.Message, Erl)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row with columns name, label, type, total, free and minimum, in that order, because
    ''' the C: check and ColorMyDrivesList read free space and minimum from positions 4 and 5.
    ''' NumberShouldBe counts millions of bytes, so 1000 means 1,000,000,000. A ready drive is
    ''' listed only if its total size is larger; a drive that is not ready is listed, with zeros,
    ''' only in manual mode. The list is recolored after each call.
    ''' </summary>
    Private Sub AddDriveToList(sLetter As String, NumberShouldBe As Long)
        Try
            Dim myDriveInfo As New System.IO.DriveInfo(sLetter)
            If myDriveInfo.IsReady Then

                If myDriveInfo.TotalSize > NumberShouldBe * 1000000 Then

                    Dim myItem As ListViewItem = lstHardDrives.Items.Add(myDriveInfo.Name.ToUpper)
                    myItem.SubItems.Add(myDriveInfo.VolumeLabel)
                    myItem.SubItems.Add(DriveTypeName(myDriveInfo.DriveType))
                    myItem.SubItems.Add(FormatNumber(myDriveInfo.TotalSize, 0, , , vbTrue))
                    myItem.SubItems.Add(FormatNumber(myDriveInfo.TotalFreeSpace, 0, , , vbTrue))
                    myItem.SubItems.Add(FormatNumber(NumberShouldBe * 1000000, 0, , , vbTrue))
                Else
                    'Small drive.
                End If
            Else
                If rbHardDrivesFindManual.Checked Then
                    Dim myItem As ListViewItem = lstHardDrives.Items.Add(myDriveInfo.Name.ToUpper)
                    myItem.SubItems.Add("Not Ready")
                    myItem.SubItems.Add("Not Ready")
                    ' Zero free space against a positive minimum makes a drive that is not ready
                    ' count as short, so it turns pink.
                    myItem.SubItems.Add(0)
                    myItem.SubItems.Add(0)
                    myItem.SubItems.Add(FormatNumber(NumberShouldBe * 1000000, 0, , , vbTrue))
                End If
            End If

            ColorMyDrivesList()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddDriveToList", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Colors a drive row pink when its free space is below its minimum, such as 400,000,000 free
    ''' against 500,000,000, and shows the count of such rows in the second tab's title, as in
    ''' "Drives Stats (1)". With none, the plain title returns.
    ''' </summary>
    Private Sub ColorMyDrivesList()
        Try
            Dim iCount As Integer = 0
            For i = 0 To lstHardDrives.Items.Count - 1
                Dim myMinimumSize As Double = MakeZeroIfNull(lstHardDrives.Items(i).SubItems(5).Text, "")

                Dim myTotalLeft As Double = MakeZeroIfNull(lstHardDrives.Items(i).SubItems(4).Text, "")
                If myTotalLeft < myMinimumSize Then
                    iCount += 1
                    lstHardDrives.Items(i).BackColor = Color.LightPink
                Else
                    lstHardDrives.Items(i).BackColor = System.Drawing.SystemColors.Window
                End If
            Next
            If iCount > 0 Then
                TabControl1.TabPages(1).Text = "Drives Stats (" & iCount & ")"
            Else
                TabControl1.TabPages(1).Text = "Drives Stats"
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ColorMyDrivesList", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a DriveType to its enum name for the type column; a value outside the listed cases
    ''' gives "".
    ''' </summary>
    Private Function DriveTypeName(ByVal MyDriveType As System.IO.DriveType) As String
        DriveTypeName = ""
        Try
            Select Case MyDriveType
                Case System.IO.DriveType.CDRom
                    DriveTypeName = "CDRom"
                Case System.IO.DriveType.Fixed
                    DriveTypeName = "Fixed"
                Case System.IO.DriveType.Network
                    DriveTypeName = "Network"
                Case System.IO.DriveType.NoRootDirectory
                    DriveTypeName = "NoRootDirectory"
                Case System.IO.DriveType.Ram
                    DriveTypeName = "Ram"
                Case System.IO.DriveType.Removable
                    DriveTypeName = "Removable"
                Case System.IO.DriveType.Unknown
                    DriveTypeName = "Unknown"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DriveTypeName", ex.Message, Erl)
        End Try
    End Function
    ''' <summary>
    ''' Handles only the auto button, but its CheckedChanged fires whenever the pair toggles either
    ''' way, so each box is enabled only in its own mode.
    ''' </summary>
    Private Sub rbAuto_CheckedChanged(sender As Object, e As EventArgs) Handles rbHardDrivesFindAuto.CheckedChanged
        txtHardDrivesDrives.Enabled = rbHardDrivesFindManual.Checked
        txtHardDrivesMinimum.Enabled = rbHardDrivesFindAuto.Checked
    End Sub
#End Region

    ''' <summary>
    ''' Runs once at start. The product keys are read first so their text boxes are filled before
    ''' the computer reader writes them to the INI file. The countdown timer is started before any
    ''' reading.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GetWindowsKey()

            GetKeyFromBios()

            cboExternalIpSearcher.SelectedIndex = 0

            Me.Text = (My.Application.Info.AssemblyName & ", v." & My.Application.Info.Version.ToString)
            Timer1.Enabled = True
            ' Shown before the readers run so that the form and its status messages are visible
            ' while Load is still executing.
            Me.Show()

            'Command Line Options.
            '               PcReader Computer

            If My.Application.CommandLineArgs.Count > 0 Then
                ' Arguments are matched regardless of case and run in the order given; unknown
                ' ones are ignored. "MANUAL" returns before Me.Close, leaving the form open until
                ' the countdown ends, and readers named before it still run, as with "computer
                ' manual".
                For Each myS As String In My.Application.CommandLineArgs
                    If myS.ToUpper = "COMPUTER" Then cmdReadThisComputer_Click(Nothing, Nothing)
                    If myS.ToUpper = "HARDDRIVES" Then cmdReadHardDrives_Click(Nothing, Nothing)
                    If myS.ToUpper = "PROCESSES" Then cmdReadProcesses_Click(Nothing, Nothing)
                    If myS.ToUpper = "SERVICES" Then cmdServicesMonitor_Click(Nothing, Nothing)
                    If myS.ToUpper = "MANUAL" Then Exit Sub
                Next

            Else
                ' With no arguments, all four readers run in sequence.
                RunThemAll()

            End If

            Me.Close()


        Catch ex As Exception
            WriteToErrorLog(Me.Name, "frmMain_Load", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the four readers in a fixed order; each sets its own status and catches its own errors,
    ''' so a failure in one does not stop the next.
    ''' </summary>
    Private Sub RunThemAll()
        cmdReadThisComputer_Click(Nothing, Nothing)
        cmdReadHardDrives_Click(Nothing, Nothing)
        cmdReadProcesses_Click(Nothing, Nothing)
        cmdServicesMonitor_Click(Nothing, Nothing)
    End Sub

#Region "Processes"
    ''' <summary>
    ''' Loads the process list from the ProcessMonitor INI section and checks it. The Finally writes
    ''' Processes.xml and resets the status even if reading throws.
    ''' </summary>
    Private Sub cmdReadProcesses_Click(sender As Object, e As EventArgs) Handles cmdReadProcesses.Click
        Try
            SetStatus("Reading Processes...", Color.Yellow)
            txtProcesses.Text = ReadIni(gsIniFileName, "ProcessMonitor", "txtProcesses", "")
            GetRunningProcesses()
        Catch ex As Exception
            WriteToErrorLog(Me.Name, "cmdReadProcesses_Click", ex.Message, Erl)
        Finally
            ListViewToXML(lstProcesses, My.Application.Info.DirectoryPath & "\Processes.xml", "Table1")
            SetStatus("Finished Reading Processes.")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same "name,count;" format as the drive list, so "notepad,2" expects two instances.
    ''' The trimmed text, with ";" added if missing, is written back to the box before splitting,
    ''' and the trailing empty entry is skipped. An entry with no comma throws, is logged and ends
    ''' the loop; because the list is cleared first, an empty setting leaves no rows.
    ''' </summary>
    Private Sub GetRunningProcesses()
        Try
            lstProcesses.Items.Clear()
            If txtProcesses.Text.Trim = "" Then Exit Sub

            txtProcesses.Text = txtProcesses.Text.Trim

            If txtProcesses.Text.Substring(Len(txtProcesses.Text) - 1) = ";" Then
                'Do Nothing
            Else
                txtProcesses.Text &= ";"
            End If

            Dim myA1 As String() = txtProcesses.Text.Split(";")

            For Each a1 In myA1
                Dim myA2 As String() = a1.Split(",")
                If myA2(0) <> "" Then
                    AddMyProcessToTheList(myA2(0), myA2(1))
                End If
            Next
            Me.Refresh()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetRunningProcesses", ex.Message, Erl)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Looks up processes by name, without the .exe extension as GetProcessesByName expects, and
    ''' adds a row: name, whether any run, how many run, and the expected count.
    ''' ColorMyProcessesList compares columns 2 and 3.
    ''' </summary>
    Private Function AddMyProcessToTheList(sName As String, NumberShouldBe As Integer) As Boolean
        Dim SomeProcesses() As Process

        Try

            SomeProcesses = Process.GetProcessesByName(sName)

            Dim ListItem As ListViewItem = lstProcesses.Items.Add(sName)
            ListItem.SubItems.Add("")
            ListItem.SubItems.Add("")
            ListItem.SubItems.Add(FormatNumber(NumberShouldBe, 0, , , vbTrue))

            If SomeProcesses.Length > 0 Then
                ListItem.SubItems(1).Text = "True"
            Else
                ListItem.SubItems(1).Text = "False"
            End If

            ListItem.SubItems(2).Text = SomeProcesses.Length

            ColorMyProcessesList()

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddMyProcessToTheList", ex.Message, Erl)
        Finally
            SomeProcesses = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Colors a process row pink when fewer instances run than expected, such as 1 against 2, and
    ''' shows the count of such rows in the third tab's title.
    ''' </summary>
    Private Sub ColorMyProcessesList()
        Try
            Dim iCount As Integer = 0
            For i = 0 To lstProcesses.Items.Count - 1
                Dim myShouldBe As Double = MakeZeroIfNull(lstProcesses.Items(i).SubItems(3).Text, "")

                Dim myInstances As Double = MakeZeroIfNull(lstProcesses.Items(i).SubItems(2).Text, "")
                If myInstances < myShouldBe Then
                    iCount += 1
                    lstProcesses.Items(i).BackColor = Color.LightPink
                Else
                    lstProcesses.Items(i).BackColor = System.Drawing.SystemColors.Window
                End If
            Next
            If iCount > 0 Then
                TabControl1.TabPages(2).Text = "Processes (" & iCount & ")"
            Else
                TabControl1.TabPages(2).Text = "Processes"
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ColorMyDrivesList", ex.Message, Erl)
        End Try
    End Sub
#End Region

#Region "Services"
    ''' <summary>
    ''' Reads the watched services from the ServicesMonitor INI section as "name,Y;" entries. A
    ''' stopped service marked Y is started through ServiceControl, and its row then shows it
    ''' running with a restart time; other stopped services are only listed. Exit Sub still runs the
    ''' Finally, so an empty setting still saves an empty Services.xml.
    ''' </summary>
    Private Sub cmdServicesMonitor_Click(sender As Object, e As EventArgs) Handles cmdRefreshServicesMonitor.Click
        Try
            SetStatus("Reading Services...", Color.Yellow)
            lstServices.Items.Clear()
            txtServicesMonitor.Text = ReadIni(gsIniFileName, "ServicesMonitor", "txtServicesMonitor", "")

            If txtServicesMonitor.Text.Trim = "" Then Exit Sub

            txtServicesMonitor.Text = txtServicesMonitor.Text.Trim

            If txtServicesMonitor.Text.Substring(Len(txtServicesMonitor.Text) - 1) = ";" Then
                'Do Nothing
            Else
                txtServicesMonitor.Text &= ";"
            End If

            Dim myA1 As String() = txtServicesMonitor.Text.Split(";")

            For Each a1 In myA1
                Dim myA2 As String() = a1.Split(",")
                If myA2(0) <> "" Then
                    Dim sName As String = myA2(0).ToUpper.Trim
                    ' Only "y" or "Y" after trimming asks for a restart; any other value,
                    ' including blank, means watch only. An entry without a comma throws here and
                    ' ends the loop.
                    Dim bShouldRestart As Boolean = myA2(1).ToUpper.Trim = "Y"

                    miServiceStartRetyCount = 5
                    Dim bIsRunning As Boolean = False
                    Dim bHadToRestart As Boolean = False
                    ' Taken before the check, so a restart's shown time is when the check began,
                    ' not when the start finished.
                    Dim dDateTimeRestarted As DateTime = Now()

                    If ServiceIsRunning(sName) Then
                        bIsRunning = True
                        bHadToRestart = False
                    Else
                        ' Both flags change only if ServiceControl reports success; a failed start
                        ' leaves the row showing the service as not running.
                        If bShouldRestart Then If ServiceControl(sName, ServiceFunction_enum.Start_e, Me, "", "", "", "", "") Then bIsRunning = True : bHadToRestart = True
                    End If

                    ' The row shows the name as typed, while the upper-cased, trimmed sName is
                    ' what was checked. The time is passed as text and converted back to the
                    ' DateTime parameter.
                    AddMyServiceToTheList(myA2(0), bIsRunning, (myA2(1).ToUpper = "Y"), bHadToRestart, Format(dDateTimeRestarted, "yyyy-MM-dd HH:mm:ss"))

                End If
            Next
            Me.Refresh()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetRunningServices", ex.Message, Erl)
        Finally
            ListViewToXML(lstServices, My.Application.Info.DirectoryPath & "\Services.xml", "Table1")
            SetStatus("Finished Reading Services.")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a row with columns name, running, restart wanted and restart time; the time appears
    ''' only after a restart. The Booleans become "True" or "False", which ColorMyServicesList reads
    ''' back.
    ''' </summary>
    Private Function AddMyServiceToTheList(sName As String, IsRunning As Boolean, ShouldRestart As Boolean, ByRef HadToRestart As Boolean, DateTimeRestarted As DateTime) As Boolean
        Try
            Dim ListItem As ListViewItem = lstServices.Items.Add(sName)
            ListItem.SubItems.Add(IsRunning)
            ListItem.SubItems.Add(ShouldRestart)
            If HadToRestart Then
                ListItem.SubItems.Add(Format(DateTimeRestarted, "yyyy-MM-dd HH:mm:ss"))
            Else
                ListItem.SubItems.Add("")
            End If

            ColorMyServicesList()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddMyServiceToTheList", ex.Message, Erl)
        End Try
    End Function

    Private Sub ColorMyServicesList()
        Try
            Dim iCount As Integer = 0
            For i = 0 To lstServices.Items.Count - 1
                ' The text "True" or "False" is converted to Boolean for this comparison, so only
                ' rows for services not running are counted; the count goes in the fourth tab's
                ' title.
                If lstServices.Items(i).SubItems(1).Text = False Then
                    iCount += 1
                    lstServices.Items(i).BackColor = Color.LightPink
                Else
                    lstServices.Items(i).BackColor = System.Drawing.SystemColors.Window
                End If
            Next
            If iCount > 0 Then
                TabControl1.TabPages(3).Text = "Services (" & iCount & ")"
            Else
                TabControl1.TabPages(3).Text = "Services"
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ColorMyDrivesList", ex.Message, Erl)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' End terminates the whole process once the count reaches 0, which is how a run started with
    ''' MANUAL finishes.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try

            miSecondsToClose -= 1
            lblSecondsToClose.Text = miSecondsToClose
            If miSecondsToClose <= 0 Then End

        Catch ex As Exception
            WriteToErrorLog(Me.Name, "Timer1_Tick", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Runs wi.exe from the program folder with four key switches and joins the outputs one per
    ''' line in txtFoundKeys. It then takes the first line whose last five characters equal the
    ''' partial key reported by Windows licensing and puts it in txtWinProductKey. With no match, or
    ''' a blank partial key, that box keeps its text.
    ''' </summary>
    Private Sub GetWindowsKey()
        Try
            Dim sPartialKey As String = GetPartialKey()
            Dim sResults As String = ""
            Dim myText As String = ""
            RunMyProcessAndReturnText(My.Application.Info.DirectoryPath & "\wi.exe", "/WindowsKey", myText, 5, False)
            sResults = myText & vbCrLf
            RunMyProcessAndReturnText(My.Application.Info.DirectoryPath & "\wi.exe", "/WindowsKey1", myText, 5, False)
            sResults &= myText & vbCrLf
            RunMyProcessAndReturnText(My.Application.Info.DirectoryPath & "\wi.exe", "/WindowsKey2", myText, 5, False)
            sResults &= myText & vbCrLf
            RunMyProcessAndReturnText(My.Application.Info.DirectoryPath & "\wi.exe", "/WindowsKey3", myText, 5, False)
            sResults &= myText & vbCrLf
            ' Turns each non-overlapping pair of line breaks into one, so an empty output between
            ' two keys leaves no blank line.
            sResults = sResults.Replace(vbCrLf & vbCrLf, vbCrLf)
            txtFoundKeys.Text = sResults

            ' Splitting on CR leaves the LF at the start of each later piece; the test still
            ' matches because it looks only at the end of each line.
            Dim myArr As String() = sResults.Split(vbCr)
            For Each myS As String In myArr
                If myS.Length >= 5 AndAlso myS.Substring(myS.Length - 5) = sPartialKey Then
                    txtWinProductKey.Text = myS
                    Exit For
                End If
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetWindowsKey", ex.Message, Erl)
        End Try
    End Sub

    Private Function GetPartialKey() As String
        'Get the last five digits from Environment.GetFolderPath(Environment.SpecialFolder.System) & "\slmgr.vbs /dlv"
        'The last five digits should be the same myKey is from:
        'wi.exe /WindowsKey2
        GetPartialKey = ""
        Try
            Dim myText As String = ""
            ' The script path and /dlv go together as cscript's argument string.
            RunMyProcessAndReturnText("cscript ", Environment.GetFolderPath(Environment.SpecialFolder.System) & "\slmgr.vbs /dlv", myText, 5, False)
            If myText <> "" Then
                Dim sTextToFind As String = "Key: "
                ' InStr is 1-based, so position + length - 1 is the 0-based index just past "Key:
                ' ". For a line "Partial Product Key: ABCDE" followed by a line break, iEnd is the
                ' 0-based index of the CR and the substring is "ABCDE".
                Dim iStart As Integer = InStr(myText, sTextToFind) + sTextToFind.Length - 1
                Dim iEnd As Integer = InStr(iStart, myText, vbCrLf) - 1
                GetPartialKey = myText.Substring(iStart, iEnd - iStart)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetPartialKey", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Runs a PowerShell script that stores the firmware-embedded product key, the
    ''' OA3xOriginalProductKey of the SoftwareLicensingService WMI class, in $cert, then reads that
    ''' variable back from the runspace after Invoke. On a machine with no embedded key the value is
    ''' empty or null, and CStr turns Nothing into "".
    ''' </summary>
    Private Sub GetKeyFromBios()
        Try
            Dim ps As PowerShell = PowerShell.Create()
            Dim str As New System.Text.StringBuilder
            ' PowerShell accepts the typographic single quotes around the query as ordinary
            ' single-quote string delimiters.
            str.AppendLine("$cert = ((Get-WmiObject -query ‘select * from SoftwareLicensingService’).OA3xOriginalProductKey)")

            ps.AddScript(str.ToString)

            ps.Invoke()
            txtKeyFromBios.Text = CStr(ps.Runspace.SessionStateProxy.GetVariable("cert"))

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetKeyFromBios", ex.Message, Erl)
        End Try
    End Sub

End Class
