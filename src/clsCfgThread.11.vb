' Updates the root password on each IP address in a shared pool from a worker thread, then reports
' the result and marshals many small status updates onto the UI thread of the main form. Each
' UpdatePwdThreadProc run takes one address under g_oUpdatePwdLock, pings it and logs in either
' through the web portal or through Telnet. It reads the device's identity, sets g_szNewPassword,
' and checks it by logging in again as root. The result is stored in g_dictSipPhone and added to
' the grid, and the worker that finishes last resets the tool to idle. The Do* helpers share one
' pattern: when called off the UI thread they re-invoke themselves through myForm.Invoke, which
' blocks the caller until the UI thread has run them.
Imports System.Net
Imports System.Threading

Partial Public Class clsCfgThread


#Region "STATIC FUNCTION"

    ''' <summary>
    ''' Runs once per worker thread and handles exactly one pool address; every path, including each
    ''' early GoTo, ends at UPDATE_PWD_FINISH so that the device is recorded and the finished count
    ''' is advanced.
    ''' </summary>
    Private Sub UpdatePwdThreadProc()
        Dim iRet As ErrorCode
        Dim bHaveRegisterFile As Boolean
        Dim bRegisterStatus As Boolean
        Dim bIsCordlessPhone As Boolean
        Dim szScanIp As String = ""
        Dim szMAC As String = ""
        Dim szFwVer As String = ""
        Dim szSerialNumber As String = ""
        Dim szFreqBand As String = ""
        Dim szModelNum As String = ""
        Dim szCfgVer As String = ""
        Dim szFlashSize As String = ""
        Dim szHs1Ver As String = ""
        Dim szHs2Ver As String = ""
        Dim szHs3Ver As String = ""
        Dim szHs4Ver As String = ""
        Dim szAccount1 As String = ""
        Dim szAccount2 As String = ""
        Dim oSocket As New clsSIPSocket
        Dim szRoomNumber As String = ""
        Dim szLine1Extension As String = ""
        Dim szLine2Extension As String = ""
        Dim szDeviceState As String = ""
        Dim oSipPhone As New clsSipPhone
        Dim oLoginInfo As New LoginInfo
        ' Page-layout flags start False and are handed along the web reads below, so the home-menu
        ' read must come before the phone-info read that takes the same variables.
        Dim bHaveLoadHtmlCgiUrl As Boolean = False
        Dim bIsCgiHotelInfoPage As Boolean = False
        Dim bMergeLine1Line2SipAccountPage As Boolean = False
        Dim bHaveFirmwareConfirmPage As Boolean = False
        Dim bHasSyslogMenu As Boolean = False
        Dim bIsSyslogSupport As Boolean = False
        Dim bIsSyslogEnable As Boolean = False
        Dim szSyslogStatus As String = ""
        Dim szErrorString As String = ""

        ' The index is raised and used inside one lock so that two workers never take the same
        ' pool slot; the first worker asks for slot 1, the second for slot 2, and so on.
        SyncLock g_oUpdatePwdLock
            m_iUpdatePwdThreadIndex += 1
            szScanIp = GetUpdatePwdIpFromPool(m_iUpdatePwdThreadIndex)
        End SyncLock

        ' An empty address from the pool skips all device work, but the method still falls through
        ' to the finish block.
        If szScanIp <> "" Then
            oDataLog.OpenDiscoveryLog(szScanIp, "Update password", g_bIsWebLogin)


            ' A stop request that arrives after the log is opened still records the device, with
            ' StopRequest as its error code.
            If g_bStopRequest Then
                iRet = ErrorCode.StopRequest
                GoTo UPDATE_PWD_FINISH
            End If

            ShowScanningIp(szScanIp)

            '0. Ping test
            iRet = oSocket.PingFunction(szScanIp, g_iPingMillisecondsTimeout)
            ' Any ping result other than Ok ends the run before any login is tried, and the device
            ' is marked Unknown.
            If iRet <> ErrorCode.Ok Then
                oDataLog.OperationLog(szScanIp, "Ping device fail")
                GoTo UPDATE_PWD_FINISH
            End If


            ' Change password thru web portal
            Dim oCookieContainer As System.Net.CookieContainer = Nothing
            Dim iActionRetryCount As Integer
            If g_bIsWebLogin Then
                oDataLog.OperationLog(szScanIp, "Change password thru web portal.")
                ' On success, ProcessWebLogin fills oLoginInfo with the username, password and
                ' HTTPS choice that every later web call uses, and it also fills the cookie
                ' container.
                iRet = ProcessWebLogin(szScanIp, oSocket, oCookieContainer, oLoginInfo, szErrorString)
                If (iRet <> ErrorCode.Ok) Then
                    GoTo UPDATE_PWD_FINISH
                End If

                'Get firmware version
                For iActionRetryCount = 0 To g_iWebRequestReTry
                    ' Each retry is written to both the operation log and the HTML log, so the two
                    ' logs stay in step.
                    If iActionRetryCount > 0 Then
                        oDataLog.OperationLog(szScanIp, "Web get firmware version need retry ... #" & iActionRetryCount)
                    End If
                    If iActionRetryCount > 0 Then
                        oDataLog.HtmlLog(szScanIp, "Web get firmware version need retry ... #" & iActionRetryCount)
                    End If

                    iRet = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szScanIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, szMAC, szModelNum, szFwVer, szSerialNumber, szFreqBand, szFlashSize, szErrorString)

                    If iRet = ErrorCode.Ok Then
                        Exit For
                    End If
                Next

                If iRet <> ErrorCode.Ok Then
                    GoTo UPDATE_PWD_FINISH
                End If

                'Get home info
                For iActionRetryCount = 0 To g_iWebRequestReTry
                    If iActionRetryCount > 0 Then
                        oDataLog.OperationLog(szScanIp, "Get home menu info need retry ... #" & iActionRetryCount)
                    End If
                    If iActionRetryCount > 0 Then
                        oDataLog.HtmlLog(szScanIp, "Get home menu info need retry ... #" & iActionRetryCount)
                    End If

                    iRet = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szScanIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHasSyslogMenu, szErrorString)

                    If iRet = ErrorCode.Ok Then
                        Exit For
                    End If
                Next

                If iRet <> ErrorCode.Ok Then
                    oDataLog.OperationLog(szScanIp, "Get home menu info fail." + vbCrLf + szErrorString)
                    GoTo UPDATE_PWD_FINISH
                End If

                ' The phone-info read returns the room and extension values and the register and
                ' syslog flags that the state strings below are built from.
                For iActionRetryCount = 0 To g_iWebRequestReTry
                    If iActionRetryCount > 0 Then
                        oDataLog.OperationLog(szScanIp, "Get phone information need retry ... #" & iActionRetryCount)
                    End If
                    If iActionRetryCount > 0 Then
                        oDataLog.HtmlLog(szScanIp, "Get phone information need retry ... #" & iActionRetryCount)
                    End If

                    iRet = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szScanIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHasSyslogMenu, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bIsSyslogEnable, szErrorString)

                    If iRet = ErrorCode.Ok Then
                        Exit For
                    End If

                Next
                If iRet <> ErrorCode.Ok Then
                    GoTo UPDATE_PWD_FINISH
                End If
            Else
                ' In the Telnet path, one GetDeviceInfoStatus call gathers the same identity
                ' fields that the three web reads gather.
                oDataLog.OperationLog(szScanIp, "Change password thru telnet.")
                'Get firmware version
                'Step 1. TCP connect, with the CTM/CL login: only those phones take Telnet
                oLoginInfo = oSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                iRet = oSocket.TcpConnect(szScanIp, oLoginInfo.szUsername, oLoginInfo.szPwd)
                If iRet <> ErrorCode.Ok Then
                    oDataLog.OperationLog(szScanIp, "Device login fail")
                    GoTo UPDATE_PWD_FINISH
                End If

                'Step 2. Read firmware version
                iRet = oSocket.GetDeviceInfoStatus(szScanIp, szRoomNumber, szLine1Extension, szLine2Extension, szMAC, szModelNum, szFwVer, szSerialNumber, szFreqBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bIsSyslogEnable)
            End If
            ' Only the Telnet result is still unchecked at this point, because each web step
            ' already jumped to the finish block on failure.
            If iRet <> ErrorCode.Ok Then
                GoTo UPDATE_PWD_FINISH
            End If

            ' The state strings are built and the device summary is logged while holding the grid
            ' lock that DoUpdateDeviceGridOperationHistory also takes.
            SyncLock g_oSyncLockSipPhoneStatusGrid 'Critical region!!!  
                ' Three outcomes come from two flags. With no register file the state is Ready
                ' whatever the register status is; otherwise the state is Registered or
                ' Unregistered.
                If bHaveRegisterFile Then
                    If bRegisterStatus Then
                        szDeviceState = "Registered"
                    Else
                        szDeviceState = "Unregistered"
                    End If
                Else
                    szDeviceState = "Ready"
                End If

                If bIsSyslogSupport Then
                    If bIsSyslogEnable Then
                        szSyslogStatus = "Enabled"
                    Else
                        szSyslogStatus = "Disabled"
                    End If
                Else
                    szSyslogStatus = "Not Supported"
                End If
                oDataLog.OperationLog(szScanIp, "Room number: " + szRoomNumber)
                oDataLog.OperationLog(szScanIp, "Line1 extension: " + szLine1Extension)
                oDataLog.OperationLog(szScanIp, "Line2 extension: " + szLine2Extension)
                ' The logged MAC drops its colons and is upper-cased, while the stored MAC below
                ' drops the colons but keeps the device's case.
                oDataLog.OperationLog(szScanIp, "MAC: " + szMAC.Replace(":", "").ToUpper)
                oDataLog.OperationLog(szScanIp, "Device state: " + szDeviceState)
                oDataLog.OperationLog(szScanIp, "Firmware: " + szFwVer)
                oDataLog.OperationLog(szScanIp, "Serial Number: " + szSerialNumber)
                oDataLog.OperationLog(szScanIp, "Frequency Band: " + szFreqBand)
                oDataLog.OperationLog(szScanIp, "Syslog status: " + szSyslogStatus)
            End SyncLock

            If g_bIsWebLogin Then
                ' The password change is retried the same number of times as the reads; the
                ' re-login below runs only if some attempt returned Ok.
                For iActionRetryCount = 0 To g_iWebRequestReTry
                    If iActionRetryCount > 0 Then
                        oDataLog.OperationLog(szScanIp, "Change password need retry ... #" & iActionRetryCount)
                    End If
                    If iActionRetryCount > 0 Then
                        oDataLog.HtmlLog(szScanIp, "Change password need retry ... #" & iActionRetryCount)
                    End If

                    iRet = g_oFirmwareThread.StartChangePassword(szScanIp, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, g_szNewPassword, szErrorString)

                    If iRet = ErrorCode.Ok Then
                        Exit For
                    End If
                Next

                '4. Login with new password
                If iRet = ErrorCode.Ok Then
                    For iActionRetryCount = 0 To g_iWebRequestReTry
                        If iActionRetryCount > 0 Then
                            oDataLog.OperationLog(szScanIp, "Web login need retry ... #" & iActionRetryCount)
                        End If
                        If iActionRetryCount > 0 Then
                            oDataLog.HtmlLog(szScanIp, "Web login need retry ... #" & iActionRetryCount)
                        End If
                        ' The check always uses the fixed user root and the CTM/CL series with the
                        ' new password, whatever username the first login used. The existing
                        ' cookie container is reused for it.
                        iRet = g_oFirmwareThread.LoginWebPortalHttpFunc(szScanIp, "root", g_szNewPassword, ModelSeries.CTM_CL_Series, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, oCookieContainer, szErrorString)

                        If iRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next

                    ' Because iRet now holds the re-login result, a password change that succeeded
                    ' but cannot be logged into still marks the whole run as failed.
                    If iRet = ErrorCode.Ok Then
                        oDataLog.OperationLog(szScanIp, "Login with new password success")
                    Else
                        oDataLog.OperationLog(szScanIp, "Login with new password fail")
                    End If
                End If
            Else
                'Change password thru telnet

                'Step 3. Change password
                iRet = oSocket.ChangeRootPwd(szScanIp)
                If iRet <> ErrorCode.Ok Then
                    GoTo UPDATE_PWD_FINISH
                End If
                oSocket.TcpClose()
                Thread.Sleep(1000)

                '4. Login with new password
                iRet = oSocket.TcpConnect(szScanIp, "root", g_szNewPassword)
                If iRet = ErrorCode.Ok Then
                    oDataLog.OperationLog(szScanIp, "Login with new password success")
                Else
                    oDataLog.OperationLog(szScanIp, "Login with new password fail")
                End If
            End If

        End If

' Fields that were never reached keep their empty initial values, so a device that failed early is
' stored with only the fields gathered before the failure.
UPDATE_PWD_FINISH:
        oSipPhone.m_szRoomNumber = szRoomNumber
        oSipPhone.m_szLine1Extension = szLine1Extension
        oSipPhone.m_szLine2Extension = szLine2Extension
        oSipPhone.m_szIp = szScanIp
        oSipPhone.m_szMac = szMAC.Replace(":", "")
        oSipPhone.m_szFirmwareVersion = szFwVer
        oSipPhone.m_szSerialNumber = szSerialNumber
        oSipPhone.m_szFrequnecyBand = szFreqBand
        oSipPhone.m_szModelNumber = szModelNum
        oSipPhone.m_szCfgVer = szCfgVer
        oSipPhone.m_aszHsVer(0) = szHs1Ver
        oSipPhone.m_aszHsVer(1) = szHs2Ver
        oSipPhone.m_aszHsVer(2) = szHs3Ver
        oSipPhone.m_aszHsVer(3) = szHs4Ver
        oSipPhone.m_szSyslogStatus = szSyslogStatus
        ' The derived device state is shown only when the final result is Ok; any failure,
        ' including a failed re-login, shows Unknown.
        If iRet = ErrorCode.Ok Then
            oSipPhone.m_szStatus = szDeviceState
        Else
            oSipPhone.m_szStatus = "Unknown"
        End If

        'Critical region!!!  
        SyncLock g_oSipPhoneDictionaryLock
            ' The dictionary is keyed by IP address and guarded by its own lock, separate from the
            ' grid and pool locks.
            g_dictSipPhone.Add(szScanIp, oSipPhone)
        End SyncLock

        ' The socket is closed on both paths, including the web path and runs that never
        ' connected.
        oSocket.TcpClose()

        oSipPhone.m_eErrorCode = iRet
        ' Not the grid lock: the grid calls below wait for the UI thread, which takes that lock.
        SyncLock g_oUpdatePwdLock
            ' After a stop request, even a device that succeeded is logged as failed and gets only
            ' its history cell updated, with no new grid row.
            If g_bStopRequest = False Then
                If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                    SipPhoneGridAdd(oSipPhone, ESipPhoneStatus.IPAddress)
                    oDataLog.OperationLog(szScanIp, "Success: Device password updated process success")
                Else
                    DoUpdateDeviceGridOperationHistory(szScanIp, oSipPhone.m_szOperationHistory)
                    ' The bracketed value in this message is the error code name, not an address.
                    oDataLog.OperationLog(szScanIp, "Fail: Device password updated process fail, IP[" + iRet.ToString + "]")
                End If
            Else
                DoUpdateDeviceGridOperationHistory(szScanIp, oSipPhone.m_szOperationHistory)
                oDataLog.OperationLog(szScanIp, "Fail: Device password updated process fail, IP[" + iRet.ToString + "]")
            End If
        End SyncLock

        oDataLog.LogLineFeed(szScanIp, vbCrLf & vbCrLf)
        If g_bIsWebLogin Then
            oDataLog.HtmlLogLineFeed(szScanIp, vbCrLf & vbCrLf)
        End If

        ' Each worker adds one to the finished count whatever its outcome. The worker whose
        ' increment makes the count equal the pool size shows the message, re-enables the buttons
        ' and sets the idle mode.
        SyncLock m_oScanThreadCountLock
            m_iUpdatePwdThreadIndexCount += 1
            If m_dictUpdateIPPool.Count = m_iUpdatePwdThreadIndexCount Then
                DoShowMsgBox("Operation finished.")
                DoEnableButtonGUI()
                ' The CTM/CL admin password is given up only now: the workers that have not
                ' logged in yet still need it.
                g_szLoginCtmClSeriesAdminPwd = ""
                g_iToolRunTimeStatus = RunTimeMode.Idle
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Invoke runs the message box on the UI thread and blocks this worker until the user closes
    ''' it.
    ''' </summary>
    Private Sub DoShowMsgBox(szMsg As String, Optional oStyle As MessageBoxButtons = MessageBoxButtons.OK)
        Dim iTemp As Integer
        iTemp = myForm.Invoke(New UIThreadMsgBoxDelegate(AddressOf myForm.UIThreadMsgBox), szMsg, oStyle, g_szMsgBoxTitle)
    End Sub

    Private Sub DoShowBalloonTip(szText As String)
        ' The tip is shown for 1000 milliseconds with the shared message box title and no icon.
        myForm.Invoke(New UIThreadBalloonTipDelegate(AddressOf myForm.UIThreadBalloonTip), 1000, g_szMsgBoxTitle, szText, ToolTipIcon.None)
    End Sub

    Private Delegate Sub m_delWriteProgressShow(szShow As String)
    Private Sub DoWriteProgressShow(szShow As String)
        ' If called off the UI thread, this re-enters itself through Invoke; on the second pass
        ' InvokeRequired is False and the label is set directly.
        If myForm.lblProgressShow.InvokeRequired = True Then
            myForm.Invoke(New m_delWriteProgressShow(AddressOf DoWriteProgressShow), szShow)
        Else
            myForm.lblProgressShow.Text = szShow
        End If
    End Sub

    Private Delegate Sub m_delShowScanningIp(szIp As String)
    Public Sub ShowScanningIp(szIp As String)
        If myForm.objStatusStrip.InvokeRequired = True Then
            myForm.Invoke(New m_delShowScanningIp(AddressOf ShowScanningIp), szIp)
        Else
            ' Any exception while setting the status label is swallowed, so a UI problem cannot
            ' end the worker that called this.
            Try
                myForm.objStripStatusLabel.Text = "Scanning IP address " & szIp
            Catch ex As Exception
            End Try

        End If
    End Sub

    Private Delegate Sub m_delShowScanningIpClear(szIp As String)
    Public Sub ShowScanningIpClear(szIp As String)
        If myForm.objStatusStrip.InvokeRequired = True Then
            myForm.Invoke(New m_delShowScanningIpClear(AddressOf ShowScanningIpClear), szIp)
        Else
            Try
                ' The label is cleared only while it still names this address, so a worker
                ' finishing late does not wipe the address that another worker is now showing.
                If myForm.objStripStatusLabel.Text.Contains(szIp) = True Then
                    myForm.objStripStatusLabel.Text = ""
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Delegate Sub m_delScheduleScanTimestand(szTimestand As String)
    Private Sub DoScheduleScanTimestand(szTimestand As String)
        If myForm.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleScanTimestand(AddressOf DoScheduleScanTimestand), szTimestand)
        Else
            myForm.lblScheduleScanTimestand.Visible = True
            myForm.lblScheduleScanTimestand.Text = szTimestand
        End If
    End Sub

    Private Delegate Sub m_delScheduleScanOnlineUnitNum(iNum As Integer)
    Private Sub DoScheduleScanOnlineUnitNum(iNum As Integer)
        If myForm.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleScanOnlineUnitNum(AddressOf DoScheduleScanOnlineUnitNum), iNum)
        Else
            myForm.lblOnlineUnitNum.Visible = True
            myForm.lblOnlineUnitNum.Text = "Online: " & iNum
        End If
    End Sub

    Private Delegate Sub m_delScheduleScanLostUnitNum(iNum As Integer)
    Private Sub DoScheduleScanLostUnitNum(iNum As Integer)
        If myForm.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleScanLostUnitNum(AddressOf DoScheduleScanLostUnitNum), iNum)
        Else
            ' A count of zero shows in black and any other count in red, which marks unreachable
            ' units.
            If iNum = 0 Then
                myForm.lblLostUnitNum.ForeColor = Color.Black
            Else
                myForm.lblLostUnitNum.ForeColor = Color.Red
            End If
            myForm.lblLostUnitNum.Visible = True
            myForm.lblLostUnitNum.Text = "Not Reachable: " & iNum
        End If
    End Sub

    ''' <summary>
    ''' This reuses the lost-unit delegate because the signature matches; it differs only in the
    ''' label's wording for a discovery scan.
    ''' </summary>
    Private Sub DoScheduleDiscoveryScanLostUnitNum(iNum As Integer)
        If myForm.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleScanLostUnitNum(AddressOf DoScheduleDiscoveryScanLostUnitNum), iNum)
        Else
            If iNum = 0 Then
                myForm.lblLostUnitNum.ForeColor = Color.Black
            Else
                myForm.lblLostUnitNum.ForeColor = Color.Red
            End If
            myForm.lblLostUnitNum.Visible = True
            myForm.lblLostUnitNum.Text = "Not Registered: " & iNum
        End If
    End Sub

    Private Delegate Sub m_delScheduleWriteTextBoxSummary()
    Private Sub DoScheduleWriteTextBoxSummary()
        ' The tab control and the summary box are each checked separately; on the UI thread the
        ' method first switches to the report tab and then writes g_szSummaryReportInTab.
        If myForm.tabMonitorControl.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleWriteTextBoxSummary(AddressOf DoScheduleWriteTextBoxSummary))
        Else
            myForm.tabMonitorControl.SelectedTab = myForm.tabReportMode
        End If

        If myForm.txtScanSummary.InvokeRequired = True Then
            myForm.Invoke(New m_delScheduleWriteTextBoxSummary(AddressOf DoScheduleWriteTextBoxSummary))
        Else
            myForm.txtScanSummary.Text = g_szSummaryReportInTab
        End If
    End Sub

    Private Delegate Sub m_delWriteIpRangeInReport()
    ''' <summary>
    ''' Builds the IP-range text for the report from the selected grid rows and leaves it in
    ''' g_szSchedulePrepareIpRangeInReport for the report writer.
    ''' </summary>
    Private Sub DoSchedulePrepareIpRangeInReport()
        If myForm.dgvMonitorIpRange.InvokeRequired = True Then
            myForm.Invoke(New m_delWriteIpRangeInReport(AddressOf DoSchedulePrepareIpRangeInReport))
        Else

            Dim szTextOutput As String = ""
            Dim szCurIp As String
            Dim iCurRowIndex As Integer
            Dim aryIntSelectedCells As New List(Of Integer)

            For Each oRow As DataGridViewRow In myForm.dgvMonitorIpRange.SelectedRows
                aryIntSelectedCells.Add(oRow.Index)
            Next
            ' SelectedRows is not ordered by row position, so the indexes are sorted to list the
            ' ranges in grid order. A selection of rows 3 and 1 is printed as row 1 and then row
            ' 3.
            aryIntSelectedCells.Sort()

            For iCurRowIndex = 0 To aryIntSelectedCells.Count - 1
                ' Only the first line carries the label. The following lines are padded with
                ' spaces of the same width, so the addresses line up in one column.
                If iCurRowIndex = 0 Then
                    ' Column 0 holds the start address and column 1 the end. An empty end prints a
                    ' single address; otherwise the line prints start - end.
                    If myForm.dgvMonitorIpRange.Item(1, aryIntSelectedCells(iCurRowIndex)).Value = "" Then
                        szTextOutput = szTextOutput & "Scanned IP address:                   " & myForm.dgvMonitorIpRange.Item(0, aryIntSelectedCells(iCurRowIndex)).Value & vbCrLf
                    Else
                        szTextOutput = szTextOutput & "Scanned IP address:                   " & myForm.dgvMonitorIpRange.Item(0, aryIntSelectedCells(iCurRowIndex)).Value & " - " & myForm.dgvMonitorIpRange.Item(1, aryIntSelectedCells(iCurRowIndex)).Value & vbCrLf
                    End If
                Else
                    If myForm.dgvMonitorIpRange.Item(1, aryIntSelectedCells(iCurRowIndex)).Value = "" Then
                        szTextOutput = szTextOutput & "                                      " & myForm.dgvMonitorIpRange.Item(0, aryIntSelectedCells(iCurRowIndex)).Value & vbCrLf
                    Else
                        szTextOutput = szTextOutput & "                                      " & myForm.dgvMonitorIpRange.Item(0, aryIntSelectedCells(iCurRowIndex)).Value & " - " & myForm.dgvMonitorIpRange.Item(1, aryIntSelectedCells(iCurRowIndex)).Value & vbCrLf
                    End If
                End If
            Next

            g_szSchedulePrepareIpRangeInReport = szTextOutput

        End If
    End Sub

    Private Delegate Sub m_delUpdateNextScanTime()
    Private Sub DoUpdateNextScanTime()
        Dim szNextStartTime As String = ""
        Dim iTimeSlot As Integer

        If myForm.txtTimeSlot.InvokeRequired = True Or myForm.cboTimeRangeUnit.InvokeRequired = True Or myForm.lblProgressShow.InvokeRequired = True Then
            myForm.Invoke(New m_delUpdateNextScanTime(AddressOf DoUpdateNextScanTime))
        Else
            ' An empty box leaves iTimeSlot at 0; otherwise the text is converted to an integer
            ' implicitly.
            If myForm.txtTimeSlot.Text <> "" Then
                iTimeSlot = myForm.txtTimeSlot.Text
            End If
            Dim iTimeDur As Integer
            iTimeDur = myForm.TranslateTimeAsMinutes(iTimeSlot)
            Dim oDateTImeTemp As Date
            ' When unit index 2 is selected, the next time counts forward from the stored start
            ' time; for any other unit it counts from now.
            If myForm.cboTimeRangeUnit.SelectedIndex = 2 Then
                oDateTImeTemp = myForm.ConvertStringToDateTime(g_szStartTime)
                oDateTImeTemp = oDateTImeTemp.AddMinutes(iTimeDur)
                szNextStartTime = oDateTImeTemp.ToString("yyyy/MM/dd HH:mm")
            Else
                oDateTImeTemp = Date.Now
                oDateTImeTemp = oDateTImeTemp.AddMinutes(iTimeDur)
                szNextStartTime = oDateTImeTemp.ToString("yyyy/MM/dd HH:mm")
            End If

            ' The new time is saved to the settings file and kept in g_szStartTime, so the next
            ' call counts from this value when unit 2 is selected.
            SaveFileSetting(g_szShpToolFilePath, "NextStartTime", szNextStartTime)
            g_szStartTime = szNextStartTime
            ' In the yyyy/MM/dd HH:mm format, the ten date characters and a space come first, so
            ' Substring(11, 5) takes just HH:mm. The label is updated only when the duration is
            ' not zero.
            If iTimeDur <> 0 Then
                myForm.lblProgressShow.Visible = True
                myForm.lblProgressShow.Text = "Next scan start time: " & g_szStartTime.Substring(11, 5)
            End If
        End If
    End Sub

    Private Delegate Sub m_delUpdateDeviceGridOperationHistory(szIpAddress As String, szOperationHistory As String)
    ''' <summary>
    ''' Writes the operation history into column 16 of the first grid row whose column 4 matches the
    ''' given IP address; later rows with the same address are left unchanged.
    ''' </summary>
    Private Sub DoUpdateDeviceGridOperationHistory(szIpAddress As String, szOperationHistory As String)
        If myForm.dgvSipPhone.InvokeRequired = True Then
            myForm.Invoke(New m_delUpdateDeviceGridOperationHistory(AddressOf DoUpdateDeviceGridOperationHistory), szIpAddress, szOperationHistory)
        Else
            Try
                ' An empty grid is skipped. Any exception during the scan, such as a row whose
                ' column 4 has no value, is swallowed and the row is left unchanged.
                If myForm.dgvSipPhone.Rows.Count > 0 Then
                    'Critical region!!!  
                    SyncLock g_oSyncLockSipPhoneStatusGrid
                        For Each oData As DataGridViewRow In myForm.dgvSipPhone.Rows
                            If oData.Cells(4).Value.ToString = szIpAddress Then
                                oData.Cells(16).Value = szOperationHistory
                                Exit For
                            End If
                        Next
                    End SyncLock
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region
End Class
