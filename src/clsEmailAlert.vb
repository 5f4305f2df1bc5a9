' Sends e-mail over SMTP and runs a background test send that locks the main form while it works.
' SendEmail builds one message from a sender, a recipient list, a subject, a body and an optional
' report file, sends it, and turns any exception into an error code plus error text.
' SendMailThread copies the settings into fields, locks the form's controls on the calling thread
' and starts a worker on StartSendMailProc. The worker calls SendEmail with a fixed test subject
' and body, reports the result through a message box marshalled to the form, then calls
' DoTestMailButtonEnable to unlock the controls on the UI thread. The global g_bSendEmailThreadEnd
' is cleared when each SendEmail starts and set again when it finishes.
Imports System.Net.Mail

''' <summary>
''' Each instance is bound to one main form and locks and unlocks that form's controls by name, so
''' the form must still exist when a test send started here finishes.
''' </summary>
Public Class clsEmailAlert

    ''' <summary>
    ''' Form whose controls are locked and unlocked, and whose Invoke is used to reach the UI thread
    ''' from the worker.
    ''' </summary>
    Private myForm As frmMain
    Private myCfgThreadForm As clsCfgThread

    ''' <summary>
    ''' Log writer used only when a test send fails, to keep the full exception text out of the
    ''' message box.
    ''' </summary>
    Private m_oDataLog As New clsDataLog()

    ''' <summary>
    ''' The seven settings fields below carry SendMailThread's arguments to StartSendMailProc,
    ''' because the worker's entry point takes no parameters.
    ''' </summary>
    Private m_szEmailSmtpServer As String
    Private m_iEmailSmtpPort As Integer
    Private m_szEmailUserName As String
    Private m_szEmailFrom As String
    ''' <summary>
    ''' Password kept as a plain string in this instance until the next SendMailThread call
    ''' overwrites it.
    ''' </summary>
    Private m_szEmailPwd As String
    Private m_szEmailTo As String
    Private m_bRequireSSL As Boolean

    ''' <summary>
    ''' Parameter list must match myForm.UIThreadMsgBox exactly, or the delegate cannot be built for
    ''' Invoke in DoShowMsgBox.
    ''' </summary>
    Private Delegate Sub UIThreadMsgBoxDelegate(ByVal szMsg As String, ByVal oButtons As MessageBoxButtons, ByVal szTitle As String)

    ''' <summary>
    ''' Only stores the two references; nothing is sent or locked until SendMailThread is called.
    ''' </summary>
    Public Sub New(ByVal MainFrom As frmMain, ByVal CfgThreadForm As clsCfgThread)
        myForm = MainFrom
        myCfgThreadForm = CfgThreadForm

    End Sub

    ''' <summary>
    ''' Blocking send on the caller's thread. It returns ErrorCode.Ok when the server accepts the
    ''' message. Any exception while building or sending returns ErrorCode.SendEmailAlertFail and
    ''' puts the exception text in szErrorMsg. On success szErrorMsg is left as the caller passed
    ''' it. szEmailUserName is used only as the sender's display name.
    ''' </summary>
    Public Function SendEmail(ByVal szEmailSmtpServer As String, ByVal iEmailSmtpPort As Integer, ByVal szEmailUserName As String, ByVal szEmailFrom As String, _
                              ByVal szEmailPwd As String, ByVal szEmailTo As String, ByVal bRequireSSL As Boolean, _
                              ByVal szEmailSubject As String, ByVal szEmailBody As String, ByVal szReportFileName As String, ByRef szErrorMsg As String) As ErrorCode

        ' Cleared at the start and set at the end, so other code can read the flag to see whether
        ' a send is still in progress.
        g_bSendEmailThreadEnd = False

        Dim mail As New MailMessage()
        Dim SMTPserver As SmtpClient = Nothing

        Try
            ' An empty or malformed szEmailFrom makes the MailAddress constructor throw, which
            ' lands in the Catch below and returns the failure code without any attempt to
            ' connect.
            Dim EmailFrom As New MailAddress(szEmailFrom, szEmailUserName)

            mail.From = EmailFrom

            'seperate user mails from same configured. and also handles the new line character
            Dim aryTemp As String()

            ' Recipients may be separated by commas, line breaks or both. For example "a@x\r\nb@x,
            ' " trims to "a@x\r\nb@x,", loses the CR, turns the LF into a comma to give
            ' "a@x,b@x,", and splits into "a@x", "b@x" and "".
            aryTemp = szEmailTo.Trim().Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, ",").Split(","c)

            For iAry As Integer = 0 To aryTemp.Length - 1
                ' Skips the empty pieces left by trailing commas, blank lines or ",," so they
                ' never reach mail.To.
                If (aryTemp(iAry).Trim() <> "") Then
                    ' A malformed address makes To.Add throw, so the whole send fails and no
                    ' recipient receives anything. If every piece is blank, To stays empty and the
                    ' exception comes from Send instead.
                    mail.To.Add(aryTemp(iAry).Trim())
                End If
            Next

            mail.Subject = szEmailSubject
            mail.Body = szEmailBody
            ' Every message from this class, test mails included, goes out marked high priority.
            mail.Priority = MailPriority.High

            ' An empty report name means no attachment. Otherwise the file is read from the
            ' Monitoring_Report folder under g_szDataPath, and a missing or locked file throws
            ' here and becomes the failure code.
            If (szReportFileName <> "") Then
                Dim oAttachFile As Attachment = New Attachment(g_szDataPath & "\Monitoring_Report\" & szReportFileName)
                mail.Attachments.Add(oAttachFile)
            End If

            SMTPserver = New SmtpClient(szEmailSmtpServer, iEmailSmtpPort)

            ' The login name is the sender address, not szEmailUserName, so the SMTP account must
            ' accept the From address as its user name.
            SMTPserver.Credentials = New System.Net.NetworkCredential(szEmailFrom, szEmailPwd)

            ' With EnableSsl the client negotiates TLS on the given port, so the port must be one
            ' the server serves in that mode or Send throws.
            SMTPserver.EnableSsl = bRequireSSL
            ' Blocks until the server accepts the message or a connection, authentication or
            ' rejection error is thrown as an exception.
            SMTPserver.Send(mail)
            EmailFrom = Nothing

            ' Assigning the function name sets the return value without leaving the method, so
            ' Finally and the flag update below still run.
            SendEmail = ErrorCode.Ok

        Catch ms As Exception
            ' ToString includes the exception type, message and stack trace. This is what
            ' StartSendMailProc writes to the system log.
            szErrorMsg = ms.ToString()
            SendEmail = ErrorCode.SendEmailAlertFail
        Finally
            ' Disposing the message also disposes its attachments, releasing the report file
            ' handle. SMTPserver is still Nothing here if an exception came before the client was
            ' created, hence the check.
            mail.Dispose()
            If (SMTPserver IsNot Nothing) Then
                SMTPserver.Dispose()
            End If
        End Try

        ' Reached on both success and failure, because the Catch above handles every exception
        ' from the Try.
        g_bSendEmailThreadEnd = True
    End Function

    ''' <summary>
    ''' Must be called on the UI thread, because TestMailButtonEnable touches the form's controls
    ''' directly. It returns as soon as the worker has started, and the result is reported later by
    ''' message box.
    ''' </summary>
    Public Sub SendMailThread(ByVal szEmailSmtpServer As String, ByVal iEmailSmtpPort As Integer, ByVal szEmailUserName As String, ByVal szEmailFrom As String, _
                              ByVal szEmailPwd As String, ByVal szEmailTo As String, ByVal bRequireSSL As Boolean)


        ' A second call before the worker reads these fields replaces the values that worker will
        ' send with.
        m_szEmailSmtpServer = szEmailSmtpServer
        m_iEmailSmtpPort = iEmailSmtpPort
        m_szEmailUserName = szEmailUserName
        m_szEmailFrom = szEmailFrom
        m_szEmailPwd = szEmailPwd
        m_szEmailTo = szEmailTo
        m_bRequireSSL = bRequireSSL

        ' Locks the form before the worker exists, so no control can be used during the send.
        ' DoTestMailButtonEnable reverses this when the worker finishes.
        TestMailButtonEnable(False)

        Dim Thread As New System.Threading.Thread(AddressOf StartSendMailProc)
        ' A background thread does not keep the process alive, so closing the application ends a
        ' send still in progress.
        Thread.IsBackground = True
        Thread.Start()
    End Sub

    ''' <summary>
    ''' Worker-thread entry point. It must not touch controls directly, so every UI step goes
    ''' through myForm.Invoke.
    ''' </summary>
    Private Sub StartSendMailProc()

        Dim szErrorMsg As String = ""

        ' Fixed test subject and body with an empty report name, so the test mail never carries an
        ' attachment.
        Dim eErr As ErrorCode = SendEmail(m_szEmailSmtpServer, m_iEmailSmtpPort, m_szEmailUserName, m_szEmailFrom, m_szEmailPwd, m_szEmailTo, m_bRequireSSL, "CynoRel Test Mail", "Test Mail Contents", "", szErrorMsg)

        If (eErr = ErrorCode.Ok) Then
            DoShowMsgBox("Test mail is sent successfully.")
        Else
            ' Full exception text goes to the system log under the Send_Test_Email name; the user
            ' sees only a short message.
            m_oDataLog.WriteSystemLog(SystemLogName.Send_Test_Email.ToString(), szErrorMsg)
            ' The recipient text is shown as the user typed it, line breaks included, not as the
            ' parsed list.
            DoShowMsgBox("Failure to send email to " & vbCrLf & "'" & m_szEmailTo & "'.")
        End If

        ' Invoke waits for UIThreadMsgBox to return, so the controls are unlocked only after the
        ' message box call completes.
        DoTestMailButtonEnable()

    End Sub

    ''' <summary>
    ''' Marshals the message to myForm.UIThreadMsgBox on the UI thread and waits for it to return.
    ''' The title always comes from g_szMsgBoxTitle, and the buttons default to OK.
    ''' </summary>
    Private Sub DoShowMsgBox(ByVal szMsg As String, Optional ByVal oStyle As MessageBoxButtons = MessageBoxButtons.OK)
        myForm.Invoke(New UIThreadMsgBoxDelegate(AddressOf myForm.UIThreadMsgBox), szMsg, oStyle, g_szMsgBoxTitle)
    End Sub

    ''' <summary>
    ''' Only the locking direction does anything; passing True returns at once. Unlocking is done by
    ''' DoTestMailButtonEnable, which also handles the cross-thread case.
    ''' </summary>
    Private Sub TestMailButtonEnable(bEnable As Boolean)
        If (bEnable = True) Then
            Return
        End If

        ' This list and the one in DoTestMailButtonEnable are kept by hand. A control added to the
        ' lock needs a matching line there, or it stays disabled after the test send.
        With myForm
            .cmdAddSingleIp.Enabled = False
            .cmdAddRangeIp.Enabled = False
            .cmdClearIpRange.Enabled = False
            .cmdRefreshSipStatusGrid.Enabled = False
            .cmdLoadCfgFile.Enabled = False
            .cmdImportLsSeriesSingleCfgFile.Enabled = False
            .cmdLoadCfgFolder.Enabled = False
            .cmdLoadSingleCfgFile.Enabled = False
            .chkNeedPhoneCfgFile.Enabled = False
            .optPushConfigFileSetSelect.Enabled = False
            .optPushConfigFileSingleSelect.Enabled = False
            .chkEnableCtmClPushConfig.Enabled = False
            .chkEnableLsPushConfig.Enabled = False
            .chkPushCfgByMac.Enabled = False
            .cmdWriteCfg.Enabled = False
            .cmdImportLsSeriesSingleCfg.Enabled = False
            .cmdEditCfgParam.Enabled = False
            .chkEnableCtmClSeriesFirmwareUpdate.Enabled = False
            .chkEnableCtmClPwdChange.Enabled = False
            .chkEnableLsSeriesPwdChange.Enabled = False
            .chkEnableLsSeriesFirmwareUpdate.Enabled = False
            .chkEnableLsSeriesHsFirmwareUpdate.Enabled = False
            .chkEnableLsSeriesDskFirmwareUpdate.Enabled = False
            .chkEnableLsSeriesRemoteMOH.Enabled = False
            .cmdLoadFirmware.Enabled = False
            .chkScanMasterConfigFileNeed.Enabled = False
            .chkMonitorHsDetection.Enabled = False
            .cmdManualScanNow.Enabled = False
            .cmdScheduleSet.Enabled = False
            .cmdDeviceReboot.Enabled = False
            .cmdPcapUpdate.Enabled = False
            .cmdPrintLogUpdate.Enabled = False
            .cmdPrintLogDebugUpdate.Enabled = False

            ' Text boxes are made read-only rather than disabled, so their contents stay visible
            ' and selectable but cannot be edited during the send.
            .txtAddSingleIp.ReadOnly = True
            .txtAddStartIp.ReadOnly = True
            .txtAddEndIp.ReadOnly = True
            .txtLoadCfgFilePath.ReadOnly = True
            .txtLoadCfgFolderPath.ReadOnly = True
            .txtLoadSingleCfgFilePath.ReadOnly = True
            .txtUpdateCfgName.ReadOnly = True
            .txtUpdateCfgField.ReadOnly = True
            .txtUpdateCfgParam.ReadOnly = True
            .txtFirstPwd.ReadOnly = True
            .txtSecondPwd.ReadOnly = True
            .txtLsSeriesOldPwd.ReadOnly = True
            .txtLsSeriesNewPwd.ReadOnly = True
            .txtLsSeriesConfirmPwd.ReadOnly = True
            .txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True

            ' The schedule start time box and the e-mail alert checkbox are disabled outright,
            ' unlike the read-only text boxes above.
            .txtScheduleScanStartTime.Enabled = False
            .chkEnableEmailAlert.Enabled = False

            ' The menu items are locked too, including Exit, so the application cannot be closed
            ' from the menu while the send runs.
            .ExitToolStripMenuItem.Enabled = False
            .NewMasterFileToolStripMenuItem.Enabled = False
            .ConfigFileGeneratorOption66ToolStripMenuItem.Enabled = False
            .ConfigFileGeneratorToolStripMenuItem.Enabled = False
            .mnuSearch.Enabled = False
            .UserSettingsExcelGeneratorToolStripMenuItem.Enabled = False
            .HandsetConfigFileGeneratorToolStripMenuItem.Enabled = False
            .SyslogServerToolStripMenuItem.Enabled = False
            .LoginAdminPasswordToolStripMenuItem.Enabled = False
            .SettingsToolStripMenuItem.Enabled = False

            .txtTimeSlot.Enabled = False
            .cboTimeRangeUnit.Enabled = False
            .lblTextReportContentFormat.Enabled = False
            .cboTextReportContentFormat.Enabled = False
            .lblScheduleScanStartTime.Enabled = False
            .lblStartTimeSample.Enabled = False

            .chkPcapEnable.Enabled = False
            .txtPcapTftpServerIP.ReadOnly = True
            .chkPcapPacketsInclude.Enabled = False
            .optPcapStart.Enabled = False
            .optPcapStop.Enabled = False

            .chkPrintLogEnable.Enabled = False
            .cboPrintLevel.Enabled = False
            .txtPrintModulesMask.ReadOnly = True
            .txtSyslogServerIP.ReadOnly = True

            .chkLsSeriesSyslogEnable.Enabled = False
            .txtLsSeriesSyslogServerIP.ReadOnly = True
            .txtLsSeriesSyslogServerPort.ReadOnly = True
            .cboLsSeriesLogLevel.Enabled = False

            ' The progress label is the only visible sign of the send. DoTestMailButtonEnable
            ' hides it and clears its text.
            .lblProgressShow.Text = "Sending test mail ... please wait"
            .lblProgressShow.Visible = True


        End With
    End Sub

    ''' <summary>
    ''' Parameterless delegate matching DoTestMailButtonEnable, so the method can marshal itself
    ''' onto the UI thread.
    ''' </summary>
    Private Delegate Sub m_delTestMailButtonEnable()
    ''' <summary>
    ''' Unlocks the form after a test send and may be called from any thread. When it runs off the
    ''' UI thread, each check that finds InvokeRequired calls Invoke to run the whole method on the
    ''' UI thread; there every check takes its Else branch and sets the control. Invoke then returns
    ''' to the worker, which goes on to the next check.
    ''' </summary>
    Private Sub DoTestMailButtonEnable()

        ' Every block follows one pattern: marshal when the control belongs to another thread,
        ' otherwise set the property directly.
        If (myForm.cmdAddSingleIp.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdAddSingleIp.Enabled = True
        End If

        If (myForm.cmdAddRangeIp.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdAddRangeIp.Enabled = True
        End If
        If (myForm.cmdClearIpRange.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdClearIpRange.Enabled = True
        End If
        If (myForm.cmdRefreshSipStatusGrid.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdRefreshSipStatusGrid.Enabled = True
        End If
        If (myForm.cmdLoadCfgFile.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdLoadCfgFile.Enabled = True
        End If
        If (myForm.cmdImportLsSeriesSingleCfgFile.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdImportLsSeriesSingleCfgFile.Enabled = True
        End If
        If (myForm.chkNeedPhoneCfgFile.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkNeedPhoneCfgFile.Enabled = True
        End If
        If (myForm.chkEnableCtmClPushConfig.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableCtmClPushConfig.Enabled = True
        End If
        If (myForm.chkEnableLsPushConfig.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsPushConfig.Enabled = True
        End If
        If (myForm.chkPushCfgByMac.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkPushCfgByMac.Enabled = True
        End If
        If (myForm.cmdWriteCfg.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdWriteCfg.Enabled = True
        End If
        If (myForm.cmdImportLsSeriesSingleCfg.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdImportLsSeriesSingleCfg.Enabled = True
        End If
        If (myForm.cmdEditCfgParam.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdEditCfgParam.Enabled = True
        End If
        If (myForm.chkEnableCtmClPwdChange.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableCtmClPwdChange.Enabled = True
        End If
        If (myForm.chkEnableLsSeriesPwdChange.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsSeriesPwdChange.Enabled = True
        End If
        If (myForm.chkEnableCtmClSeriesFirmwareUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableCtmClSeriesFirmwareUpdate.Enabled = True
        End If
        If (myForm.chkEnableLsSeriesFirmwareUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsSeriesFirmwareUpdate.Enabled = True
        End If
        If (myForm.chkEnableLsSeriesHsFirmwareUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsSeriesHsFirmwareUpdate.Enabled = True
        End If
        If (myForm.chkEnableLsSeriesDskFirmwareUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsSeriesDskFirmwareUpdate.Enabled = True
        End If
        If (myForm.chkEnableLsSeriesRemoteMOH.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableLsSeriesRemoteMOH.Enabled = True
        End If
        If (myForm.cmdLoadFirmware.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdLoadFirmware.Enabled = True
        End If
        If (myForm.cmdDeviceReboot.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdDeviceReboot.Enabled = True
        End If
        If (myForm.cmdDeviceDeleteAllHs.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdDeviceDeleteAllHs.Enabled = True
        End If
        If (myForm.cmdHandsetStatus.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdHandsetStatus.Enabled = True
        End If
        If (myForm.chkScanMasterConfigFileNeed.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkScanMasterConfigFileNeed.Enabled = True
        End If
        If (myForm.chkMonitorHsDetection.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkMonitorHsDetection.Enabled = True
        End If
        If (myForm.cmdManualScanNow.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdManualScanNow.Enabled = True
        End If
        If (myForm.cmdScheduleSet.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdScheduleSet.Enabled = True
        End If
        If (myForm.txtAddSingleIp.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtAddSingleIp.ReadOnly = False
        End If
        If (myForm.txtAddStartIp.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtAddStartIp.ReadOnly = False
        End If
        If (myForm.txtAddEndIp.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtAddEndIp.ReadOnly = False
        End If
        If (myForm.txtLoadCfgFilePath.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLoadCfgFilePath.ReadOnly = False
        End If
        If (myForm.txtLoadCfgFolderPath.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLoadCfgFolderPath.ReadOnly = False
        End If
        If (myForm.txtLoadSingleCfgFilePath.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLoadSingleCfgFilePath.ReadOnly = False
        End If
        If (myForm.txtUpdateCfgName.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtUpdateCfgName.ReadOnly = False
        End If
        If (myForm.txtUpdateCfgField.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtUpdateCfgField.ReadOnly = False
        End If
        If (myForm.txtUpdateCfgParam.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtUpdateCfgParam.ReadOnly = False
        End If
        If (myForm.txtFirstPwd.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtFirstPwd.ReadOnly = False
        End If
        If (myForm.txtSecondPwd.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtSecondPwd.ReadOnly = False
        End If
        If (myForm.txtLsSeriesOldPwd.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLsSeriesOldPwd.ReadOnly = False
        End If
        If (myForm.txtLsSeriesNewPwd.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLsSeriesNewPwd.ReadOnly = False
        End If
        If (myForm.txtLsSeriesConfirmPwd.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLsSeriesConfirmPwd.ReadOnly = False
        End If
        If (myForm.txtLoadCtmClSeriesFirmwareFilePath.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = False
        End If
        If (myForm.txtScheduleScanStartTime.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtScheduleScanStartTime.Enabled = True
        End If

        ' ToolStripMenuItem is not a Control and has no InvokeRequired, so the menu strip's thread
        ' check stands in for each of its items.
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.ExitToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.NewMasterFileToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.ConfigFileGeneratorOption66ToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.mnuSearch.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.LoginAdminPasswordToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.SettingsToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.ConfigFileGeneratorToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.UserSettingsExcelGeneratorToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.HandsetConfigFileGeneratorToolStripMenuItem.Enabled = True
        End If
        If (myForm.MenuStripObj.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            ' The syslog server item is enabled only when that executable exists in the
            ' application's startup folder, so it can stay disabled even after the unlock.
            If (System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\CynorelSyslogServer.exe") = True) Then
                myForm.SyslogServerToolStripMenuItem.Enabled = True
            Else
                myForm.SyslogServerToolStripMenuItem.Enabled = False
            End If
        End If

        ' cboTimeRangeUnit is unlocked here, while txtTimeSlot is handled further down.
        If (myForm.cboTimeRangeUnit.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cboTimeRangeUnit.Enabled = True
        End If

        If (myForm.lblTimeSlotRange.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblTimeSlotRange.Enabled = True
        End If

        If (myForm.lblTimeSlot.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblTimeSlot.Enabled = True
        End If

        If (myForm.lblTextReportContentFormat.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblTextReportContentFormat.Enabled = True
        End If

        If (myForm.cboTextReportContentFormat.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cboTextReportContentFormat.Enabled = True
        End If

        If (myForm.lblScheduleScanStartTime.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblScheduleScanStartTime.Enabled = True
        End If

        If (myForm.lblStartTimeSample.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblStartTimeSample.Enabled = True
        End If

        If (myForm.txtTimeSlot.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtTimeSlot.Enabled = True
        End If

        If (myForm.chkEnableEmailAlert.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkEnableEmailAlert.Enabled = True
        End If

        ' Hides the progress label shown by TestMailButtonEnable and clears its text, so it is
        ' blank the next time it is shown.
        If (myForm.lblProgressShow.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.lblProgressShow.Visible = False
            myForm.lblProgressShow.Text = ""
        End If

        If (myForm.cmdPcapUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdPcapUpdate.Enabled = True
        End If

        If (myForm.chkPcapEnable.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkPcapEnable.Enabled = True
        End If

        If (myForm.txtPcapTftpServerIP.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            ' The PCAP server address becomes editable again by clearing ReadOnly, matching how it
            ' was locked.
            myForm.txtPcapTftpServerIP.ReadOnly = False
        End If

        If (myForm.chkPcapPacketsInclude.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkPcapPacketsInclude.Enabled = True
        End If

        If (myForm.optPcapStart.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.optPcapStart.Enabled = True
        End If

        If (myForm.optPcapStop.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.optPcapStop.Enabled = True
        End If

        If (myForm.cmdPrintLogUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdPrintLogUpdate.Enabled = True
        End If

        If (myForm.chkPrintLogEnable.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkPrintLogEnable.Enabled = True
        End If

        If (myForm.cboPrintLevel.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            ' The print level box follows g_bPrintLogEnable instead of being enabled
            ' unconditionally, so it returns to the state the logging setting calls for.
            If (g_bPrintLogEnable) Then
                myForm.cboPrintLevel.Enabled = True
            Else
                myForm.cboPrintLevel.Enabled = False
            End If
        End If

        If (myForm.txtPrintModulesMask.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            ' The modules mask and syslog address below are unlocked by clearing ReadOnly,
            ' matching how they were locked.
            myForm.txtPrintModulesMask.ReadOnly = False
        End If

        If (myForm.txtSyslogServerIP.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtSyslogServerIP.ReadOnly = False
        End If

        If (myForm.cmdPrintLogDebugUpdate.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.cmdPrintLogDebugUpdate.Enabled = True
        End If

        If (myForm.chkLsSeriesSyslogEnable.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.chkLsSeriesSyslogEnable.Enabled = True
        End If

        If (myForm.txtLsSeriesSyslogServerIP.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLsSeriesSyslogServerIP.ReadOnly = False
        End If

        If (myForm.txtLsSeriesSyslogServerPort.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            myForm.txtLsSeriesSyslogServerPort.ReadOnly = False
        End If

        If (myForm.cboLsSeriesLogLevel.InvokeRequired = True) Then
            myForm.Invoke(New m_delTestMailButtonEnable(AddressOf DoTestMailButtonEnable))
        Else
            ' The series log level box follows g_bLsSeriesPrintLogEnable, so it stays disabled
            ' when that logging is off.
            If (g_bLsSeriesPrintLogEnable) Then
                myForm.cboLsSeriesLogLevel.Enabled = True
            Else
                myForm.cboLsSeriesLogLevel.Enabled = False
            End If
        End If

    End Sub

End Class
