Imports System.Threading
Imports System.IO
Imports SpreadsheetLight
Imports System.Net.Sockets


Partial Public Class clsFirmwareThread

    ''' <summary>
    ''' Returns the main form to its idle state once a background job on the phones has ended.
    ''' Buttons, check boxes and menu items are enabled, input boxes lose ReadOnly, captions and the
    ''' status text are reset, and the progress indicators are hidden. It may be called from a
    ''' worker thread. Each block checks InvokeRequired on its control. If that is true, the block
    ''' passes this whole method to the UI thread through Invoke, which blocks the caller until the
    ''' UI thread has run it.
    ''' </summary>
    Private Sub DoEnableButtonGUI()

        ' Every block below follows one rule: a control is changed only in its Else branch. That
        ' way its properties are never set from a thread other than the one that created it.
        If myForm.cmdAddSingleIp.InvokeRequired Then
            ' m_delEnableButtonGUI has to stay a delegate for a Sub with no parameters.
            ' DoEnableButtonGUI is wrapped in it, and Invoke calls it with no arguments.
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdAddSingleIp.Enabled = True
        End If

        If myForm.cmdAddRangeIp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdAddRangeIp.Enabled = True
        End If

        If myForm.cmdClearIpRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdClearIpRange.Enabled = True
        End If

        If myForm.cmdRefreshSipStatusGrid.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdRefreshSipStatusGrid.Enabled = True
        End If

        If myForm.cmdLoadCfgFile.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdLoadCfgFile.Enabled = True
        End If

        If myForm.cmdImportLsSeriesSingleCfgFile.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdImportLsSeriesSingleCfgFile.Enabled = True
        End If

        If myForm.chkNeedPhoneCfgFile.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkNeedPhoneCfgFile.Enabled = True
        End If

        If myForm.chkEnableCtmClPushConfig.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableCtmClPushConfig.Enabled = True
        End If

        If myForm.chkEnableLsPushConfig.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsPushConfig.Enabled = True
        End If

        If myForm.chkPushCfgByMac.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkPushCfgByMac.Enabled = True
        End If

        If myForm.cmdWriteCfg.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdWriteCfg.Enabled = True
        End If

        If myForm.cmdImportLsSeriesSingleCfg.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdImportLsSeriesSingleCfg.Enabled = True
        End If

        If myForm.cmdEditCfgParam.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdEditCfgParam.Enabled = True
        End If

        If myForm.chkEnableCtmClPwdChange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableCtmClPwdChange.Enabled = True
        End If

        If myForm.chkEnableLsSeriesPwdChange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsSeriesPwdChange.Enabled = True
        End If

        If myForm.chkEnableCtmClSeriesFirmwareUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableCtmClSeriesFirmwareUpdate.Enabled = True
        End If

        If myForm.chkEnableLsSeriesFirmwareUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsSeriesFirmwareUpdate.Enabled = True
        End If

        If myForm.chkEnableLsSeriesHsFirmwareUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsSeriesHsFirmwareUpdate.Enabled = True
        End If

        If myForm.chkEnableLsSeriesDskFirmwareUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsSeriesDskFirmwareUpdate.Enabled = True
        End If

        If myForm.chkEnableLsSeriesRemoteMOH.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableLsSeriesRemoteMOH.Enabled = True
        End If

        If myForm.cmdLoadFirmware.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            ' The caption goes back to "Update", whatever text the job gave it, before the button
            ' is enabled.
            myForm.cmdLoadFirmware.Text = "Update"
            ' The Enabled flag is set after the caption, so the button is never clickable while it
            ' still shows the job's text.
            myForm.cmdLoadFirmware.Enabled = True

        End If

        If myForm.cmdDeviceReboot.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            ' Device actions need a target row, so they are enabled only when the grid has at
            ' least one selected row. With no selection they are disabled outright rather than
            ' left in whatever state the job set.
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                ' Rows are counted in SelectedRows, so a selected cell alone does not count. The
                ' grid's selection mode decides whether clicking a cell selects its row.
                myForm.cmdDeviceReboot.Enabled = True
            Else
                myForm.cmdDeviceReboot.Enabled = False

            End If

        End If
        If myForm.cmdDeviceDeleteAllHs.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdDeviceDeleteAllHs.Enabled = True
            Else
                myForm.cmdDeviceDeleteAllHs.Enabled = False

            End If

        End If

        If myForm.cmdHandsetStatus.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdHandsetStatus.Enabled = True
            Else
                myForm.cmdHandsetStatus.Enabled = False

            End If

        End If

        If myForm.cmdStartChangeAllPwd_temp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The temp password button is reset the same way as the firmware button: its caption
            ' goes back to "Apply" and it is made clickable again.
            myForm.cmdStartChangeAllPwd_temp.Text = "Apply"
            myForm.cmdStartChangeAllPwd_temp.Enabled = True

        End If

        ' Only the caption is reset here. This method never changes the Enabled state of
        ' cmdStartChangeAllPwd, unlike the temp button above, so that state stays as other code
        ' left it.
        If myForm.cmdStartChangeAllPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdStartChangeAllPwd.Text = "Apply"

        End If

        ' Menu items are ToolStripItem objects and have no InvokeRequired of their own, so the
        ' owning MenuStripObj is asked instead.
        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Each menu item below is set in its own block. They all check MenuStripObj, but one
            ' item can be moved or removed without touching the others.
            myForm.ExitToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.NewMasterFileToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.ConfigFileGeneratorOption66ToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.mnuSearch.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.LoginAdminPasswordToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.SettingsToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.ConfigFileGeneratorToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.UserSettingsExcelGeneratorToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.HandsetConfigFileGeneratorToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            ' The Syslog Server item depends on CynorelSyslogServer.exe being in the
            ' application's startup folder. The file is checked on every call, so copying it there
            ' or removing it takes effect at the end of the next job without a restart.
            If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\CynorelSyslogServer.exe") = True Then
                ' Application.StartupPath is the folder of the running executable, not the current
                ' directory. The tool can be started from anywhere and still find the syslog
                ' server file next to it.
                myForm.SyslogServerToolStripMenuItem.Enabled = True

            Else
                myForm.SyslogServerToolStripMenuItem.Enabled = False

            End If

        End If

        ' objStripStatusLabel is a ToolStripItem, so the thread check goes through objStatusStrip,
        ' the strip that holds it.
        If myForm.objStatusStrip.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The status text reads "Done" whatever happened on each device. Per-device outcomes
            ' are shown row by row through ShowJobResult.
            myForm.objStripStatusLabel.Text = "Done"
        End If

        ' These text boxes are unlocked by clearing ReadOnly only; this method does not change
        ' their Enabled property.
        If myForm.txtAddSingleIp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtAddSingleIp.ReadOnly = False
        End If

        If myForm.txtAddStartIp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtAddStartIp.ReadOnly = False
        End If

        If myForm.txtAddEndIp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtAddEndIp.ReadOnly = False
        End If

        If myForm.txtLoadCfgFilePath.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLoadCfgFilePath.ReadOnly = False
        End If

        If myForm.txtLoadCfgFolderPath.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLoadCfgFolderPath.ReadOnly = False
        End If

        If myForm.txtLoadSingleCfgFilePath.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLoadSingleCfgFilePath.ReadOnly = False
        End If

        If myForm.txtUpdateCfgName.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtUpdateCfgName.ReadOnly = False
        End If

        If myForm.txtUpdateCfgField.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtUpdateCfgField.ReadOnly = False
        End If

        If myForm.txtUpdateCfgParam.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtUpdateCfgParam.ReadOnly = False
        End If

        If myForm.txtLoadCtmClSeriesFirmwareFilePath.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = False
        End If

        If myForm.txtFirstPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtFirstPwd.ReadOnly = False

        End If

        If myForm.txtSecondPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            myForm.txtSecondPwd.ReadOnly = False

        End If

        If myForm.txtLsSeriesOldPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            myForm.txtLsSeriesOldPwd.ReadOnly = False

        End If

        If myForm.txtLsSeriesNewPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            myForm.txtLsSeriesNewPwd.ReadOnly = False

        End If

        If myForm.txtLsSeriesConfirmPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            myForm.txtLsSeriesConfirmPwd.ReadOnly = False

        End If

        If myForm.lblFirmwareStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The stop reminders shown during firmware and config jobs are hidden, because there
            ' is no longer anything to stop.
            myForm.lblFirmwareStopRemind.Visible = False
        End If

        If myForm.lblEditCfgStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.lblEditCfgStopRemind.Visible = False
        End If

        ' The scan and schedule controls are enabled again only when no scheduled scan is active
        ' and the tool is not in the FirmwareUpgrading state. In either of those cases every
        ' control in this group is left exactly as it is.
        If g_bScheduleScanMode = False And g_iToolRunTimeStatus <> RunTimeMode.UpdateFirmware Then


            If myForm.chkScanMasterConfigFileNeed.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' The enabled flags in this group are set one control at a time. A control left
                ' out of the list stays in the state the job or the schedule left it.
                myForm.chkScanMasterConfigFileNeed.Enabled = True
            End If

            If myForm.chkMonitorHsDetection.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.chkMonitorHsDetection.Enabled = True
            End If

            If myForm.cmdManualScanNow.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.cmdManualScanNow.Enabled = True
            End If

            If myForm.cmdScheduleSet.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.cmdScheduleSet.Enabled = True
            End If

            If myForm.chkEnableEmailAlert.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.chkEnableEmailAlert.Enabled = True
            End If

            If myForm.txtTimeSlot.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' This box is both enabled and made writable. If only one of the two flags were
                ' cleared, it would still refuse typing.
                myForm.txtTimeSlot.Enabled = True
                myForm.txtTimeSlot.ReadOnly = False
            End If

            If myForm.cboTimeRangeUnit.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' Labels are enabled along with their inputs, so the whole schedule area stops
                ' looking greyed out at once.
                myForm.cboTimeRangeUnit.Enabled = True
            End If

            If myForm.lblTimeSlotRange.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblTimeSlotRange.Enabled = True
            End If

            If myForm.lblTimeSlot.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblTimeSlot.Enabled = True
            End If

            If myForm.lblTextReportContentFormat.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblTextReportContentFormat.Enabled = True
            End If

            If myForm.cboTextReportContentFormat.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.cboTextReportContentFormat.Enabled = True
            End If

            If myForm.lblScheduleScanStartTime.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblScheduleScanStartTime.Enabled = True
            End If

            If myForm.lblStartTimeSample.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblStartTimeSample.Enabled = True
            End If

            If myForm.txtScheduleScanStartTime.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' Same two flags as txtTimeSlot; both must be cleared for the start time to be
                ' editable.
                myForm.txtScheduleScanStartTime.Enabled = True
                myForm.txtScheduleScanStartTime.ReadOnly = False
            End If


        End If

        ' The email fields are unlocked in every mode, including during a scheduled scan. The
        ' email alert check box above is enabled only outside scheduled scan mode and when no
        ' firmware upgrade is running.
        If myForm.txtEmailSmptServer.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' These fields are unlocked only through ReadOnly, like the IP and path boxes above.
            myForm.txtEmailSmptServer.ReadOnly = False
        End If

        If myForm.txtEmailSmtpPort.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailSmtpPort.ReadOnly = False
        End If

        If myForm.txtEmailUserName.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailUserName.ReadOnly = False
        End If

        If myForm.txtEmailUserMailAddress.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailUserMailAddress.ReadOnly = False
        End If

        If myForm.txtEmailPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailPwd.ReadOnly = False
        End If


        If myForm.txtEmailRecipientMailAddress.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailRecipientMailAddress.ReadOnly = False
        End If

        ' In scheduled scan mode the progress label stays visible after the job; in every other
        ' mode it is hidden. The progress bar below is hidden in both cases.
        If g_bScheduleScanMode = True Then

            If myForm.lblProgressShow.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' The label stays visible, so a schedule waiting for its next run still shows its
                ' progress text after each job.
                myForm.lblProgressShow.Visible = True
            End If

        Else

            If myForm.lblProgressShow.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.lblProgressShow.Visible = False
            End If

        End If
        If myForm.oScanProgressBar.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            ' The bar is hidden in every mode, including scheduled scans. Only lblProgressShow
            ' depends on g_bScheduleScanMode.
            myForm.oScanProgressBar.Visible = False

        End If

        ' The caption is reset to "View Report Folder", whatever text the job set.
        If myForm.cmdOpenReportFolderAndStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdOpenReportFolderAndStop.Text = "View Report Folder"
            ' This button is enabled after the caption is reset, so the stop action it offers
            ' during a job is replaced before a click can reach it.
            myForm.cmdOpenReportFolderAndStop.Enabled = True
        End If

        If myForm.cmdScheduleStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The schedule stop button is enabled outside the mode check above, so a running
            ' schedule can always be stopped once a job ends.
            myForm.cmdScheduleStop.Enabled = True
        End If

        If myForm.cmdPcapUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdPcapUpdate.Enabled = True
        End If

        If myForm.chkPcapEnable.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkPcapEnable.Enabled = True
        End If

        If myForm.txtPcapTftpServerIP.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtPcapTftpServerIP.ReadOnly = False
        End If

        If myForm.chkPcapPacketsInclude.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkPcapPacketsInclude.Enabled = True
        End If

        If myForm.optPcapStart.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.optPcapStart.Enabled = True
        End If

        If myForm.optPcapStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.optPcapStop.Enabled = True
        End If

        If myForm.cmdPrintLogUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The LS syslog run shows "Stop" on this button too (ButtonEnable mode 8).
            myForm.cmdPrintLogUpdate.Text = "Update"
            ' The caption is reset before Enabled, so the button never offers "Stop" while
            ' clickable and idle.
            myForm.cmdPrintLogUpdate.Enabled = True
        End If

        If myForm.chkPrintLogEnable.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkPrintLogEnable.Enabled = True
        End If

        If myForm.cboPrintLevel.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The level list follows g_bPrintLogEnable rather than being enabled outright, so a
            ' print level can be chosen only while print logging is on.
            If g_bPrintLogEnable = True Then
                ' g_bPrintLogEnable is read on whichever thread runs this block, which is the UI
                ' thread here. It must already hold its final value before the job ends.
                myForm.cboPrintLevel.Enabled = True
            Else
                myForm.cboPrintLevel.Enabled = False
            End If

        End If

        If myForm.txtPrintModulesMask.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtPrintModulesMask.ReadOnly = False
        End If

        If myForm.txtSyslogServerIP.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Server address boxes are only made writable. Their text is left as typed, so the
            ' next job reuses it.
            myForm.txtSyslogServerIP.ReadOnly = False
        End If

        If myForm.cmdPrintLogDebugUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdPrintLogDebugUpdate.Enabled = True
        End If

        If myForm.chkLsSeriesSyslogEnable.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkLsSeriesSyslogEnable.Enabled = True
        End If

        If myForm.txtLsSeriesSyslogServerIP.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLsSeriesSyslogServerIP.ReadOnly = False


        End If

        If myForm.txtLsSeriesSyslogServerPort.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtLsSeriesSyslogServerPort.ReadOnly = False
        End If

        If myForm.cboLsSeriesLogLevel.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Same rule for the LS series: the log level list is enabled only while
            ' g_bLsSeriesPrintLogEnable is True.
            If g_bLsSeriesPrintLogEnable = True Then
                myForm.cboLsSeriesLogLevel.Enabled = True
            Else
                myForm.cboLsSeriesLogLevel.Enabled = False
            End If

        End If

        If myForm.cmdChangeAdminPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The admin password button is enabled in every mode, like the other device-list
            ' buttons that follow.
            myForm.cmdChangeAdminPwd.Enabled = True
        End If

        If myForm.cmdClearDeviceList.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdClearDeviceList.Enabled = True
        End If

        If myForm.cmdDeviceReboot.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                ' The same selection test is applied again here. With no selected row, the button
                ' ends disabled whatever the earlier block set.
                myForm.cmdDeviceReboot.Enabled = True
            Else
                myForm.cmdDeviceReboot.Enabled = False

            End If

        End If
        If myForm.cmdDeviceDeleteAllHs.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdDeviceDeleteAllHs.Enabled = True
            Else
                myForm.cmdDeviceDeleteAllHs.Enabled = False

            End If

        End If

        If myForm.cmdHandsetStatus.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdHandsetStatus.Enabled = True
            Else
                myForm.cmdHandsetStatus.Enabled = False

            End If

        End If

        ' Refresh and remove act on the selected rows, so they follow the same selection rule as
        ' reboot, handset deletion and handset status.
        If myForm.cmdRefreshSelected.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else

            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                ' The selection count is read once per button, so all five row buttons agree as
                ' long as the selection does not change during this call.
                myForm.cmdRefreshSelected.Enabled = True
            Else
                myForm.cmdRefreshSelected.Enabled = False

            End If

        End If

        If myForm.cmdRemoveSelected.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdRemoveSelected.Enabled = True
            Else
                myForm.cmdRemoveSelected.Enabled = False

            End If

        End If

        If myForm.cmdSearch.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Search is enabled in every mode, with no selection test, because it does not act on
            ' a selected row.
            myForm.cmdSearch.Enabled = True
        End If

        ' Unlike the blocks above, this check leaves right after Invoke, because the two lines
        ' below sit outside any Else. Without Exit Sub they would also run on the calling thread.
        If myForm.dgvSipPhone.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Exit Sub
        End If
        ' Automatic sorting is given back to the extension and status columns only; every other
        ' column keeps its current sort mode. These names must match the grid's column names
        ' exactly for the lookup to find the columns.
        myForm.dgvSipPhone.Columns("colSipLine1Extension").SortMode = DataGridViewColumnSortMode.Automatic
        ' The lookup is by column name. A column renamed in the designer makes Columns(...) return
        ' Nothing, and setting SortMode on it then fails.
        myForm.dgvSipPhone.Columns("colSipStatus").SortMode = DataGridViewColumnSortMode.Automatic


    End Sub

#Region "Password and LS syslog jobs"
    ''' <summary>
    ''' These fields are filled on the UI thread before the workers start. The workers only read
    ''' them, so no control is touched off the UI thread.
    ''' </summary>
    Private m_bCtmClPwdChange As Boolean
    ''' <summary>
    ''' A True flag lets UpdatePwdProc change passwords on LS devices. When it is False, LS devices
    ''' are marked as not needing configuration.
    ''' </summary>
    Private m_bLsSeriesPwdChange As Boolean
    ''' <summary>
    ''' The one new password sent to every CTM/CL device in this run. It is also used for the check
    ''' login after each change.
    ''' </summary>
    Private m_szCtmClNewPwd As String = ""
    ''' <summary>
    ''' Sent as old_password in the LS form. The LS page checks it against the device's current
    ''' password, separately from the login credentials.
    ''' </summary>
    Private m_szLsSeriesOldPwd As String = ""
    ''' <summary>
    ''' Used as both new_password and confirm_password in the LS form, and as the password for the
    ''' check login afterwards.
    ''' </summary>
    Private m_szLsSeriesNewPwd As String = ""
    ''' <summary>
    ''' Login credentials taken when the job starts. Workers keep using them for every CTM/CL device
    ''' even after a cached global password is cleared.
    ''' </summary>
    Private m_oCtmClLoginInfo As LoginInfo
    Private m_oLsSeriesLoginInfo As LoginInfo
    ''' <summary>
    ''' Built once by LsSeriesPrintLogThread and posted unchanged to every LS device, so every
    ''' device gets the same settings.
    ''' </summary>
    Private m_szLsSyslogPostData As String = ""
    ''' <summary>
    ''' The enable state that was requested. LsSeriesPrintLogProc compares each device's read-back
    ''' state with it to decide success.
    ''' </summary>
    Private m_bLsSyslogEnable As Boolean

    ''' <summary>
    ''' Called on the UI thread. The inputs and the login passwords are taken now, because
    ''' StartChangePassword clears the CTM login password after the first device.
    ''' </summary>
    Public Sub UpdateAllPwdThread(ByVal aszIPAddress() As String)
        ' The socket object is created only to call GetPasswordFunc. No connection is opened here.
        Dim oSipSocket As New clsSIPSocket
        ' Check box states and texts are copied here, on the UI thread. UpdatePwdProc runs on
        ' workers and must not read the controls.
        m_bCtmClPwdChange = myForm.chkEnableCtmClPwdChange.Checked
        m_bLsSeriesPwdChange = myForm.chkEnableLsSeriesPwdChange.Checked
        m_szCtmClNewPwd = myForm.txtFirstPwd.Text
        m_szLsSeriesOldPwd = myForm.txtLsSeriesOldPwd.Text
        m_szLsSeriesNewPwd = myForm.txtLsSeriesNewPwd.Text
        ' Login info is fetched once per series, so every worker uses the same credentials for the
        ' whole run.
        m_oCtmClLoginInfo = oSipSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
        m_oLsSeriesLoginInfo = oSipSocket.GetPasswordFunc(ModelSeries.LS_Series)
        ' The address pool must be filled before any worker starts, because each worker's first
        ' step is to draw from it through NextPoolDevice.
        InitFirmwareIPPool(aszIPAddress)
        ' Each worker started here runs UpdatePwdProc. The workers share the pool index, guarded
        ' by m_oIpCountLock, and the m_ fields set above.
        StartDeviceThread(AddressOf UpdatePwdProc, g_iMaxOfCfgThread)
    End Sub

    ''' <summary>
    ''' A worker loop. It takes one device at a time from the shared pool. For each device it logs
    ''' in and checks the MAC, posts the password change with retries, then logs in again with the
    ''' new password. The loop ends only when NextPoolDevice returns "".
    ''' </summary>
    Private Sub UpdatePwdProc()
        Dim szIp As String
        Dim oPhoneInfo As clsSipPhone
        Dim oLoginInfo As LoginInfo
        Dim oCookies As System.Net.CookieContainer = Nothing
        Dim eReturn As ErrorCode
        Dim szPhoneBook As String = ""
        Dim szNewPwd As String
        Dim bWebRequestSuccess As Boolean
        Dim bIsLsSeries As Boolean
        Do
            ' oPhoneInfo is set only when szIp is not empty. The empty case leaves the loop before
            ' oPhoneInfo is used.
            szIp = NextPoolDevice(oPhoneInfo)
            If szIp = "" Then
                Exit Do
            End If
            ' Any series other than LS_Series is handled as CTM/CL, both in the skip test and in
            ' the choice of credentials below.
            bIsLsSeries = (oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series)
            ' An LS device is skipped when the LS box was unchecked, and a CTM/CL device when the
            ' CTM/CL box was unchecked. For example, with only the LS box checked, every CTM/CL
            ' device gets "No need to configure...".
            If (bIsLsSeries And Not m_bLsSeriesPwdChange) Or (Not bIsLsSeries And Not m_bCtmClPwdChange) Then
                oPhoneInfo.m_szOperationHistory = "No need to configure..."
                ' A skipped device gets its grid text only. No log is opened for it and
                ' ShowJobResult is not called.
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                Continue Do
            End If
            oLoginInfo = If(bIsLsSeries, m_oLsSeriesLoginInfo, m_oCtmClLoginInfo)
            szNewPwd = If(bIsLsSeries, m_szLsSeriesNewPwd, m_szCtmClNewPwd)
            ' Cookies and error text are cleared for each device, so a session or message from the
            ' previous device cannot carry over to this one.
            oCookies = Nothing
            szPhoneBook = ""
            ' The log entry is opened before the first request. The OperationLog and HtmlLog calls
            ' for this device, and the closing line feeds in ShowJobResult, write into it.
            oDataLog.OpenLog(szIp, oPhoneInfo.m_szMac, oPhoneInfo.m_szLine1Extension, oPhoneInfo.m_szLine2Extension, oPhoneInfo.m_szStatus, "Update password", True)

            ' A failure here, such as a ping, login or MAC mismatch, skips the whole change block.
            ' eReturn then goes straight to ShowJobResult.
            eReturn = LoginAndCheckMacHttpFunc(szIp, oPhoneInfo, oLoginInfo, oCookies, bWebRequestSuccess, szPhoneBook)
            If eReturn = ErrorCode.Ok Then
                oPhoneInfo.m_szOperationHistory = "Updating password..."
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                ' The loop bound is inclusive. With g_iWebRequestReTry = 2 there are up to three
                ' attempts, logged as retry #1 and #2 after the first.
                For iCount As Integer = 0 To g_iWebRequestReTry
                    If iCount > 0 Then
                        oDataLog.OperationLog(szIp, "Change password need retry ... #" & iCount)
                    End If
                    If bIsLsSeries Then
                        ' Each value is escaped with Uri.EscapeDataString, so a password holding
                        ' "&" or "=" cannot split the form. confirm_password is sent as the new
                        ' password itself.
                        eReturn = LsSeriesPostFormHttpFunc(szIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, "system_admin_password.kl1", _
                                                           "old_password=" & Uri.EscapeDataString(m_szLsSeriesOldPwd) & "&new_password=" & Uri.EscapeDataString(szNewPwd) & "&confirm_password=" & Uri.EscapeDataString(szNewPwd), _
                                                           ErrorCode.UpdatePasswordFail, szPhoneBook)
                    Else
                        eReturn = StartChangePassword(szIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, szNewPwd, szPhoneBook)
                    End If
                    If eReturn = ErrorCode.Ok Then
                        Exit For
                    End If
                Next
                ' This block is reached only when some attempt succeeded. After the last failed
                ' attempt, eReturn keeps that attempt's error code.
                If eReturn = ErrorCode.Ok Then
                    If bIsLsSeries Then
                        ' The cached admin login password for this series is emptied once a device
                        ' has accepted the change.
                        g_szLoginLSSeriesAdminPwd = ""
                    Else
                        g_szLoginCtmClSeriesAdminPwd = ""
                    End If
                    ' The check login uses the new password. Its result replaces eReturn, so a
                    ' device that accepted the change but then refuses the new login is reported
                    ' as "Update password fail".
                    eReturn = LoginWebPortalHttpFunc(szIp, oLoginInfo.szUsername, szNewPwd, oLoginInfo.eModelSeries, oPhoneInfo.m_bHttps, bWebRequestSuccess, oCookies, szPhoneBook)
                    If eReturn = ErrorCode.Ok Then
                        oDataLog.OperationLog(szIp, "Login with new password success")
                    Else
                        oDataLog.OperationLog(szIp, "Login with new password fail")
                    End If
                End If
            End If

            ' Every device that was not skipped ends here, including those that failed at ping,
            ' login or MAC check. Each one gets a grid result and a closed log entry.
            ShowJobResult(szIp, oPhoneInfo, eReturn, "Update password success", "Update password fail", szPhoneBook)
        Loop
    End Sub

    ''' <summary>
    ''' Called on the UI thread after the caller filled g_dictLsSeriesPrintLogFieldToParams. Only LS
    ''' devices are written; CTM/CL print log goes through ConfigPrintLogInDevice.
    ''' </summary>
    Public Sub LsSeriesPrintLogThread(ByVal aszIPAddress() As String)
        ' The index into this array is the level value. 0 gives CRIT and 5 gives ALL, so only 0 to
        ' 5 are accepted below.
        Dim aszLevel() As String = {"CRIT", "ERROR", "WARN", "INFO", "DEBUG", "ALL"}
        ' The default index 2 (WARN) is used when the level is not numeric or is outside 0 to 5.
        ' For example, "9" or "high" both post WARN.
        Dim iLevel As Integer = 2
        With g_dictLsSeriesPrintLogFieldToParams
            ' Syslog is enabled only for the exact string "1". "true", " 1" and "" all post FALSE.
            m_bLsSyslogEnable = (.Item("Gen2PrintLogEnable") = "1")
            ' AndAlso makes sure CInt runs only after IsNumeric accepted the text. A non-numeric
            ' level never reaches the conversion.
            If IsNumeric(.Item("Gen2PrintLogLevel")) AndAlso CInt(.Item("Gen2PrintLogLevel")) >= 0 AndAlso CInt(.Item("Gen2PrintLogLevel")) <= 5 Then
                iLevel = CInt(.Item("Gen2PrintLogLevel"))
            End If
            m_szLsSyslogPostData = "syslog_enable=" & If(m_bLsSyslogEnable, "TRUE", "FALSE") & _
                                   "&syslog_server=" & Uri.EscapeDataString(.Item("Gen2PrintSyslogServer").Trim) & _
                                   "&syslog_port=" & Uri.EscapeDataString(.Item("Gen2PrintSyslogServerPort").Trim) & _
                                   "&syslog_level=" & aszLevel(iLevel)
        End With
        ' Only LS credentials are fetched, because LsSeriesPrintLogProc skips every other series
        ' before logging in.
        m_oLsSeriesLoginInfo = (New clsSIPSocket).GetPasswordFunc(ModelSeries.LS_Series)
        InitFirmwareIPPool(aszIPAddress)
        StartDeviceThread(AddressOf LsSeriesPrintLogProc, g_iMaxOfCfgThread)
    End Sub

    ''' <summary>
    ''' A worker loop. For each LS device it logs in and checks the MAC, posts the prepared syslog
    ''' form, then reads the device's syslog state back. The job counts as done only when that state
    ''' matches m_bLsSyslogEnable.
    ''' </summary>
    Private Sub LsSeriesPrintLogProc()
        Dim szIp As String
        Dim oPhoneInfo As clsSipPhone
        Dim oCookies As System.Net.CookieContainer = Nothing
        Dim eReturn As ErrorCode
        Dim szPhoneBook As String = ""
        Dim bWebRequestSuccess As Boolean
        Dim szRoomNumber As String = "", szLine1Extension As String = "", szLine2Extension As String = ""
        Dim bRegistered As Boolean, bSyslogEnable As Boolean
        Do
            szIp = NextPoolDevice(oPhoneInfo)
            If szIp = "" Then
                Exit Do
            End If
            ' Non-LS devices get only a grid text. No log is opened and no request is sent to
            ' them.
            If oPhoneInfo.m_eModelSeries <> ModelSeries.LS_Series Then
                oPhoneInfo.m_szOperationHistory = "No need to configure..."
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                Continue Do
            End If
            oCookies = Nothing
            szPhoneBook = ""
            oDataLog.OpenLog(szIp, oPhoneInfo.m_szMac, oPhoneInfo.m_szLine1Extension, oPhoneInfo.m_szLine2Extension, oPhoneInfo.m_szStatus, "Config LS syslog", True)

            eReturn = LoginAndCheckMacHttpFunc(szIp, oPhoneInfo, m_oLsSeriesLoginInfo, oCookies, bWebRequestSuccess, szPhoneBook)
            If eReturn = ErrorCode.Ok Then
                oPhoneInfo.m_szOperationHistory = "Editing syslog settings..."
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                For iCount As Integer = 0 To g_iWebRequestReTry
                    ' The same post data is sent on every attempt. A failed post logs no retry
                    ' line here, unlike the password job.
                    eReturn = LsSeriesPostFormHttpFunc(szIp, m_oLsSeriesLoginInfo.szUsername, m_oLsSeriesLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, "servicing_logs.kl1", m_szLsSyslogPostData, ErrorCode.CannotSaveBaseSettings, szPhoneBook)
                    If eReturn = ErrorCode.Ok Then
                        Exit For
                    End If
                Next
            End If
            ' This single test covers both a failed login or MAC check and a failed post. In
            ' either case the read-back is skipped and the error goes to ShowJobResult.
            If eReturn = ErrorCode.Ok Then
                For iCount As Integer = 0 To g_iWebRequestReTry
                    ' Only bSyslogEnable is used afterwards. The room and extension outputs are
                    ' filled on each read but not used in this method.
                    eReturn = ReadLsSeriesPhoneInfoHttpFunc(szIp, m_oLsSeriesLoginInfo.szUsername, m_oLsSeriesLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szRoomNumber, szLine1Extension, szLine2Extension, bRegistered, bSyslogEnable, szPhoneBook)
                    If eReturn = ErrorCode.Ok Then
                        Exit For
                    End If
                Next
                If eReturn = ErrorCode.Ok Then
                    ' The grid's syslog column shows the state read from the device, even when it
                    ' differs from the requested state.
                    oPhoneInfo.m_szSyslogStatus = If(bSyslogEnable, "Enabled", "Disabled")
                    ' Only the enable flag is verified. A device that stored the wrong server,
                    ' port or level still passes as long as its enable state matches.
                    If bSyslogEnable <> m_bLsSyslogEnable Then
                        oDataLog.OperationLog(szIp, "Error: syslog state read back is " & oPhoneInfo.m_szSyslogStatus)
                        ' CfgVerifyFail falls into ShowJobResult's generic branch, so the device
                        ' shows "Write config fail".
                        eReturn = ErrorCode.CfgVerifyFail
                    End If
                End If
            End If

            ShowJobResult(szIp, oPhoneInfo, eReturn, "Write config Success", "Write config fail", szPhoneBook)
        Loop
    End Sub

    ''' <summary>The next pool address that is in the device list, with its device; "" once the pool is used up.</summary>
    Private Function NextPoolDevice(ByRef oPhoneInfo As clsSipPhone) As String
        Dim szIp As String
        Do
            ' The lock covers both the increment and the read, so two workers never take the same
            ' pool index.
            SyncLock m_oIpCountLock
                ' The index is increased before it is read. Each call uses the slot after the last
                ' one handed out.
                m_iIpThreadIndex += 1
                szIp = GetIpLoadFirmwareFromPool(m_iIpThreadIndex)
            End SyncLock
        Loop Until szIp = "" OrElse g_dictSipPhone.ContainsKey(szIp)
        If szIp <> "" Then
            ' The dictionary lookup runs outside the lock. The device object returned is the same
            ' one the grid is updated from.
            oPhoneInfo = g_dictSipPhone(szIp)
        End If
        Return szIp
    End Function

    ''' <summary>Shows a device's job result in the grid and closes its log entry.</summary>
    Private Sub ShowJobResult(ByVal szIp As String, ByVal oPhoneInfo As clsSipPhone, ByVal eReturn As ErrorCode, ByVal szSuccess As String, ByVal szFail As String, ByVal szPhoneBook As String)
        ' The status codes map as follows: Ok shows the success text, StopRequest shows "Stop
        ' request", DeviceNotFound shows a warning, and any other code shows the failure text.
        If eReturn = ErrorCode.Ok Then
            oPhoneInfo.m_szOperationHistory = szSuccess
        ElseIf eReturn = ErrorCode.StopRequest Then
            oPhoneInfo.m_szOperationHistory = "Stop request"
        ElseIf eReturn = ErrorCode.DeviceNotFound Then
            oPhoneInfo.m_szOperationHistory = "Warning: device not found"
        Else
            oPhoneInfo.m_szOperationHistory = szFail
            ' Only the generic failure branch writes szPhoneBook, which carries the error text
            ' collected by the HTTP helpers, into the log.
            oDataLog.OperationLog(szIp, szPhoneBook)
        End If
        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
        ' The log line joins the grid text and the enum name. For example, an Ok result logs
        ' "Update password success. Result: [Ok]".
        oDataLog.OperationLog(szIp, oPhoneInfo.m_szOperationHistory & ". Result: [" & eReturn.ToString & "]")
        ' Blank lines go into both the text log and the HTML log, so each device's entry stands
        ' apart in both logs.
        oDataLog.LogLineFeed(szIp, vbCrLf & vbCrLf)
        oDataLog.HtmlLogLineFeed(szIp, vbCrLf & vbCrLf)
    End Sub

    ''' <summary>
    ''' Ping, web login (two tries), firmware read for the series, and the MAC check that every job
    ''' does before it writes to a device.
    ''' </summary>
    Private Function LoginAndCheckMacHttpFunc(ByVal szIp As String, ByVal oPhoneInfo As clsSipPhone, ByVal oLoginInfo As LoginInfo, ByRef oCookies As System.Net.CookieContainer, ByRef bWebRequestSuccess As Boolean, ByRef szErrorString As String) As ErrorCode
        Dim eReturn As ErrorCode
        Dim szMac As String = "", szModel As String = "", szFwVer As String = "", szSerial As String = "", szBand As String = "", szOther As String = ""
        Dim iCount As Integer

        ' A stop request is checked before the ping, so a device drawn after a stop costs no
        ' network time.
        If g_bStopRequest Then
            Return ErrorCode.StopRequest
        End If
        eReturn = (New clsSIPSocket).PingFunction(szIp, g_iPingMillisecondsTimeout)
        If eReturn <> ErrorCode.Ok Then
            oDataLog.OperationLog(szIp, "Device PING fail.")
            ' Every ping failure except a stop is reported as DeviceNotFound, which ShowJobResult
            ' shows as a warning rather than a failure.
            Return If(eReturn = ErrorCode.StopRequest, eReturn, ErrorCode.DeviceNotFound)
        End If
        oPhoneInfo.m_szOperationHistory = "Login device..."
        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
        ' Login is tried exactly twice, whatever g_iWebRequestReTry is set to.
        For iCount = 0 To 1
            eReturn = LoginWebPortalHttpFunc(szIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oPhoneInfo.m_bHttps, bWebRequestSuccess, oCookies, szErrorString)
            If eReturn = ErrorCode.Ok Then
                Exit For
            End If
        Next
        If eReturn <> ErrorCode.Ok Then
            oDataLog.OperationLog(szIp, "Web login error.")
            Return eReturn
        End If
        ' The firmware read gets g_iWebRequestReTry + 1 attempts. A stop request is checked before
        ' each attempt, so a stop ends the retries at once.
        For iCount = 0 To g_iWebRequestReTry
            If g_bStopRequest Then
                Return ErrorCode.StopRequest
            End If
            If oLoginInfo.eModelSeries = ModelSeries.LS_Series Then
                ' LS devices are read through the session cookies. CTM/CL devices are read through
                ' a call that takes bWebRequestSuccess and no cookies.
                eReturn = ReadLsSeriesFirmwareVersionHttpFunc(szIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szMac, szModel, szFwVer, szSerial, szBand, szOther, szErrorString)
            Else
                eReturn = ReadFirmwareVersionHttpFunc(szIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bWebRequestSuccess, szMac, szModel, szFwVer, szSerial, szBand, szOther, szErrorString)
            End If
            If eReturn = ErrorCode.Ok Then
                Exit For
            End If
        Next
        If eReturn <> ErrorCode.Ok Then
            oDataLog.OperationLog(szIp, "Web get firmware version error.")
            Return eReturn
        End If
        ' An empty MAC means the page was read but had no MAC. The job then stops with its own
        ' error code, before the comparison below could fail on it.
        If szMac = "" Then
            Return ErrorCode.WebMacAddressNotFound
        End If
        ' Colons are removed from the device's MAC and both sides are lowercased. For example,
        ' "00:1A:2B:3C:4D:5E" becomes "001a2b3c4d5e", and the stored m_szMac must have that form
        ' without separators.
        If oPhoneInfo.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
            oDataLog.OperationLog(szIp, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
            oDataLog.OperationLog(szIp, "Expect : " & szIp & " map to " & oPhoneInfo.m_szMac.ToLower)
            oDataLog.OperationLog(szIp, "Current: " & szIp & " map to " & szMac.Replace(":", "").ToLower)
            ' A MAC mismatch is returned as DeviceNotFound, so no write is sent to a device that
            ' now answers on this address, and the row shows a warning.
            Return ErrorCode.DeviceNotFound
        End If
        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' POST {p}://ip/szPage?bypass=changepassword&amp;do=save, form-urlencoded. HTTPS uses the
    ''' session cookies, HTTP uses Basic. A 200 page with "&gt;error&lt;/" returns eFailCode.
    ''' </summary>
    Private Function LsSeriesPostFormHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As System.Net.CookieContainer, _
                                              ByVal szPage As String, ByVal szPostData As String, ByVal eFailCode As ErrorCode, ByRef szErrorString As String) As ErrorCode
        Dim eReturn As ErrorCode
        Dim szReturn As String = ""
        Dim szUrl As String = If(bIsHttps, "https://", "http://") & szIpAddress & "/" & szPage & "?bypass=changepassword&do=save"

        oDataLog.HtmlLog(szIpAddress, "<< POST " & szPage & " >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        ' Cookies are passed only over HTTPS. Over HTTP, Nothing is passed and the login id and
        ' password are used instead.
        eReturn = HttpPostAction(szIpAddress, szLoginId, szLoginPwd, bIsHttps, szUrl, "", "/" & szPage, "application/x-www-form-urlencoded", If(bIsHttps, oCookies, Nothing), szPostData, szReturn, szErrorString)
        ' The response body is logged whatever the result, so a failed page can be read in the
        ' HTML log.
        oDataLog.HtmlLog(szIpAddress, szReturn)
        If eReturn <> ErrorCode.Ok Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
        ElseIf szReturn.ToLower.Contains(">error</") Then
            szErrorString = "Get error message in web portal."
            eReturn = eFailCode
        End If
        Return eReturn
    End Function
#End Region

#Region "Firmware version compare"
    ''' <summary>
    ''' True while the device firmware differs from the image version, so an upload is needed.
    ''' The device string loses its "SIP_" prefix; the comparison ignores case.
    ''' </summary>
    Private Function CompareImageAndDeviceVersionCheck(ByVal eModelSeries As ModelSeries, ByVal szImageFileName As String, ByVal szDeviceFirmwareVersion As String) As Boolean
        ' The image version comes from the file name only. The image file is not opened.
        Dim szImageVersion As String = TrimFirmwareImageName(szImageFileName)
        If szImageVersion = "" Then
            ' When no version can be taken from the name, an upload is treated as needed.
            Return True
        End If
        ' For example, image "SIP_1.2.3.large.bin" gives "1.2.3" and device "SIP_1.2.3 " gives
        ' "1.2.3", so the result is False. Replace is case-sensitive, so a device string
        ' "sip_1.2.3" keeps its prefix and gives True.
        Return Not String.Equals(szImageVersion, szDeviceFirmwareVersion.Replace("SIP_", "").Trim, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The version in an image file name: the first run of digit groups joined by dots, e.g.
    ''' "SIP_1.2.3.large.bin" gives "1.2.3". Without such a run, the name without its extension.
    ''' </summary>
    Private Function TrimFirmwareImageName(ByVal szImageFileName As String) As String
        ' LastIndexOfAny returns -1 when there is no separator. Adding 1 makes Substring start at
        ' 0 and keep the whole name.
        Dim szName As String = szImageFileName.Substring(szImageFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        ' The pattern needs at least one dot between digit groups. "SIP_2.10.5_b.bin" gives
        ' "2.10.5", while "fw12.bin" has no match.
        Dim oMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(szName, "\d+(\.\d+)+")
        If oMatch.Success Then
            Return oMatch.Value
        End If
        ' For the fallback, "fw12.bin" gives "fw12". A name like that will not equal a device
        ' version, so CompareImageAndDeviceVersionCheck reports that an upload is needed.
        Return Path.GetFileNameWithoutExtension(szName)
    End Function
#End Region

    'debug Thread
    Private Sub DebugLine(ByVal szIpAddress As String, ByVal szText As String)
        Select Case szIpAddress

            Case "192.168.1.112"

        End Select
    End Sub

End Class
