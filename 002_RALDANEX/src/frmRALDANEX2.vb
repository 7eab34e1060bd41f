' Drives an embedded WebBrowser through a fixed sequence: end the WinINet session, log on, open
' the health page, then read its status cells into the ini file and the labels. Load fills the
' text boxes from the ini file and then calls LoginToRALDANEX, NavigateToHealthStatus and
' ExtractStatusInfoToMainForm in that order, each one running only if the one before returned
' True. The text in txtVersion chooses the branch in each step, and miTimeOut, set through
' cboTimeOut, is passed as the limit to each page wait. Each step catches its own exceptions, logs
' them and returns False, and the buttons rerun a single step by hand. TimerClosing counts down
' and closes the form if the sequence never reaches its own Close.
Imports System.Runtime.InteropServices

''' <summary>
''' Form that signs in to the console named in txtUrl, opens its health page, reads the status
''' cells, saves them under the RALDANEX section of the ini file and shows them. It closes itself after a
''' countdown.
''' </summary>
Public Class frmRALDANEX2


    ''' <summary>
    ''' WinINet entry point. Called with a null handle, it applies the option to the whole process
    ''' rather than to one connection.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True)>
    Private Shared Function InternetSetOption(ByVal hInternet As IntPtr, ByVal dwOption As Integer, ByVal lpBuffer As IntPtr, ByVal lpdwBufferLength As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Passed to InternetSetOption, this option ends the WinINet browser session that the
    ''' WebBrowser control in this process uses.
    ''' </summary>
    Private Const INTERNET_OPTION_END_BROWSER_SESSION As Integer = 42

    Private msModuleName As String = "frmRALDANEX2"
    ''' <summary>
    ''' Set to 5 by Load and by ToolStripStatusLabel2, but not read by any code in this class.
    ''' </summary>
    Private miTimerSeconds As Integer = 3600
    ''' <summary>
    ''' Seconds passed as the limit to every page wait. cboTimeOut_SelectedIndexChanged overwrites
    ''' it, and Load selects index 3, so it is 60 before the first navigation.
    ''' </summary>
    Private miTimeOut As Integer = 60
    ''' <summary>
    ''' Counts down once per TimerClosing tick. The form closes when it reaches zero.
    ''' </summary>
    Private miSecondsToClose As Integer = 300
    ''' <summary>
    ''' Becomes True only when Load gets through all three steps with a successful extraction.
    ''' </summary>
    Private mbOK As Boolean = False
    ''' <summary>
    ''' True from the moment Load starts logging on until FormClosing runs.
    ''' </summary>
    Private mbMyFormIsUp As Boolean = False

    ''' <summary>
    ''' Shows progress in lblStatus and, by default, also writes it to the RALDANEX log. Returns
    ''' False only if updating the label throws.
    ''' </summary>
    Private Function SetStatus(ByVal sText As String, Optional ByVal cBackColor As Color = Nothing, Optional ByVal AddToProgramLog As Boolean = True) As Boolean
        SetStatus = False
        Try
            If AddToProgramLog Then WriteToProgramLog(sText, False, LogDestination.RALDANEX_Log)
            lblStatus.Text = sText
            ' An omitted cBackColor arrives as the default Color value, so the label falls back to
            ' ButtonFace. Yellow marks work in progress and LightPink marks a failure.
            If cBackColor = Nothing Then
                lblStatus.BackColor = SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If
            ' The steps run on the UI thread inside Load or a click handler, so the label is
            ' invalidated and the form refreshed to repaint the label at once instead of after the
            ' step finishes.
            lblStatus.Invalidate()
            Me.Refresh()
            SetStatus = True
        Catch ex As Exception
            ' This method has no numbered lines, so Erl reports 0 here. The same holds for every
            ' other unnumbered method in this class.
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Ends the session so that cookies from an earlier log-on are dropped before LoginToRALDANEX
    ''' signs in again. The url and browser arguments are not used by the body.
    ''' </summary>
    Public Sub clearBrowserSession(ByVal url As String, ByVal browser As WebBrowser)
        Try
            SetStatus("Clearing browser session", Color.Yellow)
            InternetSetOption(IntPtr.Zero, INTERNET_OPTION_END_BROWSER_SESSION, IntPtr.Zero, 0)
            ' Pauses five seconds after ending the session, before any navigation starts.
            Wait(5)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdClearCache_Click", ex.Message, Erl)
        Finally
            ' Runs in Finally, so the status is reset to the default colour even when the call
            ' throws.
            SetStatus("Done Clearing Session")
        End Try
    End Sub

    Private Sub WebBrowserRALDANEX_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowserRALDANEX.DocumentCompleted
        ' Tag holds the address of the last fully loaded document.
        WebBrowserRALDANEX.Tag = WebBrowserRALDANEX.Url.ToString()
    End Sub

    Private Sub WebBrowserRALDANEX_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowserRALDANEX.Navigating
        ' Tag is emptied as soon as a navigation starts, so an empty Tag means the next document
        ' has not finished loading.
        WebBrowserRALDANEX.Tag = ""
    End Sub

    ''' <summary>
    ''' This runs on every change of the selection, from the list or from code.
    ''' </summary>
    Private Sub cboTimeOut_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimeOut.SelectedIndexChanged
        ' Maps the list position to seconds. For example, index 4 gives 120. Index -1 (no
        ' selection) and any index above 5 fall to 30.
        Select Case cboTimeOut.SelectedIndex
            Case 0 : miTimeOut = 5
            Case 1 : miTimeOut = 10
            Case 2 : miTimeOut = 30
            Case 3 : miTimeOut = 60
            Case 4 : miTimeOut = 120
            Case 5 : miTimeOut = 300
            Case Else : miTimeOut = 30
        End Select
        lblTimeOut.Text = CStr(miTimeOut)
    End Sub

    ''' <summary>
    ''' Clears mbMyFormIsUp and disposes the form, whether the close came from Load, from
    ''' TimerClosing or from the user.
    ''' </summary>
    Private Sub frmRALDANEX2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            mbMyFormIsUp = False
            Me.Dispose()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmRALDANEX2_FormClosing", ex.Message, Erl)
        End Try
    End Sub

    Private Sub frmRALDANEX2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Mono counts the form visible during Load and puts it on screen only after Load returns;
            ' hidden here, the toggle below opens the info panel and Show puts the form on screen.
            Me.Visible = False
            Me.cmdViewInfo_Click(Nothing, Nothing)
            Me.Show()
            ' Setting the index raises SelectedIndexChanged, which sets miTimeOut to 60 before any
            ' page wait runs.
            cboTimeOut.SelectedIndex = 3
            WriteToProgramLog("Running from: " & My.Application.Info.DirectoryPath, False, LogDestination.Program_Log)
            ' 5 * 60 = 300 ticks. If login or navigation fails, Load never calls Close, and this
            ' countdown is what closes the form.
            miSecondsToClose = 5 * 60
            TimerClosing.Enabled = True
            WriteToProgramLog("frmRALDANEX2_Load", True, LogDestination.RALDANEX_Log)


            ' The password is stored encrypted in the ini file and decrypted into the text box.
            txtPassword.Text = DecryptString(ReadIni(gsIniFileName, "RALDANEX", "txtRALDANEXPassword", ""))
            txtUrl.Text = ReadIni(gsIniFileName, "RALDANEX", "txtRALDANEXAddress", "")
            txtUserName.Text = ReadIni(gsIniFileName, "RALDANEX", "txtRALDANEXUser", "")
            ' Must read exactly "raldaNex 2", "raldaNex 3", "raldaNex 4" or "raldaNex 5". Any other text makes
            ' LoginToRALDANEX return False.
            txtVersion.Text = ReadIni(gsIniFileName, "RALDANEX", "cboiLoVersion", "")
            miTimerSeconds = 5

            mbMyFormIsUp = True
            ' The three steps are nested so that each runs only on success of the one before. If
            ' login or navigation fails, the form stays open on the status message until
            ' TimerClosing closes it.
            If LoginToRALDANEX() Then
                If NavigateToHealthStatus() Then
                    If ExtractStatusInfoToMainForm() Then
                        mbOK = True
                    End If
                    ' This pause runs whether or not the extraction succeeded, so the readings or
                    ' the failure stay on screen for five seconds before Close.
                    Wait(5)
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmRALDANEX2_Load", ex.Message, Erl)
        End Try

    End Sub

    Private Sub cmdLogOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogOn.Click
        Try
            ' Runs the same log-on as Load, including ending the session first. The result is
            ' shown in lblLoggedOn, and the returned value is discarded.
            LoginToRALDANEX()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdLogOn_Click", ex.Message, Erl)
        End Try
    End Sub

    Private Function LoginToRALDANEX() As Boolean
        ' Starts False, so an unrecognised version text or an exception leaves the result False.
        ' The numbered labels in the body let Erl report which of them was passed last when an
        ' error is logged.
        LoginToRALDANEX = False
        Try
10:         SetStatus("Clearing the Session Before Logging on to RALDANEX", Color.Yellow)
20:         clearBrowserSession(txtUrl.Text, WebBrowserRALDANEX)
30:         SetStatus("Navigating to RALDANEX Log On Screen", Color.Yellow)
40:         If txtVersion.Text = "raldaNex 2" Then
50:             SetStatus("Navigating to RALDANEX V2", Color.Yellow)
60:             If GetToThePageV2(txtUrl.Text, txtUserName.Text, txtPassword.Text) Then
70:                 LoginToRALDANEX = True
80:
                Else
90:                 SetStatus("Failed to get to the page of RALDANEX V2", Color.LightPink)
100:
                End If
110:
            Else
120:            If txtVersion.Text = "raldaNex 3" Or txtVersion.Text = "raldaNex 4" Then
130:                SetStatus("Navigating to RALDANEX V3 or V4...", Color.Yellow)
140:                If GetToThePageV3or4(txtUrl.Text, txtUserName.Text, txtPassword.Text) Then
150:                    LoginToRALDANEX = True
160:
                    Else
170:                    SetStatus("Failed to get to the page of RALDANEX V3 or V4", Color.LightPink)
180:
                    End If
                Else
                    ' raldaNex 5 branch. Its lines carry no numbered labels, so an error here is
                    ' logged with Erl 120, the last label passed.
                    If txtVersion.Text = "raldaNex 5" Then
                        SetStatus("Navigating to RALDANEX V5", Color.Yellow)
                        If GetToThePageV5(txtUrl.Text, txtUserName.Text, txtPassword.Text) Then
                            LoginToRALDANEX = True
                        Else
                            SetStatus("Failed to get to the page of RALDANEX V5", Color.LightPink)
                        End If
                    End If
190:
                End If
200:
            End If
210:        If LoginToRALDANEX Then
220:            lblLoggedOn.Text = "YES"
230:
            Else
240:            lblLoggedOn.Text = "NO"
            End If
        Catch ex As Exception
            ' Any exception ends the method with the result still False. lblLoggedOn is left as it
            ' was, because the YES/NO update comes after the failing line.
            WriteToErrorLog(msModuleName, "LoginToRALDANEX", ex.Message, Erl)
            SetStatus(ex.Message, Color.LightPink)
        End Try
    End Function


    ''' <summary>
    ''' raldaNex 2 log-on on a single page without frames. The parameters are ByRef, but the body
    ''' only reads them.
    ''' </summary>
    Private Function GetToThePageV2(ByRef sURL As String, ByRef sUser As String, ByRef sPassword As String) As Boolean
        GetToThePageV2 = False
        Try
            SetStatus("Navigating to " & sURL, Color.Yellow)
            WebBrowserRALDANEX.Navigate(sURL)

            SetStatus("Waiting to see Log On Page...", Color.Yellow)
            ' Waits for the control named UN, with miTimeOut as the limit. If it never appears,
            ' the method returns False without touching the page.
            If WaitToSeeControlOnPage(WebBrowserRALDANEX, "UN", miTimeOut, False) Then
                SetStatus("Found the page, loging on...", Color.Yellow)
                Wait(1)
                ' Fills the fields named UN and PW with the user name and password.
                SetTextOnItemByName(WebBrowserRALDANEX, "UN", sUser)
                SetTextOnItemByName(WebBrowserRALDANEX, "PW", sPassword)
                ' Submits by clicking the third input element on the page (index 2). This depends
                ' on the page listing its inputs in that order, and a missing element throws into
                ' the Catch, which returns False.
                WebBrowserRALDANEX.Document.GetElementsByTagName("input")(2).InvokeMember("click")
                SetStatus("Waiting to see RALDANEX...", Color.Yellow)
                ' Log-on counts as done only when a page matching "index" finishes loading within
                ' miTimeOut.
                If WaitForPageToComplete(WebBrowserRALDANEX, "index", False, miTimeOut) Then
                    SetStatus("Found RALDANEX")
                    GetToThePageV2 = True
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetToThePageV2", ex.Message, Erl)
        End Try
    End Function


    ''' <summary>
    ''' raldaNex 3 and 4 log-on, where the form is inside the first frame of the page.
    ''' </summary>
    Private Function GetToThePageV3or4(ByRef sURL As String, ByRef sUser As String, ByRef sPassword As String) As Boolean
        GetToThePageV3or4 = False

        Try
            SetStatus("Navigating to RALDANEX V3 or V4...", Color.Yellow)
            WebBrowserRALDANEX.Navigate(sURL)
            ' ID_LOGON, found in any frame, is what marks the log-on page as loaded.
            If WaitToSeeControlOnPageWithFrames(WebBrowserRALDANEX.Document, "ID_LOGON", miTimeOut) Then
                SetStatus("Got To RALDANEX V3 or V4")
                Wait(1)
                SetStatus("Login On RALDANEX V3 or V4...", Color.Yellow)

                ' Fills the fields by setting their value attribute on the document of Frames(0),
                ' the first frame.
                WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementById("usernameInput").SetAttribute("value", sUser)
                WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementById("passwordInput").SetAttribute("value", sPassword)
                ' Either branch clicks the first button element in the first frame.
                If txtVersion.Text = "raldaNex 3" Or txtVersion.Text = "raldaNex 4" Then
                    WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementsByTagName("button")(0).InvokeMember("click")
                Else
                    WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementsByTagName("button")(0).InvokeMember("click")

                End If


                SetStatus("Waiting for The Main Page...", Color.Yellow)
                ' appHeader appearing in a frame is what marks a successful log-on.
                If WaitToSeeControlOnPageWithFrames(WebBrowserRALDANEX.Document, "appHeader", miTimeOut) Then
                    SetStatus("Got To Main Page")
                    GetToThePageV3or4 = True
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetToThePageV3or4", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' raldaNex 5 log-on. Same shape as the 3/4 path, but with different element ids and a submit
    ''' control found by id.
    ''' </summary>
    Private Function GetToThePageV5(ByRef sURL As String, ByRef sUser As String, ByRef sPassword As String) As Boolean
        GetToThePageV5 = False

        Try
            SetStatus("Navigating to RALDANEX V5...", Color.Yellow)
            WebBrowserRALDANEX.Navigate(sURL)

            ' The raldaNex 5 log-on page counts as loaded when an element with id username appears in a
            ' frame.
            If WaitToSeeControlOnPageWithFrames(WebBrowserRALDANEX.Document, "username", miTimeOut) Then
                SetStatus("Got To RALDANEX V5")
                Wait(1)
                SetStatus("Login On RALDANEX V5...", Color.Yellow)

                WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementById("username").SetAttribute("value", sUser)
                WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementById("password").SetAttribute("value", sPassword)
                ' The submit control is located by its id, login-form__submit, rather than by its
                ' position on the page.
                WebBrowserRALDANEX.Document.Window.Frames(0).Document.GetElementById("login-form__submit").InvokeMember("click")

                SetStatus("Waiting for The Main Page...", Color.Yellow)
                ' app_version appearing in a frame is what marks a successful log-on on this
                ' version.
                If WaitToSeeControlOnPageWithFrames(WebBrowserRALDANEX.Document, "app_version", miTimeOut) Then
                    SetStatus("Got To Main Page")
                    GetToThePageV5 = True
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetToThePageV3or4", ex.Message, Erl)
        End Try
    End Function

    Private Sub cmdNavigate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNavigate.Click
        Try
            ' Opens the health page using whatever session the browser already holds, without
            ' logging on first.
            NavigateToHealthStatus()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdNavigate_Click", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the health page for the version. The raldaNex 2 and 3/4 paths join txtUrl and the path as
    ''' is, so txtUrl should not end with a slash.
    ''' </summary>
    Private Function NavigateToHealthStatus() As Boolean
        NavigateToHealthStatus = False
        Try
            If txtVersion.Text = "raldaNex 2" Then
                SetStatus("Navigating to " & txtUrl.Text & "/dhealth.htm", Color.Yellow)
                WebBrowserRALDANEX.Navigate(txtUrl.Text & "/dhealth.htm")
                ' Success requires a loaded page matching "dhealth" within miTimeOut. Otherwise
                ' the status turns pink and the result stays False.
                If WaitForPageToComplete(WebBrowserRALDANEX, "dhealth", False, miTimeOut) Then
                    SetStatus("Got To dhealth")
                    NavigateToHealthStatus = True
                Else
                    SetStatus("Failed to get To dhealth", Color.LightPink)
                End If

            Else
                ' raldaNex 3 and 4 share the page html/info_system.html. Any version text outside
                ' the four known values matches no branch and returns False.
                If txtVersion.Text = "raldaNex 3" Or txtVersion.Text = "raldaNex 4" Then
                    SetStatus("Navigating to " & txtUrl.Text & "/html/info_system.html", Color.Yellow)
                    WebBrowserRALDANEX.Navigate(txtUrl.Text & "/html/info_system.html")
                    If WaitForPageToComplete(WebBrowserRALDANEX, "info_system", False, miTimeOut) Then
                        SetStatus("Got To info_system")
                        NavigateToHealthStatus = True
                    Else
                        SetStatus("Failed to get To info_system", Color.LightPink)
                    End If
                Else
                    If txtVersion.Text = "raldaNex 5" Then
                        lblGoThere.Text = (txtUrl.Text & "/html/info_system.html")
                        lblGoThere.Text = lblGoThere.Text.Replace("//html", "/html")
                        ' A relative or malformed address makes New Uri throw. The Catch then logs
                        ' the error and returns False without navigating.
                        Dim sNavigateTo As New Uri(lblGoThere.Text)
                        SetStatus("Navigating to " & sNavigateTo.ToString, Color.Yellow)
                        WebBrowserRALDANEX.Navigate(sNavigateTo)
                        ' Pauses two seconds before the wait and two more after it succeeds, in
                        ' addition to the WaitForPageToComplete limit.
                        Wait(2)
                        If WaitForPageToComplete(WebBrowserRALDANEX, "info_system", False, miTimeOut) Then
                            Wait(2)
                            SetStatus("Got To info_system")
                            NavigateToHealthStatus = True
                        Else
                            SetStatus("Failed to get To info_system", Color.LightPink)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "NavigateToHealthStatus", ex.Message, Erl)
        End Try
    End Function

    Private Sub cmdClearSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearSession.Click
        ' Ends the WinINet session only. The page shown in the browser is left as it is.
        clearBrowserSession(txtUrl.Text, WebBrowserRALDANEX)
    End Sub

    Private Sub ToolStripStatusLabel2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripStatusLabel2.Click
        miTimerSeconds = 5
    End Sub

    Private Sub cmdExtract_Click(sender As Object, e As EventArgs) Handles cmdExtract.Click
        ' Extract data
        Try
            SetStatus("Extracting...", Color.Yellow)
            ' Reads whatever page the browser currently shows, using the branch chosen by
            ' txtVersion. If this is not the health page, the element lookups throw and the result
            ' is False.
            If ExtractStatusInfoToMainForm() Then
                SetStatus("Extraction Succeeded")
            Else
                SetStatus("Extraction Failed", Color.LightPink)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdExtract_Click", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the status cells, writes all nine readings and a time stamp to the ini file, then
    ''' copies them to the labels. Returns True only if every step succeeds.
    ''' </summary>
    Private Function ExtractStatusInfoToMainForm() As Boolean
        ExtractStatusInfoToMainForm = False
        Try
1:          WebBrowserRALDANEX.Refresh()
2:          WriteToProgramLog("Extracting Info from RALDANEX", True, LogDestination.RALDANEX_Log)
3:          Dim gsRaldanexReading_Fans As String = ""
4:          Dim gsRaldanexReading_Temperatures As String = ""
5:          Dim gsRaldanexReading_Vrms As String = ""
6:          Dim gsRaldanexReading_PowerSupplies As String = ""
7:          Dim gsRaldanexReading_Drives As String = ""
8:          Dim gsRaldanexReading_Network As String = ""
9:          Dim gsRaldanexReading_Processors As String = ""
10:         Dim gsRaldanexReading_Memory As String = ""
11:         Dim gsRaldanexReading_Bios As String = ""
            ' Set only after all reads succeed, so its time stamp marks a complete read.
            Dim raldaNexLastRead As String
            ' raldaNex 2 reads rows 0 to 4 of the third table, second cell each. Other versions read
            ' span 0 on raldaNex 3 and span 2 otherwise, and raldaNex 3 uses driveStatus instead of
            ' storageStatus. Network, Processors, Memory and Bios are read only on raldaNex 4 and 5.
            ' Elsewhere they stay empty and overwrite earlier ini values with empty strings.
            If txtVersion.Text = "raldaNex 2" Then
12:             gsRaldanexReading_Fans = WebBrowserRALDANEX.Document.GetElementsByTagName("table").Item(2).FirstChild.GetElementsByTagName("tr").Item(0).GetElementsByTagName("td").Item(1).OuterText
13:             gsRaldanexReading_Temperatures = WebBrowserRALDANEX.Document.GetElementsByTagName("table").Item(2).FirstChild.GetElementsByTagName("tr").Item(1).GetElementsByTagName("td").Item(1).OuterText
14:             gsRaldanexReading_Vrms = WebBrowserRALDANEX.Document.GetElementsByTagName("table").Item(2).FirstChild.GetElementsByTagName("tr").Item(2).GetElementsByTagName("td").Item(1).OuterText
15:             gsRaldanexReading_PowerSupplies = WebBrowserRALDANEX.Document.GetElementsByTagName("table").Item(2).FirstChild.GetElementsByTagName("tr").Item(3).GetElementsByTagName("td").Item(1).OuterText
16:             gsRaldanexReading_Drives = WebBrowserRALDANEX.Document.GetElementsByTagName("table").Item(2).FirstChild.GetElementsByTagName("tr").Item(4).GetElementsByTagName("td").Item(1).OuterText
17:
            Else
18:             Dim iSegment As Integer = IIf(txtVersion.Text = "raldaNex 3", 0, 2)
19:             Dim sDrive As String = IIf(txtVersion.Text = "raldaNex 3", "driveStatus", "storageStatus")
20:             gsRaldanexReading_Fans = WebBrowserRALDANEX.Document.GetElementById("fansStatus").GetElementsByTagName("span").Item(iSegment).OuterText
21:             gsRaldanexReading_Temperatures = WebBrowserRALDANEX.Document.GetElementById("temperaturesStatus").GetElementsByTagName("span").Item(iSegment).OuterText
22:             gsRaldanexReading_Vrms = WebBrowserRALDANEX.Document.GetElementById("pwrSupplyRedcyStatus").GetElementsByTagName("span").Item(iSegment).OuterText
23:             gsRaldanexReading_PowerSupplies = WebBrowserRALDANEX.Document.GetElementById("pwrSuppliesStatus").GetElementsByTagName("span").Item(iSegment).OuterText
24:             gsRaldanexReading_Drives = WebBrowserRALDANEX.Document.GetElementById(sDrive).GetElementsByTagName("span").Item(iSegment).OuterText
25:             If txtVersion.Text = "raldaNex 4" Or txtVersion.Text = "raldaNex 5" Then
26:                 gsRaldanexReading_Network = WebBrowserRALDANEX.Document.GetElementById("networkStatus").GetElementsByTagName("span").Item(iSegment).OuterText
27:                 gsRaldanexReading_Processors = WebBrowserRALDANEX.Document.GetElementById("processorsStatus").GetElementsByTagName("span").Item(iSegment).OuterText
28:                 gsRaldanexReading_Memory = WebBrowserRALDANEX.Document.GetElementById("memoryStatus").GetElementsByTagName("span").Item(iSegment).OuterText
29:                 gsRaldanexReading_Bios = WebBrowserRALDANEX.Document.GetElementById("extHealthStatus").GetElementsByTagName("span").Item(iSegment).OuterText
                End If
            End If
            ' The time stamp uses a 24-hour clock in the form yyyy-MM-dd HH:mm:ss, followed by ",
            ' Ok".
            raldaNexLastRead = Format(Now(), "yyyy-MM-dd HH:mm:ss") & ", Ok"
            ' The ini writes come only after every read has succeeded. A read that throws skips
            ' all the writes, so the ini file keeps its earlier readings together with their
            ' earlier time stamp.
            WriteToProgramLog("Writing Info from RALDANEX to INI file", True, LogDestination.RALDANEX_Log)
30:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Fans", gsRaldanexReading_Fans)
31:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Temperatures", gsRaldanexReading_Temperatures)
32:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Vrms", gsRaldanexReading_Vrms)
33:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_PowerSupplies", gsRaldanexReading_PowerSupplies)
34:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Drives", gsRaldanexReading_Drives)
35:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Network", gsRaldanexReading_Network)
36:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Processors", gsRaldanexReading_Processors)
37:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Memory", gsRaldanexReading_Memory)
38:         WriteIni(gsIniFileName, "RALDANEX", "gsRaldanexReading_Bios", gsRaldanexReading_Bios)
            ' The time stamp is written after the nine readings.
            WriteIni(gsIniFileName, "RALDANEX", "raldaNexLastRead", raldaNexLastRead)
            WriteToProgramLog("Writing Info from RALDANEX to Main Form", True, LogDestination.RALDANEX_Log)
39:         lbliLoBios.Text = gsRaldanexReading_Bios
40:         lbliLoDrives.Text = gsRaldanexReading_Drives
41:         lbliLoFans.Text = gsRaldanexReading_Fans
42:         lbliLoMemory.Text = gsRaldanexReading_Memory
43:         lbliLoNetwork.Text = gsRaldanexReading_Network
44:         lbliLoPowerSupplies.Text = gsRaldanexReading_PowerSupplies
45:         lbliLoProcessors.Text = gsRaldanexReading_Processors
46:         lbliLoTemperatures.Text = gsRaldanexReading_Temperatures
47:         lbliLoVrms.Text = gsRaldanexReading_Vrms
48:         lbliLoLastRead.Text = raldaNexLastRead
            ' Reached only after the ini file and all labels have been updated.
            ExtractStatusInfoToMainForm = True
        Catch ex As Exception
            ' On failure only the label shows "Failed". The ini keeps its earlier raldaNexLastRead.
            lbliLoLastRead.Text = Format(Now(), "yyyy-MM-dd HH:mm:ss") & ", Failed"
            ' Erl gives the numbered label of the statement that failed. For example, on raldaNex
            ' 2 it reports 14 when the third row (index 2) of the third table has no second cell.
            WriteToErrorLog(msModuleName, "ExtractStatusInfoToMainForm", ex.Message, Erl)
            WriteToProgramLog("!!! Error Extracting Info from RALDANEX", False, LogDestination.RALDANEX_Log)
        End Try
    End Function

    Private Sub cmdViewInfo_Click(sender As System.Object, e As System.EventArgs) Handles cmdViewInfo.Click
        Try
            ' Toggles the info panel, and the button turns light green while the panel is shown.
            ' Load calls this once.
            If GroupBoxInfo.Visible Then
                cmdViewInfo.BackColor = SystemColors.Control
                GroupBoxInfo.Visible = False
            Else
                cmdViewInfo.BackColor = Color.LightGreen
                GroupBoxInfo.Visible = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdDoEverything_Click", ex.Message, Erl)
        End Try
    End Sub

    Private Sub TimerClosing_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClosing.Tick
        Try
            ' With the 300 set by Load, the counter reaches 0 on the 300th tick.
            miSecondsToClose = miSecondsToClose - 1
            lblClosingIn.Text = CStr(miSecondsToClose)
            ' The <= test also closes the form if the counter is already at or below zero.
            If miSecondsToClose <= 0 Then
                ' The timer is disabled before Close so that no further tick calls Close again.
                TimerClosing.Enabled = False
                Me.Close()
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerClosing_Tick", ex.Message, Erl)
        End Try
    End Sub

    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        ' Navigates to the raw address in txtUrl without ending the session or logging on.
        WebBrowserRALDANEX.Navigate(txtUrl.Text)
    End Sub
End Class
