Imports System.IO

Partial Public Class clsCfgThread

#Region "Private Sub DoEnableButtonGUI"
    ''' <summary>
    ''' Restores the form to its idle state once a background job ends: it re-enables buttons, check
    ''' boxes and menu items, makes text boxes writable again, resets captions and hides progress
    ''' and stop hints. Most controls are simply switched on, but some follow the current selection,
    ''' a check box, a setting flag or a file on disk, as noted at each step.
    ''' </summary>
    Private Sub DoEnableButtonGUI()
        ' Every step uses the same marshalling pattern. Off the UI thread, the whole method is
        ' handed to the form's thread through a delegate of type m_delEnableButtonGUI, so that
        ' delegate must stay a parameterless Sub. Control.Invoke waits until the call finishes and
        ' throws if the form's handle has not been created. On the UI thread, the Else branch
        ' changes the control directly.
        If myForm.cmdAddSingleIp.InvokeRequired Then
            ' Control.Invoke blocks this background thread until the UI-thread run of the whole
            ' method returns. The thread then carries on to the next step instead of returning,
            ' and that step's InvokeRequired test is true again. Every step either writes a fixed
            ' value or reads the form's current state, so each further run leaves the form in the
            ' same end state as the first.
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Every control below is reached through myForm, and myForm.Invoke runs on the thread
            ' that owns the form's handle. For controls on the form, testing one control's
            ' InvokeRequired gives the same answer as testing the form, so any control can serve
            ' as the test at each step.
            myForm.cmdAddSingleIp.Enabled = True
        End If

        If myForm.cmdAddRangeIp.InvokeRequired Then
            ' Only Enabled changes for the IP buttons. No step in this method assigns Text to a
            ' text box, so addresses typed before the job are still there when the user can act
            ' again.
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdAddRangeIp.Enabled = True
        End If

        If myForm.cmdClearIpRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Clear is allowed as soon as this runs. Nothing here looks at how many rows
            ' dgvShowIpRange holds, unlike the selection tests on dgvSipPhone further down.
            myForm.cmdClearIpRange.Enabled = True
        End If

        If myForm.cmdRefreshSipStatusGrid.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The refresh button for the SIP status grid comes back with no condition, so a
            ' refresh can be started straight after the job ends.
            myForm.cmdRefreshSipStatusGrid.Enabled = True
        End If

        If myForm.cmdLoadCfgFile.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The load and import buttons are enabled without reading txtLoadCfgFilePath or the
            ' other path boxes. Those boxes are made writable later in this same pass.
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
            ' Check boxes get only Enabled back. Their Checked value is never written here, so the
            ' options picked before the job keep the same state afterwards.
            myForm.chkNeedPhoneCfgFile.Enabled = True
        End If

        If myForm.chkEnableCtmClPushConfig.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkEnableCtmClPushConfig.Enabled = True
        End If

        If myForm.dgvShowIpRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The whole IP range grid is enabled, whatever number of rows it holds, including
            ' zero.
            myForm.dgvShowIpRange.Enabled = True
        End If

        If myForm.chkEnableLsPushConfig.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' This check box and chkEnableCtmClPushConfig above are enabled side by side. Neither
            ' one's Checked value limits the other at this point.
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
            ' The caption is set back to "Update" along with Enabled, so a caption shown during
            ' the run does not stay after it ends.
            myForm.cmdWriteCfg.Text = "Update"
            ' Caption and Enabled are written in the same UI-thread pass, so they change together
            ' before the button is next painted.
            myForm.cmdWriteCfg.Enabled = True
        End If

        If myForm.cmdImportLsSeriesSingleCfg.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' This button, cmdWriteCfg and cmdEditCfgParam all get the caption Update. The Pcap
            ' and both print log buttons below get it too, so changing that idle wording means
            ' editing each of these steps.
            myForm.cmdImportLsSeriesSingleCfg.Text = "Update"
            myForm.cmdImportLsSeriesSingleCfg.Enabled = True
        End If

        If myForm.cmdEditCfgParam.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdEditCfgParam.Text = "Update"
            myForm.cmdEditCfgParam.Enabled = True
        End If

        If myForm.chkEnableCtmClPwdChange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The password change check boxes for both series are enabled with no test of the
            ' password boxes, which are made writable further down.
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
            ' The firmware update check boxes and chkEnableLsSeriesRemoteMOH are enabled as a
            ' group. There is no test of which device series or which firmware file is in use.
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
            ' cmdLoadFirmware is enabled even if txtLoadCtmClSeriesFirmwareFilePath is empty. That
            ' box is only made writable later in this pass.
            myForm.cmdLoadFirmware.Enabled = True
        End If

        ' Reboot, Delete all HS and Handset status each act on selected phones. They are enabled
        ' only when dgvSipPhone has at least one selected row; with no selection they are disabled
        ' even after the job ends.
        If myForm.cmdDeviceReboot.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Example: with one phone row selected, SelectedRows.Count is 1, so Reboot is enabled.
            ' With no row selected the count is 0 and the button stays disabled, but its caption
            ' is still reset to Reboot.
            myForm.cmdDeviceReboot.Text = "Reboot"
            ' SelectedRows lists only rows whose Selected flag is set. Highlighting cells without
            ' selecting the whole row leaves the count at 0, which keeps these buttons disabled.
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdDeviceReboot.Enabled = True
            Else
                myForm.cmdDeviceReboot.Enabled = False
            End If
        End If

        If myForm.cmdDeviceDeleteAllHs.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The caption is written before the selection test, so it is restored whether the
            ' button ends up enabled or disabled.
            myForm.cmdDeviceDeleteAllHs.Text = "Delete all HS"
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdDeviceDeleteAllHs.Enabled = True
            Else
                myForm.cmdDeviceDeleteAllHs.Enabled = False
            End If
        End If

        If myForm.cmdHandsetStatus.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The same rule on dgvSipPhone applies here. The count is read fresh at this step
            ' rather than reused from the Reboot step above.
            myForm.cmdHandsetStatus.Text = "Handset status"
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdHandsetStatus.Enabled = True
            Else
                myForm.cmdHandsetStatus.Enabled = False
            End If
        End If

        If myForm.cmdStartChangeAllPwd_temp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdStartChangeAllPwd_temp.Text = "Apply"
            ' Of the two Apply buttons, this is the one this method enables as well as
            ' re-captions.
            myForm.cmdStartChangeAllPwd_temp.Enabled = True
        End If

        ' Only the caption of this button is reset here; its Enabled state is left as it is.
        If myForm.cmdStartChangeAllPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdStartChangeAllPwd.Text = "Apply"
        End If

        ' ToolStripMenuItem is not a Control and has no InvokeRequired, so the owning MenuStripObj
        ' is checked for the menu items.
        If myForm.MenuStripObj.InvokeRequired Then
            ' Each menu step tests MenuStripObj on its own. On the UI thread all ten of these
            ' tests are false, and the items are set one after another.
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Enabling Exit makes closing the program from the menu possible again once the job
            ' has ended.
            myForm.ExitToolStripMenuItem.Enabled = True
        End If

        If myForm.MenuStripObj.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' These menu items are switched on with no condition. Only the syslog server item
            ' further down depends on anything.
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
            ' mnuSearch comes back in the same way as the other menu items, alongside the
            ' cmdSearch button near the end of the method.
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
            ' The Syslog server menu item is enabled only when CynorelSyslogServer.exe sits in
            ' the application's startup folder; if it is missing, the item is disabled.
            If File.Exists(Application.StartupPath & "\CynorelSyslogServer.exe") Then
                myForm.SyslogServerToolStripMenuItem.Enabled = True
            Else
                myForm.SyslogServerToolStripMenuItem.Enabled = False
            End If
        End If

        ' Tells the user the job has finished.
        If myForm.objStatusStrip.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The label is set to Done with no test of any result. Whatever led to this call, the
            ' status strip reads Done afterwards.
            myForm.objStripStatusLabel.Text = "Done"
        End If

        ' Text boxes are made writable through ReadOnly rather than Enabled, so their contents
        ' stay selectable while locked.
        If myForm.txtAddSingleIp.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The three IP entry boxes are unlocked in the same order as their buttons above, and
            ' their text is kept.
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
            ' Both the file and folder path boxes for loading become writable, whichever of them
            ' the job used.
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
            ' The three edit boxes for name, field and parameter pair with cmdEditCfgParam above,
            ' which was already given its Update caption.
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
            ' The password boxes are unlocked but not cleared, so any value typed before the job
            ' is still in them.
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

        ' The stop-reminder labels are shown only while a job runs and are hidden again here.
        If myForm.lblPushCfgStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Each hint label has its own step. A new stop hint elsewhere on the form would need
            ' its own step here to be hidden again.
            myForm.lblPushCfgStopRemind.Visible = False
        End If

        If myForm.lblImportCfgStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.lblImportCfgStopRemind.Visible = False
        End If

        If myForm.lblEditCfgStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.lblEditCfgStopRemind.Visible = False
        End If

        ' The schedule, scan and email-alert controls are re-enabled only when no scheduled scan
        ' mode is set and g_iToolRunTimeStatus is not RunTimeMode.ScheduleScan. Otherwise they keep
        ' whatever state they had.
        If g_bScheduleScanMode = False And g_iToolRunTimeStatus <> RunTimeMode.ScheduleScan Then
            If myForm.chkScanMasterConfigFileNeed.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' Inside this block the check boxes and buttons only get Enabled back. None of
                ' them are re-captioned.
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
                ' cmdManualScanNow is unlocked only in this block, so during scheduled scan mode a
                ' manual scan cannot be started from here.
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
                ' chkEnableEmailAlert sits inside the schedule condition, while the email boxes
                ' after the block do not.
                myForm.chkEnableEmailAlert.Enabled = True
            End If

            ' The time slot and start time boxes get both Enabled and ReadOnly reset, so either
            ' flag left from the locked state would still block input.
            If myForm.txtTimeSlot.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.txtTimeSlot.Enabled = True
                myForm.txtTimeSlot.ReadOnly = False
            End If

            If myForm.cboTimeRangeUnit.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' The time unit list pairs with txtTimeSlot and follows the same schedule
                ' condition.
                myForm.cboTimeRangeUnit.Enabled = True
            End If

            If myForm.lblTimeSlotRange.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                ' Disabled labels are drawn greyed. Enabling them restores normal text so they
                ' match the inputs beside them.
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
                ' The report format label and its list are enabled as a pair, in consecutive
                ' steps.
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
                ' lblStartTimeSample is enabled along with the start time box after it, so both
                ' look active together.
                myForm.lblStartTimeSample.Enabled = True
            End If

            If myForm.txtScheduleScanStartTime.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
                myForm.txtScheduleScanStartTime.Enabled = True
                myForm.txtScheduleScanStartTime.ReadOnly = False
            End If
        End If

        ' The email server, account and recipient boxes are made writable whatever the schedule
        ' state, unlike the schedule controls above.
        If myForm.txtEmailSmptServer.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Each email box gets ReadOnly = False only. Enabled is never written for them in this
            ' method.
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
            ' The user name and the sender address are separate boxes, and both are unlocked.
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
            ' With scheduled scan mode on, these boxes can be edited while chkEnableEmailAlert
            ' keeps whatever state it had before this call.
            myForm.txtEmailPwd.ReadOnly = False
        End If

        If myForm.txtEmailRecipientMailAddress.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtEmailRecipientMailAddress.ReadOnly = False
        End If

        ' The progress label stays visible while scheduled scan mode is on and is hidden
        ' otherwise. The progress bar below is hidden in both cases.
        If g_bScheduleScanMode = True Then
            ' Example: g_bScheduleScanMode = True gives Visible = True here, even though
            ' oScanProgressBar is hidden below. False hides both.
            If myForm.lblProgressShow.InvokeRequired Then
                myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
            Else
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
            ' The bar is hidden on every path through this method, with no test of any mode flag.
            myForm.oScanProgressBar.Visible = False
        End If

        ' The caption goes back to "View Report Folder", the idle wording of this button.
        If myForm.cmdOpenReportFolderAndStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The caption is reset and the button is enabled in the same pass, so it stays usable
            ' after the job.
            myForm.cmdOpenReportFolderAndStop.Text = "View Report Folder"
            myForm.cmdOpenReportFolderAndStop.Enabled = True
        End If

        If myForm.cmdScheduleStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' cmdScheduleStop is outside the schedule block, so it is enabled whether or not
            ' scheduled scan mode is set.
            myForm.cmdScheduleStop.Enabled = True
        End If

        If myForm.cmdPcapUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdPcapUpdate.Text = "Update"
            ' The Pcap controls that follow are unlocked together with no test of chkPcapEnable's
            ' Checked value.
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
            ' The TFTP server box is made writable even when chkPcapEnable is unchecked.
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
            ' Both option buttons are enabled. Which of them is checked is not changed here.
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
            myForm.cmdPrintLogUpdate.Text = "Update"
            ' cmdPrintLogUpdate and cmdPrintLogDebugUpdate each get the Update caption in their
            ' own steps.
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
            ' The print level list is enabled only when g_bPrintLogEnable is set, so it matches
            ' the print log setting rather than being unlocked unconditionally.
            If g_bPrintLogEnable = True Then
                ' Example: g_bPrintLogEnable = False leaves the list greyed even though
                ' chkPrintLogEnable above is enabled. The list reads the global flag, not that
                ' check box's Checked value.
                myForm.cboPrintLevel.Enabled = True
            Else
                myForm.cboPrintLevel.Enabled = False
            End If
        End If

        If myForm.txtPrintModulesMask.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The modules mask box is unlocked with no test of g_bPrintLogEnable, unlike
            ' cboPrintLevel just above.
            myForm.txtPrintModulesMask.ReadOnly = False
        End If

        If myForm.txtSyslogServerIP.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.txtSyslogServerIP.ReadOnly = False
        End If

        If myForm.lblPrintLogStopRemind.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' This stop hint is hidden with the three others earlier in the method, though in a
            ' separate step.
            myForm.lblPrintLogStopRemind.Visible = False
        End If

        If myForm.cmdPrintLogDebugUpdate.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.cmdPrintLogDebugUpdate.Text = "Update"
            myForm.cmdPrintLogDebugUpdate.Enabled = True
        End If

        If myForm.chkLsSeriesSyslogEnable.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The LS series syslog check box and its IP and port boxes are unlocked without
            ' checking each other.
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
            ' The LS series log level list follows g_bLsSeriesPrintLogEnable in the same way.
            If g_bLsSeriesPrintLogEnable = True Then
                ' Example: g_bLsSeriesPrintLogEnable = True enables the list; False keeps it
                ' greyed beside an enabled chkLsSeriesSyslogEnable.
                myForm.cboLsSeriesLogLevel.Enabled = True
            Else
                myForm.cboLsSeriesLogLevel.Enabled = False
            End If
        End If

        If myForm.cmdChangeAdminPwd.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' cmdChangeAdminPwd is enabled with no condition, separate from the menu item for the
            ' admin password.
            myForm.cmdChangeAdminPwd.Enabled = True
        End If

        If myForm.cmdClearDeviceList.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Clearing the device list does not depend on the selection, unlike the two buttons
            ' after it, so it is enabled even when dgvSipPhone has no rows.
            myForm.cmdClearDeviceList.Enabled = True
        End If

        If myForm.cmdRemoveSelected.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Remove selected and Refresh selected need at least one selected row in dgvSipPhone,
            ' like Reboot above.
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                ' Example: three selected rows give Count = 3 and enable the button; any count of
                ' 1 or more gives the same result.
                myForm.cmdRemoveSelected.Enabled = True
            Else
                myForm.cmdRemoveSelected.Enabled = False
            End If
        End If

        If myForm.cmdRefreshSelected.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                myForm.cmdRefreshSelected.Enabled = True
            Else
                myForm.cmdRefreshSelected.Enabled = False
            End If
        End If

        If myForm.dgvMonitorIpRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' The monitor IP range grid is usable only while chkMonitorIPRange is checked. The
            ' check box itself is enabled right after this step.
            If myForm.chkMonitorIPRange.Checked = True Then
                ' The grid reads Checked, not Enabled, so the check box being disabled during the
                ' job does not affect the result. Example: Checked = False gives Enabled = False
                ' for the grid.
                myForm.dgvMonitorIpRange.Enabled = True
            Else
                myForm.dgvMonitorIpRange.Enabled = False
            End If
        End If

        If myForm.chkMonitorIPRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            myForm.chkMonitorIPRange.Enabled = True
        End If

        If myForm.cmdSearch.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' cmdSearch is unlocked along with the mnuSearch item set earlier.
            myForm.cmdSearch.Enabled = True
        End If

        If myForm.dgvSipPhone.InvokeRequired Then
            myForm.Invoke(New m_delEnableButtonGUI(AddressOf DoEnableButtonGUI))
        Else
            ' Sorting on the extension and status columns is switched back to Automatic. The
            ' string indexer returns Nothing for an unknown column name, so renaming either column
            ' in the designer makes this line throw NullReferenceException.
            myForm.dgvSipPhone.Columns("colSipLine1Extension").SortMode = DataGridViewColumnSortMode.Automatic
            ' Automatic lets a header click sort the grid by that column. Only these two columns
            ' are set here; the other columns keep whatever SortMode they already had.
            myForm.dgvSipPhone.Columns("colSipStatus").SortMode = DataGridViewColumnSortMode.Automatic
        End If

    End Sub
#End Region

End Class
