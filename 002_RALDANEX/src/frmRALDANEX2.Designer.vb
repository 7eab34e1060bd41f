<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRALDANEX2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRALDANEX2))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.cmdViewInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtUrl = New System.Windows.Forms.ToolStripTextBox()
        Me.cmdGo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtUserName = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.txtPassword = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtVersion = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdLogOn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdNavigate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExtract = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdClearSession = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.cboTimeOut = New System.Windows.Forms.ToolStripComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSeconds = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblClosingIn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblLoggedOn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel8 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTimeOut = New System.Windows.Forms.ToolStripStatusLabel()
        Me.WebBrowserRALDANEX = New System.Windows.Forms.WebBrowser()
        Me.GroupBoxInfo = New System.Windows.Forms.GroupBox()
        Me.lbliLoBios = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.lbliLoMemory = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.lbliLoProcessors = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.lbliLoNetwork = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.lbliLoLastRead = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.lbliLoDrives = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.lbliLoPowerSupplies = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.lbliLoVrms = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.lbliLoTemperatures = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.lbliLoFans = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.TimerClosing = New System.Windows.Forms.Timer(Me.components)
        Me.lblGoThere = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBoxInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdViewInfo, Me.ToolStripSeparator5, Me.ToolStripLabel1, Me.txtUrl, Me.cmdGo, Me.ToolStripSeparator1, Me.ToolStripLabel2, Me.txtUserName, Me.ToolStripSeparator2, Me.ToolStripLabel3, Me.txtPassword, Me.ToolStripSeparator3, Me.ToolStripLabel4, Me.txtVersion, Me.ToolStripSeparator4, Me.cmdLogOn, Me.ToolStripSeparator8, Me.cmdNavigate, Me.ToolStripSeparator7, Me.cmdExtract, Me.ToolStripSeparator6, Me.cmdClearSession, Me.ToolStripSeparator9, Me.ToolStripLabel5, Me.cboTimeOut})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1348, 25)
        Me.ToolStrip1.TabIndex = 126
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'cmdViewInfo
        '
        Me.cmdViewInfo.Image = CType(resources.GetObject("cmdViewInfo.Image"), System.Drawing.Image)
        Me.cmdViewInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdViewInfo.Name = "cmdViewInfo"
        Me.cmdViewInfo.Size = New System.Drawing.Size(76, 22)
        Me.cmdViewInfo.Text = "View Info"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(28, 22)
        Me.ToolStripLabel1.Text = "URL"
        '
        'txtUrl
        '
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(200, 25)
        Me.txtUrl.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdGo
        '
        Me.cmdGo.Image = CType(resources.GetObject("cmdGo.Image"), System.Drawing.Image)
        Me.cmdGo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(42, 22)
        Me.cmdGo.Text = "Go"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripLabel2.Text = "User"
        '
        'txtUserName
        '
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(100, 25)
        Me.txtUserName.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(57, 22)
        Me.ToolStripLabel3.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(100, 25)
        Me.txtPassword.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripLabel4.Text = "Version"
        '
        'txtVersion
        '
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(50, 25)
        Me.txtVersion.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'cmdLogOn
        '
        Me.cmdLogOn.Image = CType(resources.GetObject("cmdLogOn.Image"), System.Drawing.Image)
        Me.cmdLogOn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLogOn.Name = "cmdLogOn"
        Me.cmdLogOn.Size = New System.Drawing.Size(66, 22)
        Me.cmdLogOn.Text = "Log On"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'cmdNavigate
        '
        Me.cmdNavigate.Image = CType(resources.GetObject("cmdNavigate.Image"), System.Drawing.Image)
        Me.cmdNavigate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNavigate.Name = "cmdNavigate"
        Me.cmdNavigate.Size = New System.Drawing.Size(74, 22)
        Me.cmdNavigate.Text = "Navigate"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'cmdExtract
        '
        Me.cmdExtract.Image = CType(resources.GetObject("cmdExtract.Image"), System.Drawing.Image)
        Me.cmdExtract.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExtract.Name = "cmdExtract"
        Me.cmdExtract.Size = New System.Drawing.Size(63, 22)
        Me.cmdExtract.Text = "Extract"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'cmdClearSession
        '
        Me.cmdClearSession.Image = CType(resources.GetObject("cmdClearSession.Image"), System.Drawing.Image)
        Me.cmdClearSession.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdClearSession.Name = "cmdClearSession"
        Me.cmdClearSession.Size = New System.Drawing.Size(96, 22)
        Me.cmdClearSession.Text = "Clear Session"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripLabel5.Text = "TimeOut"
        '
        'cboTimeOut
        '
        Me.cboTimeOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeOut.Items.AddRange(New Object() {"5 Seconds", "10 Seconds", "30 Seconds", "60 Seconds", "120 Seconds", "300 Seconds"})
        Me.cboTimeOut.Name = "cboTimeOut"
        Me.cboTimeOut.Size = New System.Drawing.Size(75, 25)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.lblSeconds, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.lblClosingIn, Me.ToolStripStatusLabel5, Me.ToolStripStatusLabel6, Me.lblLoggedOn, Me.ToolStripStatusLabel7, Me.ToolStripStatusLabel8, Me.lblTimeOut, Me.lblGoThere})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 491)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1348, 22)
        Me.StatusStrip1.TabIndex = 130
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(39, 17)
        Me.lblStatus.Text = "Status"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel1.Text = "|"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(40, 17)
        Me.ToolStripStatusLabel2.Text = "Timer:"
        '
        'lblSeconds
        '
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(13, 17)
        Me.lblSeconds.Text = "0"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel3.Text = "|"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(63, 17)
        Me.ToolStripStatusLabel4.Text = "Closing in:"
        '
        'lblClosingIn
        '
        Me.lblClosingIn.Name = "lblClosingIn"
        Me.lblClosingIn.Size = New System.Drawing.Size(13, 17)
        Me.lblClosingIn.Text = "0"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel5.Text = "|"
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(71, 17)
        Me.ToolStripStatusLabel6.Text = "Logged ON:"
        '
        'lblLoggedOn
        '
        Me.lblLoggedOn.Name = "lblLoggedOn"
        Me.lblLoggedOn.Size = New System.Drawing.Size(23, 17)
        Me.lblLoggedOn.Text = "No"
        '
        'ToolStripStatusLabel7
        '
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel7.Text = "|"
        '
        'ToolStripStatusLabel8
        '
        Me.ToolStripStatusLabel8.Name = "ToolStripStatusLabel8"
        Me.ToolStripStatusLabel8.Size = New System.Drawing.Size(59, 17)
        Me.ToolStripStatusLabel8.Text = "Time Out:"
        '
        'lblTimeOut
        '
        Me.lblTimeOut.Name = "lblTimeOut"
        Me.lblTimeOut.Size = New System.Drawing.Size(13, 17)
        Me.lblTimeOut.Text = "0"
        '
        'WebBrowserRALDANEX
        '
        Me.WebBrowserRALDANEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowserRALDANEX.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowserRALDANEX.Location = New System.Drawing.Point(0, 25)
        Me.WebBrowserRALDANEX.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserRALDANEX.Name = "WebBrowserRALDANEX"
        Me.WebBrowserRALDANEX.ScriptErrorsSuppressed = True
        Me.WebBrowserRALDANEX.Size = New System.Drawing.Size(1348, 466)
        Me.WebBrowserRALDANEX.TabIndex = 131
        Me.WebBrowserRALDANEX.Url = New System.Uri("", System.UriKind.Relative)
        Me.WebBrowserRALDANEX.WebBrowserShortcutsEnabled = False
        '
        'GroupBoxInfo
        '
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoBios)
        Me.GroupBoxInfo.Controls.Add(Me.Label99)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoMemory)
        Me.GroupBoxInfo.Controls.Add(Me.Label91)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoProcessors)
        Me.GroupBoxInfo.Controls.Add(Me.Label95)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoNetwork)
        Me.GroupBoxInfo.Controls.Add(Me.Label97)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoLastRead)
        Me.GroupBoxInfo.Controls.Add(Me.Label87)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoDrives)
        Me.GroupBoxInfo.Controls.Add(Me.Label94)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoPowerSupplies)
        Me.GroupBoxInfo.Controls.Add(Me.Label92)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoVrms)
        Me.GroupBoxInfo.Controls.Add(Me.Label90)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoTemperatures)
        Me.GroupBoxInfo.Controls.Add(Me.Label88)
        Me.GroupBoxInfo.Controls.Add(Me.lbliLoFans)
        Me.GroupBoxInfo.Controls.Add(Me.Label78)
        Me.GroupBoxInfo.Location = New System.Drawing.Point(12, 42)
        Me.GroupBoxInfo.Name = "GroupBoxInfo"
        Me.GroupBoxInfo.Size = New System.Drawing.Size(677, 132)
        Me.GroupBoxInfo.TabIndex = 132
        Me.GroupBoxInfo.TabStop = False
        Me.GroupBoxInfo.Text = "Extracted Info"
        '
        'lbliLoBios
        '
        Me.lbliLoBios.AutoSize = True
        Me.lbliLoBios.Location = New System.Drawing.Point(440, 76)
        Me.lbliLoBios.Name = "lbliLoBios"
        Me.lbliLoBios.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoBios.TabIndex = 141
        Me.lbliLoBios.Text = "N/A"
        '
        'Label99
        '
        Me.Label99.AutoSize = True
        Me.Label99.Location = New System.Drawing.Point(325, 76)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(90, 13)
        Me.Label99.TabIndex = 140
        Me.Label99.Text = "BIOS/WH Health"
        '
        'lbliLoMemory
        '
        Me.lbliLoMemory.AutoSize = True
        Me.lbliLoMemory.Location = New System.Drawing.Point(440, 60)
        Me.lbliLoMemory.Name = "lbliLoMemory"
        Me.lbliLoMemory.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoMemory.TabIndex = 139
        Me.lbliLoMemory.Text = "N/A"
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.Location = New System.Drawing.Point(325, 60)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(44, 13)
        Me.Label91.TabIndex = 138
        Me.Label91.Text = "Memory"
        '
        'lbliLoProcessors
        '
        Me.lbliLoProcessors.AutoSize = True
        Me.lbliLoProcessors.Location = New System.Drawing.Point(440, 44)
        Me.lbliLoProcessors.Name = "lbliLoProcessors"
        Me.lbliLoProcessors.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoProcessors.TabIndex = 137
        Me.lbliLoProcessors.Text = "N/A"
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Location = New System.Drawing.Point(325, 44)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(59, 13)
        Me.Label95.TabIndex = 136
        Me.Label95.Text = "Processors"
        '
        'lbliLoNetwork
        '
        Me.lbliLoNetwork.AutoSize = True
        Me.lbliLoNetwork.Location = New System.Drawing.Point(440, 28)
        Me.lbliLoNetwork.Name = "lbliLoNetwork"
        Me.lbliLoNetwork.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoNetwork.TabIndex = 135
        Me.lbliLoNetwork.Text = "N/A"
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Location = New System.Drawing.Point(325, 28)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(47, 13)
        Me.Label97.TabIndex = 134
        Me.Label97.Text = "Network"
        '
        'lbliLoLastRead
        '
        Me.lbliLoLastRead.AutoSize = True
        Me.lbliLoLastRead.Location = New System.Drawing.Point(440, 92)
        Me.lbliLoLastRead.Name = "lbliLoLastRead"
        Me.lbliLoLastRead.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoLastRead.TabIndex = 133
        Me.lbliLoLastRead.Text = "N/A"
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(325, 92)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(59, 13)
        Me.Label87.TabIndex = 132
        Me.Label87.Text = "Last Read:"
        '
        'lbliLoDrives
        '
        Me.lbliLoDrives.AutoSize = True
        Me.lbliLoDrives.Location = New System.Drawing.Point(124, 92)
        Me.lbliLoDrives.Name = "lbliLoDrives"
        Me.lbliLoDrives.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoDrives.TabIndex = 131
        Me.lbliLoDrives.Text = "N/A"
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Location = New System.Drawing.Point(18, 92)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(37, 13)
        Me.Label94.TabIndex = 130
        Me.Label94.Text = "Drives"
        '
        'lbliLoPowerSupplies
        '
        Me.lbliLoPowerSupplies.AutoSize = True
        Me.lbliLoPowerSupplies.Location = New System.Drawing.Point(124, 76)
        Me.lbliLoPowerSupplies.Name = "lbliLoPowerSupplies"
        Me.lbliLoPowerSupplies.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoPowerSupplies.TabIndex = 129
        Me.lbliLoPowerSupplies.Text = "N/A"
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(18, 76)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(80, 13)
        Me.Label92.TabIndex = 128
        Me.Label92.Text = "Power Supplies"
        '
        'lbliLoVrms
        '
        Me.lbliLoVrms.AutoSize = True
        Me.lbliLoVrms.Location = New System.Drawing.Point(124, 60)
        Me.lbliLoVrms.Name = "lbliLoVrms"
        Me.lbliLoVrms.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoVrms.TabIndex = 127
        Me.lbliLoVrms.Text = "N/A"
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(18, 60)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(36, 13)
        Me.Label90.TabIndex = 126
        Me.Label90.Text = "VRMs"
        '
        'lbliLoTemperatures
        '
        Me.lbliLoTemperatures.AutoSize = True
        Me.lbliLoTemperatures.Location = New System.Drawing.Point(124, 44)
        Me.lbliLoTemperatures.Name = "lbliLoTemperatures"
        Me.lbliLoTemperatures.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoTemperatures.TabIndex = 125
        Me.lbliLoTemperatures.Text = "N/A"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(18, 44)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(72, 13)
        Me.Label88.TabIndex = 124
        Me.Label88.Text = "Temperatures"
        '
        'lbliLoFans
        '
        Me.lbliLoFans.AutoSize = True
        Me.lbliLoFans.Location = New System.Drawing.Point(124, 28)
        Me.lbliLoFans.Name = "lbliLoFans"
        Me.lbliLoFans.Size = New System.Drawing.Size(27, 13)
        Me.lbliLoFans.TabIndex = 123
        Me.lbliLoFans.Text = "N/A"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(18, 28)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(30, 13)
        Me.Label78.TabIndex = 122
        Me.Label78.Text = "Fans"
        '
        'TimerClosing
        '
        Me.TimerClosing.Interval = 1000
        '
        'lblGoThere
        '
        Me.lblGoThere.Name = "lblGoThere"
        Me.lblGoThere.Size = New System.Drawing.Size(24, 17)
        Me.lblGoThere.Text = "NA"
        '
        'frmRALDANEX2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1348, 513)
        Me.Controls.Add(Me.GroupBoxInfo)
        Me.Controls.Add(Me.WebBrowserRALDANEX)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRALDANEX2"
        Me.Text = "RALDANEX Reader"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBoxInfo.ResumeLayout(False)
        Me.GroupBoxInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdViewInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtUrl As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtUserName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPassword As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtVersion As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdLogOn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdNavigate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExtract As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdClearSession As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboTimeOut As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSeconds As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblClosingIn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblLoggedOn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents WebBrowserRALDANEX As System.Windows.Forms.WebBrowser
    Friend WithEvents GroupBoxInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lbliLoBios As System.Windows.Forms.Label
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents lbliLoMemory As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents lbliLoProcessors As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents lbliLoNetwork As System.Windows.Forms.Label
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents lbliLoLastRead As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents lbliLoDrives As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents lbliLoPowerSupplies As System.Windows.Forms.Label
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents lbliLoVrms As System.Windows.Forms.Label
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents lbliLoTemperatures As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents lbliLoFans As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents TimerClosing As System.Windows.Forms.Timer
    Friend WithEvents cmdGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel8 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTimeOut As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblGoThere As System.Windows.Forms.ToolStripStatusLabel
End Class
