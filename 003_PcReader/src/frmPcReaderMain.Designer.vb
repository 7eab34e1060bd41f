<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPcReaderMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPcReaderMain))
        Me.lstPrinters = New System.Windows.Forms.ListView()
        Me.Printer_Name = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Printer_Port = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdReadThisComputer = New System.Windows.Forms.Button()
        Me.cmdReadHardDrives = New System.Windows.Forms.Button()
        Me.lstHardDrives = New System.Windows.Forms.ListView()
        Me.Letter = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Type = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TotalSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FreeSpace = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TheMinimumSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.txtKeyFromBios = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtWinProductKey = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.txtFoundKeys = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboExternalIpSearcher = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblExternalIpFetching = New System.Windows.Forms.Label()
        Me.lblInternetSpeed = New System.Windows.Forms.TextBox()
        Me.lblISP = New System.Windows.Forms.TextBox()
        Me.lblIspCity = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblIpAddresses = New System.Windows.Forms.TextBox()
        Me.lblExternalIP = New System.Windows.Forms.TextBox()
        Me.lblExternalIPSeconds = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.lblGetExternalIP = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHardDrivesMinimum = New System.Windows.Forms.TextBox()
        Me.rbHardDrivesFindManual = New System.Windows.Forms.RadioButton()
        Me.rbHardDrivesFindAuto = New System.Windows.Forms.RadioButton()
        Me.txtHardDrivesDrives = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cmdReadProcesses = New System.Windows.Forms.Button()
        Me.cmdSelectProcess = New System.Windows.Forms.Button()
        Me.txtProcesses = New System.Windows.Forms.TextBox()
        Me.lstProcesses = New System.Windows.Forms.ListView()
        Me.ProcessName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Running = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Instances = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ShouldBe = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.cmdRefreshServicesMonitor = New System.Windows.Forms.Button()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cboServicesMonitorInterval = New System.Windows.Forms.ComboBox()
        Me.txtServicesMonitor = New System.Windows.Forms.TextBox()
        Me.lstServices = New System.Windows.Forms.ListView()
        Me.ServiceName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.IsRunning = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Restart = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LastRestarted = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSecondsToClose = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPrinters
        '
        Me.lstPrinters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Printer_Name, Me.Printer_Port})
        Me.lstPrinters.FullRowSelect = True
        Me.lstPrinters.HideSelection = False
        Me.lstPrinters.Location = New System.Drawing.Point(25, 16)
        Me.lstPrinters.Name = "lstPrinters"
        Me.lstPrinters.Size = New System.Drawing.Size(450, 106)
        Me.lstPrinters.TabIndex = 7
        Me.lstPrinters.UseCompatibleStateImageBehavior = False
        Me.lstPrinters.View = System.Windows.Forms.View.Details
        '
        'Printer_Name
        '
        Me.Printer_Name.Text = "Printer Name"
        Me.Printer_Name.Width = 278
        '
        'Printer_Port
        '
        Me.Printer_Port.Text = "Printer_Port"
        Me.Printer_Port.Width = 130
        '
        'cmdReadThisComputer
        '
        Me.cmdReadThisComputer.Location = New System.Drawing.Point(517, 16)
        Me.cmdReadThisComputer.Name = "cmdReadThisComputer"
        Me.cmdReadThisComputer.Size = New System.Drawing.Size(172, 23)
        Me.cmdReadThisComputer.TabIndex = 6
        Me.cmdReadThisComputer.Text = "Read This Computer"
        Me.cmdReadThisComputer.UseVisualStyleBackColor = True
        '
        'cmdReadHardDrives
        '
        Me.cmdReadHardDrives.Location = New System.Drawing.Point(26, 26)
        Me.cmdReadHardDrives.Name = "cmdReadHardDrives"
        Me.cmdReadHardDrives.Size = New System.Drawing.Size(172, 23)
        Me.cmdReadHardDrives.TabIndex = 8
        Me.cmdReadHardDrives.Text = "Read  Hard Drives"
        Me.cmdReadHardDrives.UseVisualStyleBackColor = True
        '
        'lstHardDrives
        '
        Me.lstHardDrives.CheckBoxes = True
        Me.lstHardDrives.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Letter, Me.Label, Me.Type, Me.TotalSize, Me.FreeSpace, Me.TheMinimumSize})
        Me.lstHardDrives.FullRowSelect = True
        Me.lstHardDrives.HideSelection = False
        Me.lstHardDrives.Location = New System.Drawing.Point(26, 134)
        Me.lstHardDrives.MultiSelect = False
        Me.lstHardDrives.Name = "lstHardDrives"
        Me.lstHardDrives.Size = New System.Drawing.Size(662, 125)
        Me.lstHardDrives.TabIndex = 69
        Me.lstHardDrives.UseCompatibleStateImageBehavior = False
        Me.lstHardDrives.View = System.Windows.Forms.View.Details
        '
        'Letter
        '
        Me.Letter.Text = "Ltr"
        Me.Letter.Width = 49
        '
        'Label
        '
        Me.Label.Text = "Label"
        Me.Label.Width = 100
        '
        'Type
        '
        Me.Type.Text = "Type"
        Me.Type.Width = 87
        '
        'TotalSize
        '
        Me.TotalSize.Text = "Total Size"
        Me.TotalSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TotalSize.Width = 116
        '
        'FreeSpace
        '
        Me.FreeSpace.Text = "Free Space"
        Me.FreeSpace.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FreeSpace.Width = 126
        '
        'TheMinimumSize
        '
        Me.TheMinimumSize.Text = "Minimum Size"
        Me.TheMinimumSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TheMinimumSize.Width = 116
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(852, 297)
        Me.TabControl1.TabIndex = 70
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabControl2)
        Me.TabPage1.Controls.Add(Me.cboExternalIpSearcher)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.cmdReadThisComputer)
        Me.TabPage1.Controls.Add(Me.lstPrinters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(844, 271)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "This Computer"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Location = New System.Drawing.Point(492, 141)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(325, 113)
        Me.TabControl2.TabIndex = 72
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.txtKeyFromBios)
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Controls.Add(Me.txtWinProductKey)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(317, 87)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "Active Keys"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'txtKeyFromBios
        '
        Me.txtKeyFromBios.ForeColor = System.Drawing.Color.DarkGray
        Me.txtKeyFromBios.Location = New System.Drawing.Point(81, 19)
        Me.txtKeyFromBios.Name = "txtKeyFromBios"
        Me.txtKeyFromBios.ReadOnly = True
        Me.txtKeyFromBios.Size = New System.Drawing.Size(208, 20)
        Me.txtKeyFromBios.TabIndex = 18
        Me.txtKeyFromBios.Text = "00000-00000-00000-00000-00000"
        Me.txtKeyFromBios.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Win Key"
        '
        'txtWinProductKey
        '
        Me.txtWinProductKey.ForeColor = System.Drawing.Color.DarkGray
        Me.txtWinProductKey.Location = New System.Drawing.Point(81, 49)
        Me.txtWinProductKey.Multiline = True
        Me.txtWinProductKey.Name = "txtWinProductKey"
        Me.txtWinProductKey.ReadOnly = True
        Me.txtWinProductKey.Size = New System.Drawing.Size(208, 20)
        Me.txtWinProductKey.TabIndex = 20
        Me.txtWinProductKey.Text = "00000-00000-00000-00000-00000"
        Me.txtWinProductKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "From BIOS"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.txtFoundKeys)
        Me.TabPage6.Controls.Add(Me.Label9)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(317, 87)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "Found Keys"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'txtFoundKeys
        '
        Me.txtFoundKeys.ForeColor = System.Drawing.Color.DarkGray
        Me.txtFoundKeys.Location = New System.Drawing.Point(81, 6)
        Me.txtFoundKeys.Multiline = True
        Me.txtFoundKeys.Name = "txtFoundKeys"
        Me.txtFoundKeys.ReadOnly = True
        Me.txtFoundKeys.Size = New System.Drawing.Size(208, 75)
        Me.txtFoundKeys.TabIndex = 23
        Me.txtFoundKeys.Text = "00000-00000-00000-00000-00000"
        Me.txtFoundKeys.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Found Keys"
        '
        'cboExternalIpSearcher
        '
        Me.cboExternalIpSearcher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExternalIpSearcher.FormattingEnabled = True
        Me.cboExternalIpSearcher.Items.AddRange(New Object() {"Opt.1", "Opt.2"})
        Me.cboExternalIpSearcher.Location = New System.Drawing.Point(384, 134)
        Me.cboExternalIpSearcher.Name = "cboExternalIpSearcher"
        Me.cboExternalIpSearcher.Size = New System.Drawing.Size(78, 21)
        Me.cboExternalIpSearcher.TabIndex = 105
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblExternalIpFetching)
        Me.GroupBox3.Controls.Add(Me.lblInternetSpeed)
        Me.GroupBox3.Controls.Add(Me.lblISP)
        Me.GroupBox3.Controls.Add(Me.lblIspCity)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.lblIpAddresses)
        Me.GroupBox3.Controls.Add(Me.lblExternalIP)
        Me.GroupBox3.Controls.Add(Me.lblExternalIPSeconds)
        Me.GroupBox3.Controls.Add(Me.Label112)
        Me.GroupBox3.Controls.Add(Me.Label111)
        Me.GroupBox3.Controls.Add(Me.lblGetExternalIP)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 140)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(450, 114)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Networking"
        '
        'lblExternalIpFetching
        '
        Me.lblExternalIpFetching.AutoSize = True
        Me.lblExternalIpFetching.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExternalIpFetching.Location = New System.Drawing.Point(51, 23)
        Me.lblExternalIpFetching.Name = "lblExternalIpFetching"
        Me.lblExternalIpFetching.Size = New System.Drawing.Size(57, 13)
        Me.lblExternalIpFetching.TabIndex = 11
        Me.lblExternalIpFetching.Text = "Fetching..."
        Me.lblExternalIpFetching.Visible = False
        '
        'lblInternetSpeed
        '
        Me.lblInternetSpeed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblInternetSpeed.Location = New System.Drawing.Point(136, 69)
        Me.lblInternetSpeed.Name = "lblInternetSpeed"
        Me.lblInternetSpeed.Size = New System.Drawing.Size(301, 13)
        Me.lblInternetSpeed.TabIndex = 8
        '
        'lblISP
        '
        Me.lblISP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblISP.Location = New System.Drawing.Point(136, 21)
        Me.lblISP.Name = "lblISP"
        Me.lblISP.Size = New System.Drawing.Size(301, 13)
        Me.lblISP.TabIndex = 1
        '
        'lblIspCity
        '
        Me.lblIspCity.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblIspCity.Location = New System.Drawing.Point(136, 37)
        Me.lblIspCity.Name = "lblIspCity"
        Me.lblIspCity.Size = New System.Drawing.Size(301, 13)
        Me.lblIspCity.TabIndex = 4
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(13, 69)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(77, 13)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "Internet Speed"
        '
        'lblIpAddresses
        '
        Me.lblIpAddresses.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblIpAddresses.Location = New System.Drawing.Point(136, 85)
        Me.lblIpAddresses.Name = "lblIpAddresses"
        Me.lblIpAddresses.Size = New System.Drawing.Size(301, 13)
        Me.lblIpAddresses.TabIndex = 10
        '
        'lblExternalIP
        '
        Me.lblExternalIP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblExternalIP.Location = New System.Drawing.Point(136, 53)
        Me.lblExternalIP.Name = "lblExternalIP"
        Me.lblExternalIP.Size = New System.Drawing.Size(301, 13)
        Me.lblExternalIP.TabIndex = 6
        '
        'lblExternalIPSeconds
        '
        Me.lblExternalIPSeconds.AutoSize = True
        Me.lblExternalIPSeconds.Location = New System.Drawing.Point(76, 37)
        Me.lblExternalIPSeconds.Name = "lblExternalIPSeconds"
        Me.lblExternalIPSeconds.Size = New System.Drawing.Size(31, 13)
        Me.lblExternalIPSeconds.TabIndex = 3
        Me.lblExternalIPSeconds.Text = "3600"
        '
        'Label112
        '
        Me.Label112.AutoSize = True
        Me.Label112.Location = New System.Drawing.Point(13, 37)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(47, 13)
        Me.Label112.TabIndex = 2
        Me.Label112.Text = "ISP City:"
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(13, 21)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(27, 13)
        Me.Label111.TabIndex = 0
        Me.Label111.Text = "ISP:"
        '
        'lblGetExternalIP
        '
        Me.lblGetExternalIP.AutoSize = True
        Me.lblGetExternalIP.Location = New System.Drawing.Point(13, 53)
        Me.lblGetExternalIP.Name = "lblGetExternalIP"
        Me.lblGetExternalIP.Size = New System.Drawing.Size(58, 13)
        Me.lblGetExternalIP.TabIndex = 5
        Me.lblGetExternalIP.Text = "External IP"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Internal Addresses"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.txtHardDrivesMinimum)
        Me.TabPage2.Controls.Add(Me.rbHardDrivesFindManual)
        Me.TabPage2.Controls.Add(Me.rbHardDrivesFindAuto)
        Me.TabPage2.Controls.Add(Me.txtHardDrivesDrives)
        Me.TabPage2.Controls.Add(Me.cmdReadHardDrives)
        Me.TabPage2.Controls.Add(Me.lstHardDrives)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(844, 271)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Hard Drives"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(532, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 13)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Smaller Drives not Listed"
        '
        'txtHardDrivesMinimum
        '
        Me.txtHardDrivesMinimum.Location = New System.Drawing.Point(463, 82)
        Me.txtHardDrivesMinimum.Name = "txtHardDrivesMinimum"
        Me.txtHardDrivesMinimum.Size = New System.Drawing.Size(63, 20)
        Me.txtHardDrivesMinimum.TabIndex = 71
        Me.txtHardDrivesMinimum.Text = "1000"
        Me.txtHardDrivesMinimum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'rbHardDrivesFindManual
        '
        Me.rbHardDrivesFindManual.AutoSize = True
        Me.rbHardDrivesFindManual.Location = New System.Drawing.Point(26, 105)
        Me.rbHardDrivesFindManual.Name = "rbHardDrivesFindManual"
        Me.rbHardDrivesFindManual.Size = New System.Drawing.Size(60, 17)
        Me.rbHardDrivesFindManual.TabIndex = 73
        Me.rbHardDrivesFindManual.Text = "Manual"
        Me.rbHardDrivesFindManual.UseVisualStyleBackColor = True
        '
        'rbHardDrivesFindAuto
        '
        Me.rbHardDrivesFindAuto.AutoSize = True
        Me.rbHardDrivesFindAuto.Checked = True
        Me.rbHardDrivesFindAuto.Location = New System.Drawing.Point(26, 83)
        Me.rbHardDrivesFindAuto.Name = "rbHardDrivesFindAuto"
        Me.rbHardDrivesFindAuto.Size = New System.Drawing.Size(347, 17)
        Me.rbHardDrivesFindAuto.TabIndex = 70
        Me.rbHardDrivesFindAuto.TabStop = True
        Me.rbHardDrivesFindAuto.Text = "Find Drives Automatically, just set the minimum allowed space in MB."
        Me.rbHardDrivesFindAuto.UseVisualStyleBackColor = True
        '
        'txtHardDrivesDrives
        '
        Me.txtHardDrivesDrives.Enabled = False
        Me.txtHardDrivesDrives.Location = New System.Drawing.Point(118, 108)
        Me.txtHardDrivesDrives.Name = "txtHardDrivesDrives"
        Me.txtHardDrivesDrives.Size = New System.Drawing.Size(570, 20)
        Me.txtHardDrivesDrives.TabIndex = 74
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.cmdReadProcesses)
        Me.TabPage3.Controls.Add(Me.cmdSelectProcess)
        Me.TabPage3.Controls.Add(Me.txtProcesses)
        Me.TabPage3.Controls.Add(Me.lstProcesses)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(844, 271)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Processes"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'cmdReadProcesses
        '
        Me.cmdReadProcesses.Location = New System.Drawing.Point(41, 28)
        Me.cmdReadProcesses.Name = "cmdReadProcesses"
        Me.cmdReadProcesses.Size = New System.Drawing.Size(172, 23)
        Me.cmdReadProcesses.TabIndex = 75
        Me.cmdReadProcesses.Text = "Read Processes"
        Me.cmdReadProcesses.UseVisualStyleBackColor = True
        '
        'cmdSelectProcess
        '
        Me.cmdSelectProcess.Location = New System.Drawing.Point(526, 86)
        Me.cmdSelectProcess.Name = "cmdSelectProcess"
        Me.cmdSelectProcess.Size = New System.Drawing.Size(75, 23)
        Me.cmdSelectProcess.TabIndex = 74
        Me.cmdSelectProcess.Text = "Select"
        Me.cmdSelectProcess.UseVisualStyleBackColor = True
        '
        'txtProcesses
        '
        Me.txtProcesses.Location = New System.Drawing.Point(114, 88)
        Me.txtProcesses.Name = "txtProcesses"
        Me.txtProcesses.Size = New System.Drawing.Size(406, 20)
        Me.txtProcesses.TabIndex = 72
        '
        'lstProcesses
        '
        Me.lstProcesses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ProcessName, Me.Running, Me.Instances, Me.ShouldBe})
        Me.lstProcesses.FullRowSelect = True
        Me.lstProcesses.HideSelection = False
        Me.lstProcesses.Location = New System.Drawing.Point(114, 114)
        Me.lstProcesses.MultiSelect = False
        Me.lstProcesses.Name = "lstProcesses"
        Me.lstProcesses.Size = New System.Drawing.Size(487, 130)
        Me.lstProcesses.TabIndex = 73
        Me.lstProcesses.UseCompatibleStateImageBehavior = False
        Me.lstProcesses.View = System.Windows.Forms.View.Details
        '
        'ProcessName
        '
        Me.ProcessName.Text = "Process Name"
        Me.ProcessName.Width = 193
        '
        'Running
        '
        Me.Running.Text = "Running"
        Me.Running.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Running.Width = 90
        '
        'Instances
        '
        Me.Instances.Text = "Instances"
        Me.Instances.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Instances.Width = 89
        '
        'ShouldBe
        '
        Me.ShouldBe.Text = "Should Be"
        Me.ShouldBe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ShouldBe.Width = 76
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.cmdRefreshServicesMonitor)
        Me.TabPage4.Controls.Add(Me.Label57)
        Me.TabPage4.Controls.Add(Me.cboServicesMonitorInterval)
        Me.TabPage4.Controls.Add(Me.txtServicesMonitor)
        Me.TabPage4.Controls.Add(Me.lstServices)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(844, 271)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Services"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'cmdRefreshServicesMonitor
        '
        Me.cmdRefreshServicesMonitor.Location = New System.Drawing.Point(53, 27)
        Me.cmdRefreshServicesMonitor.Name = "cmdRefreshServicesMonitor"
        Me.cmdRefreshServicesMonitor.Size = New System.Drawing.Size(159, 23)
        Me.cmdRefreshServicesMonitor.TabIndex = 99
        Me.cmdRefreshServicesMonitor.Text = "Read Services"
        Me.cmdRefreshServicesMonitor.UseVisualStyleBackColor = True
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(386, 32)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(68, 13)
        Me.Label57.TabIndex = 98
        Me.Label57.Text = "Check Every"
        '
        'cboServicesMonitorInterval
        '
        Me.cboServicesMonitorInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServicesMonitorInterval.FormattingEnabled = True
        Me.cboServicesMonitorInterval.Items.AddRange(New Object() {"10 Seconds", "30 Seconds", "1 Minute", "5 Minutes", "10 Minutes", "15 Minutes"})
        Me.cboServicesMonitorInterval.Location = New System.Drawing.Point(460, 27)
        Me.cboServicesMonitorInterval.Name = "cboServicesMonitorInterval"
        Me.cboServicesMonitorInterval.Size = New System.Drawing.Size(147, 21)
        Me.cboServicesMonitorInterval.TabIndex = 97
        '
        'txtServicesMonitor
        '
        Me.txtServicesMonitor.Location = New System.Drawing.Point(53, 67)
        Me.txtServicesMonitor.Name = "txtServicesMonitor"
        Me.txtServicesMonitor.Size = New System.Drawing.Size(554, 20)
        Me.txtServicesMonitor.TabIndex = 94
        '
        'lstServices
        '
        Me.lstServices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ServiceName, Me.IsRunning, Me.Restart, Me.LastRestarted})
        Me.lstServices.FullRowSelect = True
        Me.lstServices.HideSelection = False
        Me.lstServices.Location = New System.Drawing.Point(53, 93)
        Me.lstServices.MultiSelect = False
        Me.lstServices.Name = "lstServices"
        Me.lstServices.Size = New System.Drawing.Size(554, 158)
        Me.lstServices.TabIndex = 95
        Me.lstServices.UseCompatibleStateImageBehavior = False
        Me.lstServices.View = System.Windows.Forms.View.Details
        '
        'ServiceName
        '
        Me.ServiceName.Text = "Service Name"
        Me.ServiceName.Width = 227
        '
        'IsRunning
        '
        Me.IsRunning.Text = "Running"
        Me.IsRunning.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IsRunning.Width = 76
        '
        'Restart
        '
        Me.Restart.Text = "Restart"
        Me.Restart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Restart.Width = 78
        '
        'LastRestarted
        '
        Me.LastRestarted.Text = "Last Restarted"
        Me.LastRestarted.Width = 141
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.lblSecondsToClose})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 319)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(875, 22)
        Me.StatusStrip1.TabIndex = 71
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
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(63, 17)
        Me.ToolStripStatusLabel2.Text = "Closing in:"
        '
        'lblSecondsToClose
        '
        Me.lblSecondsToClose.Name = "lblSecondsToClose"
        Me.lblSecondsToClose.Size = New System.Drawing.Size(19, 17)
        Me.lblSecondsToClose.Text = "30"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmPcReaderMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(875, 341)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPcReaderMain"
        Me.Text = "frmMain"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstPrinters As System.Windows.Forms.ListView
    Friend WithEvents Printer_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents Printer_Port As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdReadThisComputer As System.Windows.Forms.Button
    Friend WithEvents cmdReadHardDrives As System.Windows.Forms.Button
    Friend WithEvents lstHardDrives As System.Windows.Forms.ListView
    Friend WithEvents Letter As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label As System.Windows.Forms.ColumnHeader
    Friend WithEvents Type As System.Windows.Forms.ColumnHeader
    Friend WithEvents TotalSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents FreeSpace As System.Windows.Forms.ColumnHeader
    Friend WithEvents TheMinimumSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHardDrivesMinimum As System.Windows.Forms.TextBox
    Friend WithEvents rbHardDrivesFindManual As System.Windows.Forms.RadioButton
    Friend WithEvents rbHardDrivesFindAuto As System.Windows.Forms.RadioButton
    Friend WithEvents txtHardDrivesDrives As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents cmdReadProcesses As System.Windows.Forms.Button
    Friend WithEvents cmdSelectProcess As System.Windows.Forms.Button
    Friend WithEvents txtProcesses As System.Windows.Forms.TextBox
    Friend WithEvents lstProcesses As System.Windows.Forms.ListView
    Friend WithEvents ProcessName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Running As System.Windows.Forms.ColumnHeader
    Friend WithEvents Instances As System.Windows.Forms.ColumnHeader
    Friend WithEvents ShouldBe As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtServicesMonitor As System.Windows.Forms.TextBox
    Friend WithEvents lstServices As System.Windows.Forms.ListView
    Friend WithEvents ServiceName As System.Windows.Forms.ColumnHeader
    Friend WithEvents IsRunning As System.Windows.Forms.ColumnHeader
    Friend WithEvents Restart As System.Windows.Forms.ColumnHeader
    Friend WithEvents LastRestarted As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents cboServicesMonitorInterval As System.Windows.Forms.ComboBox
    Friend WithEvents cmdRefreshServicesMonitor As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSecondsToClose As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblExternalIpFetching As System.Windows.Forms.Label
    Friend WithEvents lblInternetSpeed As System.Windows.Forms.TextBox
    Friend WithEvents lblISP As System.Windows.Forms.TextBox
    Friend WithEvents lblIspCity As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblIpAddresses As System.Windows.Forms.TextBox
    Friend WithEvents lblExternalIP As System.Windows.Forms.TextBox
    Friend WithEvents lblExternalIPSeconds As System.Windows.Forms.Label
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents lblGetExternalIP As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboExternalIpSearcher As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtKeyFromBios As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtWinProductKey As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents txtFoundKeys As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
