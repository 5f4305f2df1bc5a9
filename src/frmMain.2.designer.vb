Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvSipPhone = New System.Windows.Forms.DataGridView()
        Me.colSipRoomNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipLine1Extension = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipLine2Extension = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipMac = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipIP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFirmwareVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colModelNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSnNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSipConfigVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFrequencyBand = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHs1Firmware = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHs2Firmware = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHs3Firmware = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHs4Firmware = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSyslogStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOperHistory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimeStamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colModelSeries = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHttps = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHS1Android = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHS2Android = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHS3Android = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHS4Android = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRemoteMOH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.objStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.objStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tabProvisioningControl = New System.Windows.Forms.TabControl()
        Me.tabLoadConfigFile = New System.Windows.Forms.TabPage()
        Me.tabPushWithExcelControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.cmdLoadCfgFile = New System.Windows.Forms.Button()
        Me.txtLoadCfgFilePath = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkEnableHsMenuConfig = New System.Windows.Forms.CheckBox()
        Me.cmdConfigHsMenu = New System.Windows.Forms.Button()
        Me.gpEnableLsPushConfig = New System.Windows.Forms.GroupBox()
        Me.lblPushConfigShowModelList = New System.Windows.Forms.Label()
        Me.chkEnableLsPushConfig = New System.Windows.Forms.CheckBox()
        Me.cmdLoadLsSeriesSingleCfgFile = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLoadLsSeriesSingleCfgFilePath = New System.Windows.Forms.TextBox()
        Me.gpEnableCtmClPushConfig = New System.Windows.Forms.GroupBox()
        Me.lblGen1PushConfigShowModelList = New System.Windows.Forms.Label()
        Me.chkEnableCtmClPushConfig = New System.Windows.Forms.CheckBox()
        Me.cmdLoadSingleCfgFile = New System.Windows.Forms.Button()
        Me.optPushConfigFileSetSelect = New System.Windows.Forms.RadioButton()
        Me.cmdLoadCfgFolder = New System.Windows.Forms.Button()
        Me.txtLoadSingleCfgFilePath = New System.Windows.Forms.TextBox()
        Me.optPushConfigFileSingleSelect = New System.Windows.Forms.RadioButton()
        Me.txtLoadCfgFolderPath = New System.Windows.Forms.TextBox()
        Me.chkPushCfgByMac = New System.Windows.Forms.CheckBox()
        Me.lblPushCfgStopRemind = New System.Windows.Forms.Label()
        Me.cmdWriteCfg = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkNeedPhoneCfgFile = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblImportCfgStopRemind = New System.Windows.Forms.Label()
        Me.gpEnableLsPushConfig2 = New System.Windows.Forms.GroupBox()
        Me.lblImportConfigShowModelList = New System.Windows.Forms.Label()
        Me.cmdImportLsSeriesSingleCfgFile = New System.Windows.Forms.Button()
        Me.cmdImportLsSeriesSingleCfg = New System.Windows.Forms.Button()
        Me.txtImportLsSeriesSingleCfgFilePath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabEditConfig = New System.Windows.Forms.TabPage()
        Me.txtUpdateCfgParam = New System.Windows.Forms.TextBox()
        Me.txtUpdateCfgField = New System.Windows.Forms.TextBox()
        Me.txtUpdateCfgName = New System.Windows.Forms.TextBox()
        Me.lblEditCfgStopRemind = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cmdEditCfgParam = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabLoadFirmware = New System.Windows.Forms.TabPage()
        Me.cmdLoadFirmware = New System.Windows.Forms.Button()
        Me.gpUploadGen2 = New System.Windows.Forms.GroupBox()
        Me.cmdLoadLsSeriesDskFirmwareFile = New System.Windows.Forms.Button()
        Me.txtLoadLsSeriesDskFirmwareFilePath = New System.Windows.Forms.TextBox()
        Me.chkEnableLsSeriesDskFirmwareUpdate = New System.Windows.Forms.CheckBox()
        Me.cmdLoadLsSeriesRemoteMOH = New System.Windows.Forms.Button()
        Me.txtLoadLsSeriesRemoteMOH = New System.Windows.Forms.TextBox()
        Me.chkEnableLsSeriesRemoteMOH = New System.Windows.Forms.CheckBox()
        Me.lblFirmwareShowModelList = New System.Windows.Forms.Label()
        Me.cmdLoadLsSeriesHsFirmwareFile = New System.Windows.Forms.Button()
        Me.txtLoadLsSeriesHsFirmwareFilePath = New System.Windows.Forms.TextBox()
        Me.chkEnableLsSeriesHsFirmwareUpdate = New System.Windows.Forms.CheckBox()
        Me.txtLoadLsSeriesFirmwareFilePath = New System.Windows.Forms.TextBox()
        Me.chkEnableLsSeriesFirmwareUpdate = New System.Windows.Forms.CheckBox()
        Me.cmdLoadLsSeriesFirmwareFile = New System.Windows.Forms.Button()
        Me.gpUploadGen1 = New System.Windows.Forms.GroupBox()
        Me.lblGen1FirmwareShowModelList = New System.Windows.Forms.Label()
        Me.cmdLoadCtmClSeriesFirmwareFile = New System.Windows.Forms.Button()
        Me.txtLoadCtmClSeriesFirmwareFilePath = New System.Windows.Forms.TextBox()
        Me.chkEnableCtmClSeriesFirmwareUpdate = New System.Windows.Forms.CheckBox()
        Me.lblFirmwareStopRemind = New System.Windows.Forms.Label()
        Me.tabMonitor = New System.Windows.Forms.TabPage()
        Me.lblLostUnitNum = New System.Windows.Forms.Label()
        Me.lblOnlineUnitNum = New System.Windows.Forms.Label()
        Me.cmdOpenReportFolderAndStop = New System.Windows.Forms.Button()
        Me.lblScheduleScanTimestand = New System.Windows.Forms.Label()
        Me.tabMonitorControl = New System.Windows.Forms.TabControl()
        Me.tabScanMode = New System.Windows.Forms.TabPage()
        Me.dgvMonitorIpRange = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkMonitorIPRange = New System.Windows.Forms.CheckBox()
        Me.chkMonitorByMac = New System.Windows.Forms.CheckBox()
        Me.cboTextReportContentFormat = New System.Windows.Forms.ComboBox()
        Me.lblTextReportContentFormat = New System.Windows.Forms.Label()
        Me.chkMonitorHsDetection = New System.Windows.Forms.CheckBox()
        Me.TabScanModeControl = New System.Windows.Forms.TabControl()
        Me.tabScheduleScan = New System.Windows.Forms.TabPage()
        Me.chkFailSetAlertOnly = New System.Windows.Forms.CheckBox()
        Me.cmdScheduleSet = New System.Windows.Forms.Button()
        Me.cmdScheduleSendTestMail = New System.Windows.Forms.Button()
        Me.chkRequireSsl = New System.Windows.Forms.CheckBox()
        Me.txtEmailSmtpPort = New System.Windows.Forms.TextBox()
        Me.lblEmailSmtpPort = New System.Windows.Forms.Label()
        Me.cboTimeRangeUnit = New System.Windows.Forms.ComboBox()
        Me.txtTimeSlot = New System.Windows.Forms.TextBox()
        Me.lblTimeSlotRange = New System.Windows.Forms.Label()
        Me.lblTimeSlot = New System.Windows.Forms.Label()
        Me.cmdScheduleStop = New System.Windows.Forms.Button()
        Me.txtEmailRecipientMailAddress = New System.Windows.Forms.TextBox()
        Me.txtEmailPwd = New System.Windows.Forms.TextBox()
        Me.txtEmailUserMailAddress = New System.Windows.Forms.TextBox()
        Me.txtEmailUserName = New System.Windows.Forms.TextBox()
        Me.txtEmailSmptServer = New System.Windows.Forms.TextBox()
        Me.txtScheduleScanStartTime = New System.Windows.Forms.TextBox()
        Me.lblStartTimeSample = New System.Windows.Forms.Label()
        Me.lblEmailRecipientMailComment = New System.Windows.Forms.Label()
        Me.lblEmailRecipientMailAddress = New System.Windows.Forms.Label()
        Me.lblEmailPwd = New System.Windows.Forms.Label()
        Me.lblEmailUserMailAddress = New System.Windows.Forms.Label()
        Me.lblEmailUserName = New System.Windows.Forms.Label()
        Me.lblEmailSmtpServer = New System.Windows.Forms.Label()
        Me.chkEnableEmailAlert = New System.Windows.Forms.CheckBox()
        Me.lblScheduleScanStartTime = New System.Windows.Forms.Label()
        Me.tabManualScan = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdDeviceOpenWebPortal = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdManualScanNow = New System.Windows.Forms.Button()
        Me.chkScanMasterConfigFileNeed = New System.Windows.Forms.CheckBox()
        Me.cmdScanMasterConfigFileLoad = New System.Windows.Forms.Button()
        Me.txtScanMasterConfigFilePath = New System.Windows.Forms.TextBox()
        Me.tabReportMode = New System.Windows.Forms.TabPage()
        Me.txtScanSummary = New System.Windows.Forms.TextBox()
        Me.oScanProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lblProgressShow = New System.Windows.Forms.Label()
        Me.tabAdminConfig = New System.Windows.Forms.TabPage()
        Me.lblGen1AdminConfigShowModelList = New System.Windows.Forms.Label()
        Me.lblAdminConfigShowModelList = New System.Windows.Forms.Label()
        Me.chkEnableLsSeriesPwdChange = New System.Windows.Forms.CheckBox()
        Me.cmdStartChangeAllPwd = New System.Windows.Forms.Button()
        Me.chkEnableCtmClPwdChange = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmdStartChangeAllPwd_temp = New System.Windows.Forms.Button()
        Me.gpAdminGen1 = New System.Windows.Forms.GroupBox()
        Me.txtFirstPwd = New System.Windows.Forms.TextBox()
        Me.txtSecondPwd = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gpAdminGen2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtLsSeriesNewPwd = New System.Windows.Forms.TextBox()
        Me.txtLsSeriesOldPwd = New System.Windows.Forms.TextBox()
        Me.txtLsSeriesConfirmPwd = New System.Windows.Forms.TextBox()
        Me.tabPrintLog = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cboLsSeriesLogLevel = New System.Windows.Forms.ComboBox()
        Me.chkLsSeriesSyslogEnable = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtLsSeriesSyslogServerPort = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtLsSeriesSyslogServerIP = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.cmdPcapUpdate = New System.Windows.Forms.Button()
        Me.lblPrintMaskSample = New System.Windows.Forms.Label()
        Me.chkPcapEnable = New System.Windows.Forms.CheckBox()
        Me.chkPcapPacketsInclude = New System.Windows.Forms.CheckBox()
        Me.optPcapStop = New System.Windows.Forms.RadioButton()
        Me.cmdPrintLogUpdate = New System.Windows.Forms.Button()
        Me.txtPcapTftpServerIP = New System.Windows.Forms.TextBox()
        Me.lblPcapTftpServerIP = New System.Windows.Forms.Label()
        Me.txtSyslogServerIP = New System.Windows.Forms.TextBox()
        Me.optPcapStart = New System.Windows.Forms.RadioButton()
        Me.chkPrintLogEnable = New System.Windows.Forms.CheckBox()
        Me.lblSyslogServerIP = New System.Windows.Forms.Label()
        Me.txtPrintModulesMask = New System.Windows.Forms.TextBox()
        Me.lblPrintModulesMask = New System.Windows.Forms.Label()
        Me.cboPrintLevel = New System.Windows.Forms.ComboBox()
        Me.lblPrintLevel = New System.Windows.Forms.Label()
        Me.lblPrintLogStopRemind = New System.Windows.Forms.Label()
        Me.cmdPrintLogDebugUpdate = New System.Windows.Forms.Button()
        Me.cmdDeviceReboot = New System.Windows.Forms.Button()
        Me.cmdRefreshSipStatusGrid = New System.Windows.Forms.Button()
        Me.objOpenCfgFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblScannedDeviceCount = New System.Windows.Forms.Label()
        Me.txtAddEndIp = New System.Windows.Forms.TextBox()
        Me.txtAddStartIp = New System.Windows.Forms.TextBox()
        Me.txtAddSingleIp = New System.Windows.Forms.TextBox()
        Me.cmdClearIpRange = New System.Windows.Forms.Button()
        Me.cmdAddRangeIp = New System.Windows.Forms.Button()
        Me.cmdAddSingleIp = New System.Windows.Forms.Button()
        Me.dgvShowIpRange = New System.Windows.Forms.DataGridView()
        Me.colStartIp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEndIp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.objOpenFirmwareDialog = New System.Windows.Forms.OpenFileDialog()
        Me.LoopWriteCfgTimer = New System.Windows.Forms.Timer(Me.components)
        Me.LoopLoadFirmwareTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStripObj = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoginAdminPasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewMasterFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigFileGeneratorOption66ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserSettingsExcelGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigFileGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HandsetConfigFileGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SyslogServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.objOpenScanCfgFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ScheduleScanTimer = New System.Windows.Forms.Timer(Me.components)
        Me.objNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.objLoadCfgFolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmdShowDataGridDetail = New System.Windows.Forms.Button()
        Me.objLoadSingleCfgFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.cmdChangeAdminPwd = New System.Windows.Forms.Button()
        Me.cmdClearDeviceList = New System.Windows.Forms.Button()
        Me.cmdRefreshSelected = New System.Windows.Forms.Button()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmdRemoveSelected = New System.Windows.Forms.Button()
        Me.CmdDisplay = New System.Windows.Forms.Button()
        Me.cmdDeviceDeleteAllHs = New System.Windows.Forms.Button()
        Me.cmdHandsetStatus = New System.Windows.Forms.Button()
        CType(Me.dgvSipPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.objStatusStrip.SuspendLayout()
        Me.tabProvisioningControl.SuspendLayout()
        Me.tabLoadConfigFile.SuspendLayout()
        Me.tabPushWithExcelControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gpEnableLsPushConfig.SuspendLayout()
        Me.gpEnableCtmClPushConfig.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.gpEnableLsPushConfig2.SuspendLayout()
        Me.TabEditConfig.SuspendLayout()
        Me.tabLoadFirmware.SuspendLayout()
        Me.gpUploadGen2.SuspendLayout()
        Me.gpUploadGen1.SuspendLayout()
        Me.tabMonitor.SuspendLayout()
        Me.tabMonitorControl.SuspendLayout()
        Me.tabScanMode.SuspendLayout()
        CType(Me.dgvMonitorIpRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabScanModeControl.SuspendLayout()
        Me.tabScheduleScan.SuspendLayout()
        Me.tabManualScan.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabReportMode.SuspendLayout()
        Me.tabAdminConfig.SuspendLayout()
        Me.gpAdminGen1.SuspendLayout()
        Me.gpAdminGen2.SuspendLayout()
        Me.tabPrintLog.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvShowIpRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStripObj.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvSipPhone
        '
        Me.dgvSipPhone.AllowUserToAddRows = False
        Me.dgvSipPhone.AllowUserToResizeRows = False
        Me.dgvSipPhone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSipPhone.BackgroundColor = System.Drawing.Color.White
        Me.dgvSipPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSipPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSipRoomNum, Me.colSipLine1Extension, Me.colSipLine2Extension, Me.colSipMac, Me.colSipIP, Me.colSipStatus, Me.colFirmwareVersion, Me.colModelNumber, Me.colSnNumber, Me.colSipConfigVer, Me.colFrequencyBand, Me.colHs1Firmware, Me.colHs2Firmware, Me.colHs3Firmware, Me.colHs4Firmware, Me.colSyslogStatus, Me.colOperHistory, Me.colTimeStamp, Me.colModelSeries, Me.colHttps, Me.colHS1Android, Me.colHS2Android, Me.colHS3Android, Me.colHS4Android, Me.colRemoteMOH})
        Me.dgvSipPhone.Location = New System.Drawing.Point(6, 212)
        Me.dgvSipPhone.Name = "dgvSipPhone"
        Me.dgvSipPhone.ReadOnly = True
        Me.dgvSipPhone.RowHeadersVisible = False
        Me.dgvSipPhone.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSipPhone.Size = New System.Drawing.Size(938, 481)
        Me.dgvSipPhone.TabIndex = 7
        '
        'colSipRoomNum
        '
        Me.colSipRoomNum.HeaderText = "Room No."
        Me.colSipRoomNum.Name = "colSipRoomNum"
        Me.colSipRoomNum.ReadOnly = True
        Me.colSipRoomNum.Width = 85
        '
        'colSipLine1Extension
        '
        Me.colSipLine1Extension.HeaderText = "Line1 Ext."
        Me.colSipLine1Extension.Name = "colSipLine1Extension"
        Me.colSipLine1Extension.ReadOnly = True
        Me.colSipLine1Extension.Width = 80
        '
        'colSipLine2Extension
        '
        Me.colSipLine2Extension.HeaderText = "Line2 Ext."
        Me.colSipLine2Extension.Name = "colSipLine2Extension"
        Me.colSipLine2Extension.ReadOnly = True
        Me.colSipLine2Extension.Width = 80
        '
        'colSipMac
        '
        Me.colSipMac.HeaderText = "MAC Address"
        Me.colSipMac.Name = "colSipMac"
        Me.colSipMac.ReadOnly = True
        Me.colSipMac.Width = 110
        '
        'colSipIP
        '
        Me.colSipIP.HeaderText = "IP Address"
        Me.colSipIP.Name = "colSipIP"
        Me.colSipIP.ReadOnly = True
        Me.colSipIP.Width = 90
        '
        'colSipStatus
        '
        Me.colSipStatus.HeaderText = "Status"
        Me.colSipStatus.Name = "colSipStatus"
        Me.colSipStatus.ReadOnly = True
        Me.colSipStatus.Width = 80
        '
        'colFirmwareVersion
        '
        Me.colFirmwareVersion.HeaderText = "BS Firmware"
        Me.colFirmwareVersion.Name = "colFirmwareVersion"
        Me.colFirmwareVersion.ReadOnly = True
        Me.colFirmwareVersion.Width = 110
        '
        'colModelNumber
        '
        Me.colModelNumber.HeaderText = "Model"
        Me.colModelNumber.Name = "colModelNumber"
        Me.colModelNumber.ReadOnly = True
        '
        'colSnNumber
        '
        Me.colSnNumber.HeaderText = "Serial Number"
        Me.colSnNumber.Name = "colSnNumber"
        Me.colSnNumber.ReadOnly = True
        Me.colSnNumber.Width = 110
        '
        'colSipConfigVer
        '
        Me.colSipConfigVer.HeaderText = "Config"
        Me.colSipConfigVer.Name = "colSipConfigVer"
        Me.colSipConfigVer.ReadOnly = True
        Me.colSipConfigVer.Width = 70
        '
        'colFrequencyBand
        '
        Me.colFrequencyBand.HeaderText = "Frequency Band"
        Me.colFrequencyBand.Name = "colFrequencyBand"
        Me.colFrequencyBand.ReadOnly = True
        '
        'colHs1Firmware
        '
        Me.colHs1Firmware.HeaderText = "HS1 Firmware"
        Me.colHs1Firmware.Name = "colHs1Firmware"
        Me.colHs1Firmware.ReadOnly = True
        Me.colHs1Firmware.Width = 80
        '
        'colHs2Firmware
        '
        Me.colHs2Firmware.HeaderText = "HS2 Firmware"
        Me.colHs2Firmware.Name = "colHs2Firmware"
        Me.colHs2Firmware.ReadOnly = True
        Me.colHs2Firmware.Width = 80
        '
        'colHs3Firmware
        '
        Me.colHs3Firmware.HeaderText = "HS3 Firmware"
        Me.colHs3Firmware.Name = "colHs3Firmware"
        Me.colHs3Firmware.ReadOnly = True
        Me.colHs3Firmware.Width = 80
        '
        'colHs4Firmware
        '
        Me.colHs4Firmware.HeaderText = "HS4 Firmware"
        Me.colHs4Firmware.Name = "colHs4Firmware"
        Me.colHs4Firmware.ReadOnly = True
        Me.colHs4Firmware.Width = 80
        '
        'colSyslogStatus
        '
        Me.colSyslogStatus.HeaderText = "Syslog"
        Me.colSyslogStatus.Name = "colSyslogStatus"
        Me.colSyslogStatus.ReadOnly = True
        Me.colSyslogStatus.Visible = False
        Me.colSyslogStatus.Width = 80
        '
        'colOperHistory
        '
        Me.colOperHistory.HeaderText = "Operation History"
        Me.colOperHistory.Name = "colOperHistory"
        Me.colOperHistory.ReadOnly = True
        Me.colOperHistory.Width = 220
        '
        'colTimeStamp
        '
        Me.colTimeStamp.HeaderText = "Timestamp"
        Me.colTimeStamp.Name = "colTimeStamp"
        Me.colTimeStamp.ReadOnly = True
        Me.colTimeStamp.Width = 120
        '
        'colModelSeries
        '
        Me.colModelSeries.HeaderText = "Series"
        Me.colModelSeries.Name = "colModelSeries"
        Me.colModelSeries.ReadOnly = True
        Me.colModelSeries.Visible = False
        '
        'colHttps
        '
        Me.colHttps.HeaderText = "HTTP(S)"
        Me.colHttps.Name = "colHttps"
        Me.colHttps.ReadOnly = True
        Me.colHttps.Width = 70
        '
        'colHS1Android
        '
        Me.colHS1Android.HeaderText = "HS1 Android"
        Me.colHS1Android.Name = "colHS1Android"
        Me.colHS1Android.ReadOnly = True
        '
        'colHS2Android
        '
        Me.colHS2Android.HeaderText = "HS2 Android"
        Me.colHS2Android.Name = "colHS2Android"
        Me.colHS2Android.ReadOnly = True
        '
        'colHS3Android
        '
        Me.colHS3Android.HeaderText = "HS3 Android"
        Me.colHS3Android.Name = "colHS3Android"
        Me.colHS3Android.ReadOnly = True
        '
        'colHS4Android
        '
        Me.colHS4Android.HeaderText = "HS4 Android"
        Me.colHS4Android.Name = "colHS4Android"
        Me.colHS4Android.ReadOnly = True
        '
        'colRemoteMOH
        '
        Me.colRemoteMOH.HeaderText = "Remote MOH"
        Me.colRemoteMOH.Name = "colRemoteMOH"
        Me.colRemoteMOH.ReadOnly = True
        '
        'objStatusStrip
        '
        Me.objStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objStripStatusLabel})
        Me.objStatusStrip.Location = New System.Drawing.Point(0, 739)
        Me.objStatusStrip.Name = "objStatusStrip"
        Me.objStatusStrip.Size = New System.Drawing.Size(1318, 22)
        Me.objStatusStrip.SizingGrip = False
        Me.objStatusStrip.TabIndex = 1
        Me.objStatusStrip.Text = "StatusStrip1"
        '
        'objStripStatusLabel
        '
        Me.objStripStatusLabel.Name = "objStripStatusLabel"
        Me.objStripStatusLabel.Size = New System.Drawing.Size(119, 17)
        Me.objStripStatusLabel.Text = "ToolStripStatusLabel1"
        '
        'tabProvisioningControl
        '
        Me.tabProvisioningControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabProvisioningControl.Controls.Add(Me.tabLoadConfigFile)
        Me.tabProvisioningControl.Controls.Add(Me.TabEditConfig)
        Me.tabProvisioningControl.Controls.Add(Me.tabLoadFirmware)
        Me.tabProvisioningControl.Controls.Add(Me.tabMonitor)
        Me.tabProvisioningControl.Controls.Add(Me.tabAdminConfig)
        Me.tabProvisioningControl.Controls.Add(Me.tabPrintLog)
        Me.tabProvisioningControl.ItemSize = New System.Drawing.Size(85, 30)
        Me.tabProvisioningControl.Location = New System.Drawing.Point(948, 82)
        Me.tabProvisioningControl.Name = "tabProvisioningControl"
        Me.tabProvisioningControl.SelectedIndex = 0
        Me.tabProvisioningControl.Size = New System.Drawing.Size(370, 654)
        Me.tabProvisioningControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabProvisioningControl.TabIndex = 10
        '
        'tabLoadConfigFile
        '
        Me.tabLoadConfigFile.Controls.Add(Me.tabPushWithExcelControl)
        Me.tabLoadConfigFile.Location = New System.Drawing.Point(4, 34)
        Me.tabLoadConfigFile.Name = "tabLoadConfigFile"
        Me.tabLoadConfigFile.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLoadConfigFile.Size = New System.Drawing.Size(362, 616)
        Me.tabLoadConfigFile.TabIndex = 0
        Me.tabLoadConfigFile.Text = "Push Config"
        Me.tabLoadConfigFile.UseVisualStyleBackColor = True
        '
        'tabPushWithExcelControl
        '
        Me.tabPushWithExcelControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabPushWithExcelControl.Controls.Add(Me.TabPage1)
        Me.tabPushWithExcelControl.Controls.Add(Me.TabPage2)
        Me.tabPushWithExcelControl.ItemSize = New System.Drawing.Size(110, 24)
        Me.tabPushWithExcelControl.Location = New System.Drawing.Point(3, 6)
        Me.tabPushWithExcelControl.Name = "tabPushWithExcelControl"
        Me.tabPushWithExcelControl.SelectedIndex = 0
        Me.tabPushWithExcelControl.Size = New System.Drawing.Size(356, 562)
        Me.tabPushWithExcelControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabPushWithExcelControl.TabIndex = 15
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 28)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(348, 530)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "With Excel File"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.cmdLoadCfgFile)
        Me.GroupBox6.Controls.Add(Me.txtLoadCfgFilePath)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(338, 50)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Step 1: Select phone specific settings list (*.xlsx)"
        '
        'cmdLoadCfgFile
        '
        Me.cmdLoadCfgFile.Location = New System.Drawing.Point(265, 14)
        Me.cmdLoadCfgFile.Name = "cmdLoadCfgFile"
        Me.cmdLoadCfgFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadCfgFile.TabIndex = 13
        Me.cmdLoadCfgFile.Text = "Load"
        Me.cmdLoadCfgFile.UseVisualStyleBackColor = True
        '
        'txtLoadCfgFilePath
        '
        Me.txtLoadCfgFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadCfgFilePath.Location = New System.Drawing.Point(13, 18)
        Me.txtLoadCfgFilePath.Name = "txtLoadCfgFilePath"
        Me.txtLoadCfgFilePath.Size = New System.Drawing.Size(249, 20)
        Me.txtLoadCfgFilePath.TabIndex = 12
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkEnableHsMenuConfig)
        Me.GroupBox2.Controls.Add(Me.cmdConfigHsMenu)
        Me.GroupBox2.Controls.Add(Me.gpEnableLsPushConfig)
        Me.GroupBox2.Controls.Add(Me.gpEnableCtmClPushConfig)
        Me.GroupBox2.Controls.Add(Me.chkPushCfgByMac)
        Me.GroupBox2.Controls.Add(Me.lblPushCfgStopRemind)
        Me.GroupBox2.Controls.Add(Me.cmdWriteCfg)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.chkNeedPhoneCfgFile)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 63)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(336, 461)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Step 2: Select golden configuration file"
        '
        'chkEnableHsMenuConfig
        '
        Me.chkEnableHsMenuConfig.AutoSize = True
        Me.chkEnableHsMenuConfig.Location = New System.Drawing.Point(305, 395)
        Me.chkEnableHsMenuConfig.Name = "chkEnableHsMenuConfig"
        Me.chkEnableHsMenuConfig.Size = New System.Drawing.Size(170, 17)
        Me.chkEnableHsMenuConfig.TabIndex = 4
        Me.chkEnableHsMenuConfig.Text = "Enable HS menu configuration"
        Me.chkEnableHsMenuConfig.UseVisualStyleBackColor = True
        Me.chkEnableHsMenuConfig.Visible = False
        '
        'cmdConfigHsMenu
        '
        Me.cmdConfigHsMenu.Location = New System.Drawing.Point(265, 417)
        Me.cmdConfigHsMenu.Name = "cmdConfigHsMenu"
        Me.cmdConfigHsMenu.Size = New System.Drawing.Size(112, 27)
        Me.cmdConfigHsMenu.TabIndex = 5
        Me.cmdConfigHsMenu.Text = "Configure HS Menu"
        Me.cmdConfigHsMenu.UseVisualStyleBackColor = True
        Me.cmdConfigHsMenu.Visible = False
        '
        'gpEnableLsPushConfig
        '
        Me.gpEnableLsPushConfig.Controls.Add(Me.lblPushConfigShowModelList)
        Me.gpEnableLsPushConfig.Controls.Add(Me.chkEnableLsPushConfig)
        Me.gpEnableLsPushConfig.Controls.Add(Me.cmdLoadLsSeriesSingleCfgFile)
        Me.gpEnableLsPushConfig.Controls.Add(Me.Label3)
        Me.gpEnableLsPushConfig.Controls.Add(Me.txtLoadLsSeriesSingleCfgFilePath)
        Me.gpEnableLsPushConfig.Location = New System.Drawing.Point(8, 156)
        Me.gpEnableLsPushConfig.Name = "gpEnableLsPushConfig"
        Me.gpEnableLsPushConfig.Size = New System.Drawing.Size(321, 87)
        Me.gpEnableLsPushConfig.TabIndex = 35
        Me.gpEnableLsPushConfig.TabStop = False
        Me.gpEnableLsPushConfig.Text = "                                                                           "
        '
        'lblPushConfigShowModelList
        '
        Me.lblPushConfigShowModelList.AutoSize = True
        Me.lblPushConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPushConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblPushConfigShowModelList.Location = New System.Drawing.Point(179, -2)
        Me.lblPushConfigShowModelList.Name = "lblPushConfigShowModelList"
        Me.lblPushConfigShowModelList.Size = New System.Drawing.Size(68, 15)
        Me.lblPushConfigShowModelList.TabIndex = 4
        Me.lblPushConfigShowModelList.Text = "(model list)"
        '
        'chkEnableLsPushConfig
        '
        Me.chkEnableLsPushConfig.AutoSize = True
        Me.chkEnableLsPushConfig.Location = New System.Drawing.Point(8, 0)
        Me.chkEnableLsPushConfig.Name = "chkEnableLsPushConfig"
        Me.chkEnableLsPushConfig.Size = New System.Drawing.Size(156, 17)
        Me.chkEnableLsPushConfig.TabIndex = 3
        Me.chkEnableLsPushConfig.Text = "CTM (Gen 2) and LS Series"
        Me.chkEnableLsPushConfig.UseVisualStyleBackColor = True
        '
        'cmdLoadLsSeriesSingleCfgFile
        '
        Me.cmdLoadLsSeriesSingleCfgFile.Location = New System.Drawing.Point(247, 38)
        Me.cmdLoadLsSeriesSingleCfgFile.Name = "cmdLoadLsSeriesSingleCfgFile"
        Me.cmdLoadLsSeriesSingleCfgFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadLsSeriesSingleCfgFile.TabIndex = 2
        Me.cmdLoadLsSeriesSingleCfgFile.Text = "Load"
        Me.cmdLoadLsSeriesSingleCfgFile.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(24, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Single config file"
        '
        'txtLoadLsSeriesSingleCfgFilePath
        '
        Me.txtLoadLsSeriesSingleCfgFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadLsSeriesSingleCfgFilePath.Location = New System.Drawing.Point(27, 42)
        Me.txtLoadLsSeriesSingleCfgFilePath.Name = "txtLoadLsSeriesSingleCfgFilePath"
        Me.txtLoadLsSeriesSingleCfgFilePath.Size = New System.Drawing.Size(214, 20)
        Me.txtLoadLsSeriesSingleCfgFilePath.TabIndex = 1
        '
        'gpEnableCtmClPushConfig
        '
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.lblGen1PushConfigShowModelList)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.chkEnableCtmClPushConfig)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.cmdLoadSingleCfgFile)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.optPushConfigFileSetSelect)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.cmdLoadCfgFolder)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.txtLoadSingleCfgFilePath)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.optPushConfigFileSingleSelect)
        Me.gpEnableCtmClPushConfig.Controls.Add(Me.txtLoadCfgFolderPath)
        Me.gpEnableCtmClPushConfig.Location = New System.Drawing.Point(8, 20)
        Me.gpEnableCtmClPushConfig.Name = "gpEnableCtmClPushConfig"
        Me.gpEnableCtmClPushConfig.Size = New System.Drawing.Size(321, 121)
        Me.gpEnableCtmClPushConfig.TabIndex = 34
        Me.gpEnableCtmClPushConfig.TabStop = False
        Me.gpEnableCtmClPushConfig.Text = "                                                                  "
        '
        'lblGen1PushConfigShowModelList
        '
        Me.lblGen1PushConfigShowModelList.AutoSize = True
        Me.lblGen1PushConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen1PushConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblGen1PushConfigShowModelList.Location = New System.Drawing.Point(138, -2)
        Me.lblGen1PushConfigShowModelList.Name = "lblGen1PushConfigShowModelList"
        Me.lblGen1PushConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblGen1PushConfigShowModelList.TabIndex = 23
        Me.lblGen1PushConfigShowModelList.Text = "( model list )"
        '
        'chkEnableCtmClPushConfig
        '
        Me.chkEnableCtmClPushConfig.AutoSize = True
        Me.chkEnableCtmClPushConfig.Location = New System.Drawing.Point(7, 0)
        Me.chkEnableCtmClPushConfig.Name = "chkEnableCtmClPushConfig"
        Me.chkEnableCtmClPushConfig.Size = New System.Drawing.Size(118, 17)
        Me.chkEnableCtmClPushConfig.TabIndex = 22
        Me.chkEnableCtmClPushConfig.Text = "CTM and CL Series"
        Me.chkEnableCtmClPushConfig.UseVisualStyleBackColor = True
        '
        'cmdLoadSingleCfgFile
        '
        Me.cmdLoadSingleCfgFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmdLoadSingleCfgFile.Location = New System.Drawing.Point(251, 86)
        Me.cmdLoadSingleCfgFile.Name = "cmdLoadSingleCfgFile"
        Me.cmdLoadSingleCfgFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadSingleCfgFile.TabIndex = 21
        Me.cmdLoadSingleCfgFile.Text = "Load"
        Me.cmdLoadSingleCfgFile.UseVisualStyleBackColor = True
        '
        'optPushConfigFileSetSelect
        '
        Me.optPushConfigFileSetSelect.AutoSize = True
        Me.optPushConfigFileSetSelect.Location = New System.Drawing.Point(14, 26)
        Me.optPushConfigFileSetSelect.Name = "optPushConfigFileSetSelect"
        Me.optPushConfigFileSetSelect.Size = New System.Drawing.Size(123, 17)
        Me.optPushConfigFileSetSelect.TabIndex = 18
        Me.optPushConfigFileSetSelect.TabStop = True
        Me.optPushConfigFileSetSelect.Text = "Full set of config files"
        Me.optPushConfigFileSetSelect.UseVisualStyleBackColor = True
        '
        'cmdLoadCfgFolder
        '
        Me.cmdLoadCfgFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmdLoadCfgFolder.Location = New System.Drawing.Point(251, 42)
        Me.cmdLoadCfgFolder.Name = "cmdLoadCfgFolder"
        Me.cmdLoadCfgFolder.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadCfgFolder.TabIndex = 17
        Me.cmdLoadCfgFolder.Text = "Load"
        Me.cmdLoadCfgFolder.UseVisualStyleBackColor = True
        '
        'txtLoadSingleCfgFilePath
        '
        Me.txtLoadSingleCfgFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadSingleCfgFilePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLoadSingleCfgFilePath.Location = New System.Drawing.Point(34, 90)
        Me.txtLoadSingleCfgFilePath.Name = "txtLoadSingleCfgFilePath"
        Me.txtLoadSingleCfgFilePath.Size = New System.Drawing.Size(211, 20)
        Me.txtLoadSingleCfgFilePath.TabIndex = 20
        '
        'optPushConfigFileSingleSelect
        '
        Me.optPushConfigFileSingleSelect.AutoSize = True
        Me.optPushConfigFileSingleSelect.Location = New System.Drawing.Point(14, 70)
        Me.optPushConfigFileSingleSelect.Name = "optPushConfigFileSingleSelect"
        Me.optPushConfigFileSingleSelect.Size = New System.Drawing.Size(102, 17)
        Me.optPushConfigFileSingleSelect.TabIndex = 19
        Me.optPushConfigFileSingleSelect.TabStop = True
        Me.optPushConfigFileSingleSelect.Text = "Single config file"
        Me.optPushConfigFileSingleSelect.UseVisualStyleBackColor = True
        '
        'txtLoadCfgFolderPath
        '
        Me.txtLoadCfgFolderPath.BackColor = System.Drawing.Color.White
        Me.txtLoadCfgFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLoadCfgFolderPath.Location = New System.Drawing.Point(34, 46)
        Me.txtLoadCfgFolderPath.Name = "txtLoadCfgFolderPath"
        Me.txtLoadCfgFolderPath.Size = New System.Drawing.Size(211, 20)
        Me.txtLoadCfgFolderPath.TabIndex = 16
        '
        'chkPushCfgByMac
        '
        Me.chkPushCfgByMac.AutoSize = True
        Me.chkPushCfgByMac.Location = New System.Drawing.Point(14, 265)
        Me.chkPushCfgByMac.Name = "chkPushCfgByMac"
        Me.chkPushCfgByMac.Size = New System.Drawing.Size(162, 17)
        Me.chkPushCfgByMac.TabIndex = 28
        Me.chkPushCfgByMac.Text = "Push config by MAC address"
        Me.chkPushCfgByMac.UseVisualStyleBackColor = True
        '
        'lblPushCfgStopRemind
        '
        Me.lblPushCfgStopRemind.AutoSize = True
        Me.lblPushCfgStopRemind.Location = New System.Drawing.Point(11, 345)
        Me.lblPushCfgStopRemind.Name = "lblPushCfgStopRemind"
        Me.lblPushCfgStopRemind.Size = New System.Drawing.Size(246, 65)
        Me.lblPushCfgStopRemind.TabIndex = 29
        Me.lblPushCfgStopRemind.Text = resources.GetString("lblPushCfgStopRemind.Text")
        '
        'cmdWriteCfg
        '
        Me.cmdWriteCfg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWriteCfg.Location = New System.Drawing.Point(211, 255)
        Me.cmdWriteCfg.Name = "cmdWriteCfg"
        Me.cmdWriteCfg.Size = New System.Drawing.Size(118, 35)
        Me.cmdWriteCfg.TabIndex = 30
        Me.cmdWriteCfg.Text = "Update"
        Me.cmdWriteCfg.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 312)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(305, 26)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Note: Device will be rebooted automatically to activate the new" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "          config file setti" & _
    "ngs."
        '
        'chkNeedPhoneCfgFile
        '
        Me.chkNeedPhoneCfgFile.AutoSize = True
        Me.chkNeedPhoneCfgFile.Location = New System.Drawing.Point(268, 394)
        Me.chkNeedPhoneCfgFile.Name = "chkNeedPhoneCfgFile"
        Me.chkNeedPhoneCfgFile.Size = New System.Drawing.Size(175, 17)
        Me.chkNeedPhoneCfgFile.TabIndex = 15
        Me.chkNeedPhoneCfgFile.Text = "push config with phone cfg files"
        Me.chkNeedPhoneCfgFile.UseVisualStyleBackColor = True
        Me.chkNeedPhoneCfgFile.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblImportCfgStopRemind)
        Me.TabPage2.Controls.Add(Me.gpEnableLsPushConfig2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 28)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(348, 530)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "With Config File"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblImportCfgStopRemind
        '
        Me.lblImportCfgStopRemind.AutoSize = True
        Me.lblImportCfgStopRemind.Location = New System.Drawing.Point(21, 166)
        Me.lblImportCfgStopRemind.Name = "lblImportCfgStopRemind"
        Me.lblImportCfgStopRemind.Size = New System.Drawing.Size(246, 65)
        Me.lblImportCfgStopRemind.TabIndex = 1
        Me.lblImportCfgStopRemind.Text = resources.GetString("lblImportCfgStopRemind.Text")
        '
        'gpEnableLsPushConfig2
        '
        Me.gpEnableLsPushConfig2.Controls.Add(Me.lblImportConfigShowModelList)
        Me.gpEnableLsPushConfig2.Controls.Add(Me.cmdImportLsSeriesSingleCfgFile)
        Me.gpEnableLsPushConfig2.Controls.Add(Me.cmdImportLsSeriesSingleCfg)
        Me.gpEnableLsPushConfig2.Controls.Add(Me.txtImportLsSeriesSingleCfgFilePath)
        Me.gpEnableLsPushConfig2.Controls.Add(Me.Label2)
        Me.gpEnableLsPushConfig2.Location = New System.Drawing.Point(6, 12)
        Me.gpEnableLsPushConfig2.Name = "gpEnableLsPushConfig2"
        Me.gpEnableLsPushConfig2.Size = New System.Drawing.Size(336, 138)
        Me.gpEnableLsPushConfig2.TabIndex = 0
        Me.gpEnableLsPushConfig2.TabStop = False
        Me.gpEnableLsPushConfig2.Text = "CTM (Gen 2) and LS series                  "
        '
        'lblImportConfigShowModelList
        '
        Me.lblImportConfigShowModelList.AutoSize = True
        Me.lblImportConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblImportConfigShowModelList.Location = New System.Drawing.Point(163, -2)
        Me.lblImportConfigShowModelList.Name = "lblImportConfigShowModelList"
        Me.lblImportConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblImportConfigShowModelList.TabIndex = 5
        Me.lblImportConfigShowModelList.Text = "( model list )"
        '
        'cmdImportLsSeriesSingleCfgFile
        '
        Me.cmdImportLsSeriesSingleCfgFile.Location = New System.Drawing.Point(299, 38)
        Me.cmdImportLsSeriesSingleCfgFile.Name = "cmdImportLsSeriesSingleCfgFile"
        Me.cmdImportLsSeriesSingleCfgFile.Size = New System.Drawing.Size(27, 27)
        Me.cmdImportLsSeriesSingleCfgFile.TabIndex = 0
        Me.cmdImportLsSeriesSingleCfgFile.Text = "..."
        Me.cmdImportLsSeriesSingleCfgFile.UseVisualStyleBackColor = True
        '
        'cmdImportLsSeriesSingleCfg
        '
        Me.cmdImportLsSeriesSingleCfg.Location = New System.Drawing.Point(230, 68)
        Me.cmdImportLsSeriesSingleCfg.Name = "cmdImportLsSeriesSingleCfg"
        Me.cmdImportLsSeriesSingleCfg.Size = New System.Drawing.Size(96, 27)
        Me.cmdImportLsSeriesSingleCfg.TabIndex = 1
        Me.cmdImportLsSeriesSingleCfg.Text = "Update"
        Me.cmdImportLsSeriesSingleCfg.UseVisualStyleBackColor = True
        '
        'txtImportLsSeriesSingleCfgFilePath
        '
        Me.txtImportLsSeriesSingleCfgFilePath.Location = New System.Drawing.Point(18, 42)
        Me.txtImportLsSeriesSingleCfgFilePath.Name = "txtImportLsSeriesSingleCfgFilePath"
        Me.txtImportLsSeriesSingleCfgFilePath.Size = New System.Drawing.Size(275, 20)
        Me.txtImportLsSeriesSingleCfgFilePath.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Config file path"
        '
        'TabEditConfig
        '
        Me.TabEditConfig.Controls.Add(Me.txtUpdateCfgParam)
        Me.TabEditConfig.Controls.Add(Me.txtUpdateCfgField)
        Me.TabEditConfig.Controls.Add(Me.txtUpdateCfgName)
        Me.TabEditConfig.Controls.Add(Me.lblEditCfgStopRemind)
        Me.TabEditConfig.Controls.Add(Me.Label22)
        Me.TabEditConfig.Controls.Add(Me.cmdEditCfgParam)
        Me.TabEditConfig.Controls.Add(Me.Label21)
        Me.TabEditConfig.Controls.Add(Me.Label20)
        Me.TabEditConfig.Controls.Add(Me.Label18)
        Me.TabEditConfig.Controls.Add(Me.Label17)
        Me.TabEditConfig.Controls.Add(Me.Label19)
        Me.TabEditConfig.Controls.Add(Me.Label1)
        Me.TabEditConfig.Location = New System.Drawing.Point(4, 34)
        Me.TabEditConfig.Name = "TabEditConfig"
        Me.TabEditConfig.Size = New System.Drawing.Size(362, 616)
        Me.TabEditConfig.TabIndex = 4
        Me.TabEditConfig.Text = "Edit Config"
        Me.TabEditConfig.UseVisualStyleBackColor = True
        '
        'txtUpdateCfgParam
        '
        Me.txtUpdateCfgParam.BackColor = System.Drawing.Color.White
        Me.txtUpdateCfgParam.Location = New System.Drawing.Point(47, 169)
        Me.txtUpdateCfgParam.Name = "txtUpdateCfgParam"
        Me.txtUpdateCfgParam.Size = New System.Drawing.Size(266, 20)
        Me.txtUpdateCfgParam.TabIndex = 13
        '
        'txtUpdateCfgField
        '
        Me.txtUpdateCfgField.BackColor = System.Drawing.Color.White
        Me.txtUpdateCfgField.Location = New System.Drawing.Point(47, 99)
        Me.txtUpdateCfgField.Name = "txtUpdateCfgField"
        Me.txtUpdateCfgField.Size = New System.Drawing.Size(266, 20)
        Me.txtUpdateCfgField.TabIndex = 12
        '
        'txtUpdateCfgName
        '
        Me.txtUpdateCfgName.BackColor = System.Drawing.Color.White
        Me.txtUpdateCfgName.Location = New System.Drawing.Point(47, 31)
        Me.txtUpdateCfgName.Name = "txtUpdateCfgName"
        Me.txtUpdateCfgName.Size = New System.Drawing.Size(266, 20)
        Me.txtUpdateCfgName.TabIndex = 11
        '
        'lblEditCfgStopRemind
        '
        Me.lblEditCfgStopRemind.AutoSize = True
        Me.lblEditCfgStopRemind.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblEditCfgStopRemind.Location = New System.Drawing.Point(30, 310)
        Me.lblEditCfgStopRemind.Name = "lblEditCfgStopRemind"
        Me.lblEditCfgStopRemind.Size = New System.Drawing.Size(309, 80)
        Me.lblEditCfgStopRemind.TabIndex = 18
        Me.lblEditCfgStopRemind.Text = resources.GetString("lblEditCfgStopRemind.Text")
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(45, 270)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(282, 26)
        Me.Label22.TabIndex = 17
        Me.Label22.Text = "Note: Device will be rebooted automatically to activate the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "          new config file se" & _
    "ttings."
        '
        'cmdEditCfgParam
        '
        Me.cmdEditCfgParam.Location = New System.Drawing.Point(47, 228)
        Me.cmdEditCfgParam.Name = "cmdEditCfgParam"
        Me.cmdEditCfgParam.Size = New System.Drawing.Size(105, 39)
        Me.cmdEditCfgParam.TabIndex = 14
        Me.cmdEditCfgParam.Text = "Update"
        Me.cmdEditCfgParam.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(45, 192)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(58, 13)
        Me.Label21.TabIndex = 15
        Me.Label21.Text = "(e.g. 1101)"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(45, 122)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 13)
        Me.Label20.TabIndex = 14
        Me.Label20.Text = "(e.g. RoomNumber)"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(45, 153)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Paramter:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(45, 83)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(63, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "Field Name:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(44, 54)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(138, 13)
        Me.Label19.TabIndex = 9
        Me.Label19.Text = "(e.g. hotel_user_setting.cfg)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "CFG Name:"
        '
        'tabLoadFirmware
        '
        Me.tabLoadFirmware.Controls.Add(Me.cmdLoadFirmware)
        Me.tabLoadFirmware.Controls.Add(Me.gpUploadGen2)
        Me.tabLoadFirmware.Controls.Add(Me.gpUploadGen1)
        Me.tabLoadFirmware.Controls.Add(Me.lblFirmwareStopRemind)
        Me.tabLoadFirmware.Location = New System.Drawing.Point(4, 34)
        Me.tabLoadFirmware.Name = "tabLoadFirmware"
        Me.tabLoadFirmware.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLoadFirmware.Size = New System.Drawing.Size(362, 616)
        Me.tabLoadFirmware.TabIndex = 1
        Me.tabLoadFirmware.Text = "Upload"
        Me.tabLoadFirmware.UseVisualStyleBackColor = True
        '
        'cmdLoadFirmware
        '
        Me.cmdLoadFirmware.Location = New System.Drawing.Point(246, 511)
        Me.cmdLoadFirmware.Name = "cmdLoadFirmware"
        Me.cmdLoadFirmware.Size = New System.Drawing.Size(105, 39)
        Me.cmdLoadFirmware.TabIndex = 19
        Me.cmdLoadFirmware.Text = "Update"
        Me.cmdLoadFirmware.UseVisualStyleBackColor = True
        '
        'gpUploadGen2
        '
        Me.gpUploadGen2.Controls.Add(Me.cmdLoadLsSeriesDskFirmwareFile)
        Me.gpUploadGen2.Controls.Add(Me.txtLoadLsSeriesDskFirmwareFilePath)
        Me.gpUploadGen2.Controls.Add(Me.chkEnableLsSeriesDskFirmwareUpdate)
        Me.gpUploadGen2.Controls.Add(Me.cmdLoadLsSeriesRemoteMOH)
        Me.gpUploadGen2.Controls.Add(Me.txtLoadLsSeriesRemoteMOH)
        Me.gpUploadGen2.Controls.Add(Me.chkEnableLsSeriesRemoteMOH)
        Me.gpUploadGen2.Controls.Add(Me.lblFirmwareShowModelList)
        Me.gpUploadGen2.Controls.Add(Me.cmdLoadLsSeriesHsFirmwareFile)
        Me.gpUploadGen2.Controls.Add(Me.txtLoadLsSeriesHsFirmwareFilePath)
        Me.gpUploadGen2.Controls.Add(Me.chkEnableLsSeriesHsFirmwareUpdate)
        Me.gpUploadGen2.Controls.Add(Me.txtLoadLsSeriesFirmwareFilePath)
        Me.gpUploadGen2.Controls.Add(Me.chkEnableLsSeriesFirmwareUpdate)
        Me.gpUploadGen2.Controls.Add(Me.cmdLoadLsSeriesFirmwareFile)
        Me.gpUploadGen2.Location = New System.Drawing.Point(6, 131)
        Me.gpUploadGen2.Name = "gpUploadGen2"
        Me.gpUploadGen2.Size = New System.Drawing.Size(350, 374)
        Me.gpUploadGen2.TabIndex = 30
        Me.gpUploadGen2.TabStop = False
        Me.gpUploadGen2.Text = "CTM (Gen 2) and LS Series                             "
        '
        'cmdLoadLsSeriesDskFirmwareFile
        '
        Me.cmdLoadLsSeriesDskFirmwareFile.Location = New System.Drawing.Point(281, 243)
        Me.cmdLoadLsSeriesDskFirmwareFile.Name = "cmdLoadLsSeriesDskFirmwareFile"
        Me.cmdLoadLsSeriesDskFirmwareFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadLsSeriesDskFirmwareFile.TabIndex = 38
        Me.cmdLoadLsSeriesDskFirmwareFile.Text = "Load"
        Me.cmdLoadLsSeriesDskFirmwareFile.UseVisualStyleBackColor = True
        '
        'txtLoadLsSeriesDskFirmwareFilePath
        '
        Me.txtLoadLsSeriesDskFirmwareFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadLsSeriesDskFirmwareFilePath.Location = New System.Drawing.Point(32, 213)
        Me.txtLoadLsSeriesDskFirmwareFilePath.Multiline = True
        Me.txtLoadLsSeriesDskFirmwareFilePath.Name = "txtLoadLsSeriesDskFirmwareFilePath"
        Me.txtLoadLsSeriesDskFirmwareFilePath.Size = New System.Drawing.Size(242, 57)
        Me.txtLoadLsSeriesDskFirmwareFilePath.TabIndex = 37
        '
        'chkEnableLsSeriesDskFirmwareUpdate
        '
        Me.chkEnableLsSeriesDskFirmwareUpdate.AutoSize = True
        Me.chkEnableLsSeriesDskFirmwareUpdate.Location = New System.Drawing.Point(12, 193)
        Me.chkEnableLsSeriesDskFirmwareUpdate.Name = "chkEnableLsSeriesDskFirmwareUpdate"
        Me.chkEnableLsSeriesDskFirmwareUpdate.Size = New System.Drawing.Size(188, 17)
        Me.chkEnableLsSeriesDskFirmwareUpdate.TabIndex = 36
        Me.chkEnableLsSeriesDskFirmwareUpdate.Text = "Deskset / Color Handset Firmware"
        Me.chkEnableLsSeriesDskFirmwareUpdate.UseVisualStyleBackColor = True
        '
        'cmdLoadLsSeriesRemoteMOH
        '
        Me.cmdLoadLsSeriesRemoteMOH.Location = New System.Drawing.Point(281, 329)
        Me.cmdLoadLsSeriesRemoteMOH.Name = "cmdLoadLsSeriesRemoteMOH"
        Me.cmdLoadLsSeriesRemoteMOH.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadLsSeriesRemoteMOH.TabIndex = 35
        Me.cmdLoadLsSeriesRemoteMOH.Text = "Load"
        Me.cmdLoadLsSeriesRemoteMOH.UseVisualStyleBackColor = True
        '
        'txtLoadLsSeriesRemoteMOH
        '
        Me.txtLoadLsSeriesRemoteMOH.BackColor = System.Drawing.Color.White
        Me.txtLoadLsSeriesRemoteMOH.Location = New System.Drawing.Point(32, 299)
        Me.txtLoadLsSeriesRemoteMOH.Multiline = True
        Me.txtLoadLsSeriesRemoteMOH.Name = "txtLoadLsSeriesRemoteMOH"
        Me.txtLoadLsSeriesRemoteMOH.Size = New System.Drawing.Size(242, 57)
        Me.txtLoadLsSeriesRemoteMOH.TabIndex = 34
        '
        'chkEnableLsSeriesRemoteMOH
        '
        Me.chkEnableLsSeriesRemoteMOH.AutoSize = True
        Me.chkEnableLsSeriesRemoteMOH.Location = New System.Drawing.Point(12, 279)
        Me.chkEnableLsSeriesRemoteMOH.Name = "chkEnableLsSeriesRemoteMOH"
        Me.chkEnableLsSeriesRemoteMOH.Size = New System.Drawing.Size(91, 17)
        Me.chkEnableLsSeriesRemoteMOH.TabIndex = 33
        Me.chkEnableLsSeriesRemoteMOH.Text = "Remote MOH"
        Me.chkEnableLsSeriesRemoteMOH.UseVisualStyleBackColor = True
        '
        'lblFirmwareShowModelList
        '
        Me.lblFirmwareShowModelList.AutoSize = True
        Me.lblFirmwareShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirmwareShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblFirmwareShowModelList.Location = New System.Drawing.Point(163, -3)
        Me.lblFirmwareShowModelList.Name = "lblFirmwareShowModelList"
        Me.lblFirmwareShowModelList.Size = New System.Drawing.Size(79, 16)
        Me.lblFirmwareShowModelList.TabIndex = 32
        Me.lblFirmwareShowModelList.Text = "( model list )"
        '
        'cmdLoadLsSeriesHsFirmwareFile
        '
        Me.cmdLoadLsSeriesHsFirmwareFile.Location = New System.Drawing.Point(281, 158)
        Me.cmdLoadLsSeriesHsFirmwareFile.Name = "cmdLoadLsSeriesHsFirmwareFile"
        Me.cmdLoadLsSeriesHsFirmwareFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadLsSeriesHsFirmwareFile.TabIndex = 31
        Me.cmdLoadLsSeriesHsFirmwareFile.Text = "Load"
        Me.cmdLoadLsSeriesHsFirmwareFile.UseVisualStyleBackColor = True
        '
        'txtLoadLsSeriesHsFirmwareFilePath
        '
        Me.txtLoadLsSeriesHsFirmwareFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadLsSeriesHsFirmwareFilePath.Location = New System.Drawing.Point(32, 128)
        Me.txtLoadLsSeriesHsFirmwareFilePath.Multiline = True
        Me.txtLoadLsSeriesHsFirmwareFilePath.Name = "txtLoadLsSeriesHsFirmwareFilePath"
        Me.txtLoadLsSeriesHsFirmwareFilePath.Size = New System.Drawing.Size(242, 57)
        Me.txtLoadLsSeriesHsFirmwareFilePath.TabIndex = 30
        '
        'chkEnableLsSeriesHsFirmwareUpdate
        '
        Me.chkEnableLsSeriesHsFirmwareUpdate.AutoSize = True
        Me.chkEnableLsSeriesHsFirmwareUpdate.Location = New System.Drawing.Point(12, 108)
        Me.chkEnableLsSeriesHsFirmwareUpdate.Name = "chkEnableLsSeriesHsFirmwareUpdate"
        Me.chkEnableLsSeriesHsFirmwareUpdate.Size = New System.Drawing.Size(111, 17)
        Me.chkEnableLsSeriesHsFirmwareUpdate.TabIndex = 29
        Me.chkEnableLsSeriesHsFirmwareUpdate.Text = "Handset Firmware"
        Me.chkEnableLsSeriesHsFirmwareUpdate.UseVisualStyleBackColor = True
        '
        'txtLoadLsSeriesFirmwareFilePath
        '
        Me.txtLoadLsSeriesFirmwareFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadLsSeriesFirmwareFilePath.Location = New System.Drawing.Point(32, 42)
        Me.txtLoadLsSeriesFirmwareFilePath.Multiline = True
        Me.txtLoadLsSeriesFirmwareFilePath.Name = "txtLoadLsSeriesFirmwareFilePath"
        Me.txtLoadLsSeriesFirmwareFilePath.Size = New System.Drawing.Size(242, 57)
        Me.txtLoadLsSeriesFirmwareFilePath.TabIndex = 27
        '
        'chkEnableLsSeriesFirmwareUpdate
        '
        Me.chkEnableLsSeriesFirmwareUpdate.AutoSize = True
        Me.chkEnableLsSeriesFirmwareUpdate.Location = New System.Drawing.Point(12, 23)
        Me.chkEnableLsSeriesFirmwareUpdate.Name = "chkEnableLsSeriesFirmwareUpdate"
        Me.chkEnableLsSeriesFirmwareUpdate.Size = New System.Drawing.Size(95, 17)
        Me.chkEnableLsSeriesFirmwareUpdate.TabIndex = 25
        Me.chkEnableLsSeriesFirmwareUpdate.Text = "Base Firmware"
        Me.chkEnableLsSeriesFirmwareUpdate.UseVisualStyleBackColor = True
        '
        'cmdLoadLsSeriesFirmwareFile
        '
        Me.cmdLoadLsSeriesFirmwareFile.Location = New System.Drawing.Point(281, 72)
        Me.cmdLoadLsSeriesFirmwareFile.Name = "cmdLoadLsSeriesFirmwareFile"
        Me.cmdLoadLsSeriesFirmwareFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadLsSeriesFirmwareFile.TabIndex = 28
        Me.cmdLoadLsSeriesFirmwareFile.Text = "Load"
        Me.cmdLoadLsSeriesFirmwareFile.UseVisualStyleBackColor = True
        '
        'gpUploadGen1
        '
        Me.gpUploadGen1.Controls.Add(Me.lblGen1FirmwareShowModelList)
        Me.gpUploadGen1.Controls.Add(Me.cmdLoadCtmClSeriesFirmwareFile)
        Me.gpUploadGen1.Controls.Add(Me.txtLoadCtmClSeriesFirmwareFilePath)
        Me.gpUploadGen1.Controls.Add(Me.chkEnableCtmClSeriesFirmwareUpdate)
        Me.gpUploadGen1.Location = New System.Drawing.Point(6, 6)
        Me.gpUploadGen1.Name = "gpUploadGen1"
        Me.gpUploadGen1.Size = New System.Drawing.Size(350, 108)
        Me.gpUploadGen1.TabIndex = 29
        Me.gpUploadGen1.TabStop = False
        Me.gpUploadGen1.Text = "CTM and CL Series                            "
        '
        'lblGen1FirmwareShowModelList
        '
        Me.lblGen1FirmwareShowModelList.AutoSize = True
        Me.lblGen1FirmwareShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen1FirmwareShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblGen1FirmwareShowModelList.Location = New System.Drawing.Point(126, -2)
        Me.lblGen1FirmwareShowModelList.Name = "lblGen1FirmwareShowModelList"
        Me.lblGen1FirmwareShowModelList.Size = New System.Drawing.Size(79, 16)
        Me.lblGen1FirmwareShowModelList.TabIndex = 20
        Me.lblGen1FirmwareShowModelList.Text = "( model list )"
        '
        'cmdLoadCtmClSeriesFirmwareFile
        '
        Me.cmdLoadCtmClSeriesFirmwareFile.Location = New System.Drawing.Point(281, 39)
        Me.cmdLoadCtmClSeriesFirmwareFile.Name = "cmdLoadCtmClSeriesFirmwareFile"
        Me.cmdLoadCtmClSeriesFirmwareFile.Size = New System.Drawing.Size(64, 27)
        Me.cmdLoadCtmClSeriesFirmwareFile.TabIndex = 18
        Me.cmdLoadCtmClSeriesFirmwareFile.Text = "Load"
        Me.cmdLoadCtmClSeriesFirmwareFile.UseVisualStyleBackColor = True
        '
        'txtLoadCtmClSeriesFirmwareFilePath
        '
        Me.txtLoadCtmClSeriesFirmwareFilePath.BackColor = System.Drawing.Color.White
        Me.txtLoadCtmClSeriesFirmwareFilePath.Location = New System.Drawing.Point(32, 43)
        Me.txtLoadCtmClSeriesFirmwareFilePath.Name = "txtLoadCtmClSeriesFirmwareFilePath"
        Me.txtLoadCtmClSeriesFirmwareFilePath.Size = New System.Drawing.Size(242, 20)
        Me.txtLoadCtmClSeriesFirmwareFilePath.TabIndex = 17
        '
        'chkEnableCtmClSeriesFirmwareUpdate
        '
        Me.chkEnableCtmClSeriesFirmwareUpdate.AutoSize = True
        Me.chkEnableCtmClSeriesFirmwareUpdate.Location = New System.Drawing.Point(12, 24)
        Me.chkEnableCtmClSeriesFirmwareUpdate.Name = "chkEnableCtmClSeriesFirmwareUpdate"
        Me.chkEnableCtmClSeriesFirmwareUpdate.Size = New System.Drawing.Size(95, 17)
        Me.chkEnableCtmClSeriesFirmwareUpdate.TabIndex = 19
        Me.chkEnableCtmClSeriesFirmwareUpdate.Text = "Base Firmware"
        Me.chkEnableCtmClSeriesFirmwareUpdate.UseVisualStyleBackColor = True
        '
        'lblFirmwareStopRemind
        '
        Me.lblFirmwareStopRemind.AutoSize = True
        Me.lblFirmwareStopRemind.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirmwareStopRemind.Location = New System.Drawing.Point(9, 511)
        Me.lblFirmwareStopRemind.Name = "lblFirmwareStopRemind"
        Me.lblFirmwareStopRemind.Size = New System.Drawing.Size(309, 80)
        Me.lblFirmwareStopRemind.TabIndex = 24
        Me.lblFirmwareStopRemind.Text = resources.GetString("lblFirmwareStopRemind.Text")
        '
        'tabMonitor
        '
        Me.tabMonitor.Controls.Add(Me.lblLostUnitNum)
        Me.tabMonitor.Controls.Add(Me.lblOnlineUnitNum)
        Me.tabMonitor.Controls.Add(Me.cmdOpenReportFolderAndStop)
        Me.tabMonitor.Controls.Add(Me.lblScheduleScanTimestand)
        Me.tabMonitor.Controls.Add(Me.tabMonitorControl)
        Me.tabMonitor.Controls.Add(Me.oScanProgressBar)
        Me.tabMonitor.Controls.Add(Me.lblProgressShow)
        Me.tabMonitor.Location = New System.Drawing.Point(4, 34)
        Me.tabMonitor.Name = "tabMonitor"
        Me.tabMonitor.Size = New System.Drawing.Size(362, 616)
        Me.tabMonitor.TabIndex = 3
        Me.tabMonitor.Text = "Monitor"
        Me.tabMonitor.UseVisualStyleBackColor = True
        '
        'lblLostUnitNum
        '
        Me.lblLostUnitNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLostUnitNum.AutoSize = True
        Me.lblLostUnitNum.Location = New System.Drawing.Point(236, 545)
        Me.lblLostUnitNum.Name = "lblLostUnitNum"
        Me.lblLostUnitNum.Size = New System.Drawing.Size(78, 13)
        Me.lblLostUnitNum.TabIndex = 13
        Me.lblLostUnitNum.Text = "lblLostUnitNum"
        '
        'lblOnlineUnitNum
        '
        Me.lblOnlineUnitNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOnlineUnitNum.AutoSize = True
        Me.lblOnlineUnitNum.Location = New System.Drawing.Point(163, 545)
        Me.lblOnlineUnitNum.Name = "lblOnlineUnitNum"
        Me.lblOnlineUnitNum.Size = New System.Drawing.Size(88, 13)
        Me.lblOnlineUnitNum.TabIndex = 12
        Me.lblOnlineUnitNum.Text = "lblOnlineUnitNum"
        '
        'cmdOpenReportFolderAndStop
        '
        Me.cmdOpenReportFolderAndStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpenReportFolderAndStop.Location = New System.Drawing.Point(239, 575)
        Me.cmdOpenReportFolderAndStop.Name = "cmdOpenReportFolderAndStop"
        Me.cmdOpenReportFolderAndStop.Size = New System.Drawing.Size(106, 23)
        Me.cmdOpenReportFolderAndStop.TabIndex = 30
        Me.cmdOpenReportFolderAndStop.Text = "View Report Folder"
        Me.cmdOpenReportFolderAndStop.UseVisualStyleBackColor = True
        '
        'lblScheduleScanTimestand
        '
        Me.lblScheduleScanTimestand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblScheduleScanTimestand.AutoSize = True
        Me.lblScheduleScanTimestand.Location = New System.Drawing.Point(17, 545)
        Me.lblScheduleScanTimestand.Name = "lblScheduleScanTimestand"
        Me.lblScheduleScanTimestand.Size = New System.Drawing.Size(136, 13)
        Me.lblScheduleScanTimestand.TabIndex = 10
        Me.lblScheduleScanTimestand.Text = "lblScheduleScanTimestand"
        '
        'tabMonitorControl
        '
        Me.tabMonitorControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMonitorControl.Controls.Add(Me.tabScanMode)
        Me.tabMonitorControl.Controls.Add(Me.tabReportMode)
        Me.tabMonitorControl.ItemSize = New System.Drawing.Size(96, 24)
        Me.tabMonitorControl.Location = New System.Drawing.Point(5, 3)
        Me.tabMonitorControl.Name = "tabMonitorControl"
        Me.tabMonitorControl.SelectedIndex = 0
        Me.tabMonitorControl.Size = New System.Drawing.Size(356, 532)
        Me.tabMonitorControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabMonitorControl.TabIndex = 11
        '
        'tabScanMode
        '
        Me.tabScanMode.Controls.Add(Me.dgvMonitorIpRange)
        Me.tabScanMode.Controls.Add(Me.chkMonitorIPRange)
        Me.tabScanMode.Controls.Add(Me.chkMonitorByMac)
        Me.tabScanMode.Controls.Add(Me.cboTextReportContentFormat)
        Me.tabScanMode.Controls.Add(Me.lblTextReportContentFormat)
        Me.tabScanMode.Controls.Add(Me.chkMonitorHsDetection)
        Me.tabScanMode.Controls.Add(Me.TabScanModeControl)
        Me.tabScanMode.Controls.Add(Me.chkScanMasterConfigFileNeed)
        Me.tabScanMode.Controls.Add(Me.cmdScanMasterConfigFileLoad)
        Me.tabScanMode.Controls.Add(Me.txtScanMasterConfigFilePath)
        Me.tabScanMode.Location = New System.Drawing.Point(4, 28)
        Me.tabScanMode.Name = "tabScanMode"
        Me.tabScanMode.Padding = New System.Windows.Forms.Padding(3)
        Me.tabScanMode.Size = New System.Drawing.Size(348, 500)
        Me.tabScanMode.TabIndex = 0
        Me.tabScanMode.Text = "Scan"
        Me.tabScanMode.UseVisualStyleBackColor = True
        '
        'dgvMonitorIpRange
        '
        Me.dgvMonitorIpRange.AllowUserToAddRows = False
        Me.dgvMonitorIpRange.AllowUserToResizeRows = False
        Me.dgvMonitorIpRange.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMonitorIpRange.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.dgvMonitorIpRange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonitorIpRange.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvMonitorIpRange.Enabled = False
        Me.dgvMonitorIpRange.Location = New System.Drawing.Point(77, 106)
        Me.dgvMonitorIpRange.Name = "dgvMonitorIpRange"
        Me.dgvMonitorIpRange.ReadOnly = True
        Me.dgvMonitorIpRange.RowHeadersVisible = False
        Me.dgvMonitorIpRange.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMonitorIpRange.Size = New System.Drawing.Size(259, 105)
        Me.dgvMonitorIpRange.TabIndex = 45
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Start IP"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 115
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "End IP"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 115
        '
        'chkMonitorIPRange
        '
        Me.chkMonitorIPRange.AutoSize = True
        Me.chkMonitorIPRange.Location = New System.Drawing.Point(6, 106)
        Me.chkMonitorIPRange.Name = "chkMonitorIPRange"
        Me.chkMonitorIPRange.Size = New System.Drawing.Size(71, 17)
        Me.chkMonitorIPRange.TabIndex = 22
        Me.chkMonitorIPRange.Text = "IP Range"
        Me.chkMonitorIPRange.UseVisualStyleBackColor = True
        '
        'chkMonitorByMac
        '
        Me.chkMonitorByMac.AutoSize = True
        Me.chkMonitorByMac.Location = New System.Drawing.Point(28, 51)
        Me.chkMonitorByMac.Name = "chkMonitorByMac"
        Me.chkMonitorByMac.Size = New System.Drawing.Size(142, 17)
        Me.chkMonitorByMac.TabIndex = 19
        Me.chkMonitorByMac.Text = "Monitor by MAC Address"
        Me.chkMonitorByMac.UseVisualStyleBackColor = True
        '
        'cboTextReportContentFormat
        '
        Me.cboTextReportContentFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTextReportContentFormat.FormattingEnabled = True
        Me.cboTextReportContentFormat.Location = New System.Drawing.Point(255, 73)
        Me.cboTextReportContentFormat.Name = "cboTextReportContentFormat"
        Me.cboTextReportContentFormat.Size = New System.Drawing.Size(86, 21)
        Me.cboTextReportContentFormat.TabIndex = 18
        '
        'lblTextReportContentFormat
        '
        Me.lblTextReportContentFormat.AutoSize = True
        Me.lblTextReportContentFormat.Location = New System.Drawing.Point(212, 78)
        Me.lblTextReportContentFormat.Name = "lblTextReportContentFormat"
        Me.lblTextReportContentFormat.Size = New System.Drawing.Size(39, 13)
        Me.lblTextReportContentFormat.TabIndex = 17
        Me.lblTextReportContentFormat.Text = "Report"
        '
        'chkMonitorHsDetection
        '
        Me.chkMonitorHsDetection.AutoSize = True
        Me.chkMonitorHsDetection.Location = New System.Drawing.Point(6, 77)
        Me.chkMonitorHsDetection.Name = "chkMonitorHsDetection"
        Me.chkMonitorHsDetection.Size = New System.Drawing.Size(182, 17)
        Me.chkMonitorHsDetection.TabIndex = 15
        Me.chkMonitorHsDetection.Text = "Handset Out of Range Detection"
        Me.chkMonitorHsDetection.UseVisualStyleBackColor = True
        '
        'TabScanModeControl
        '
        Me.TabScanModeControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabScanModeControl.Controls.Add(Me.tabScheduleScan)
        Me.TabScanModeControl.Controls.Add(Me.tabManualScan)
        Me.TabScanModeControl.ItemSize = New System.Drawing.Size(96, 24)
        Me.TabScanModeControl.Location = New System.Drawing.Point(3, 220)
        Me.TabScanModeControl.Name = "TabScanModeControl"
        Me.TabScanModeControl.SelectedIndex = 0
        Me.TabScanModeControl.Size = New System.Drawing.Size(342, 361)
        Me.TabScanModeControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabScanModeControl.TabIndex = 16
        '
        'tabScheduleScan
        '
        Me.tabScheduleScan.Controls.Add(Me.chkFailSetAlertOnly)
        Me.tabScheduleScan.Controls.Add(Me.cmdScheduleSet)
        Me.tabScheduleScan.Controls.Add(Me.cmdScheduleSendTestMail)
        Me.tabScheduleScan.Controls.Add(Me.chkRequireSsl)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailSmtpPort)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailSmtpPort)
        Me.tabScheduleScan.Controls.Add(Me.cboTimeRangeUnit)
        Me.tabScheduleScan.Controls.Add(Me.txtTimeSlot)
        Me.tabScheduleScan.Controls.Add(Me.lblTimeSlotRange)
        Me.tabScheduleScan.Controls.Add(Me.lblTimeSlot)
        Me.tabScheduleScan.Controls.Add(Me.cmdScheduleStop)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailRecipientMailAddress)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailPwd)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailUserMailAddress)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailUserName)
        Me.tabScheduleScan.Controls.Add(Me.txtEmailSmptServer)
        Me.tabScheduleScan.Controls.Add(Me.txtScheduleScanStartTime)
        Me.tabScheduleScan.Controls.Add(Me.lblStartTimeSample)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailRecipientMailComment)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailRecipientMailAddress)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailPwd)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailUserMailAddress)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailUserName)
        Me.tabScheduleScan.Controls.Add(Me.lblEmailSmtpServer)
        Me.tabScheduleScan.Controls.Add(Me.chkEnableEmailAlert)
        Me.tabScheduleScan.Controls.Add(Me.lblScheduleScanStartTime)
        Me.tabScheduleScan.Location = New System.Drawing.Point(4, 28)
        Me.tabScheduleScan.Name = "tabScheduleScan"
        Me.tabScheduleScan.Padding = New System.Windows.Forms.Padding(3)
        Me.tabScheduleScan.Size = New System.Drawing.Size(334, 329)
        Me.tabScheduleScan.TabIndex = 1
        Me.tabScheduleScan.Text = "Schedule Scan"
        Me.tabScheduleScan.UseVisualStyleBackColor = True
        '
        'chkFailSetAlertOnly
        '
        Me.chkFailSetAlertOnly.AutoSize = True
        Me.chkFailSetAlertOnly.Location = New System.Drawing.Point(15, 55)
        Me.chkFailSetAlertOnly.Name = "chkFailSetAlertOnly"
        Me.chkFailSetAlertOnly.Size = New System.Drawing.Size(126, 17)
        Me.chkFailSetAlertOnly.TabIndex = 53
        Me.chkFailSetAlertOnly.Text = "Send fault report only"
        Me.chkFailSetAlertOnly.UseVisualStyleBackColor = True
        '
        'cmdScheduleSet
        '
        Me.cmdScheduleSet.Location = New System.Drawing.Point(233, 201)
        Me.cmdScheduleSet.Name = "cmdScheduleSet"
        Me.cmdScheduleSet.Size = New System.Drawing.Size(87, 27)
        Me.cmdScheduleSet.TabIndex = 29
        Me.cmdScheduleSet.Text = "Start Schedule"
        Me.cmdScheduleSet.UseVisualStyleBackColor = True
        '
        'cmdScheduleSendTestMail
        '
        Me.cmdScheduleSendTestMail.Location = New System.Drawing.Point(233, 168)
        Me.cmdScheduleSendTestMail.Name = "cmdScheduleSendTestMail"
        Me.cmdScheduleSendTestMail.Size = New System.Drawing.Size(87, 27)
        Me.cmdScheduleSendTestMail.TabIndex = 28
        Me.cmdScheduleSendTestMail.Text = "Send Test Mail"
        Me.cmdScheduleSendTestMail.UseVisualStyleBackColor = True
        '
        'chkRequireSsl
        '
        Me.chkRequireSsl.AutoSize = True
        Me.chkRequireSsl.Location = New System.Drawing.Point(218, 148)
        Me.chkRequireSsl.Name = "chkRequireSsl"
        Me.chkRequireSsl.Size = New System.Drawing.Size(86, 17)
        Me.chkRequireSsl.TabIndex = 26
        Me.chkRequireSsl.Text = "Require SSL"
        Me.chkRequireSsl.UseVisualStyleBackColor = True
        '
        'txtEmailSmtpPort
        '
        Me.txtEmailSmtpPort.BackColor = System.Drawing.Color.White
        Me.txtEmailSmtpPort.Location = New System.Drawing.Point(268, 78)
        Me.txtEmailSmtpPort.Name = "txtEmailSmtpPort"
        Me.txtEmailSmtpPort.Size = New System.Drawing.Size(52, 20)
        Me.txtEmailSmtpPort.TabIndex = 22
        Me.txtEmailSmtpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblEmailSmtpPort
        '
        Me.lblEmailSmtpPort.AutoSize = True
        Me.lblEmailSmtpPort.Location = New System.Drawing.Point(241, 81)
        Me.lblEmailSmtpPort.Name = "lblEmailSmtpPort"
        Me.lblEmailSmtpPort.Size = New System.Drawing.Size(29, 13)
        Me.lblEmailSmtpPort.TabIndex = 52
        Me.lblEmailSmtpPort.Text = "Port:"
        '
        'cboTimeRangeUnit
        '
        Me.cboTimeRangeUnit.BackColor = System.Drawing.Color.White
        Me.cboTimeRangeUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeRangeUnit.FormattingEnabled = True
        Me.cboTimeRangeUnit.Location = New System.Drawing.Point(255, 6)
        Me.cboTimeRangeUnit.Name = "cboTimeRangeUnit"
        Me.cboTimeRangeUnit.Size = New System.Drawing.Size(65, 21)
        Me.cboTimeRangeUnit.TabIndex = 19
        '
        'txtTimeSlot
        '
        Me.txtTimeSlot.BackColor = System.Drawing.Color.White
        Me.txtTimeSlot.Location = New System.Drawing.Point(221, 7)
        Me.txtTimeSlot.Name = "txtTimeSlot"
        Me.txtTimeSlot.Size = New System.Drawing.Size(32, 20)
        Me.txtTimeSlot.TabIndex = 18
        Me.txtTimeSlot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTimeSlotRange
        '
        Me.lblTimeSlotRange.AutoSize = True
        Me.lblTimeSlotRange.Location = New System.Drawing.Point(223, 30)
        Me.lblTimeSlotRange.Name = "lblTimeSlotRange"
        Me.lblTimeSlotRange.Size = New System.Drawing.Size(90, 13)
        Me.lblTimeSlotRange.TabIndex = 49
        Me.lblTimeSlotRange.Text = "lblTimeSlotRange"
        '
        'lblTimeSlot
        '
        Me.lblTimeSlot.AutoSize = True
        Me.lblTimeSlot.Location = New System.Drawing.Point(185, 10)
        Me.lblTimeSlot.Name = "lblTimeSlot"
        Me.lblTimeSlot.Size = New System.Drawing.Size(37, 13)
        Me.lblTimeSlot.TabIndex = 48
        Me.lblTimeSlot.Text = "Every:"
        '
        'cmdScheduleStop
        '
        Me.cmdScheduleStop.Location = New System.Drawing.Point(-1, 184)
        Me.cmdScheduleStop.Name = "cmdScheduleStop"
        Me.cmdScheduleStop.Size = New System.Drawing.Size(87, 27)
        Me.cmdScheduleStop.TabIndex = 47
        Me.cmdScheduleStop.Text = "Stop Schedule"
        Me.cmdScheduleStop.UseVisualStyleBackColor = True
        '
        'txtEmailRecipientMailAddress
        '
        Me.txtEmailRecipientMailAddress.BackColor = System.Drawing.Color.White
        Me.txtEmailRecipientMailAddress.Location = New System.Drawing.Point(90, 168)
        Me.txtEmailRecipientMailAddress.Multiline = True
        Me.txtEmailRecipientMailAddress.Name = "txtEmailRecipientMailAddress"
        Me.txtEmailRecipientMailAddress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEmailRecipientMailAddress.Size = New System.Drawing.Size(122, 60)
        Me.txtEmailRecipientMailAddress.TabIndex = 27
        Me.txtEmailRecipientMailAddress.WordWrap = False
        '
        'txtEmailPwd
        '
        Me.txtEmailPwd.BackColor = System.Drawing.Color.White
        Me.txtEmailPwd.Location = New System.Drawing.Point(90, 145)
        Me.txtEmailPwd.Name = "txtEmailPwd"
        Me.txtEmailPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEmailPwd.Size = New System.Drawing.Size(122, 20)
        Me.txtEmailPwd.TabIndex = 25
        '
        'txtEmailUserMailAddress
        '
        Me.txtEmailUserMailAddress.BackColor = System.Drawing.Color.White
        Me.txtEmailUserMailAddress.Location = New System.Drawing.Point(90, 122)
        Me.txtEmailUserMailAddress.Name = "txtEmailUserMailAddress"
        Me.txtEmailUserMailAddress.Size = New System.Drawing.Size(122, 20)
        Me.txtEmailUserMailAddress.TabIndex = 24
        '
        'txtEmailUserName
        '
        Me.txtEmailUserName.BackColor = System.Drawing.Color.White
        Me.txtEmailUserName.Location = New System.Drawing.Point(90, 100)
        Me.txtEmailUserName.Name = "txtEmailUserName"
        Me.txtEmailUserName.Size = New System.Drawing.Size(122, 20)
        Me.txtEmailUserName.TabIndex = 23
        '
        'txtEmailSmptServer
        '
        Me.txtEmailSmptServer.BackColor = System.Drawing.Color.White
        Me.txtEmailSmptServer.Location = New System.Drawing.Point(90, 78)
        Me.txtEmailSmptServer.Name = "txtEmailSmptServer"
        Me.txtEmailSmptServer.Size = New System.Drawing.Size(122, 20)
        Me.txtEmailSmptServer.TabIndex = 21
        '
        'txtScheduleScanStartTime
        '
        Me.txtScheduleScanStartTime.BackColor = System.Drawing.Color.White
        Me.txtScheduleScanStartTime.Location = New System.Drawing.Point(61, 7)
        Me.txtScheduleScanStartTime.Name = "txtScheduleScanStartTime"
        Me.txtScheduleScanStartTime.Size = New System.Drawing.Size(39, 20)
        Me.txtScheduleScanStartTime.TabIndex = 17
        '
        'lblStartTimeSample
        '
        Me.lblStartTimeSample.AutoSize = True
        Me.lblStartTimeSample.Location = New System.Drawing.Point(101, 9)
        Me.lblStartTimeSample.Name = "lblStartTimeSample"
        Me.lblStartTimeSample.Size = New System.Drawing.Size(58, 13)
        Me.lblStartTimeSample.TabIndex = 40
        Me.lblStartTimeSample.Text = "(e.g.15:08)"
        '
        'lblEmailRecipientMailComment
        '
        Me.lblEmailRecipientMailComment.AutoSize = True
        Me.lblEmailRecipientMailComment.Location = New System.Drawing.Point(13, 232)
        Me.lblEmailRecipientMailComment.Name = "lblEmailRecipientMailComment"
        Me.lblEmailRecipientMailComment.Size = New System.Drawing.Size(304, 13)
        Me.lblEmailRecipientMailComment.TabIndex = 39
        Me.lblEmailRecipientMailComment.Text = "Note: Multiple recipient email seperated by comma or line break"
        '
        'lblEmailRecipientMailAddress
        '
        Me.lblEmailRecipientMailAddress.AutoSize = True
        Me.lblEmailRecipientMailAddress.Location = New System.Drawing.Point(9, 168)
        Me.lblEmailRecipientMailAddress.Name = "lblEmailRecipientMailAddress"
        Me.lblEmailRecipientMailAddress.Size = New System.Drawing.Size(83, 13)
        Me.lblEmailRecipientMailAddress.TabIndex = 29
        Me.lblEmailRecipientMailAddress.Text = "Recipient Email:"
        '
        'lblEmailPwd
        '
        Me.lblEmailPwd.AutoSize = True
        Me.lblEmailPwd.Location = New System.Drawing.Point(36, 148)
        Me.lblEmailPwd.Name = "lblEmailPwd"
        Me.lblEmailPwd.Size = New System.Drawing.Size(56, 13)
        Me.lblEmailPwd.TabIndex = 28
        Me.lblEmailPwd.Text = "Password:"
        '
        'lblEmailUserMailAddress
        '
        Me.lblEmailUserMailAddress.AutoSize = True
        Me.lblEmailUserMailAddress.Location = New System.Drawing.Point(32, 125)
        Me.lblEmailUserMailAddress.Name = "lblEmailUserMailAddress"
        Me.lblEmailUserMailAddress.Size = New System.Drawing.Size(60, 13)
        Me.lblEmailUserMailAddress.TabIndex = 27
        Me.lblEmailUserMailAddress.Text = "User Email:"
        '
        'lblEmailUserName
        '
        Me.lblEmailUserName.AutoSize = True
        Me.lblEmailUserName.Location = New System.Drawing.Point(29, 104)
        Me.lblEmailUserName.Name = "lblEmailUserName"
        Me.lblEmailUserName.Size = New System.Drawing.Size(63, 13)
        Me.lblEmailUserName.TabIndex = 26
        Me.lblEmailUserName.Text = "User Name:"
        '
        'lblEmailSmtpServer
        '
        Me.lblEmailSmtpServer.AutoSize = True
        Me.lblEmailSmtpServer.Location = New System.Drawing.Point(18, 81)
        Me.lblEmailSmtpServer.Name = "lblEmailSmtpServer"
        Me.lblEmailSmtpServer.Size = New System.Drawing.Size(74, 13)
        Me.lblEmailSmtpServer.TabIndex = 25
        Me.lblEmailSmtpServer.Text = "SMTP Server:"
        '
        'chkEnableEmailAlert
        '
        Me.chkEnableEmailAlert.AutoSize = True
        Me.chkEnableEmailAlert.Location = New System.Drawing.Point(6, 34)
        Me.chkEnableEmailAlert.Name = "chkEnableEmailAlert"
        Me.chkEnableEmailAlert.Size = New System.Drawing.Size(89, 17)
        Me.chkEnableEmailAlert.TabIndex = 20
        Me.chkEnableEmailAlert.Text = "Alert by Email"
        Me.chkEnableEmailAlert.UseVisualStyleBackColor = True
        '
        'lblScheduleScanStartTime
        '
        Me.lblScheduleScanStartTime.AutoSize = True
        Me.lblScheduleScanStartTime.Location = New System.Drawing.Point(3, 10)
        Me.lblScheduleScanStartTime.Name = "lblScheduleScanStartTime"
        Me.lblScheduleScanStartTime.Size = New System.Drawing.Size(58, 13)
        Me.lblScheduleScanStartTime.TabIndex = 2
        Me.lblScheduleScanStartTime.Text = "Start Time:"
        '
        'tabManualScan
        '
        Me.tabManualScan.Controls.Add(Me.GroupBox4)
        Me.tabManualScan.Controls.Add(Me.GroupBox3)
        Me.tabManualScan.Location = New System.Drawing.Point(4, 28)
        Me.tabManualScan.Name = "tabManualScan"
        Me.tabManualScan.Padding = New System.Windows.Forms.Padding(3)
        Me.tabManualScan.Size = New System.Drawing.Size(334, 329)
        Me.tabManualScan.TabIndex = 0
        Me.tabManualScan.Text = "Manual Scan"
        Me.tabManualScan.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdDeviceOpenWebPortal)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 175)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(293, 62)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Open Web Portal"
        Me.GroupBox4.Visible = False
        '
        'cmdDeviceOpenWebPortal
        '
        Me.cmdDeviceOpenWebPortal.Location = New System.Drawing.Point(53, 21)
        Me.cmdDeviceOpenWebPortal.Name = "cmdDeviceOpenWebPortal"
        Me.cmdDeviceOpenWebPortal.Size = New System.Drawing.Size(87, 27)
        Me.cmdDeviceOpenWebPortal.TabIndex = 20
        Me.cmdDeviceOpenWebPortal.Text = "Open"
        Me.cmdDeviceOpenWebPortal.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdManualScanNow)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 23)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(293, 62)
        Me.GroupBox3.TabIndex = 17
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Manual Scan"
        '
        'cmdManualScanNow
        '
        Me.cmdManualScanNow.Location = New System.Drawing.Point(10, 23)
        Me.cmdManualScanNow.Name = "cmdManualScanNow"
        Me.cmdManualScanNow.Size = New System.Drawing.Size(87, 27)
        Me.cmdManualScanNow.TabIndex = 18
        Me.cmdManualScanNow.Text = "Scan Now"
        Me.cmdManualScanNow.UseVisualStyleBackColor = True
        '
        'chkScanMasterConfigFileNeed
        '
        Me.chkScanMasterConfigFileNeed.AutoSize = True
        Me.chkScanMasterConfigFileNeed.Location = New System.Drawing.Point(6, 7)
        Me.chkScanMasterConfigFileNeed.Name = "chkScanMasterConfigFileNeed"
        Me.chkScanMasterConfigFileNeed.Size = New System.Drawing.Size(164, 17)
        Me.chkScanMasterConfigFileNeed.TabIndex = 12
        Me.chkScanMasterConfigFileNeed.Text = "Master Config File Path (.xlsx)"
        Me.chkScanMasterConfigFileNeed.UseVisualStyleBackColor = True
        '
        'cmdScanMasterConfigFileLoad
        '
        Me.cmdScanMasterConfigFileLoad.Location = New System.Drawing.Point(281, 22)
        Me.cmdScanMasterConfigFileLoad.Name = "cmdScanMasterConfigFileLoad"
        Me.cmdScanMasterConfigFileLoad.Size = New System.Drawing.Size(64, 27)
        Me.cmdScanMasterConfigFileLoad.TabIndex = 14
        Me.cmdScanMasterConfigFileLoad.Text = "Load"
        Me.cmdScanMasterConfigFileLoad.UseVisualStyleBackColor = True
        '
        'txtScanMasterConfigFilePath
        '
        Me.txtScanMasterConfigFilePath.BackColor = System.Drawing.Color.White
        Me.txtScanMasterConfigFilePath.Location = New System.Drawing.Point(28, 26)
        Me.txtScanMasterConfigFilePath.Name = "txtScanMasterConfigFilePath"
        Me.txtScanMasterConfigFilePath.Size = New System.Drawing.Size(247, 20)
        Me.txtScanMasterConfigFilePath.TabIndex = 13
        '
        'tabReportMode
        '
        Me.tabReportMode.Controls.Add(Me.txtScanSummary)
        Me.tabReportMode.Location = New System.Drawing.Point(4, 28)
        Me.tabReportMode.Name = "tabReportMode"
        Me.tabReportMode.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReportMode.Size = New System.Drawing.Size(348, 500)
        Me.tabReportMode.TabIndex = 1
        Me.tabReportMode.Text = "Report"
        Me.tabReportMode.UseVisualStyleBackColor = True
        '
        'txtScanSummary
        '
        Me.txtScanSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScanSummary.BackColor = System.Drawing.Color.White
        Me.txtScanSummary.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScanSummary.Location = New System.Drawing.Point(6, 6)
        Me.txtScanSummary.Multiline = True
        Me.txtScanSummary.Name = "txtScanSummary"
        Me.txtScanSummary.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtScanSummary.Size = New System.Drawing.Size(336, 488)
        Me.txtScanSummary.TabIndex = 42
        Me.txtScanSummary.WordWrap = False
        '
        'oScanProgressBar
        '
        Me.oScanProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oScanProgressBar.Location = New System.Drawing.Point(20, 575)
        Me.oScanProgressBar.Name = "oScanProgressBar"
        Me.oScanProgressBar.Size = New System.Drawing.Size(211, 23)
        Me.oScanProgressBar.TabIndex = 8
        '
        'lblProgressShow
        '
        Me.lblProgressShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgressShow.AutoSize = True
        Me.lblProgressShow.Location = New System.Drawing.Point(17, 561)
        Me.lblProgressShow.Name = "lblProgressShow"
        Me.lblProgressShow.Size = New System.Drawing.Size(85, 13)
        Me.lblProgressShow.TabIndex = 7
        Me.lblProgressShow.Text = "lblProgressShow"
        '
        'tabAdminConfig
        '
        Me.tabAdminConfig.Controls.Add(Me.lblGen1AdminConfigShowModelList)
        Me.tabAdminConfig.Controls.Add(Me.lblAdminConfigShowModelList)
        Me.tabAdminConfig.Controls.Add(Me.chkEnableLsSeriesPwdChange)
        Me.tabAdminConfig.Controls.Add(Me.cmdStartChangeAllPwd)
        Me.tabAdminConfig.Controls.Add(Me.chkEnableCtmClPwdChange)
        Me.tabAdminConfig.Controls.Add(Me.Label14)
        Me.tabAdminConfig.Controls.Add(Me.cmdStartChangeAllPwd_temp)
        Me.tabAdminConfig.Controls.Add(Me.gpAdminGen1)
        Me.tabAdminConfig.Controls.Add(Me.gpAdminGen2)
        Me.tabAdminConfig.Location = New System.Drawing.Point(4, 34)
        Me.tabAdminConfig.Name = "tabAdminConfig"
        Me.tabAdminConfig.Size = New System.Drawing.Size(362, 616)
        Me.tabAdminConfig.TabIndex = 2
        Me.tabAdminConfig.Text = "Admin"
        Me.tabAdminConfig.UseVisualStyleBackColor = True
        '
        'lblGen1AdminConfigShowModelList
        '
        Me.lblGen1AdminConfigShowModelList.AutoSize = True
        Me.lblGen1AdminConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen1AdminConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblGen1AdminConfigShowModelList.Location = New System.Drawing.Point(165, 43)
        Me.lblGen1AdminConfigShowModelList.Name = "lblGen1AdminConfigShowModelList"
        Me.lblGen1AdminConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblGen1AdminConfigShowModelList.TabIndex = 21
        Me.lblGen1AdminConfigShowModelList.Text = "( model list )"
        '
        'lblAdminConfigShowModelList
        '
        Me.lblAdminConfigShowModelList.AutoSize = True
        Me.lblAdminConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdminConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblAdminConfigShowModelList.Location = New System.Drawing.Point(200, 173)
        Me.lblAdminConfigShowModelList.Name = "lblAdminConfigShowModelList"
        Me.lblAdminConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblAdminConfigShowModelList.TabIndex = 20
        Me.lblAdminConfigShowModelList.Text = "( model list )"
        '
        'chkEnableLsSeriesPwdChange
        '
        Me.chkEnableLsSeriesPwdChange.AutoSize = True
        Me.chkEnableLsSeriesPwdChange.Location = New System.Drawing.Point(25, 175)
        Me.chkEnableLsSeriesPwdChange.Name = "chkEnableLsSeriesPwdChange"
        Me.chkEnableLsSeriesPwdChange.Size = New System.Drawing.Size(154, 17)
        Me.chkEnableLsSeriesPwdChange.TabIndex = 19
        Me.chkEnableLsSeriesPwdChange.Text = "CTM (Gen 2) and LS series"
        Me.chkEnableLsSeriesPwdChange.UseVisualStyleBackColor = True
        '
        'cmdStartChangeAllPwd
        '
        Me.cmdStartChangeAllPwd.Location = New System.Drawing.Point(25, 320)
        Me.cmdStartChangeAllPwd.Name = "cmdStartChangeAllPwd"
        Me.cmdStartChangeAllPwd.Size = New System.Drawing.Size(105, 39)
        Me.cmdStartChangeAllPwd.TabIndex = 8
        Me.cmdStartChangeAllPwd.Text = "Apply"
        Me.cmdStartChangeAllPwd.UseVisualStyleBackColor = True
        '
        'chkEnableCtmClPwdChange
        '
        Me.chkEnableCtmClPwdChange.AutoSize = True
        Me.chkEnableCtmClPwdChange.Location = New System.Drawing.Point(25, 45)
        Me.chkEnableCtmClPwdChange.Name = "chkEnableCtmClPwdChange"
        Me.chkEnableCtmClPwdChange.Size = New System.Drawing.Size(116, 17)
        Me.chkEnableCtmClPwdChange.TabIndex = 16
        Me.chkEnableCtmClPwdChange.Text = "CTM and CL series"
        Me.chkEnableCtmClPwdChange.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(22, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(132, 16)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Change password"
        '
        'cmdStartChangeAllPwd_temp
        '
        Me.cmdStartChangeAllPwd_temp.Location = New System.Drawing.Point(224, 326)
        Me.cmdStartChangeAllPwd_temp.Name = "cmdStartChangeAllPwd_temp"
        Me.cmdStartChangeAllPwd_temp.Size = New System.Drawing.Size(100, 27)
        Me.cmdStartChangeAllPwd_temp.TabIndex = 10
        Me.cmdStartChangeAllPwd_temp.Text = "Apply"
        Me.cmdStartChangeAllPwd_temp.UseVisualStyleBackColor = True
        Me.cmdStartChangeAllPwd_temp.Visible = False
        '
        'gpAdminGen1
        '
        Me.gpAdminGen1.Controls.Add(Me.txtFirstPwd)
        Me.gpAdminGen1.Controls.Add(Me.txtSecondPwd)
        Me.gpAdminGen1.Controls.Add(Me.Label15)
        Me.gpAdminGen1.Controls.Add(Me.Label16)
        Me.gpAdminGen1.Controls.Add(Me.Label13)
        Me.gpAdminGen1.Location = New System.Drawing.Point(15, 46)
        Me.gpAdminGen1.Name = "gpAdminGen1"
        Me.gpAdminGen1.Size = New System.Drawing.Size(321, 107)
        Me.gpAdminGen1.TabIndex = 22
        Me.gpAdminGen1.TabStop = False
        Me.gpAdminGen1.Text = "                                                                "
        '
        'txtFirstPwd
        '
        Me.txtFirstPwd.BackColor = System.Drawing.Color.White
        Me.txtFirstPwd.Location = New System.Drawing.Point(143, 25)
        Me.txtFirstPwd.Name = "txtFirstPwd"
        Me.txtFirstPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFirstPwd.Size = New System.Drawing.Size(136, 20)
        Me.txtFirstPwd.TabIndex = 8
        '
        'txtSecondPwd
        '
        Me.txtSecondPwd.BackColor = System.Drawing.Color.White
        Me.txtSecondPwd.Location = New System.Drawing.Point(143, 49)
        Me.txtSecondPwd.Name = "txtSecondPwd"
        Me.txtSecondPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSecondPwd.Size = New System.Drawing.Size(136, 20)
        Me.txtSecondPwd.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(13, 52)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(125, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Re-enter New Password:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 75)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(288, 13)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Note: Valid characters for Password are: a-z, A-Z, 0-9 and _"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(109, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Enter New Password:"
        '
        'gpAdminGen2
        '
        Me.gpAdminGen2.Controls.Add(Me.Label4)
        Me.gpAdminGen2.Controls.Add(Me.Label9)
        Me.gpAdminGen2.Controls.Add(Me.Label10)
        Me.gpAdminGen2.Controls.Add(Me.txtLsSeriesNewPwd)
        Me.gpAdminGen2.Controls.Add(Me.txtLsSeriesOldPwd)
        Me.gpAdminGen2.Controls.Add(Me.txtLsSeriesConfirmPwd)
        Me.gpAdminGen2.Location = New System.Drawing.Point(15, 177)
        Me.gpAdminGen2.Name = "gpAdminGen2"
        Me.gpAdminGen2.Size = New System.Drawing.Size(321, 120)
        Me.gpAdminGen2.TabIndex = 23
        Me.gpAdminGen2.TabStop = False
        Me.gpAdminGen2.Text = "                                                                                "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Enter Old Password:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(19, 55)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(109, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Enter New Password:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(19, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(125, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Re-enter New Password:"
        '
        'txtLsSeriesNewPwd
        '
        Me.txtLsSeriesNewPwd.BackColor = System.Drawing.Color.White
        Me.txtLsSeriesNewPwd.Location = New System.Drawing.Point(146, 52)
        Me.txtLsSeriesNewPwd.Name = "txtLsSeriesNewPwd"
        Me.txtLsSeriesNewPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLsSeriesNewPwd.Size = New System.Drawing.Size(134, 20)
        Me.txtLsSeriesNewPwd.TabIndex = 6
        '
        'txtLsSeriesOldPwd
        '
        Me.txtLsSeriesOldPwd.BackColor = System.Drawing.Color.White
        Me.txtLsSeriesOldPwd.Location = New System.Drawing.Point(146, 28)
        Me.txtLsSeriesOldPwd.Name = "txtLsSeriesOldPwd"
        Me.txtLsSeriesOldPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLsSeriesOldPwd.Size = New System.Drawing.Size(134, 20)
        Me.txtLsSeriesOldPwd.TabIndex = 5
        '
        'txtLsSeriesConfirmPwd
        '
        Me.txtLsSeriesConfirmPwd.BackColor = System.Drawing.Color.White
        Me.txtLsSeriesConfirmPwd.Location = New System.Drawing.Point(146, 76)
        Me.txtLsSeriesConfirmPwd.Name = "txtLsSeriesConfirmPwd"
        Me.txtLsSeriesConfirmPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLsSeriesConfirmPwd.Size = New System.Drawing.Size(134, 20)
        Me.txtLsSeriesConfirmPwd.TabIndex = 7
        '
        'tabPrintLog
        '
        Me.tabPrintLog.Controls.Add(Me.GroupBox11)
        Me.tabPrintLog.Controls.Add(Me.GroupBox10)
        Me.tabPrintLog.Controls.Add(Me.lblPrintLogStopRemind)
        Me.tabPrintLog.Controls.Add(Me.cmdPrintLogDebugUpdate)
        Me.tabPrintLog.Location = New System.Drawing.Point(4, 34)
        Me.tabPrintLog.Name = "tabPrintLog"
        Me.tabPrintLog.Size = New System.Drawing.Size(362, 616)
        Me.tabPrintLog.TabIndex = 5
        Me.tabPrintLog.Text = "Logging"
        Me.tabPrintLog.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cboLsSeriesLogLevel)
        Me.GroupBox11.Controls.Add(Me.chkLsSeriesSyslogEnable)
        Me.GroupBox11.Controls.Add(Me.Label11)
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.Controls.Add(Me.txtLsSeriesSyslogServerPort)
        Me.GroupBox11.Controls.Add(Me.Label23)
        Me.GroupBox11.Controls.Add(Me.txtLsSeriesSyslogServerIP)
        Me.GroupBox11.Location = New System.Drawing.Point(5, 238)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(351, 120)
        Me.GroupBox11.TabIndex = 23
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "CTM (Gen2) and LS Series"
        '
        'cboLsSeriesLogLevel
        '
        Me.cboLsSeriesLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLsSeriesLogLevel.FormattingEnabled = True
        Me.cboLsSeriesLogLevel.Location = New System.Drawing.Point(130, 40)
        Me.cboLsSeriesLogLevel.Name = "cboLsSeriesLogLevel"
        Me.cboLsSeriesLogLevel.Size = New System.Drawing.Size(93, 21)
        Me.cboLsSeriesLogLevel.TabIndex = 9
        '
        'chkLsSeriesSyslogEnable
        '
        Me.chkLsSeriesSyslogEnable.AutoSize = True
        Me.chkLsSeriesSyslogEnable.Location = New System.Drawing.Point(6, 19)
        Me.chkLsSeriesSyslogEnable.Name = "chkLsSeriesSyslogEnable"
        Me.chkLsSeriesSyslogEnable.Size = New System.Drawing.Size(93, 17)
        Me.chkLsSeriesSyslogEnable.TabIndex = 8
        Me.chkLsSeriesSyslogEnable.Text = "Enable Syslog"
        Me.chkLsSeriesSyslogEnable.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 68)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Server Address:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(23, 92)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Port:"
        '
        'txtLsSeriesSyslogServerPort
        '
        Me.txtLsSeriesSyslogServerPort.BackColor = System.Drawing.Color.White
        Me.txtLsSeriesSyslogServerPort.Location = New System.Drawing.Point(130, 89)
        Me.txtLsSeriesSyslogServerPort.Name = "txtLsSeriesSyslogServerPort"
        Me.txtLsSeriesSyslogServerPort.Size = New System.Drawing.Size(93, 20)
        Me.txtLsSeriesSyslogServerPort.TabIndex = 5
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(23, 43)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(57, 13)
        Me.Label23.TabIndex = 3
        Me.Label23.Text = "Log Level:"
        '
        'txtLsSeriesSyslogServerIP
        '
        Me.txtLsSeriesSyslogServerIP.BackColor = System.Drawing.Color.White
        Me.txtLsSeriesSyslogServerIP.Location = New System.Drawing.Point(130, 65)
        Me.txtLsSeriesSyslogServerIP.Name = "txtLsSeriesSyslogServerIP"
        Me.txtLsSeriesSyslogServerIP.Size = New System.Drawing.Size(93, 20)
        Me.txtLsSeriesSyslogServerIP.TabIndex = 4
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.cmdPcapUpdate)
        Me.GroupBox10.Controls.Add(Me.lblPrintMaskSample)
        Me.GroupBox10.Controls.Add(Me.chkPcapEnable)
        Me.GroupBox10.Controls.Add(Me.chkPcapPacketsInclude)
        Me.GroupBox10.Controls.Add(Me.optPcapStop)
        Me.GroupBox10.Controls.Add(Me.cmdPrintLogUpdate)
        Me.GroupBox10.Controls.Add(Me.txtPcapTftpServerIP)
        Me.GroupBox10.Controls.Add(Me.lblPcapTftpServerIP)
        Me.GroupBox10.Controls.Add(Me.txtSyslogServerIP)
        Me.GroupBox10.Controls.Add(Me.optPcapStart)
        Me.GroupBox10.Controls.Add(Me.chkPrintLogEnable)
        Me.GroupBox10.Controls.Add(Me.lblSyslogServerIP)
        Me.GroupBox10.Controls.Add(Me.txtPrintModulesMask)
        Me.GroupBox10.Controls.Add(Me.lblPrintModulesMask)
        Me.GroupBox10.Controls.Add(Me.cboPrintLevel)
        Me.GroupBox10.Controls.Add(Me.lblPrintLevel)
        Me.GroupBox10.Location = New System.Drawing.Point(5, 4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(351, 213)
        Me.GroupBox10.TabIndex = 22
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "CTM and CL Series"
        '
        'cmdPcapUpdate
        '
        Me.cmdPcapUpdate.Location = New System.Drawing.Point(274, 24)
        Me.cmdPcapUpdate.Name = "cmdPcapUpdate"
        Me.cmdPcapUpdate.Size = New System.Drawing.Size(105, 32)
        Me.cmdPcapUpdate.TabIndex = 24
        Me.cmdPcapUpdate.Text = "Update"
        Me.cmdPcapUpdate.UseVisualStyleBackColor = True
        '
        'lblPrintMaskSample
        '
        Me.lblPrintMaskSample.AutoSize = True
        Me.lblPrintMaskSample.Location = New System.Drawing.Point(229, 161)
        Me.lblPrintMaskSample.Name = "lblPrintMaskSample"
        Me.lblPrintMaskSample.Size = New System.Drawing.Size(98, 13)
        Me.lblPrintMaskSample.TabIndex = 27
        Me.lblPrintMaskSample.Text = "( in Hex, eg. 0C12 )"
        '
        'chkPcapEnable
        '
        Me.chkPcapEnable.AutoSize = True
        Me.chkPcapEnable.Location = New System.Drawing.Point(6, 19)
        Me.chkPcapEnable.Name = "chkPcapEnable"
        Me.chkPcapEnable.Size = New System.Drawing.Size(167, 17)
        Me.chkPcapEnable.TabIndex = 19
        Me.chkPcapEnable.Text = "Enable Send To TFTP Server"
        Me.chkPcapEnable.UseVisualStyleBackColor = True
        '
        'chkPcapPacketsInclude
        '
        Me.chkPcapPacketsInclude.AutoSize = True
        Me.chkPcapPacketsInclude.Location = New System.Drawing.Point(6, 62)
        Me.chkPcapPacketsInclude.Name = "chkPcapPacketsInclude"
        Me.chkPcapPacketsInclude.Size = New System.Drawing.Size(134, 17)
        Me.chkPcapPacketsInclude.TabIndex = 21
        Me.chkPcapPacketsInclude.Text = "RTP Packets Included"
        Me.chkPcapPacketsInclude.UseVisualStyleBackColor = True
        '
        'optPcapStop
        '
        Me.optPcapStop.AutoSize = True
        Me.optPcapStop.Location = New System.Drawing.Point(84, 85)
        Me.optPcapStop.Name = "optPcapStop"
        Me.optPcapStop.Size = New System.Drawing.Size(47, 17)
        Me.optPcapStop.TabIndex = 23
        Me.optPcapStop.TabStop = True
        Me.optPcapStop.Text = "Stop"
        Me.optPcapStop.UseVisualStyleBackColor = True
        '
        'cmdPrintLogUpdate
        '
        Me.cmdPrintLogUpdate.Location = New System.Drawing.Point(274, 62)
        Me.cmdPrintLogUpdate.Name = "cmdPrintLogUpdate"
        Me.cmdPrintLogUpdate.Size = New System.Drawing.Size(105, 32)
        Me.cmdPrintLogUpdate.TabIndex = 32
        Me.cmdPrintLogUpdate.Text = "Update"
        Me.cmdPrintLogUpdate.UseVisualStyleBackColor = True
        '
        'txtPcapTftpServerIP
        '
        Me.txtPcapTftpServerIP.BackColor = System.Drawing.Color.White
        Me.txtPcapTftpServerIP.Location = New System.Drawing.Point(130, 36)
        Me.txtPcapTftpServerIP.Name = "txtPcapTftpServerIP"
        Me.txtPcapTftpServerIP.Size = New System.Drawing.Size(139, 20)
        Me.txtPcapTftpServerIP.TabIndex = 20
        '
        'lblPcapTftpServerIP
        '
        Me.lblPcapTftpServerIP.AutoSize = True
        Me.lblPcapTftpServerIP.Location = New System.Drawing.Point(23, 39)
        Me.lblPcapTftpServerIP.Name = "lblPcapTftpServerIP"
        Me.lblPcapTftpServerIP.Size = New System.Drawing.Size(84, 13)
        Me.lblPcapTftpServerIP.TabIndex = 18
        Me.lblPcapTftpServerIP.Text = "TFTP Server IP:"
        '
        'txtSyslogServerIP
        '
        Me.txtSyslogServerIP.BackColor = System.Drawing.Color.White
        Me.txtSyslogServerIP.Location = New System.Drawing.Point(130, 182)
        Me.txtSyslogServerIP.Name = "txtSyslogServerIP"
        Me.txtSyslogServerIP.Size = New System.Drawing.Size(97, 20)
        Me.txtSyslogServerIP.TabIndex = 31
        '
        'optPcapStart
        '
        Me.optPcapStart.AutoSize = True
        Me.optPcapStart.Location = New System.Drawing.Point(26, 85)
        Me.optPcapStart.Name = "optPcapStart"
        Me.optPcapStart.Size = New System.Drawing.Size(47, 17)
        Me.optPcapStart.TabIndex = 22
        Me.optPcapStart.TabStop = True
        Me.optPcapStart.Text = "Start"
        Me.optPcapStart.UseVisualStyleBackColor = True
        '
        'chkPrintLogEnable
        '
        Me.chkPrintLogEnable.AutoSize = True
        Me.chkPrintLogEnable.Location = New System.Drawing.Point(6, 109)
        Me.chkPrintLogEnable.Name = "chkPrintLogEnable"
        Me.chkPrintLogEnable.Size = New System.Drawing.Size(83, 17)
        Me.chkPrintLogEnable.TabIndex = 28
        Me.chkPrintLogEnable.Text = "Enable Print"
        Me.chkPrintLogEnable.UseVisualStyleBackColor = True
        '
        'lblSyslogServerIP
        '
        Me.lblSyslogServerIP.AutoSize = True
        Me.lblSyslogServerIP.Location = New System.Drawing.Point(23, 185)
        Me.lblSyslogServerIP.Name = "lblSyslogServerIP"
        Me.lblSyslogServerIP.Size = New System.Drawing.Size(88, 13)
        Me.lblSyslogServerIP.TabIndex = 26
        Me.lblSyslogServerIP.Text = "Syslog Server IP:"
        '
        'txtPrintModulesMask
        '
        Me.txtPrintModulesMask.BackColor = System.Drawing.Color.White
        Me.txtPrintModulesMask.Location = New System.Drawing.Point(148, 158)
        Me.txtPrintModulesMask.Name = "txtPrintModulesMask"
        Me.txtPrintModulesMask.Size = New System.Drawing.Size(79, 20)
        Me.txtPrintModulesMask.TabIndex = 30
        '
        'lblPrintModulesMask
        '
        Me.lblPrintModulesMask.AutoSize = True
        Me.lblPrintModulesMask.Location = New System.Drawing.Point(23, 161)
        Me.lblPrintModulesMask.Name = "lblPrintModulesMask"
        Me.lblPrintModulesMask.Size = New System.Drawing.Size(126, 13)
        Me.lblPrintModulesMask.TabIndex = 25
        Me.lblPrintModulesMask.Text = "Print Modules Mask:   0 x"
        '
        'cboPrintLevel
        '
        Me.cboPrintLevel.BackColor = System.Drawing.Color.White
        Me.cboPrintLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrintLevel.FormattingEnabled = True
        Me.cboPrintLevel.Location = New System.Drawing.Point(130, 132)
        Me.cboPrintLevel.Name = "cboPrintLevel"
        Me.cboPrintLevel.Size = New System.Drawing.Size(197, 21)
        Me.cboPrintLevel.TabIndex = 29
        '
        'lblPrintLevel
        '
        Me.lblPrintLevel.AutoSize = True
        Me.lblPrintLevel.Location = New System.Drawing.Point(23, 135)
        Me.lblPrintLevel.Name = "lblPrintLevel"
        Me.lblPrintLevel.Size = New System.Drawing.Size(60, 13)
        Me.lblPrintLevel.TabIndex = 24
        Me.lblPrintLevel.Text = "Print Level:"
        '
        'lblPrintLogStopRemind
        '
        Me.lblPrintLogStopRemind.AutoSize = True
        Me.lblPrintLogStopRemind.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrintLogStopRemind.Location = New System.Drawing.Point(38, 435)
        Me.lblPrintLogStopRemind.Name = "lblPrintLogStopRemind"
        Me.lblPrintLogStopRemind.Size = New System.Drawing.Size(299, 80)
        Me.lblPrintLogStopRemind.TabIndex = 9
        Me.lblPrintLogStopRemind.Text = "Stop process request, please note:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "1) All devices which started the " & _
    "process will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    continue the operation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2) All" & _
    " devices waiting for process will be removed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    from the proecss queue."
        '
        'cmdPrintLogDebugUpdate
        '
        Me.cmdPrintLogDebugUpdate.Location = New System.Drawing.Point(5, 376)
        Me.cmdPrintLogDebugUpdate.Name = "cmdPrintLogDebugUpdate"
        Me.cmdPrintLogDebugUpdate.Size = New System.Drawing.Size(105, 39)
        Me.cmdPrintLogDebugUpdate.TabIndex = 7
        Me.cmdPrintLogDebugUpdate.Text = "Update"
        Me.cmdPrintLogDebugUpdate.UseVisualStyleBackColor = True
        '
        'cmdDeviceReboot
        '
        Me.cmdDeviceReboot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeviceReboot.Location = New System.Drawing.Point(837, 701)
        Me.cmdDeviceReboot.Name = "cmdDeviceReboot"
        Me.cmdDeviceReboot.Size = New System.Drawing.Size(105, 27)
        Me.cmdDeviceReboot.TabIndex = 9
        Me.cmdDeviceReboot.Text = "Reboot"
        Me.cmdDeviceReboot.UseVisualStyleBackColor = True
        '
        'cmdRefreshSipStatusGrid
        '
        Me.cmdRefreshSipStatusGrid.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdRefreshSipStatusGrid.Location = New System.Drawing.Point(506, 87)
        Me.cmdRefreshSipStatusGrid.Name = "cmdRefreshSipStatusGrid"
        Me.cmdRefreshSipStatusGrid.Size = New System.Drawing.Size(114, 27)
        Me.cmdRefreshSipStatusGrid.TabIndex = 8
        Me.cmdRefreshSipStatusGrid.Text = "Discover"
        Me.cmdRefreshSipStatusGrid.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblScannedDeviceCount)
        Me.GroupBox1.Controls.Add(Me.txtAddEndIp)
        Me.GroupBox1.Controls.Add(Me.txtAddStartIp)
        Me.GroupBox1.Controls.Add(Me.txtAddSingleIp)
        Me.GroupBox1.Controls.Add(Me.cmdRefreshSipStatusGrid)
        Me.GroupBox1.Controls.Add(Me.cmdClearIpRange)
        Me.GroupBox1.Controls.Add(Me.cmdAddRangeIp)
        Me.GroupBox1.Controls.Add(Me.cmdAddSingleIp)
        Me.GroupBox1.Controls.Add(Me.dgvShowIpRange)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(644, 124)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "IP Range"
        '
        'lblScannedDeviceCount
        '
        Me.lblScannedDeviceCount.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblScannedDeviceCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblScannedDeviceCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScannedDeviceCount.Location = New System.Drawing.Point(506, 18)
        Me.lblScannedDeviceCount.Name = "lblScannedDeviceCount"
        Me.lblScannedDeviceCount.Size = New System.Drawing.Size(127, 26)
        Me.lblScannedDeviceCount.TabIndex = 36
        Me.lblScannedDeviceCount.Text = "0 unit(s)"
        Me.lblScannedDeviceCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtAddEndIp
        '
        Me.txtAddEndIp.BackColor = System.Drawing.Color.White
        Me.txtAddEndIp.Location = New System.Drawing.Point(65, 75)
        Me.txtAddEndIp.Name = "txtAddEndIp"
        Me.txtAddEndIp.Size = New System.Drawing.Size(102, 20)
        Me.txtAddEndIp.TabIndex = 4
        '
        'txtAddStartIp
        '
        Me.txtAddStartIp.BackColor = System.Drawing.Color.White
        Me.txtAddStartIp.Location = New System.Drawing.Point(65, 52)
        Me.txtAddStartIp.Name = "txtAddStartIp"
        Me.txtAddStartIp.Size = New System.Drawing.Size(102, 20)
        Me.txtAddStartIp.TabIndex = 3
        '
        'txtAddSingleIp
        '
        Me.txtAddSingleIp.BackColor = System.Drawing.Color.White
        Me.txtAddSingleIp.Location = New System.Drawing.Point(65, 30)
        Me.txtAddSingleIp.Name = "txtAddSingleIp"
        Me.txtAddSingleIp.Size = New System.Drawing.Size(102, 20)
        Me.txtAddSingleIp.TabIndex = 1
        '
        'cmdClearIpRange
        '
        Me.cmdClearIpRange.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdClearIpRange.Location = New System.Drawing.Point(506, 53)
        Me.cmdClearIpRange.Name = "cmdClearIpRange"
        Me.cmdClearIpRange.Size = New System.Drawing.Size(114, 27)
        Me.cmdClearIpRange.TabIndex = 0
        Me.cmdClearIpRange.Text = "Remove"
        Me.cmdClearIpRange.UseVisualStyleBackColor = True
        '
        'cmdAddRangeIp
        '
        Me.cmdAddRangeIp.Location = New System.Drawing.Point(174, 53)
        Me.cmdAddRangeIp.Name = "cmdAddRangeIp"
        Me.cmdAddRangeIp.Size = New System.Drawing.Size(36, 43)
        Me.cmdAddRangeIp.TabIndex = 5
        Me.cmdAddRangeIp.Text = ">"
        Me.cmdAddRangeIp.UseVisualStyleBackColor = True
        '
        'cmdAddSingleIp
        '
        Me.cmdAddSingleIp.Location = New System.Drawing.Point(174, 29)
        Me.cmdAddSingleIp.Name = "cmdAddSingleIp"
        Me.cmdAddSingleIp.Size = New System.Drawing.Size(36, 23)
        Me.cmdAddSingleIp.TabIndex = 2
        Me.cmdAddSingleIp.Text = ">"
        Me.cmdAddSingleIp.UseVisualStyleBackColor = True
        '
        'dgvShowIpRange
        '
        Me.dgvShowIpRange.AllowUserToAddRows = False
        Me.dgvShowIpRange.AllowUserToResizeRows = False
        Me.dgvShowIpRange.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvShowIpRange.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.dgvShowIpRange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvShowIpRange.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStartIp, Me.colEndIp})
        Me.dgvShowIpRange.Location = New System.Drawing.Point(224, 12)
        Me.dgvShowIpRange.Name = "dgvShowIpRange"
        Me.dgvShowIpRange.ReadOnly = True
        Me.dgvShowIpRange.RowHeadersVisible = False
        Me.dgvShowIpRange.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvShowIpRange.Size = New System.Drawing.Size(259, 105)
        Me.dgvShowIpRange.TabIndex = 6
        '
        'colStartIp
        '
        Me.colStartIp.HeaderText = "Start IP"
        Me.colStartIp.Name = "colStartIp"
        Me.colStartIp.ReadOnly = True
        Me.colStartIp.Width = 115
        '
        'colEndIp
        '
        Me.colEndIp.HeaderText = "End IP"
        Me.colEndIp.Name = "colEndIp"
        Me.colEndIp.ReadOnly = True
        Me.colEndIp.Width = 115
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 13)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "End IP   :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Start IP  :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Single IP:"
        '
        'MenuStripObj
        '
        Me.MenuStripObj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem})
        Me.MenuStripObj.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripObj.Name = "MenuStripObj"
        Me.MenuStripObj.Size = New System.Drawing.Size(1318, 24)
        Me.MenuStripObj.TabIndex = 38
        Me.MenuStripObj.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoginAdminPasswordToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'LoginAdminPasswordToolStripMenuItem
        '
        Me.LoginAdminPasswordToolStripMenuItem.Name = "LoginAdminPasswordToolStripMenuItem"
        Me.LoginAdminPasswordToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.LoginAdminPasswordToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.LoginAdminPasswordToolStripMenuItem.Text = "Login admin password"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.SettingsToolStripMenuItem.Text = "Device discovering settings"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewMasterFileToolStripMenuItem, Me.ConfigFileGeneratorOption66ToolStripMenuItem, Me.UserSettingsExcelGeneratorToolStripMenuItem, Me.ConfigFileGeneratorToolStripMenuItem, Me.HandsetConfigFileGeneratorToolStripMenuItem, Me.ToolStripSeparator1, Me.mnuSearch, Me.ToolStripSeparator2, Me.SyslogServerToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'NewMasterFileToolStripMenuItem
        '
        Me.NewMasterFileToolStripMenuItem.Name = "NewMasterFileToolStripMenuItem"
        Me.NewMasterFileToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.NewMasterFileToolStripMenuItem.Text = "New Master File"
        '
        'ConfigFileGeneratorOption66ToolStripMenuItem
        '
        Me.ConfigFileGeneratorOption66ToolStripMenuItem.Name = "ConfigFileGeneratorOption66ToolStripMenuItem"
        Me.ConfigFileGeneratorOption66ToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.ConfigFileGeneratorOption66ToolStripMenuItem.Text = "Config File Generator (DHCP Option 66)"
        '
        'UserSettingsExcelGeneratorToolStripMenuItem
        '
        Me.UserSettingsExcelGeneratorToolStripMenuItem.Name = "UserSettingsExcelGeneratorToolStripMenuItem"
        Me.UserSettingsExcelGeneratorToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.UserSettingsExcelGeneratorToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.UserSettingsExcelGeneratorToolStripMenuItem.Text = "Phone Specific Settings Excel Generator"
        '
        'ConfigFileGeneratorToolStripMenuItem
        '
        Me.ConfigFileGeneratorToolStripMenuItem.Name = "ConfigFileGeneratorToolStripMenuItem"
        Me.ConfigFileGeneratorToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.ConfigFileGeneratorToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.ConfigFileGeneratorToolStripMenuItem.Text = "Base Configuration File Generator"
        '
        'HandsetConfigFileGeneratorToolStripMenuItem
        '
        Me.HandsetConfigFileGeneratorToolStripMenuItem.Name = "HandsetConfigFileGeneratorToolStripMenuItem"
        Me.HandsetConfigFileGeneratorToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.HandsetConfigFileGeneratorToolStripMenuItem.Text = "Handset Configuration File Generator"
        Me.HandsetConfigFileGeneratorToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(298, 6)
        '
        'mnuSearch
        '
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuSearch.Size = New System.Drawing.Size(301, 22)
        Me.mnuSearch.Text = "Search"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(298, 6)
        '
        'SyslogServerToolStripMenuItem
        '
        Me.SyslogServerToolStripMenuItem.Name = "SyslogServerToolStripMenuItem"
        Me.SyslogServerToolStripMenuItem.Size = New System.Drawing.Size(301, 22)
        Me.SyslogServerToolStripMenuItem.Text = "Syslog Server"
        '
        'objNotifyIcon
        '
        Me.objNotifyIcon.Icon = CType(resources.GetObject("objNotifyIcon.Icon"), System.Drawing.Icon)
        Me.objNotifyIcon.Text = "Hotel SIP Phone Administration Tool"
        '
        'cmdShowDataGridDetail
        '
        Me.cmdShowDataGridDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowDataGridDetail.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowDataGridDetail.Location = New System.Drawing.Point(924, 137)
        Me.cmdShowDataGridDetail.Name = "cmdShowDataGridDetail"
        Me.cmdShowDataGridDetail.Size = New System.Drawing.Size(20, 69)
        Me.cmdShowDataGridDetail.TabIndex = 39
        Me.cmdShowDataGridDetail.Text = ">"
        Me.cmdShowDataGridDetail.UseVisualStyleBackColor = True
        '
        'cmdChangeAdminPwd
        '
        Me.cmdChangeAdminPwd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdChangeAdminPwd.Location = New System.Drawing.Point(6, 701)
        Me.cmdChangeAdminPwd.Name = "cmdChangeAdminPwd"
        Me.cmdChangeAdminPwd.Size = New System.Drawing.Size(126, 27)
        Me.cmdChangeAdminPwd.TabIndex = 40
        Me.cmdChangeAdminPwd.Text = "Login admin password"
        Me.cmdChangeAdminPwd.UseVisualStyleBackColor = True
        '
        'cmdClearDeviceList
        '
        Me.cmdClearDeviceList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClearDeviceList.Location = New System.Drawing.Point(138, 701)
        Me.cmdClearDeviceList.Name = "cmdClearDeviceList"
        Me.cmdClearDeviceList.Size = New System.Drawing.Size(118, 27)
        Me.cmdClearDeviceList.TabIndex = 41
        Me.cmdClearDeviceList.Text = "Clear device list"
        Me.cmdClearDeviceList.UseVisualStyleBackColor = True
        '
        'cmdRefreshSelected
        '
        Me.cmdRefreshSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefreshSelected.Location = New System.Drawing.Point(649, 701)
        Me.cmdRefreshSelected.Name = "cmdRefreshSelected"
        Me.cmdRefreshSelected.Size = New System.Drawing.Size(88, 27)
        Me.cmdRefreshSelected.TabIndex = 42
        Me.cmdRefreshSelected.Text = "Refresh"
        Me.cmdRefreshSelected.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Location = New System.Drawing.Point(262, 701)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(91, 27)
        Me.cmdSearch.TabIndex = 43
        Me.cmdSearch.Text = "Search"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'cmdRemoveSelected
        '
        Me.cmdRemoveSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveSelected.Location = New System.Drawing.Point(743, 701)
        Me.cmdRemoveSelected.Name = "cmdRemoveSelected"
        Me.cmdRemoveSelected.Size = New System.Drawing.Size(88, 27)
        Me.cmdRemoveSelected.TabIndex = 44
        Me.cmdRemoveSelected.Text = "Remove"
        Me.cmdRemoveSelected.UseVisualStyleBackColor = True
        '
        'CmdDisplay
        '
        Me.CmdDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdDisplay.Location = New System.Drawing.Point(359, 701)
        Me.CmdDisplay.Name = "CmdDisplay"
        Me.CmdDisplay.Size = New System.Drawing.Size(91, 27)
        Me.CmdDisplay.TabIndex = 45
        Me.CmdDisplay.Text = "View"
        Me.CmdDisplay.UseVisualStyleBackColor = True
        '
        'cmdDeviceDeleteAllHs
        '
        Me.cmdDeviceDeleteAllHs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeviceDeleteAllHs.Location = New System.Drawing.Point(456, 701)
        Me.cmdDeviceDeleteAllHs.Name = "cmdDeviceDeleteAllHs"
        Me.cmdDeviceDeleteAllHs.Size = New System.Drawing.Size(88, 27)
        Me.cmdDeviceDeleteAllHs.TabIndex = 46
        Me.cmdDeviceDeleteAllHs.Text = "Delete all HS"
        Me.cmdDeviceDeleteAllHs.UseVisualStyleBackColor = True
        '
        'cmdHandsetStatus
        '
        Me.cmdHandsetStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHandsetStatus.Location = New System.Drawing.Point(555, 701)
        Me.cmdHandsetStatus.Name = "cmdHandsetStatus"
        Me.cmdHandsetStatus.Size = New System.Drawing.Size(88, 27)
        Me.cmdHandsetStatus.TabIndex = 47
        Me.cmdHandsetStatus.Text = "Handset status"
        Me.cmdHandsetStatus.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(1318, 761)
        Me.Controls.Add(Me.cmdHandsetStatus)
        Me.Controls.Add(Me.cmdDeviceDeleteAllHs)
        Me.Controls.Add(Me.CmdDisplay)
        Me.Controls.Add(Me.cmdRemoveSelected)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdRefreshSelected)
        Me.Controls.Add(Me.cmdClearDeviceList)
        Me.Controls.Add(Me.cmdChangeAdminPwd)
        Me.Controls.Add(Me.cmdShowDataGridDetail)
        Me.Controls.Add(Me.cmdDeviceReboot)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tabProvisioningControl)
        Me.Controls.Add(Me.objStatusStrip)
        Me.Controls.Add(Me.MenuStripObj)
        Me.Controls.Add(Me.dgvSipPhone)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStripObj
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.dgvSipPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.objStatusStrip.ResumeLayout(False)
        Me.objStatusStrip.PerformLayout()
        Me.tabProvisioningControl.ResumeLayout(False)
        Me.tabLoadConfigFile.ResumeLayout(False)
        Me.tabPushWithExcelControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gpEnableLsPushConfig.ResumeLayout(False)
        Me.gpEnableLsPushConfig.PerformLayout()
        Me.gpEnableCtmClPushConfig.ResumeLayout(False)
        Me.gpEnableCtmClPushConfig.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.gpEnableLsPushConfig2.ResumeLayout(False)
        Me.gpEnableLsPushConfig2.PerformLayout()
        Me.TabEditConfig.ResumeLayout(False)
        Me.TabEditConfig.PerformLayout()
        Me.tabLoadFirmware.ResumeLayout(False)
        Me.tabLoadFirmware.PerformLayout()
        Me.gpUploadGen2.ResumeLayout(False)
        Me.gpUploadGen2.PerformLayout()
        Me.gpUploadGen1.ResumeLayout(False)
        Me.gpUploadGen1.PerformLayout()
        Me.tabMonitor.ResumeLayout(False)
        Me.tabMonitor.PerformLayout()
        Me.tabMonitorControl.ResumeLayout(False)
        Me.tabScanMode.ResumeLayout(False)
        Me.tabScanMode.PerformLayout()
        CType(Me.dgvMonitorIpRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabScanModeControl.ResumeLayout(False)
        Me.tabScheduleScan.ResumeLayout(False)
        Me.tabScheduleScan.PerformLayout()
        Me.tabManualScan.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.tabReportMode.ResumeLayout(False)
        Me.tabReportMode.PerformLayout()
        Me.tabAdminConfig.ResumeLayout(False)
        Me.tabAdminConfig.PerformLayout()
        Me.gpAdminGen1.ResumeLayout(False)
        Me.gpAdminGen1.PerformLayout()
        Me.gpAdminGen2.ResumeLayout(False)
        Me.gpAdminGen2.PerformLayout()
        Me.tabPrintLog.ResumeLayout(False)
        Me.tabPrintLog.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvShowIpRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStripObj.ResumeLayout(False)
        Me.MenuStripObj.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
