' Loads the saved schedule-scan settings into the form, sets which tab pages and menu items each
' login mode shows, and locks or unlocks controls while a device refresh or a scheduled scan is
' running. ScheduleScanSettingLoad reads twenty keys through ReadSHPToolIniFile, copies them into
' controls and shared globals, and finishes by calling StartScheduleScanButtonEnable and, when the
' saved mode is on, StartScheduleScanFunc. The load relies on the combo-box items built by the
' three mode-interface methods, because it selects entries in cboTimeRangeUnit and
' cboTextReportContentFormat by position. TranslateTimeAsMinutes reads its unit from
' cboTimeRangeUnit, so that combo must be set before a slot is converted.
Imports SpreadsheetLight
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '##########################################
    '## LOAD SCHEDULE SCAN SETTING - MAIN MMI START
    '##########################################

    Public Function TranslateTimeAsMinutes(szTime As String) As Integer

        ' Converts a count into minutes, using the unit currently selected in cboTimeRangeUnit
        ' rather than an argument. Index 0 keeps the number as minutes, index 1 multiplies by 60,
        ' and index 2 multiplies by 1440. For example, "3" with index 1 gives 180, and "2" with
        ' index 2 gives 2880.
        Dim iReturnTime As Integer
        Try

            ' When SelectedIndex is -1 or above 2, no branch runs and the method returns 0, the
            ' Integer default.
            If cboTimeRangeUnit.SelectedIndex = 0 Then

                '' minutes
                iReturnTime = CInt(szTime)

            ElseIf cboTimeRangeUnit.SelectedIndex = 1 Then

                '' hours
                iReturnTime = CInt(szTime) * 60

            ElseIf cboTimeRangeUnit.SelectedIndex = 2 Then

                '' days
                iReturnTime = CInt(szTime) * 60 * 24

            End If
        Catch ex As Exception

            ' Text that CInt cannot read, or a product too large for Integer, ends here, and the
            ' caller gets -999 instead of a number of minutes.
            iReturnTime = -999

        End Try

        Return iReturnTime

    End Function


    ''' <summary>
    ''' Reads the schedule-scan and email-alert settings from the tool's ini file and pushes each
    ''' one into its control and, where one exists, its g_ global. The blocks run in a fixed order:
    ''' the unit combo is set before the time slot, because TranslateTimeAsMinutes reads that combo,
    ''' and g_szStartTime is set before StartScheduleScanButtonEnable(False), because that method
    ''' prints it.
    ''' </summary>
    Private Sub ScheduleScanSettingLoad()

        ' aszParams is read back after ReadSHPToolIniFile returns and is expected to hold one
        ' value per key in aszFieldName.
        Dim aszParams() As String = Nothing
        ' The position of each key in this array is the index used to pick its value out of
        ' aszParams below.
        Dim aszFieldName() As String = {"ScheduleMasterConfigFileNeed", "ScheduleMasterConfigFilePath", "HsSynchronizationEnable", "TextReportContentIndex", "ScheduleStartTime", "NextStartTime",
                                          "TimeSlot", "SlotUnit", "EmailAlertMode", "EmailFalseAlert", "IpRangeIndex", "ScheduleScanMode", "SmtpServer",
                                          "SmtpPort", "UserEmailName", "UserEmailAddress", "UserEmailPwd", "RequireSSL", "RecipientEmailAddress", "MonitorScanByMac"}
        Dim szScheduleScanMasterConfigFileNeed As String
        Dim szScheduleScanConfigFilePath As String
        Dim szHsSynchronizationEnable As String
        Dim szTextReportContentFormat As String
        Dim szScheduleScanStartTime As String
        Dim szScheduleScanNextStartTime As String
        Dim szTimeSlot As String
        Dim szTimeSlotUnit As String
        Dim szEmailAlertMode As String
        Dim szEmailFalseAlert As String
        Dim szIpRangeIndex As String
        Dim szScheduleScanMode As String
        Dim szSmtpServer As String
        Dim szSmtpPort As String
        Dim szUserEmailName As String
        Dim szUserEmailAddress As String
        Dim szUserEmailPwd As String
        Dim szRequireSSL As String
        Dim szRecipientEmailAddresses As String
        Dim szMonitorScanByMac As String

        Dim szIpRangeIndexArray() As String

        ' If the read fails, or the value count is wrong, a message is shown and the method
        ' returns before any control or global is touched.
        If ReadSHPToolIniFile(g_szShpToolFilePath, aszFieldName, aszParams) = ErrorCode.Ok Then

            ' The values come back in the same order as the keys in aszFieldName, so each index
            ' below is tied to one key position. Adding or moving a key means changing this count
            ' and every index together.
            If aszParams.Length = 20 Then

                szScheduleScanMasterConfigFileNeed = aszParams(0)
                szScheduleScanConfigFilePath = aszParams(1)
                szHsSynchronizationEnable = aszParams(2)
                szTextReportContentFormat = aszParams(3)
                szScheduleScanStartTime = aszParams(4)
                szScheduleScanNextStartTime = aszParams(5)
                szTimeSlot = aszParams(6)
                szTimeSlotUnit = aszParams(7)    '' "minutes", "hours", "days"
                szEmailAlertMode = aszParams(8)
                szEmailFalseAlert = aszParams(9)
                szIpRangeIndex = aszParams(10)
                szScheduleScanMode = aszParams(11)
                szSmtpServer = aszParams(12)
                szSmtpPort = aszParams(13)
                szUserEmailName = aszParams(14)
                szUserEmailAddress = aszParams(15)
                ' The stored password goes through Base64HexStringToText before it is shown in
                ' txtEmailPwd.
                szUserEmailPwd = Base64HexStringToText(aszParams(16))
                szRequireSSL = aszParams(17)
                szRecipientEmailAddresses = aszParams(18)
                szMonitorScanByMac = aszParams(19)
            Else
                MsgBox("Error: Fail to get settings from 'SHPTool.txt' file to initialize an application.", vbOKOnly, g_szMsgBoxTitle)
                Return
            End If
        Else
            MsgBox("Error: Fail to get settings from 'SHPTool.txt' file.", vbOKOnly, g_szMsgBoxTitle)
            Return
        End If

        ''
        '' INIT MASTER CONFIG FILE SHOW
        ''
        If szScheduleScanMasterConfigFileNeed = "" Or szScheduleScanMasterConfigFileNeed = "0" Then

            ' An empty value or "0" turns the master config option off, and any other text turns
            ' it on. The path box, load button and MAC option follow the checkbox, and
            ' g_bScanMasterConfigFileNeed mirrors it.
            chkScanMasterConfigFileNeed.Checked = False

            txtScanMasterConfigFilePath.Enabled = False
            txtScanMasterConfigFilePath.ReadOnly = True
            cmdScanMasterConfigFileLoad.Enabled = False
            chkMonitorByMac.Enabled = False

            g_bScanMasterConfigFileNeed = False

        Else

            chkScanMasterConfigFileNeed.Checked = True

            txtScanMasterConfigFilePath.Enabled = True
            txtScanMasterConfigFilePath.ReadOnly = False
            cmdScanMasterConfigFileLoad.Enabled = True
            chkMonitorByMac.Enabled = True

            g_bScanMasterConfigFileNeed = True

        End If

        ' chkMonitorByMac takes its checked state from its own key even when the block above has
        ' disabled it.
        If szMonitorScanByMac = "" Or szMonitorScanByMac = "0" Then

            chkMonitorByMac.Checked = False

        Else

            chkMonitorByMac.Checked = True

        End If

        ' The saved path is copied to both the text box and g_szScanMasterFilePath whether or not
        ' the master config option is on.
        If szScheduleScanConfigFilePath <> "" Then
            txtScanMasterConfigFilePath.Text = szScheduleScanConfigFilePath
            g_szScanMasterFilePath = szScheduleScanConfigFilePath
        Else
            txtScanMasterConfigFilePath.Text = ""
            g_szScanMasterFilePath = ""
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT HS SYNCHRONIZATION DETECTION SHOW
        ''
        If szHsSynchronizationEnable = "1" Then
            ' Only the exact text "1" checks this box. The other flags in this method treat any
            ' value except empty or "0" as on, so "true" is unchecked here but would be checked
            ' elsewhere.
            chkMonitorHsDetection.Checked = True
        Else
            chkMonitorHsDetection.Checked = False
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT START_TIME SHOW
        ''
        If szScheduleScanStartTime <> "" Then
            ' Only characters 11 to 15 of the stored start time are shown, so the value must be at
            ' least 16 characters long. A value laid out as "yyyy-MM-dd HH:mm:ss" shows as
            ' "HH:mm".
            txtScheduleScanStartTime.Text = szScheduleScanStartTime.Substring(11, 5)
        Else
            txtScheduleScanStartTime.Text = ""
        End If
        If szScheduleScanNextStartTime <> "" Then
            ' The next start time is kept whole in g_szStartTime, and the label set by
            ' StartScheduleScanButtonEnable(False) at the end of this method displays it.
            g_szStartTime = szScheduleScanNextStartTime
        Else
            g_szStartTime = ""
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT TEXT REPORT CONTENT FORMAT SHOW
        ''
        If szTextReportContentFormat = "0" Then
            ' "0" selects Full Report and "1" selects Fault Report. Any other value, including an
            ' empty one, falls back to Full Report. These indices assume the item order built by
            ' the mode-interface methods.
            cboTextReportContentFormat.SelectedIndex = 0
            cboTextReportContentFormat.Text = "Full Report"
        ElseIf szTextReportContentFormat = "1" Then
            cboTextReportContentFormat.SelectedIndex = 1
            cboTextReportContentFormat.Text = "Fault Report"
        Else
            cboTextReportContentFormat.SelectedIndex = 0
            cboTextReportContentFormat.Text = "Full Report"
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT TIME RANGE UNIT SHOW
        ''
        If szTimeSlotUnit.ToLower = "minutes" Then
            ' The unit comparison ignores case, so "Hours" and "hours" match alike. An unknown or
            ' empty unit falls back to minutes.
            cboTimeRangeUnit.SelectedIndex = 0
            cboTimeRangeUnit.Text = "minutes"
        ElseIf szTimeSlotUnit.ToLower = "hours" Then
            cboTimeRangeUnit.SelectedIndex = 1
            cboTimeRangeUnit.Text = "hours"
        ElseIf szTimeSlotUnit.ToLower = "days" Then
            cboTimeRangeUnit.SelectedIndex = 1
            cboTimeRangeUnit.Text = "days"
        Else
            cboTimeRangeUnit.SelectedIndex = 0
            cboTimeRangeUnit.Text = "minutes"
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT TIME SLOT SHOW
        ''
        If szTimeSlot = "" Then

            ' An empty slot defaults to 1, and g_iTimeSlot is that 1 converted through whatever
            ' unit the block above selected.
            txtTimeSlot.Text = "1"
            g_iTimeSlot = TranslateTimeAsMinutes("1")

        Else

            ' Each unit has its own allowed range, and a value outside it resets to 1. The ranges
            ' are 1 to 60 for minutes, 1 to 24 for hours and 1 to 7 for days. For example, "90"
            ' with minutes gives a box of "1" and g_iTimeSlot 1, while "12" with hours keeps "12"
            ' and gives 720.
            If cboTimeRangeUnit.SelectedIndex = 0 Then

                If CInt(szTimeSlot) < 1 Or CInt(szTimeSlot) > 60 Then

                    txtTimeSlot.Text = "1"
                    g_iTimeSlot = TranslateTimeAsMinutes("1")

                Else

                    txtTimeSlot.Text = szTimeSlot
                    g_iTimeSlot = TranslateTimeAsMinutes(szTimeSlot)

                End If

            ElseIf cboTimeRangeUnit.SelectedIndex = 1 Then

                If CInt(szTimeSlot) < 1 Or CInt(szTimeSlot) > 24 Then

                    txtTimeSlot.Text = "1"
                    g_iTimeSlot = TranslateTimeAsMinutes("1")

                Else

                    txtTimeSlot.Text = szTimeSlot
                    g_iTimeSlot = TranslateTimeAsMinutes(szTimeSlot)

                End If

            ElseIf cboTimeRangeUnit.SelectedIndex = 2 Then

                ' With days selected, "3" passes the 1 to 7 check and TranslateTimeAsMinutes gives
                ' 3 × 1440 = 4320 minutes.
                If CInt(szTimeSlot) < 1 Or CInt(szTimeSlot) > 7 Then

                    txtTimeSlot.Text = "1"
                    g_iTimeSlot = TranslateTimeAsMinutes("1")

                Else

                    txtTimeSlot.Text = szTimeSlot
                    g_iTimeSlot = TranslateTimeAsMinutes(szTimeSlot)

                End If
            End If
        End If

        ''-----------------------------------------------------------

        ''
        '' INIT EMAIL ALERT MODE SHOW
        ''
        If szEmailAlertMode = "" Or szEmailAlertMode = "0" Then
            ' Only the off path calls EnableEmailAlertMMI. The on path sets just the checkbox and
            ' g_szEmailAlertMode.
            chkEnableEmailAlert.Checked = False
            EnableEmailAlertMMI(False)
            g_szEmailAlertMode = False
        Else
            chkEnableEmailAlert.Checked = True
            g_szEmailAlertMode = True
        End If
        ''-----------------------------------------------------------

        ''
        '' INIT EMAIL FALSE ALERT SHOW
        ''
        If szEmailFalseAlert = "" Or szEmailFalseAlert = "0" Then
            ' chkFailSetAlertOnly is driven by the EmailFalseAlert key, with an empty value or "0"
            ' meaning unchecked.
            chkFailSetAlertOnly.Checked = False
        Else
            chkFailSetAlertOnly.Checked = True
        End If

        ''-----------------------------------------------------------

        ''
        '' INIT EMAIL SERVER SHOW, SMTP PORT, SSL SHOW
        ''
        txtEmailSmptServer.Text = szSmtpServer
        ' The SMTP server, port, user name, address and decoded password are copied into their
        ' boxes as stored, without checks.
        txtEmailSmtpPort.Text = szSmtpPort
        txtEmailUserName.Text = szUserEmailName
        txtEmailUserMailAddress.Text = szUserEmailAddress
        txtEmailPwd.Text = szUserEmailPwd

        ' SSL follows the same rule as the other flags: empty or "0" is off, and anything else is
        ' on.
        If szRequireSSL = "" Or szRequireSSL = "0" Then
            chkRequireSsl.Checked = False
        Else
            chkRequireSsl.Checked = True
        End If
        ''------------------------------------------------------------

        ''
        '' INIT RECIPIENT EMAIL ADDRESS SHOW
        ''
        Dim szRecipientEmailAddressesShow As String = szRecipientEmailAddresses.Replace("_#C13#_", vbCrLf)
        ' The stored recipient list holds the token _#C13#_ where each line break belongs.
        ' Replacing it with vbCrLf puts one address per line in the box, so "A_#C13#_B" shows as
        ' two lines.
        txtEmailRecipientMailAddress.Text = szRecipientEmailAddressesShow
        ''------------------------------------------------------------

        ''
        '' INIT IP RANGE SHOW GRID
        ''
        If szIpRangeIndex <> "" Then

            ' The stored value is a comma-separated list of row numbers in dgvShowIpRange. For
            ' "0,2", rows 0 and 2 are selected and the current cell is placed on row 0. Every
            ' number must name an existing grid row, or Rows() throws.
            szIpRangeIndexArray = szIpRangeIndex.Split(","c)

            Dim idx As Integer
            For idx = 0 To szIpRangeIndexArray.Length - 1

                If idx = 0 Then
                    ' The current cell is set only for the first listed index, before that row is
                    ' marked selected.
                    dgvShowIpRange.CurrentCell = dgvShowIpRange.Rows(CInt(szIpRangeIndexArray(idx))).Cells(0)
                End If

                dgvShowIpRange.Rows(CInt(szIpRangeIndexArray(idx))).Selected = True
            Next
        End If
        ''------------------------------------------------------------

        ''
        '' INIT SCAN MODE SHIW
        ''
        If szScheduleScanMode = "" Or szScheduleScanMode = "0" Then

            ' With the saved mode off, the schedule controls stay editable and no scan is started.
            StartScheduleScanButtonEnable(True)
            g_bScheduleScanMode = False

        Else

            ' With the saved mode on, the controls are locked and Stop is shown before scanning
            ' resumes. g_bScheduleScanMode is set before StartScheduleScanFunc is called, so that
            ' method runs with the flag already true.
            StartScheduleScanButtonEnable(False)
            g_bScheduleScanMode = True

            StartScheduleScanFunc()

        End If
        ''------------------------------------------------------------

    End Sub

    ''
    '' UI INTERFACE DISPLAY CONTROL - ADMIN MODE, ENGINEER MODE, USER MODE
    ''
    Private Sub AdminModeInterface()

        ' Clearing and re-adding the pages fixes their order and drops any page that a previous
        ' mode left in place. Admin mode gets all six pages, including TabEditConfig.
        tabProvisioningControl.TabPages.Clear()

        tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
        tabProvisioningControl.TabPages.Add(TabEditConfig)
        tabProvisioningControl.TabPages.Add(tabLoadFirmware)
        tabProvisioningControl.TabPages.Add(tabMonitor)
        tabProvisioningControl.TabPages.Add(tabAdminConfig)
        tabProvisioningControl.TabPages.Add(tabPrintLog)

        tabProvisioningControl.Refresh()

        ' Only admin mode shows the new-master-file and option-66 generator items. The handset
        ' generator item is hidden in all three modes.
        NewMasterFileToolStripMenuItem.Visible = True
        UserSettingsExcelGeneratorToolStripMenuItem.Visible = True
        ConfigFileGeneratorOption66ToolStripMenuItem.Visible = True
        ConfigFileGeneratorToolStripMenuItem.Visible = True
        HandsetConfigFileGeneratorToolStripMenuItem.Visible = False
        SyslogServerToolStripMenuItem.Visible = True

        ' The combo items are rebuilt so that index 0 is Full Report and index 1 is Fault Report,
        ' the positions ScheduleScanSettingLoad selects by.
        cboTextReportContentFormat.Items.Clear()
        cboTextReportContentFormat.Items.Add("Full Report")
        cboTextReportContentFormat.Items.Add("Fault Report")
        cboTextReportContentFormat.SelectedIndex = 0
        cboTextReportContentFormat.Text = "Full Report"

        ' The unit order minutes, hours, days must match the index tests in TranslateTimeAsMinutes
        ' (0, 1 and 2). Rebuilding the items also resets the selection to minutes.
        cboTimeRangeUnit.Items.Clear()
        cboTimeRangeUnit.Items.Add("minutes")
        cboTimeRangeUnit.Items.Add("hours")
        cboTimeRangeUnit.Items.Add("days")
        cboTimeRangeUnit.SelectedIndex = 0
        cboTimeRangeUnit.Text = "minutes"

    End Sub

    Private Sub EngineerModeInterface()

        ' TabEditConfig is added only when g_bConfigSingleParamMode is True. Otherwise the other
        ' five pages are added in the same order.
        If g_bConfigSingleParamMode = True Then

            tabProvisioningControl.TabPages.Clear()

            tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
            tabProvisioningControl.TabPages.Add(TabEditConfig)
            tabProvisioningControl.TabPages.Add(tabLoadFirmware)
            tabProvisioningControl.TabPages.Add(tabMonitor)
            tabProvisioningControl.TabPages.Add(tabAdminConfig)
            tabProvisioningControl.TabPages.Add(tabPrintLog)

        Else

            tabProvisioningControl.TabPages.Clear()

            tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
            tabProvisioningControl.TabPages.Add(tabLoadFirmware)
            tabProvisioningControl.TabPages.Add(tabMonitor)
            tabProvisioningControl.TabPages.Add(tabAdminConfig)
            tabProvisioningControl.TabPages.Add(tabPrintLog)

        End If

        tabProvisioningControl.Refresh()

        ' Engineer mode hides the new-master-file and option-66 items and leaves the other
        ' generator and syslog items visible.
        NewMasterFileToolStripMenuItem.Visible = False
        UserSettingsExcelGeneratorToolStripMenuItem.Visible = True
        ConfigFileGeneratorOption66ToolStripMenuItem.Visible = False
        ConfigFileGeneratorToolStripMenuItem.Visible = True
        HandsetConfigFileGeneratorToolStripMenuItem.Visible = False
        SyslogServerToolStripMenuItem.Visible = True

        cboTextReportContentFormat.Items.Clear()
        cboTextReportContentFormat.Items.Add("Full Report")
        cboTextReportContentFormat.Items.Add("Fault Report")
        cboTextReportContentFormat.SelectedIndex = 0
        cboTextReportContentFormat.Text = "Full Report"

        cboTimeRangeUnit.Items.Clear()
        cboTimeRangeUnit.Items.Add("minutes")
        cboTimeRangeUnit.Items.Add("hours")
        cboTimeRangeUnit.Items.Add("days")
        cboTimeRangeUnit.SelectedIndex = 0
        cboTimeRangeUnit.Text = "minutes"

    End Sub

    ''' <summary>
    ''' The shown tab, menu and combo setup is the same as in EngineerModeInterface, with
    ''' TabEditConfig again depending on g_bConfigSingleParamMode.
    ''' </summary>
    Private Sub UserModeInterface()

        If g_bConfigSingleParamMode = True Then

            tabProvisioningControl.TabPages.Clear()

            tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
            tabProvisioningControl.TabPages.Add(TabEditConfig)
            tabProvisioningControl.TabPages.Add(tabLoadFirmware)
            tabProvisioningControl.TabPages.Add(tabMonitor)
            tabProvisioningControl.TabPages.Add(tabAdminConfig)
            tabProvisioningControl.TabPages.Add(tabPrintLog)

        Else

            tabProvisioningControl.TabPages.Clear()

            tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
            tabProvisioningControl.TabPages.Add(tabLoadFirmware)
            tabProvisioningControl.TabPages.Add(tabMonitor)
            tabProvisioningControl.TabPages.Add(tabAdminConfig)
            tabProvisioningControl.TabPages.Add(tabPrintLog)

        End If

        tabProvisioningControl.Refresh()

        NewMasterFileToolStripMenuItem.Visible = False
        UserSettingsExcelGeneratorToolStripMenuItem.Visible = True
        ConfigFileGeneratorOption66ToolStripMenuItem.Visible = False
        ConfigFileGeneratorToolStripMenuItem.Visible = True
        HandsetConfigFileGeneratorToolStripMenuItem.Visible = False
        SyslogServerToolStripMenuItem.Visible = True

        cboTextReportContentFormat.Items.Clear()
        cboTextReportContentFormat.Items.Add("Full Report")
        cboTextReportContentFormat.Items.Add("Fault Report")
        cboTextReportContentFormat.SelectedIndex = 0
        cboTextReportContentFormat.Text = "Full Report"

        cboTimeRangeUnit.Items.Clear()
        cboTimeRangeUnit.Items.Add("minutes")
        cboTimeRangeUnit.Items.Add("hours")
        cboTimeRangeUnit.Items.Add("days")
        cboTimeRangeUnit.SelectedIndex = 0
        cboTimeRangeUnit.Text = "minutes"

    End Sub

    ''' <summary>
    ''' Only a False argument has an effect. It relabels cmdRefreshSipStatusGrid to "Stop", disables
    ''' the IP, config, firmware, schedule, pcap, log, device-list and search controls, makes the
    ''' related text boxes read-only, and disables the menu items, including Exit. A True argument
    ''' leaves every control as it is.
    ''' </summary>
    Public Sub RefreshButtonEnable(bEnable As Boolean)

        If bEnable = False Then
            cmdRefreshSipStatusGrid.Text = "Stop"

            '' 1. BUTTON SET
            cmdAddSingleIp.Enabled = False
            cmdAddRangeIp.Enabled = False
            cmdClearIpRange.Enabled = False

            cmdLoadCfgFile.Enabled = False
            cmdImportLsSeriesSingleCfgFile.Enabled = False
            cmdLoadCfgFolder.Enabled = False
            cmdLoadSingleCfgFile.Enabled = False
            chkNeedPhoneCfgFile.Enabled = False
            optPushConfigFileSetSelect.Enabled = False
            optPushConfigFileSingleSelect.Enabled = False
            chkEnableCtmClPushConfig.Enabled = False
            chkEnableLsPushConfig.Enabled = False
            chkPushCfgByMac.Enabled = False
            cmdWriteCfg.Enabled = False
            cmdImportLsSeriesSingleCfg.Enabled = False
            cmdEditCfgParam.Enabled = False
            chkEnableCtmClSeriesFirmwareUpdate.Enabled = False
            chkEnableCtmClPwdChange.Enabled = False
            chkEnableLsSeriesPwdChange.Enabled = False
            chkEnableLsSeriesFirmwareUpdate.Enabled = False
            chkEnableLsSeriesHsFirmwareUpdate.Enabled = False
            chkEnableLsSeriesDskFirmwareUpdate.Enabled = False
            chkEnableLsSeriesRemoteMOH.Enabled = False
            cmdLoadFirmware.Enabled = False
            chkScanMasterConfigFileNeed.Enabled = False
            chkMonitorHsDetection.Enabled = False
            cmdManualScanNow.Enabled = False
            cmdScheduleSet.Enabled = False
            cmdScheduleStop.Enabled = False
            cmdDeviceReboot.Enabled = False
            cmdDeviceDeleteAllHs.Enabled = False
            cmdHandsetStatus.Enabled = False
            cmdStartChangeAllPwd_temp.Enabled = False
            cmdStartChangeAllPwd.Enabled = False
            cmdPcapUpdate.Enabled = False
            cmdPrintLogUpdate.Enabled = False
            cmdPrintLogDebugUpdate.Enabled = False

            lblTextReportContentFormat.Enabled = False
            cboTextReportContentFormat.Enabled = False
            chkEnableEmailAlert.Enabled = False
            txtTimeSlot.Enabled = False
            cboTimeRangeUnit.Enabled = False
            lblTimeSlotRange.Enabled = False
            lblTimeSlot.Enabled = False
            lblScheduleScanStartTime.Enabled = False
            lblStartTimeSample.Enabled = False
            txtScheduleScanStartTime.Enabled = False

            chkPcapEnable.Enabled = False

            ' The server and mask boxes are made read-only instead of disabled, so their contents
            ' stay readable while edits are blocked.
            txtPcapTftpServerIP.ReadOnly = True
            chkPcapPacketsInclude.Enabled = False
            optPcapStart.Enabled = False
            optPcapStop.Enabled = False

            chkPrintLogEnable.Enabled = False
            cboPrintLevel.Enabled = False
            txtPrintModulesMask.ReadOnly = True

            txtSyslogServerIP.ReadOnly = True
            chkLsSeriesSyslogEnable.Enabled = False
            cboLsSeriesLogLevel.Enabled = False
            txtLsSeriesSyslogServerIP.ReadOnly = True
            txtLsSeriesSyslogServerPort.ReadOnly = True

            ExitToolStripMenuItem.Enabled = False
            NewMasterFileToolStripMenuItem.Enabled = False
            ConfigFileGeneratorOption66ToolStripMenuItem.Enabled = False
            ConfigFileGeneratorToolStripMenuItem.Enabled = False
            mnuSearch.Enabled = False
            UserSettingsExcelGeneratorToolStripMenuItem.Enabled = False
            SyslogServerToolStripMenuItem.Enabled = False
            HandsetConfigFileGeneratorToolStripMenuItem.Enabled = False
            LoginAdminPasswordToolStripMenuItem.Enabled = False
            SettingsToolStripMenuItem.Enabled = False

            cmdChangeAdminPwd.Enabled = False

            cmdClearDeviceList.Enabled = False
            cmdRefreshSelected.Enabled = False
            cmdRemoveSelected.Enabled = False

            cmdSearch.Enabled = False

            ' The status strip text is the only feedback this method gives while the controls are
            ' locked.
            objStripStatusLabel.Text = "Finding devices ... please wait"
        End If

    End Sub

    ''' <summary>
    ''' Switches the schedule panel between an editable idle state (True) and a locked running state
    ''' (False). The set and stop buttons trade places using the four g_iStartAndStopScheduleScan
    ''' position globals. In either state the visible button sits at the show position and the
    ''' hidden one sits at the hide position.
    ''' </summary>
    Public Sub StartScheduleScanButtonEnable(bEnable As Boolean)

        If bEnable = True Then

            '' 1. BUTTON SET
            chkScanMasterConfigFileNeed.Enabled = True
            chkMonitorHsDetection.Enabled = True
            cmdManualScanNow.Enabled = True
            ' cmdScheduleSet is enabled only on this path. On the False path it is hidden and
            ' moved, and its Enabled value is left unchanged.
            cmdScheduleSet.Enabled = True

            ' The start-time and email boxes switch between editable and read-only, and the
            ' time-slot and report controls switch between enabled and disabled.
            txtScheduleScanStartTime.ReadOnly = False

            txtEmailSmptServer.ReadOnly = False
            txtEmailSmtpPort.ReadOnly = False
            txtEmailUserName.ReadOnly = False
            txtEmailUserMailAddress.ReadOnly = False
            txtEmailPwd.ReadOnly = False
            txtEmailRecipientMailAddress.ReadOnly = False

            lblTextReportContentFormat.Enabled = True
            cboTextReportContentFormat.Enabled = True
            chkEnableEmailAlert.Enabled = True
            txtTimeSlot.Enabled = True
            cboTimeRangeUnit.Enabled = True
            lblTimeSlotRange.Enabled = True
            lblTimeSlot.Enabled = True
            lblScheduleScanStartTime.Enabled = True
            lblStartTimeSample.Enabled = True
            txtScheduleScanStartTime.Enabled = True

            cmdScheduleSet.Visible = True
            cmdScheduleSet.Location = New Point(g_iStartAndStopScheduleScanShowButtonXPos, g_iStartAndStopScheduleScanShowButtonYPos)

            cmdScheduleStop.Visible = False
            cmdScheduleStop.Location = New Point(g_iStartAndStopScheduleScanHideButtonXPos, g_iStartAndStopScheduleScanHideButtonYPos)

            ' In the idle state the progress label is hidden, so the next-start text does not
            ' show.
            lblProgressShow.Visible = False

        Else

            '' 1. BUTTON SET
            chkScanMasterConfigFileNeed.Enabled = False
            chkMonitorHsDetection.Enabled = False
            cmdManualScanNow.Enabled = False

            ' While a schedule runs, the start time and email settings are made read-only so they
            ' cannot be edited mid-run.
            txtScheduleScanStartTime.ReadOnly = True

            txtEmailSmptServer.ReadOnly = True
            txtEmailSmtpPort.ReadOnly = True
            txtEmailUserName.ReadOnly = True
            txtEmailUserMailAddress.ReadOnly = True
            txtEmailPwd.ReadOnly = True
            txtEmailRecipientMailAddress.ReadOnly = True

            lblTextReportContentFormat.Enabled = False
            cboTextReportContentFormat.Enabled = False
            chkEnableEmailAlert.Enabled = False
            txtTimeSlot.Enabled = False
            cboTimeRangeUnit.Enabled = False
            lblTimeSlotRange.Enabled = False
            lblTimeSlot.Enabled = False
            lblScheduleScanStartTime.Enabled = False
            lblStartTimeSample.Enabled = False
            txtScheduleScanStartTime.Enabled = False

            cmdScheduleSet.Visible = False
            cmdScheduleSet.Location = New Point(g_iStartAndStopScheduleScanHideButtonXPos, g_iStartAndStopScheduleScanHideButtonYPos)

            cmdScheduleStop.Visible = True
            cmdScheduleStop.Location = New Point(g_iStartAndStopScheduleScanShowButtonXPos, g_iStartAndStopScheduleScanShowButtonYPos)

            lblProgressShow.Visible = True

            ' The label is built from g_szStartTime when this branch runs, so that global must
            ' already hold the next start time. ScheduleScanSettingLoad sets it before calling
            ' here.
            lblProgressShow.Text = "Next scan start time: " + g_szStartTime

        End If

    End Sub

    '##########################################
    '## LOAD SCHEDULE SCAN SETTING - MAIN MMI END
    '##########################################

End Class
