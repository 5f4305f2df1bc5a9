' Locks the main form's controls during long operations and prepares its settings and IP range
' inputs. ButtonEnable first disables or locks the controls shared by all operations. It then uses
' an iStation code to relabel the running operation's button "Stop" and disable the other
' operation buttons; InitRefreshGUI does a similar reset before a device refresh.
' UpdateSHPToolIniFileParamsIfMissing adds default values for absent keys to the settings file at
' g_szShpToolFilePath, and ReadSHPToolIniFile reads chosen keys from such a file back into an
' array. IpFormatCheck validates dotted IPv4 text, AddIpToDataGrid records a start/end pair in
' dgvShowIpRange and dgvMonitorIpRange without duplicates, and ReturnIpElement expands a pair into
' single addresses.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.OleDb
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing
Imports System.Drawing.Printing
Imports System.Web

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Locks the form while one long-running operation is in progress. Controls shared by every
    ''' operation are disabled or made read-only first. Then iStation picks the operation: in most
    ''' branches that operation's own button is relabelled "Stop" and keeps its current Enabled
    ''' state, while the other operation buttons are disabled. Only the False case is handled here,
    ''' so calling with True changes no control. An iStation outside 0 to 10 gets the shared
    ''' lockdown only.
    ''' </summary>
    Public Sub ButtonEnable(ByVal bEnable As Boolean, ByVal iStation As Integer)
        If bEnable = False Then
            '***********Voice System SIP/CTM/CL Web Function button Start***********
            cmdAddSingleIp.Enabled = False
            cmdAddRangeIp.Enabled = False
            cmdClearIpRange.Enabled = False
            cmdRefreshSipStatusGrid.Enabled = False
            cmdLoadCfgFile.Enabled = False
            cmdImportLsSeriesSingleCfgFile.Enabled = False
            cmdLoadCfgFolder.Enabled = False
            cmdLoadSingleCfgFile.Enabled = False
            cmdLoadLsSeriesSingleCfgFile.Enabled = False
            chkEnableHsMenuConfig.Enabled = False
            chkNeedPhoneCfgFile.Enabled = False
            chkEnableCtmClPushConfig.Enabled = False
            chkEnableLsPushConfig.Enabled = False
            optPushConfigFileSetSelect.Enabled = False
            optPushConfigFileSingleSelect.Enabled = False
            chkPushCfgByMac.Enabled = False
            chkEnableCtmClSeriesFirmwareUpdate.Enabled = False
            chkEnableCtmClPwdChange.Enabled = False
            chkEnableLsSeriesPwdChange.Enabled = False
            chkEnableLsSeriesFirmwareUpdate.Enabled = False
            chkEnableLsSeriesHsFirmwareUpdate.Enabled = False
            chkEnableLsSeriesDskFirmwareUpdate.Enabled = False
            chkEnableLsSeriesRemoteMOH.Enabled = False
            chkScanMasterConfigFileNeed.Enabled = False
            chkMonitorHsDetection.Enabled = False
            cmdManualScanNow.Enabled = False
            cmdScheduleSet.Enabled = False

            ' Text boxes are made read-only rather than disabled, so their contents stay visible
            ' and selectable but cannot be edited while the operation runs.
            txtAddSingleIp.ReadOnly = True
            txtAddStartIp.ReadOnly = True
            txtAddEndIp.ReadOnly = True
            txtLoadCfgFilePath.ReadOnly = True
            txtLoadCfgFolderPath.ReadOnly = True
            txtLoadSingleCfgFilePath.ReadOnly = True
            txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
            txtUpdateCfgName.ReadOnly = True
            txtUpdateCfgField.ReadOnly = True
            txtUpdateCfgParam.ReadOnly = True
            txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True
            txtScheduleScanStartTime.ReadOnly = True
            txtEmailSmptServer.ReadOnly = True
            txtEmailSmtpPort.ReadOnly = True
            txtEmailUserName.ReadOnly = True
            txtEmailUserMailAddress.ReadOnly = True
            txtEmailPwd.ReadOnly = True
            txtEmailRecipientMailAddress.ReadOnly = True

            txtFirstPwd.ReadOnly = True
            txtSecondPwd.ReadOnly = True
            txtLsSeriesOldPwd.ReadOnly = True
            txtLsSeriesNewPwd.ReadOnly = True
            txtLsSeriesConfirmPwd.ReadOnly = True

            ' Report, e-mail alert and schedule settings; txtScheduleScanStartTime ends up both
            ' read-only (set above) and disabled.
            lblTextReportContentFormat.Enabled = False
            cboTextReportContentFormat.Enabled = False
            chkEnableEmailAlert.Enabled = False
            chkRequireSsl.Enabled = False
            chkFailSetAlertOnly.Enabled = False
            txtTimeSlot.Enabled = False
            cboTimeRangeUnit.Enabled = False
            lblTimeSlotRange.Enabled = False
            lblTimeSlot.Enabled = False
            lblScheduleScanStartTime.Enabled = False
            lblStartTimeSample.Enabled = False
            txtScheduleScanStartTime.Enabled = False

            ' Capture, print-log and syslog settings follow the same pattern: check boxes, option
            ' buttons and combo boxes are disabled, and text boxes are made read-only.
            chkPcapEnable.Enabled = False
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

            '***********File Menu Start********** 
            ExitToolStripMenuItem.Enabled = False
            '***********File Menu End********** 

            '***********Option Menu Start********** 
            NewMasterFileToolStripMenuItem.Enabled = False

            ConfigFileGeneratorOption66ToolStripMenuItem.Enabled = False
            ConfigFileGeneratorToolStripMenuItem.Enabled = False
            mnuSearch.Enabled = False
            UserSettingsExcelGeneratorToolStripMenuItem.Enabled = False
            SyslogServerToolStripMenuItem.Enabled = False
            HandsetConfigFileGeneratorToolStripMenuItem.Enabled = False

            LoginAdminPasswordToolStripMenuItem.Enabled = False
            SettingsToolStripMenuItem.Enabled = False
            '********Option Menu End********** 

            '***********Button Start********** 
            cmdChangeAdminPwd.Enabled = False
            cmdClearDeviceList.Enabled = False
            cmdRefreshSelected.Enabled = False
            cmdRemoveSelected.Enabled = False
            cmdSearch.Enabled = False
            '************Button End********** 

            '***********Monitor Start********** 
            chkMonitorIPRange.Enabled = False
            ' The monitor grid is disabled together with its check box, whereas dgvShowIpRange is
            ' disabled only in the iStation = 1 branch.
            dgvMonitorIpRange.Enabled = False

            '***********Monitor End********** 

            '***********Start********** 
            If iStation = 0 Then ' Program is current mode 1: Apply user configuration changes
                ' Worked case: iStation = 0 turns cmdWriteCfg into the "Stop" button and disables
                ' every other operation button from the LS series import through the print-log
                ' debug update. cmdWriteCfg itself is not disabled, so it stays clickable if it
                ' was enabled before.
                cmdWriteCfg.Text = "Stop"

                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 1 Then ' Program is current mode 2: LS series update single Ip configuration
                ' Same pattern, with cmdImportLsSeriesSingleCfg as the Stop button.
                cmdImportLsSeriesSingleCfg.Text = "Stop"
                cmdWriteCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

                ' Unlike the other branches, this one also disables the IP range grid.
                dgvShowIpRange.Enabled = False

            ElseIf iStation = 2 Then ' Program is current mode 3: Apply user configuration changes
                cmdEditCfgParam.Text = "Stop"
                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False
                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False
            ElseIf iStation = 3 Then ' Program is current mode Firmware update
                cmdLoadFirmware.Text = "Stop"
                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                ' Only the firmware branch writes a progress message to the status strip.
                objStripStatusLabel.Text = "Updating firmware ... please wait"
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 4 Then ' Program is current mode Executing web scanning function request
                ' The web scan branch clears and hides the previous scan's timestamp and unit
                ' count labels and shows an in-progress label instead. cmdScheduleStop is not
                ' touched in this branch, unlike most others.
                lblScheduleScanTimestand.Visible = False
                lblScheduleScanTimestand.Text = ""
                lblOnlineUnitNum.Visible = False
                lblOnlineUnitNum.Text = ""
                lblLostUnitNum.Visible = False
                lblLostUnitNum.Text = ""
                lblProgressShow.Visible = True
                lblProgressShow.Text = "In progress ..."

                cmdWriteCfg.Enabled = False

                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False

                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                ' Here the "Stop" caption goes on the report-folder button instead of on the
                ' button of the operation itself.
                cmdOpenReportFolderAndStop.Text = "Stop"

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 5 Then ' Program is current mode Scan config file
                ' The config scan and admin password branches set no "Stop" caption. This branch
                ' also leaves cmdDeviceReboot, cmdDeviceDeleteAllHs and cmdHandsetStatus as they
                ' were.
                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False

                cmdScheduleStop.Enabled = False

                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 6 Then ' Program is current mode Change admin password
                ' cmdStartChangeAllPwd_temp is not touched in this branch.
                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdPcapUpdate.Enabled = False

                cmdStartChangeAllPwd.Enabled = False
                cmdPrintLogUpdate.Enabled = False

                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 7 Then ' Program is current mode change password
                cmdStartChangeAllPwd.Text = "Stop"

                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 8 Then ' Program is current mode Printlog update
                ' Branches 8, 9 and 10 each relabel their own update button and disable the other
                ' two of the pcap/print-log/print-log-debug buttons, together with the remaining
                ' operation buttons.
                cmdPrintLogUpdate.Text = "Stop"

                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPcapUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            ElseIf iStation = 9 Then ' Program is current mode Printlog debug update
                cmdPrintLogDebugUpdate.Text = "Stop"

                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False

                cmdStartChangeAllPwd.Enabled = False
                cmdPcapUpdate.Enabled = False
                cmdPrintLogUpdate.Enabled = False

            ElseIf iStation = 10 Then ' Program is current mode Pcap update
                cmdPcapUpdate.Text = "Stop"

                cmdWriteCfg.Enabled = False
                cmdImportLsSeriesSingleCfg.Enabled = False
                cmdEditCfgParam.Enabled = False
                cmdLoadFirmware.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdScheduleStop.Enabled = False
                cmdStartChangeAllPwd_temp.Enabled = False
                cmdStartChangeAllPwd.Enabled = False

                cmdPrintLogUpdate.Enabled = False
                cmdPrintLogDebugUpdate.Enabled = False

            End If

        End If
    End Sub


    ''' <summary>
    ''' Prepares the form for a device refresh. g_bStopRequest is reset to False before anything
    ''' else, so a value left from an earlier run does not carry into this one. The refresh buttons
    ''' and the IP range grid are then disabled, and the count label is filled in.
    ''' </summary>
    Private Sub InitRefreshGUI()
        g_bStopRequest = False
        RefreshButtonEnable(False)
        dgvShowIpRange.Enabled = False

        ' Worked case: a dgvSipPhone with 12 rows gives "12 unit(s)". Rows.Count includes the
        ' blank new-row entry when the grid allows users to add rows.
        lblScannedDeviceCount.Text = dgvSipPhone.Rows.Count.ToString & " unit(s)"

    End Sub

    ''' <summary>
    ''' Writes a default for each listed setting key that is absent from the file at
    ''' g_szShpToolFilePath. Each key is checked on its own, so a value already present is never
    ''' overwritten. For example, a file holding ConcurrentThread=10 keeps 10, while a missing
    ''' PingMillisecondsTimeout receives "4000". A new setting is supported by adding another
    ''' check-and-save pair.
    ''' </summary>
    Public Sub UpdateSHPToolIniFileParamsIfMissing()

        ' Every default is written as a string, including the numeric ones.
        If CheckSettingsParamExist(g_szShpToolFilePath, "ConcurrentThread") = False Then
            SaveFileSetting(g_szShpToolFilePath, "ConcurrentThread", "20")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "FirmwareAutoMode") = False Then
            SaveFileSetting(g_szShpToolFilePath, "FirmwareAutoMode", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "EnableFirmware3600TftpMode") = False Then
            SaveFileSetting(g_szShpToolFilePath, "EnableFirmware3600TftpMode", "0")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "LoginDeviceMethod") = False Then
            SaveFileSetting(g_szShpToolFilePath, "LoginDeviceMethod", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "CompareDownloadImageMode") = False Then
            SaveFileSetting(g_szShpToolFilePath, "CompareDownloadImageMode", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "PingMillisecondsTimeout") = False Then
            SaveFileSetting(g_szShpToolFilePath, "PingMillisecondsTimeout", "4000")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "TelnetLoginMillisecondsTimeout") = False Then
            SaveFileSetting(g_szShpToolFilePath, "TelnetLoginMillisecondsTimeout", "15000")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "WebPageLoginMillisecondsTimeout") = False Then
            SaveFileSetting(g_szShpToolFilePath, "WebPageLoginMillisecondsTimeout", "100000")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "WebRequestMillisecondsTimeout") = False Then
            SaveFileSetting(g_szShpToolFilePath, "WebRequestMillisecondsTimeout", "100000")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "WebFileUploadMillisecondsTimeout") = False Then
            SaveFileSetting(g_szShpToolFilePath, "WebFileUploadMillisecondsTimeout", "1200000")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "WebRequestReTry") = False Then
            SaveFileSetting(g_szShpToolFilePath, "WebRequestReTry", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "ConcurrentThreadForUpload") = False Then
            SaveFileSetting(g_szShpToolFilePath, "ConcurrentThreadForUpload", "8")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "WebScanDeviceApproach") = False Then
            SaveFileSetting(g_szShpToolFilePath, "WebScanDeviceApproach", "0")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "ModelsForAdminLogin") = False Then
            SaveFileSetting(g_szShpToolFilePath, "ModelsForAdminLogin", "")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "RebootBeforeUpload") = False Then
            SaveFileSetting(g_szShpToolFilePath, "RebootBeforeUpload", "0")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "MonitorScanByMac") = False Then
            SaveFileSetting(g_szShpToolFilePath, "MonitorScanByMac", "0")
        End If

        ' The Grid* keys default to "1", except GridShowSyslog and GridShowSeries, which default
        ' to "0".
        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowRoomNumber") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowRoomNumber", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowLine1Ext") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowLine1Ext", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowLine2Ext") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowLine2Ext", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowMacAddress") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowMacAddress", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowIPAddress") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowIPAddress", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowStatus") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowStatus", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowBsFirmware") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowBsFirmware", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowModel") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowModel", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowSerialNumber") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowSerialNumber", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowFrequencyBand") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowFrequencyBand", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowConfig") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowConfig", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs1Firmware") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs1Firmware", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs2Firmware") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs2Firmware", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs3Firmware") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs3Firmware", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs4Firmware") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs4Firmware", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowSyslog") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowSyslog", "0")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowOperationHistory") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowOperationHistory", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowTimestamp") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowTimestamp", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowSeries") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowSeries", "0")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHttps") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHttps", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs1Android") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs1Android", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs2Android") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs2Android", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs3Android") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs3Android", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowHs4Android") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowHs4Android", "1")
        End If

        If CheckSettingsParamExist(g_szShpToolFilePath, "GridShowRemoteMoh") = False Then
            SaveFileSetting(g_szShpToolFilePath, "GridShowRemoteMoh", "1")
        End If


    End Sub

    ''' <summary>
    ''' Reads the values of the named fields from a key=value settings file into aszParams, in the
    ''' same order as aszFieldName. A dictionary pre-filled with "" for each field collects the
    ''' values, so a field absent from the file comes back as "". Returns ReadShpInitFileFail if any
    ''' field name is empty and ToolInitFileNotExisted if the file is missing; in both cases
    ''' aszParams is left as passed in. On success the result keeps the enum's default value, zero.
    ''' </summary>
    Public Function ReadSHPToolIniFile(ByVal szFilePath As String, ByVal aszFieldName() As String, ByRef aszParams() As String) As ErrorCode
        Dim szRetError As ErrorCode
        Dim szLine As String
        Dim aszIniConfigFile() As String
        Dim iCount, iTotalFieldCount As Integer
        Dim bCorrectParamFlag As Boolean = True
        Dim objDictionary As New System.Collections.Generic.Dictionary(Of String, String)


        '*****************Get configuration Field********************* 
        iTotalFieldCount = aszFieldName.Length - 1
        ' Dictionary.Add throws ArgumentException if the same field name appears twice in
        ' aszFieldName. An empty name stops the loop and makes the whole call fail before the file
        ' is opened.
        For iCount = 0 To iTotalFieldCount
            If aszFieldName(iCount) <> "" Then
                objDictionary.Add(aszFieldName(iCount), "")
            Else
                bCorrectParamFlag = False
                Exit For
            End If
        Next
        '*****************Get configuration Field********************* 

        '*****************Get configuration value********************* 
        If bCorrectParamFlag = True Then
            If CheckFileExist(szFilePath) = True Then
                Dim objSR As StreamReader = New StreamReader(szFilePath)
                While Not objSR.EndOfStream
                    szLine = objSR.ReadLine()
                    ' InStr returns a 1-based position or 0, and comparing it with False compares
                    ' it with 0. A line is therefore used only if it has no ";" anywhere and has
                    ' at least one "=". So "; comment" and "a=1;b" are skipped, while
                    ' "ConcurrentThread=20" is used.
                    If (InStr(szLine, ";") = False And InStr(szLine, "=") > False) Then
                        ' Split cuts at every "=" and only the first two parts are used, so
                        ' "Key=a=b" gives the value "a". Key and value are not trimmed, so "Key =
                        ' 5" has the key "Key " and matches no field.
                        aszIniConfigFile = szLine.Split("=")
                        For iCount = 0 To aszFieldName.Length - 1
                            ' Matching is exact and case-sensitive, and if a key occurs on several
                            ' lines the last one wins.
                            If aszIniConfigFile(0) = aszFieldName(iCount) Then
                                objDictionary.Item(aszFieldName(iCount)) = aszIniConfigFile(1)
                            End If
                        Next
                    End If
                End While
                objSR.Close()
                objSR.Dispose()

                ' ReDim replaces aszParams with a new array sized to the field list. With an empty
                ' aszFieldName the file is still read and aszParams becomes an empty array.
                ReDim aszParams(aszFieldName.Length - 1)
                For iCount = 0 To aszFieldName.Length - 1
                    aszParams(iCount) = objDictionary.Item(aszFieldName(iCount))
                Next
            Else
                szRetError = ErrorCode.ToolInitFileNotExisted
            End If
        Else
            szRetError = ErrorCode.ReadShpInitFileFail
        End If
        '*****************Get configuration Value********************* 

        Return szRetError
    End Function
    ''' <summary>
    ''' Records an IP range in both the range grid and the monitor grid, skipping any grid that
    ''' already holds a row with the same start and end. The two checks are independent, so a range
    ''' present in only one grid is still added to the other. Column 0 holds the start address and
    ''' column 1 the end.
    ''' </summary>
    Private Sub AddIpToDataGrid(ByVal szStartIp As String, ByVal szEndIp As String, ByVal bMonitorRowIsSelected As Boolean)
        Dim bMonitorNotExistFlag As Boolean = True
        Dim bRangeNotExistFlag As Boolean = True
        For iCount = 0 To dgvShowIpRange.Rows.Count - 1
            If szStartIp = dgvShowIpRange.Item(0, iCount).Value And szEndIp = dgvShowIpRange.Item(1, iCount).Value Then
                bRangeNotExistFlag = False
                Exit For
            End If
        Next


        For iCount1 = 0 To dgvMonitorIpRange.Rows.Count - 1
            If szStartIp = dgvMonitorIpRange.Item(0, iCount1).Value And szEndIp = dgvMonitorIpRange.Item(1, iCount1).Value Then
                bMonitorNotExistFlag = False
                Exit For
            End If
        Next

        If bRangeNotExistFlag = True Then
            dgvShowIpRange.Rows.Add(szStartIp, szEndIp)
            ' ClearSelection leaves no row highlighted in the range grid after the add.
            dgvShowIpRange.ClearSelection()
        End If

        If bMonitorNotExistFlag = True Then
            dgvMonitorIpRange.Rows.Add(szStartIp, szEndIp)
            ' In the monitor grid, bMonitorRowIsSelected sets the selection of the row at the last
            ' index.
            If bMonitorRowIsSelected = True Then
                dgvMonitorIpRange.Rows(dgvMonitorIpRange.Rows.Count - 1).Selected = True
            Else
                dgvMonitorIpRange.Rows(dgvMonitorIpRange.Rows.Count - 1).Selected = False
            End If

        End If
    End Sub

    Private Function IpFormatCheck(ByVal szIp As String) As Boolean
        Dim aszTemp() As String
        Dim szDigit As String
        Dim iCount As Integer
        Dim bRetStatus As Boolean
        aszTemp = szIp.Split(".")
        '****************************To check is that ip format is xxx.xxx.xxx.xxx
        If aszTemp.Length = 4 Then
            For iCount = 0 To aszTemp.Length - 1
                If aszTemp(iCount) = "" Then
                    bRetStatus = False
                    Return bRetStatus
                End If
            Next
            If aszTemp(0) = "0" Or aszTemp(3) = "0" Then
                bRetStatus = False
            Else
                ' Dots are removed so that every remaining character can be checked against the
                ' ASCII digit codes 48 to 57, which refuses signs, spaces and letters. szIp is
                ' ByVal, so the caller's string is unchanged.
                szIp = szIp.Replace(".", "")
                For iCount = 0 To szIp.Length - 1
                    szDigit = szIp.Substring(iCount, 1)
                    If Asc(szDigit) < 48 Or Asc(szDigit) > 57 Then
                        bRetStatus = False
                        Return bRetStatus
                    End If
                Next

                ' Val reads a part of any length, so one too long for an Integer is refused too.
                If Val(aszTemp(0)) > 255 Or Val(aszTemp(1)) > 255 Or Val(aszTemp(2)) > 255 Or Val(aszTemp(3)) > 255 Then
                    bRetStatus = False
                Else
                    bRetStatus = True
                End If
            End If

        Else
            bRetStatus = False
        End If

        Return bRetStatus
    End Function

    Public Sub ReturnIpElement(ByVal szStartIp As String, ByVal szEndIp As String, ByRef aszIpElement() As String)
        '************************************************************************************
        '   Function Name:  ReturnIpElement
        '
        '   Purpose: To fetch every IP that included in the IP range (from Start IP to last IP, ex: from 10.10.10.1 to 10.10.10.254)
        '
        '   Parameters: Through by reference, it will return the IP list that included in the range
        '               (ex: szStartIp = 10.10.10.1, szEndIp = 10.10.10.4, then aszIpElement = ["10.10.10.1", "10.10.10.2", "10.10.10.3", "10.10.10.4"]
        '   *************************************************************************************

        Dim aszIpRangeElement() As String = Nothing
        Dim lStartIpInLong As Long
        Dim lEndIpInLong As Long
        Dim lLoopCount As Long
        Dim szIp As String
        Dim iCount As Integer = 0
        If szEndIp = "" Then ' If the IP range only specified 1 IP (no ending Ip), then that return Start IP directly.
            ReDim Preserve aszIpRangeElement(0)
            aszIpRangeElement(0) = szStartIp
        Else ' If the IP range have start IP and ending Ip, then that return sequence IPs (IP that included in the range)
            ' Both ends are converted to Long, and the loop counts from 0 to their difference,
            ' turning each start plus offset back into dotted form. If the end converts lower than
            ' the start, the loop does not run and aszIpElement is set to Nothing. CInt throws
            ' OverflowException when the difference exceeds Integer.MaxValue.
            lStartIpInLong = ConvertIpToLong(szStartIp)
            lEndIpInLong = ConvertIpToLong(szEndIp)
            For lLoopCount = 0 To CInt(lEndIpInLong - lStartIpInLong)
                szIp = ConvertLongToIp(lStartIpInLong + lLoopCount)
                If (szIp.Split("."))(3) <> "0" Then
                    ReDim Preserve aszIpRangeElement(iCount)
                    aszIpRangeElement(iCount) = szIp ' (1st loop) Start IP assign first, after that all sequence IP assign accordingly
                    iCount = iCount + 1 '(Current ReDim Array Element index variable)
                End If
            Next
        End If
        ' aszIpElement receives the array built here, or Nothing in the empty cases above, so a
        ' caller that indexes it must allow for Nothing.
        aszIpElement = aszIpRangeElement
    End Sub
  
End Class
