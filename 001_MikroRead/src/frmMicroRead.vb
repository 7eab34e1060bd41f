Imports tik4net


Public Class frmMicroRead
    Dim msModuleName As String = "frmMicroRead"
    Public moConnection As ITikConnection = ConnectionFactory.CreateConnection(TikConnectionType.Api_v2)
    ''' <summary>
    ''' This is the countdown length in timer ticks. With the 1000 ms interval, auto mode closes
    ''' about 4 seconds after loading. Nothing resets it, so it only counts down once.
    ''' </summary>
    Dim miSeconds As Integer = 4


    ' Globals
    ''' <summary>
    ''' Set the status text in the status bar
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <param name="cBackColor"></param>
    ''' <returns></returns>
    Public Function SetStatus(sText As String, Optional cBackColor As Color = Nothing) As Boolean
        Dim bResults As Boolean = False
        Try

            ' Write to log
            WriteToProgramLog(sText, False, LogDestination.Program_Log)

            ' Set the status text
            lblStatus.Text = sText

            ' If no background color then asume the button face color
            If cBackColor = Nothing Then
                ' Set the status background color
                lblStatus.BackColor = SystemColors.ButtonFace
            Else
                ' Set the status background color
                lblStatus.BackColor = cBackColor
            End If

            ' Redraw the form
            lblStatus.Invalidate()
            ' Refresh repaints right away, so the status is visible before the blocking connect
            ' call on the UI thread.
            Me.Refresh()

            bResults = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try

        Return bResults
    End Function

    Private Sub frmMicroRead_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = My.Application.Info.AssemblyName & ", v." & My.Application.Info.Version.ToString

            ' Without arguments, the fields keep the values set in the designer, and nothing is
            ' read from the settings file.
            If My.Application.CommandLineArgs.Count > 0 Then
                ' We have parameters
                GetSettings()
                ' The mode check ignores case, so "Auto" and "AUTO" also work. Any other argument
                ' only loads the stored settings into the fields.
                If My.Application.CommandLineArgs(0).ToLower = "auto" Then
                    If ConnectAndRead() Then
                        SaveValues()
                    End If
                    ' The countdown starts even when connecting fails, so the save at zero still
                    ' writes whatever the labels hold ("NA" or "Error"). After a successful read,
                    ' the values are saved once now and again when the countdown ends.
                    Timer1.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmMicroRead_Load", ex.Message, Erl)
        End Try
    End Sub

    Private Function SaveValues() As Boolean
        Dim bReturn As Boolean = False
        Try
            WriteIniValue("Mikrotik", "lblAllowRequestDNS", lblAllowRequestDNS.Text)
            WriteIniValue("Mikrotik", "lblCloud", lblCloud.Text)
            WriteIniValue("Mikrotik", "lblExternalIP", lblExternalIP.Text)
            WriteIniValue("Mikrotik", "lblFirmware", lblFirmware.Text)
            WriteIniValue("Mikrotik", "lblIpServices", lblIpServices.Text)
            ' The settings key name differs from the control name. Anything reading the file
            ' expects "lblRouterInfo".
            WriteIniValue("Mikrotik", "lblRouterInfo", lblRouterModel.Text)
            WriteIniValue("Mikrotik", "lblSerialNumber", lblSerialNumber.Text)
            ' Date and time
            WriteIniValue("Mikrotik", "Mikrotik_LastRead", Format(Now, "yyyy-MM-dd HH:mm:ss"))
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SaveValues", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    Private Sub GetSettings()
        Try
            txtIp.Text = ReadIni(gsIniFileName, "Mikrotik", "IP", "")
            txtUser.Text = ReadIni(gsIniFileName, "Mikrotik", "User", "")
            ' An empty stored password skips decryption and stays empty. A failed decryption also
            ' gives an empty password.
            txtPassword.Text = DecryptString(ReadIni(gsIniFileName, "Mikrotik", "Password", ""))
        Catch ex As Exception
            WriteToErrorLog(Me.Name, "GetSettings", ex.Message, Erl)
        End Try
    End Sub

    Private Function ConnectAndRead() As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim sReturnResult As String = ""
            ' Open connection
            SetStatus("Connecting...", Color.Yellow)
            ' The result text is only set when Open throws. If Open returns without opening, the
            ' status is set to an empty string.
            If ConnectToRouter(moConnection, txtIp.Text, txtUser.Text, txtPassword.Text, sReturnResult) Then
                SetStatus("Connected")
                ReadRouterInfo()
                ReadDns()
                ReadCloud()
                ReadIpServices()
                bReturn = True

            Else
                ' not connected
                SetStatus(sReturnResult)
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdConnect_Click", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ' Connect to the ruoter
    Public Function ConnectToRouter(ByRef MyConnection As ITikConnection, sHost As String, sUser As String, sPassword As String, ByRef ReturnResult As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            MyConnection.Open(sHost, sUser, sPassword)
            bReturn = MyConnection.IsOpened
        Catch ex As Exception
            ReturnResult = ex.Message
            ' This check ignores case. The model label holds the refusal message, so it is what
            ' gets saved.
            If ex.Message.ToLower.Contains("connection") And ex.Message.ToLower.Contains("refused") Then
                lblRouterModel.Text = "Connection Refused"
            End If
            WriteToErrorLog(msModuleName, "ConnectToRouter", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    Private Sub ReadRouterInfo()
        Try
            ' These label texts are passed as arguments. Nothing here writes them after a
            ' successful read.
            If ReadRouterInfoNow(moConnection, lblRouterModel.Text, lblSerialNumber.Text, lblFirmware.Text) Then
                ' Done
            Else
                ' On failure only the model label shows "Error". The serial number and firmware
                ' labels keep their previous text.
                lblRouterModel.Text = "Error"
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadRouterInfo", ex.Message, Erl)
        End Try
    End Sub

    Private Sub ReadDns()
        Try
            Dim bResult As Boolean = AllowRemoteRequest(moConnection)
            If bResult Then
                lblAllowRequestDNS.Text = "Enabled"
            Else
                lblAllowRequestDNS.Text = "Disabled"
            End If
        Catch ex As Exception
            ' Only this reader shows "Error" when an exception occurs. The other readers only log
            ' it, and their labels stay unchanged.
            lblAllowRequestDNS.Text = "Error"
            WriteToErrorLog(msModuleName, "ReadDns", ex.Message, Erl)
        End Try
    End Sub

    Private Sub ReadCloud()
        Try
            If ReadCouldNow(moConnection, lblCloud.Text, lblExternalIP.Text) Then
                ' Done
            Else
                lblCloud.Text = "Error"
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadCloud", ex.Message, Erl)
        End Try
    End Sub

    Private Sub ReadIpServices()
        Try
            If ReadIpServiceNow(moConnection, lblIpServices.Text) Then
                ' Done
            Else
                lblIpServices.Text = "Error"
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadIpServices", ex.Message, Erl)
        End Try
    End Sub

    Private Sub lblAllowRequestDNS_Click(sender As Object, e As EventArgs) Handles lblAllowRequestDNS.Click
        txtReadOut.Text = lblAllowRequestDNS.Text
    End Sub

    Private Sub lblCloud_Click(sender As Object, e As EventArgs) Handles lblCloud.Click
        txtReadOut.Text = lblCloud.Text
    End Sub

    Private Sub lblIpServices_Click(sender As Object, e As EventArgs) Handles lblIpServices.Click
        txtReadOut.Text = lblIpServices.Text
    End Sub

    Private Sub lblRouterModel_Click(sender As Object, e As EventArgs) Handles lblRouterModel.Click
        txtReadOut.Text = lblRouterModel.Text
    End Sub

    Private Sub GetInternalIP()
        lblInternalIP.Text = GetIPv4Addresses()
    End Sub

    Private Sub ToolStripStatusLabel3_Click(sender As Object, e As EventArgs) Handles ToolStripStatusLabel3.Click
        GetInternalIP()
    End Sub

    Private Sub cmdConnect_Click(sender As Object, e As EventArgs) Handles cmdConnect.Click
        ' A manual connect does not save the readings. Only auto mode writes them to the settings
        ' file.
        ConnectAndRead()
    End Sub

    ''' <summary>
    ''' Stopping the timer keeps the form open. It also skips the save at the end of the countdown.
    ''' </summary>
    Private Sub cmdStopTimer_Click(sender As Object, e As EventArgs) Handles cmdStopTimer.Click
        Timer1.Enabled = False
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Countdown
        miSeconds = miSeconds - 1
        ' The label shows the value after decrementing, so it reads 3, 2, 1, 0.
        lblClosing.Text = " | Closing In " & miSeconds
        ' Is it zero
        If miSeconds > 0 Then
            ' no
        Else
            ' yes
            ' Save values
            SaveValues()
            ' Then quit
            Me.Close()
        End If
    End Sub
End Class
