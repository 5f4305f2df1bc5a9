' Backs the main form with thread-safe updates to the shared phone dictionary, stop-aware waiting,
' settings-file and folder checks, status-grid relabelling, and the handlers that start manual and
' scheduled scans. Phone records are only mutated under g_oSipPhoneDictionaryLock, and grid status
' cells under g_oSyncLockSipPhoneStatusGrid, so worker threads and the UI thread share them
' through those locks. A scan starts only after an ordered chain: login passwords are obtained,
' inputs are validated, settings are saved, the IP range is written out, and the thread pool is
' capped. Only then is PrepareIpElementScan called or the schedule timer started. The Stop button
' and WaitTimeOutFunc communicate through g_bStopRequest, which each scan start clears first.
Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Form Sub & Function"

    ''' <summary>
    ''' Overwrites ten descriptive fields of an existing phone record and returns that same object.
    ''' The key must already be in g_dictSipPhone, since the record is fetched with Item rather than
    ''' created. The record is taken out and put back under the same key entirely inside the lock,
    ''' so no other thread that takes the lock can see the key missing.
    ''' </summary>
    Public Function UpdateSipInfo(ByVal szKey As String, ByVal szRoomNum As String, ByVal szLine1Extension As String, ByVal szLine2Extension As String, ByVal szStatus As String, ByVal szFirmware As String, ByVal szSerialNumber As String, ByVal szFrequnecyBand As String, ByVal szModelNum As String, ByVal szConfigVer As String, ByVal szSyslogStatus As String) As clsSipPhone

        Dim objSyncTelnetPhone As clsSipPhone = Nothing

        SyncLock g_oSipPhoneDictionaryLock
            objSyncTelnetPhone = g_dictSipPhone.Item(szKey)
            g_dictSipPhone.Remove(szKey)

            objSyncTelnetPhone.m_szRoomNumber = szRoomNum
            objSyncTelnetPhone.m_szLine1Extension = szLine1Extension
            objSyncTelnetPhone.m_szLine2Extension = szLine2Extension
            objSyncTelnetPhone.m_szStatus = szStatus
            objSyncTelnetPhone.m_szFirmwareVersion = szFirmware
            objSyncTelnetPhone.m_szModelNumber = szModelNum
            objSyncTelnetPhone.m_szSerialNumber = szSerialNumber
            objSyncTelnetPhone.m_szFrequnecyBand = szFrequnecyBand
            objSyncTelnetPhone.m_szCfgVer = szConfigVer
            objSyncTelnetPhone.m_szSyslogStatus = szSyslogStatus

            g_dictSipPhone.Add(szKey, objSyncTelnetPhone)
        End SyncLock

        Return objSyncTelnetPhone

    End Function

    ''' <summary>
    ''' Same remove, mutate and re-add pattern as UpdateSipInfo, but it only touches status and
    ''' firmware version, for use once a firmware change has finished.
    ''' </summary>
    Public Sub UpdateSipFirmware(ByVal szKey As String, ByVal szStatus As String, ByVal szNewFirmware As String)

        SyncLock g_oSipPhoneDictionaryLock
            Dim objSyncTelnetPhone As clsSipPhone = g_dictSipPhone.Item(szKey)
            g_dictSipPhone.Remove(szKey)

            objSyncTelnetPhone.m_szStatus = szStatus
            objSyncTelnetPhone.m_szFirmwareVersion = szNewFirmware
            g_dictSipPhone.Add(szKey, objSyncTelnetPhone)
        End SyncLock

    End Sub

    Public Sub ShowLogMsg(ByVal szText As String)

    End Sub

    ''' <summary>
    ''' Waits iSecond seconds in ten slices, so a stop request is noticed within one slice rather
    ''' than at the end.
    ''' </summary>
    Public Function WaitTimeOutFunc(ByVal iSecond As Integer) As ErrorCode

        Dim iInterval As Integer
        Dim iLoopCnt As Integer

        iLoopCnt = 1
        'Loop 10 times is ok.
        Do While iLoopCnt <= 10
            ' The flag is checked before every slice, so a stop set by the Stop button aborts the
            ' wait before the next sleep starts.
            If g_bStopRequest Then
                Return ErrorCode.StopRequest
            End If

            ' Each slice is iSecond*100 ms, and ten slices give iSecond seconds in total; for
            ' example, iSecond = 3 sleeps 300 ms ten times, which is 3 s. With iSecond = 0, the
            ' loop still runs ten times without sleeping.
            iInterval = iSecond * 100

            Thread.Sleep(iInterval)
            ' Pumps the message loop between slices, so the form stays responsive when this runs
            ' on the UI thread.
            Application.DoEvents()
            iLoopCnt = iLoopCnt + 1
        Loop

        Return ErrorCode.Ok
    End Function

    Public Function CheckFileExist(ByVal szFilePath As String) As Boolean

        Dim bRet As Boolean

        If File.Exists(szFilePath) Then
            bRet = True
        Else
            bRet = False
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Validation only applies when the phone cfg checkbox is ticked; otherwise it returns True
    ''' with an empty message. When it returns False, szErrorMsg holds the text to show the user: an
    ''' empty path, a missing folder, or a folder with no *.cfg files at its top level.
    ''' </summary>
    Public Function CheckFolderExist(ByVal szFolderPath As String, ByRef szErrorMsg As String) As Boolean

        szErrorMsg = ""
        If Me.chkNeedPhoneCfgFile.Checked Then
            If szFolderPath <> "" Then
                Dim oDirObj As New DirectoryInfo(szFolderPath)

                If oDirObj.Exists Then
                    If Directory.GetFiles(szFolderPath, "*.cfg").Length > 0 Then
                        Return True
                    Else
                        szErrorMsg = "The folder for CTM and CL series does not contain any cfg files."
                        Return False
                    End If
                Else
                    szErrorMsg = "Folder not found."
                    Return False
                End If
            Else
                szErrorMsg = "Please load the phone cfg folder path for CTM and CL series."
                Return False
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reports whether any non-comment line defines szTarget as a key. Leading whitespace is
    ''' dropped, and blank lines and lines starting with ";" or "#" are skipped. A line counts only
    ''' if splitting on "=" gives exactly two parts and the trimmed left part equals szTarget,
    ''' case-sensitively. For example, "  Port = 5060" matches "Port", but "Port=a=b" does not.
    ''' </summary>
    Public Function CheckSettingsParamExist(ByVal szFilePath As String, ByVal szTarget As String) As Boolean

        Dim szLine As String
        Dim oSr As New StreamReader(szFilePath)
        Dim aryParts As String() = Nothing

        Do While oSr.EndOfStream <> True
            szLine = oSr.ReadLine
            szLine = szLine.TrimStart

            If szLine = "" OrElse (szLine.StartsWith(";") Or szLine.StartsWith("#")) Then
                Continue Do
            End If

            aryParts = szLine.Split("=")
            If aryParts.Length = 2 Then
                If aryParts(0).Trim = szTarget Then
                    ' Closes the reader before the early return, so the file is not left open on a
                    ' match.
                    oSr.Close()
                    oSr.Dispose()
                    Return True
                End If
            End If
        Loop

        oSr.Close()
        oSr.Dispose()
        Return False

    End Function

    ''' <summary>
    ''' Returns False and sets szError when the file name, not the directory part, contains any
    ''' bracket or a space. The space check runs second, so a name with both problems reports the
    ''' space message.
    ''' </summary>
    Private Function CheckFileFormat(ByVal szFilePath As String, ByVal iModelSeries As Integer, ByRef szError As String) As Boolean
        Dim bRet As Boolean
        Dim szSeries As String = ""
        Try
            Dim szFileName As String = Path.GetFileName(szFilePath)

            If iModelSeries = ModelSeries.Ctm_Cl_Series Then
                szSeries = "CTM and CL series"
            Else
                szSeries = "LS series"
            End If

            szError = ""
            bRet = True

            If InStr(szFileName, "(") > 0 Or InStr(szFileName, ")") > 0 Or InStr(szFileName, "[") > 0 Or InStr(szFileName, "]") > 0 Or InStr(szFileName, "{") > 0 Or InStr(szFileName, "}") > 0 Then
                szError = "Invalid filename format in " & szSeries & "." & ControlChars.NewLine & "The filename cannot contain brackets."
                bRet = False
            End If

            If InStr(szFileName, " ") > 0 Then
                szError = "Invalid filename format in " & szSeries & "." & ControlChars.NewLine & "The filename cannot contain space."
                bRet = False
            End If

        Catch ex As Exception
            ' Any exception, such as an invalid path for Path.GetFileName, is treated as a bad
            ' format.
            bRet = False
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Finds the first line with no ";" anywhere in it that contains szTarget as a substring and
    ''' also contains "=". It returns the text between the first and second "=" without trimming.
    ''' For example, "Name=abc" gives "abc". Because the match is a substring, "Port" also matches
    ''' "SipPort=5060". If nothing matches, the result is still Ok, with szRet empty.
    ''' </summary>
    Private Function ReadFileContent(ByVal szFilePath As String, ByVal szTarget As String, ByRef szRet As String) As ErrorCode

        szRet = ""
        If CheckFileExist(szFilePath) Then
            Dim szLine As String
            Dim oSr As New StreamReader(szFilePath)

            Do While oSr.EndOfStream <> True
                szLine = oSr.ReadLine
                ' Lines containing ";" are skipped entirely, even when the ";" comes after the
                ' value.
                If InStr(szLine, ";") = 0 Then
                    If InStr(szLine, szTarget) > 0 AndAlso InStr(szLine, "=") > 0 Then
                        Dim aryParts As String() = szLine.Split("=")
                        szRet = aryParts(1)
                        Exit Do
                    Else
                        szRet = ""
                    End If
                End If
            Loop

            oSr.Close()
            oSr.Dispose()
            Return ErrorCode.Ok
        Else
            Return ErrorCode.FileNotExisted
        End If

    End Function

    ''' <summary>
    ''' Column 16 holds each row's status text. Every row still waiting ("Queuing") is relabelled so
    ''' the user can see that it will not run after a stop.
    ''' </summary>
    Public Sub ChangeStopRequestState()

        SyncLock g_oSyncLockSipPhoneStatusGrid
            For i As Integer = 0 To dgvSipPhone.Rows.Count - 1
                If InStr(dgvSipPhone.Item(16, i).Value, "Queuing") > 0 Then
                    dgvSipPhone.Item(16, i).Value = "Stop Request ..."
                End If
            Next
        End SyncLock

    End Sub

#End Region


#Region "Form Scan"

    ''' <summary>
    ''' Performs the same Queuing-to-stop relabelling as ChangeStopRequestState under the same grid
    ''' lock, then returns 0.
    ''' </summary>
    Public Function ReturnNumOfDeviceProcess() As Integer

        SyncLock g_oSyncLockSipPhoneStatusGrid
            For i As Integer = 0 To dgvSipPhone.Rows.Count - 1
                If InStr(dgvSipPhone.Item(16, i).Value, "Queuing") > 0 Then
                    dgvSipPhone.Item(16, i).Value = "Stop Request ..."
                End If
            Next
        End SyncLock

        Return 0

    End Function

#Region "Button - Load IP range"

    Private Sub cmdScanMasterConfigFileLoad_Click(sender As Object, e As EventArgs) Handles cmdScanMasterConfigFileLoad.Click

        ' Show the dialog.
        objOpenScanCfgFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenScanCfgFileDialog.Title = "Select a Master File"
        objOpenScanCfgFileDialog.Filter = "Excel (*.xlsx)|*.xlsx"
        objOpenScanCfgFileDialog.RestoreDirectory = True
        If objOpenScanCfgFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtScanMasterConfigFilePath.Text = objOpenScanCfgFileDialog.FileName
            ' Remembers the chosen folder, so the next file dialog opens there.
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenScanCfgFileDialog.FileName)
        End If

    End Sub

    Private Sub cmdOpenReportFolderAndStop_Click(sender As Object, e As EventArgs) Handles cmdOpenReportFolderAndStop.Click

        ' The button caption selects the action. It reads "View Report Folder" when idle and
        ' "Stop" while a scan runs.
        If cmdOpenReportFolderAndStop.Text = "View Report Folder" Then
            Dim szReportFolder As String = g_szDataPath & "\Monitoring_Report"

            ' Dir returns an empty string when the folder is missing, so the report folder is
            ' created before it is opened.
            If Dir(szReportFolder, vbDirectory) = "" Then
                MkDir(szReportFolder)
            End If

            OpenFolder(szReportFolder)

        ElseIf cmdOpenReportFolderAndStop.Text = "Stop" Then
            objStripStatusLabel.Text = "Stop request ... please wait"
            ' Raising the flag is what running scan code such as WaitTimeOutFunc polls. The button
            ' is disabled so the request is issued only once.
            g_bStopRequest = True
            Me.cmdOpenReportFolderAndStop.Enabled = False
        End If

    End Sub

#End Region

#Region "Button - Scan"

    ''' <summary>
    ''' The run status is set to ManualScan up front. Both paths that start a scan leave through
    ''' Exit Sub and keep it; a cancelled login resets it to Idle before its Exit Sub, and every
    ''' validation failure falls through to the reset to Idle at the end.
    ''' </summary>
    Private Sub cmdManualScanNow_Click(sender As Object, e As EventArgs) Handles cmdManualScanNow.Click

        Dim eRet As ErrorCode
        g_iToolRunTimeStatus = RunTimeMode.ManualScan

        If Me.dgvMonitorIpRange.RowCount > 0 Then
            If Me.dgvMonitorIpRange.SelectedRows.Count > 0 Then
                ' The login dialog is shown only when neither series has an admin password yet.
                ' Once either is set, the prompt is skipped.
                If g_szLoginCtmClSeriesAdminPwd = "" And g_szLoginLSSeriesAdminPwd = "" Then
                    If g_frmEnterModelsLoginPwd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                        g_iToolRunTimeStatus = RunTimeMode.Idle
                        Exit Sub
                    End If
                End If

                If g_bScanMasterConfigFileNeed Then
                    If txtScanMasterConfigFilePath.Text <> "" Then
                        If CheckFileExist(Me.txtScanMasterConfigFilePath.Text) Then
                            Me.txtScanSummary.Text = ""
                            If CheckFileExist(g_szShpToolFilePath) Then
                                SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFilePath", txtScanMasterConfigFilePath.Text)
                            Else
                                MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                                       "Save schedule settings to 'SHPTool.txt' fail.",, g_szMsgBoxTitle)
                            End If

                            g_szScanMasterFilePath = Me.txtScanMasterConfigFilePath.Text
                            ' Clears any stop left over from a previous run, or the new scan would
                            ' abort at its first check.
                            g_bStopRequest = False
                            ButtonEnable(False, ButtonEnableMode.DisableAll)
                            WriteIPRangeToFile()

                            ' Caps both worker and I/O pool threads at g_iConcurrentThread before
                            ' the scan queues its per-device work.
                            ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
                            PrepareIpElementScan(RunTimeMode.ManualScan)
                            Exit Sub
                        Else
                            MsgBox("'" & Me.txtScanMasterConfigFilePath.Text & "'" & ControlChars.CrLf &
                                   "File not found.",, g_szMsgBoxTitle)
                        End If
                    Else
                        MsgBox("Please load the master file!",, g_szMsgBoxTitle)
                    End If
                Else
                    ' Without a master file, the scan proceeds directly. The IP-range grid is
                    ' disabled and the device counter is reset, so the display starts from zero.
                    Me.txtScanSummary.Text = ""
                    g_bStopRequest = False

                    If CheckFileExist(g_szShpToolFilePath) Then
                        SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFilePath", txtScanMasterConfigFilePath.Text)
                    Else
                        MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                               "Save schedule settings to 'SHPTool.txt' fail.",, g_szMsgBoxTitle)
                    End If

                    ButtonEnable(False, ButtonEnableMode.DisableAll)
                    Me.dgvShowIpRange.Enabled = False

                    lblScannedDeviceCount.Text = "0 unit(s)"

                    ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
                    PrepareIpElementScan(RunTimeMode.ManualScan)
                    Exit Sub

                End If
            Else
                MsgBox("Please select IP address(s)",, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("Please enter IP address(s).",, g_szMsgBoxTitle)
        End If

        g_iToolRunTimeStatus = RunTimeMode.Idle

    End Sub

#End Region

#Region "Button - Schedule set / stop"

    ''' <summary>
    ''' Validates the email alert fields only when alerts are enabled. Checks run in a fixed order:
    ''' server, port, user name, sender address, password, recipients. The first failure shows a
    ''' message and returns its specific error code. The checks are shallow: the server needs a ".",
    ''' and each address needs an "@".
    ''' </summary>
    Private Function EmailAlertFormatCheck() As ErrorCode

        If chkEnableEmailAlert.Checked = True Then
            'Check SMTP server address.
            If txtEmailSmptServer.Text <> "" Then
                If InStr(txtEmailSmptServer.Text, ".") = 0 Then
                    MsgBox("The format of SMTP server address is invalid.",, g_szMsgBoxTitle)
                    Return ErrorCode.SmtpServerNameError
                End If
            Else
                MsgBox("The SMTP server address cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.SmtpServerNameError
            End If

            'Check SMTP port number.
            If txtEmailSmtpPort.Text <> "" Then
                Try
                    ' A port containing a space is rejected up front. Any other text that CInt
                    ' cannot convert throws and is reported by the Catch as the same port error.
                    If InStr(Me.txtEmailSmtpPort.Text, " ") = 0 Then
                        Dim iCheck As Integer = CInt(txtEmailSmtpPort.Text)
                    Else
                        MsgBox("The SMTP port number is invalid.",, g_szMsgBoxTitle)
                        Return ErrorCode.SmtpServerPortError
                    End If

                Catch ex As Exception
                    MsgBox("The SMTP port number is invalid.",, g_szMsgBoxTitle)
                    Return ErrorCode.SmtpServerPortError
                End Try
            Else
                MsgBox("The SMTP port number cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.SmtpServerPortError
            End If

            'Check user name.
            If txtEmailUserName.Text = "" Then
                MsgBox("The user name cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.UserNameError
            End If

            'Check user email address.
            If txtEmailUserMailAddress.Text <> "" Then
                If InStr(Me.txtEmailUserMailAddress.Text, "@") = 0 Then
                    MsgBox("The format of user email address is invalid.",, g_szMsgBoxTitle)
                    Return ErrorCode.UserEmailAddressError
                End If
            Else
                MsgBox("The user email address cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.UserEmailAddressError
            End If

            'Check email password.
            If txtEmailPwd.Text = "" Then
                MsgBox("The password cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.EmailPasswordError
            End If

            'Check recipient email address.
            Me.txtEmailRecipientMailAddress.Text = Me.txtEmailRecipientMailAddress.Text.Trim

            If txtEmailRecipientMailAddress.Text = "" Then
                MsgBox("The recipient email address cannot be empty.",, g_szMsgBoxTitle)
                Return ErrorCode.RecipientEmailAddressError
            End If

            ' CR is removed and LF becomes a comma, so addresses may be entered one per line or
            ' comma-separated: "a@x" CR LF "b@y" (or LF alone) becomes "a@x,b@y". Blank entries are skipped.
            Dim aryEmails As String() = txtEmailRecipientMailAddress.Text.Replace(Chr(13), "").Replace(Chr(10), ",").Split(",")

            For x As Integer = 0 To aryEmails.Length - 1
                If aryEmails(x).Trim <> "" Then
                    If InStr(aryEmails(x), "@") = 0 Then
                        MsgBox("The format of recipient email address is invalid.",, g_szMsgBoxTitle)
                        Return ErrorCode.RecipientEmailAddressError
                    End If
                End If
            Next

        End If

        Return ErrorCode.Ok

    End Function

    Private Sub cmdScheduleStop_Click(sender As Object, e As EventArgs) Handles cmdScheduleStop.Click

        StopScheduleScanFunc()

    End Sub

    ''' <summary>
    ''' The login prompt appears here and again just before the schedule starts, so passwords are
    ''' still present even after validation or saving.
    ''' </summary>
    Private Sub cmdScheduleSet_Click(sender As Object, e As EventArgs) Handles cmdScheduleSet.Click

        Dim eRet As ErrorCode

        If g_szLoginCtmClSeriesAdminPwd = "" And g_szLoginLSSeriesAdminPwd = "" Then
            If g_frmEnterModelsLoginPwd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        If Me.dgvMonitorIpRange.RowCount > 0 Then
            ' Counts selected rows through the row collection, so at least one IP range row must
            ' be selected before a schedule can be set.
            If Me.dgvMonitorIpRange.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                If g_bScanMasterConfigFileNeed Then
                    If txtScanMasterConfigFilePath.Text = "" Then
                        MsgBox("Please load the master file!",, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                End If

                If txtScheduleScanStartTime.Text <> "" Then
                    txtScheduleScanStartTime.Text = txtScheduleScanStartTime.Text.Trim

                    If StartTimeFormatCheck(txtScheduleScanStartTime.Text) Then
                        Me.txtTimeSlot.Text = Me.txtTimeSlot.Text.Trim

                        If TimeSlotFormatCheck(txtTimeSlot.Text) Then
                            'Check email format.
                            eRet = EmailAlertFormatCheck()

                            If eRet = ErrorCode.Ok Then
                                ' Settings are saved before the timer starts, so a failed save
                                ' leaves no schedule running.
                                eRet = SaveScheduleSettings()

                                If eRet = ErrorCode.Ok Then
                                    If g_szLoginCtmClSeriesAdminPwd = "" And g_szLoginLSSeriesAdminPwd = "" Then
                                        If g_frmEnterModelsLoginPwd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                                            Exit Sub
                                        End If
                                    End If

                                    WriteIPRangeToFile()
                                    ' Writes the selected IP ranges and caps the thread pool
                                    ' before starting, following the same order as the manual
                                    ' scan.
                                    ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)

                                    StartScheduleScanFunc()
                                Else
                                    MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                                           "Save schedule settings to 'SHPTool.txt' fail.",, g_szMsgBoxTitle)
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If
                        Else
                            MsgBox("Invalid schedule time range.",, g_szMsgBoxTitle)
                            Exit Sub
                        End If
                    Else
                        MsgBox("Please enter the valid start time format. (e.g. 15:08)",, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                Else
                    MsgBox("Please enter the start time.",, g_szMsgBoxTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Please select row(s) in IP range table.",, g_szMsgBoxTitle)
                Exit Sub
            End If
        Else
            MsgBox("Please enter the IP range!",, g_szMsgBoxTitle)
        End If

    End Sub

    ''' <summary>
    ''' Before arming the timer, verifies that the master file exists and that its MAC address or
    ''' extension column, depending on the checkbox, can be read and has no duplicates. Every
    ''' failure jumps to SCHEDULE_SCAN_STOP, so a schedule that cannot start is also cleared from
    ''' the saved settings.
    ''' </summary>
    Private Sub StartScheduleScanFunc()

        Dim eRet As ErrorCode
        Dim aryMacAddress As String() = Nothing
        Dim dictMac As New Dictionary(Of String, String)
        Dim strMultipleCheckType As String
        Dim iLoopCnt As Integer
        Dim szMsg As String = ""

        If g_bScanMasterConfigFileNeed Then
            If CheckFileExist(g_szScanMasterFilePath) = False Then
                MsgBox("'" & g_szScanMasterFilePath & "'" & ControlChars.CrLf &
                       "File not found. The operation of scheduled scan is stopped!",, g_szMsgBoxTitle)
                GoTo SCHEDULE_SCAN_STOP
            End If

            If chkMonitorByMac.Checked Then
                strMultipleCheckType = "MAC Address"

                eRet = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "MacAddress", aryMacAddress, szMsg)
                If eRet <> ErrorCode.Ok Then
                    MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                           "Master config excel cannot be read.",, Nothing)
                    GoTo SCHEDULE_SCAN_STOP
                ElseIf aryMacAddress Is Nothing Then
                    eRet = ErrorCode.MacRecordInMasterFileNotExist
                    MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                           "Master config excel does not contain MAC address column.",, Nothing)

                    GoTo SCHEDULE_SCAN_STOP
                End If
            Else
                strMultipleCheckType = "extension"

                eRet = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "extension", aryMacAddress, szMsg)
                If eRet <> ErrorCode.Ok Then
                    MsgBox("Error: [" & eRet.ToString() & "]" & ControlChars.CrLf &
                           "Master config excel cannot be read.",, Nothing)

                    GoTo SCHEDULE_SCAN_STOP
                End If
            End If

            If aryMacAddress IsNot Nothing Then
                If aryMacAddress.Length > 0 Then
                    For iLoopCnt = 0 To aryMacAddress.Length - 1
                        ' Values are compared in lower case, so "AA:BB" and "aa:bb" count as
                        ' duplicates. The first repeat aborts the whole schedule. The dictionary
                        ' is keyed by row position and used only for this duplicate test.
                        If dictMac.ContainsValue(aryMacAddress(iLoopCnt).ToLower) = False Then
                            dictMac.Add(iLoopCnt, aryMacAddress(iLoopCnt).ToLower)
                        Else
                            MsgBox("Error: The " & strMultipleCheckType & " [" & aryMacAddress(iLoopCnt).ToUpper & "]" & " in Excel file is duplicated.",, g_szMsgBoxTitle)
                            GoTo SCHEDULE_SCAN_STOP
                        End If
                    Next
                Else
                    MsgBox("Error: The Excel file has no " & strMultipleCheckType & ".",, g_szMsgBoxTitle)
                    GoTo SCHEDULE_SCAN_STOP
                End If
            Else
                MsgBox("Error: [" & eRet.ToString() & "]" & " Read " & strMultipleCheckType & " from Excel file fail.",, g_szMsgBoxTitle)
                GoTo SCHEDULE_SCAN_STOP
            End If
        End If

        ' The schedule is armed only if the IP range grid has rows. The selection is saved first,
        ' then a one-second timer is started, and the start button is disabled. Return skips the
        ' stop block.
        If Me.dgvShowIpRange.RowCount > 0 Then
            SaveIpRangeSelectionIndex()
            Me.ScheduleScanTimer.Interval = 1000
            Me.ScheduleScanTimer.Start()
            StartScheduleScanButtonEnable(False)
            Return
        Else
            MsgBox("Error: IP range is empty or not valid." & ControlChars.CrLf &
                   "The operation of scheduled scan is stopped!",, g_szMsgBoxTitle)
        End If

' Reached by every failure above, including an empty IP range.
SCHEDULE_SCAN_STOP:

        StopScheduleScanFunc()

    End Sub

    ''' <summary>
    ''' Tears a schedule down in both the settings file and memory. It writes mode "0" and an empty
    ''' range index to the settings file, clears the schedule flag, stops the timer, removes startup
    ''' auto-run, and re-enables the start button. This way a later launch does not resume the
    ''' schedule.
    ''' </summary>
    Private Sub StopScheduleScanFunc()
        SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "0")
        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", "")
        g_bScheduleScanMode = False
        Me.ScheduleScanTimer.Stop()
        RemoveAutoRunAtStartup()
        StartScheduleScanButtonEnable(True)
    End Sub

#End Region

#End Region

End Class
