<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMicroRead
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMicroRead))
        Me.lblAllowRequestDNS = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtIp = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblCloud = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblIpServices = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblExternalIP = New System.Windows.Forms.Label()
        Me.lblRouterModel = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lblFirmware = New System.Windows.Forms.Label()
        Me.txtReadOut = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.cmdStopTimer = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblInternalIP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblClosing = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAllowRequestDNS
        '
        Me.lblAllowRequestDNS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAllowRequestDNS.Location = New System.Drawing.Point(129, 133)
        Me.lblAllowRequestDNS.Name = "lblAllowRequestDNS"
        Me.lblAllowRequestDNS.Size = New System.Drawing.Size(166, 15)
        Me.lblAllowRequestDNS.TabIndex = 0
        Me.lblAllowRequestDNS.Text = "NA"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 135)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Remote Request"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "IP"
        '
        'txtIp
        '
        Me.txtIp.Location = New System.Drawing.Point(40, 12)
        Me.txtIp.Name = "txtIp"
        Me.txtIp.Size = New System.Drawing.Size(255, 20)
        Me.txtIp.TabIndex = 3
        Me.txtIp.Text = "172.16.238.10"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(354, 12)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(91, 20)
        Me.txtUser.TabIndex = 5
        Me.txtUser.Text = "admin"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(319, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "User"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(515, 12)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(87, 20)
        Me.txtPassword.TabIndex = 7
        Me.txtPassword.Text = "PASSWORD_PLACEHOLDER"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(456, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Password"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(21, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Cloud"
        '
        'lblCloud
        '
        Me.lblCloud.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCloud.Location = New System.Drawing.Point(129, 82)
        Me.lblCloud.Name = "lblCloud"
        Me.lblCloud.Size = New System.Drawing.Size(166, 15)
        Me.lblCloud.TabIndex = 8
        Me.lblCloud.Text = "NA"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "IP-Services"
        '
        'lblIpServices
        '
        Me.lblIpServices.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIpServices.Location = New System.Drawing.Point(129, 108)
        Me.lblIpServices.Name = "lblIpServices"
        Me.lblIpServices.Size = New System.Drawing.Size(166, 15)
        Me.lblIpServices.TabIndex = 22
        Me.lblIpServices.Text = "NA"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(21, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "External IP"
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSerialNumber.Location = New System.Drawing.Point(129, 186)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(166, 15)
        Me.lblSerialNumber.TabIndex = 32
        Me.lblSerialNumber.Text = "NA"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(21, 55)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Router Model"
        '
        'lblExternalIP
        '
        Me.lblExternalIP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExternalIP.Location = New System.Drawing.Point(129, 160)
        Me.lblExternalIP.Name = "lblExternalIP"
        Me.lblExternalIP.Size = New System.Drawing.Size(166, 15)
        Me.lblExternalIP.TabIndex = 30
        Me.lblExternalIP.Text = "NA"
        '
        'lblRouterModel
        '
        Me.lblRouterModel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRouterModel.Location = New System.Drawing.Point(129, 54)
        Me.lblRouterModel.Name = "lblRouterModel"
        Me.lblRouterModel.Size = New System.Drawing.Size(166, 15)
        Me.lblRouterModel.TabIndex = 28
        Me.lblRouterModel.Text = "NA"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(21, 212)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(49, 13)
        Me.Label23.TabIndex = 37
        Me.Label23.Text = "Firmware"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(21, 186)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(73, 13)
        Me.Label25.TabIndex = 35
        Me.Label25.Text = "Serial Number"
        '
        'lblFirmware
        '
        Me.lblFirmware.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFirmware.Location = New System.Drawing.Point(129, 212)
        Me.lblFirmware.Name = "lblFirmware"
        Me.lblFirmware.Size = New System.Drawing.Size(166, 15)
        Me.lblFirmware.TabIndex = 34
        Me.lblFirmware.Text = "NA"
        '
        'txtReadOut
        '
        Me.txtReadOut.Location = New System.Drawing.Point(322, 72)
        Me.txtReadOut.Multiline = True
        Me.txtReadOut.Name = "txtReadOut"
        Me.txtReadOut.Size = New System.Drawing.Size(466, 155)
        Me.txtReadOut.TabIndex = 38
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(319, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(167, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Click value on left to see in details"
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(624, 10)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(75, 23)
        Me.cmdConnect.TabIndex = 40
        Me.cmdConnect.Text = "Connect"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'cmdStopTimer
        '
        Me.cmdStopTimer.Location = New System.Drawing.Point(713, 10)
        Me.cmdStopTimer.Name = "cmdStopTimer"
        Me.cmdStopTimer.Size = New System.Drawing.Size(75, 23)
        Me.cmdStopTimer.TabIndex = 41
        Me.cmdStopTimer.Text = "Stop Timer"
        Me.cmdStopTimer.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lblStatus, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.lblInternalIP, Me.lblClosing})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 238)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(803, 22)
        Me.StatusStrip1.TabIndex = 42
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 17)
        Me.ToolStripStatusLabel1.Text = "Status:"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(24, 17)
        Me.lblStatus.Text = "NA"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel2.Text = "|"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(63, 17)
        Me.ToolStripStatusLabel3.Text = "Internal IP:"
        '
        'lblInternalIP
        '
        Me.lblInternalIP.Name = "lblInternalIP"
        Me.lblInternalIP.Size = New System.Drawing.Size(24, 17)
        Me.lblInternalIP.Text = "NA"
        '
        'lblClosing
        '
        Me.lblClosing.Name = "lblClosing"
        Me.lblClosing.Size = New System.Drawing.Size(10, 17)
        Me.lblClosing.Text = "|"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmMicroRead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(803, 260)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cmdStopTimer)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtReadOut)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.lblFirmware)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblExternalIP)
        Me.Controls.Add(Me.lblRouterModel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblIpServices)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblCloud)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtIp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAllowRequestDNS)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMicroRead"
        Me.Text = "Form1"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblAllowRequestDNS As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtIp As TextBox
    Friend WithEvents txtUser As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblCloud As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents lblIpServices As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents lblSerialNumber As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lblExternalIP As Label
    Friend WithEvents lblRouterModel As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents lblFirmware As Label
    Friend WithEvents txtReadOut As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cmdConnect As Button
    Friend WithEvents cmdStopTimer As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents lblInternalIP As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents lblClosing As ToolStripStatusLabel
End Class
