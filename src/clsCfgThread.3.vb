' Runs one worker of a multi-threaded "Delete HS" job. Each pass takes the next device IP from a
' shared pool and logs in over the web portal or telnet, depending on g_bIsWebLogin. It checks
' that the device's MAC still matches the stored record, then triggers the deletion: an HTTP
' request on the web path, or a watchdog reset over telnet. It then waits, pings until the device
' answers again, logs in once more and rereads the device to refresh its registration status and
' recheck the MAC. Progress goes to the grid through EditGridItemFunc and to oDataLog per IP, and
' the outer loop ends when the pool returns an empty IP.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO
Imports SpreadsheetLight

Partial Public Class clsCfgThread

#Region "Variable declaration"

#End Region

    ''' <summary>
    ''' Several threads can run this at once. They share only g_oDelHsDeviceLock,
    ''' m_iDelHsThreadIndex and the global device dictionary; each pass builds its own socket and
    ''' locals.
    ''' </summary>
    Private Sub DelHsThreadPro()
        Dim oSipPhone As CynoRel.clsSipPhone
        Dim oSipSocket As CynoRel.clsSIPSocket
        Dim i As Integer
        Dim Ret As ErrorCode
        Dim LoginInfo As LoginInfo
        Dim szIP As String
        ' Declared outside the loop but reset to Nothing for every device at the top of each pass,
        ' so one device's web session is never carried over to the next device.
        Dim cookieJar As System.Net.CookieContainer = Nothing

        Do
            ' A fresh socket per device means a telnet session left open by the previous device
            ' cannot be reused by mistake.
            oSipSocket = New CynoRel.clsSIPSocket
            szIP = ""
            ' All read-back values and flags are reset on each pass, so the status decision near
            ' the end never sees values left over from the previous device.
            Dim szRoomNumber As String = ""
            Dim szFlashSize As String = ""
            Dim szModelNumber As String = ""
            Dim szMac As String = ""
            Dim szLine1Extension As String = ""
            Dim szLine2Extension As String = ""
            Dim szAccount1 As String = ""
            Dim szAccount2 As String = ""
            Dim szCfgVer As String = ""
            Dim szSerialNumber As String = ""
            Dim szFirmwareVersion As String = ""
            Dim szFrequencyBand As String = ""
            Dim bHaveRegisterFile As Boolean = False
            Dim bRegisterStatus As Boolean = False
            Dim bIsSyslogSupport As Boolean = False
            Dim bSyslogEnable As Boolean = False
            Dim bHaveLoadHtmlCgiUrl As Boolean = False
            Dim bIsCordlessPhone As Boolean = False
            Dim bIsCgiHotelInfoPage As Boolean = False
            Dim bMergeLine1Line2SipAccountPage As Boolean = False
            Dim bHaveFirmwareConfirmPage As Boolean = False
            Dim bHaveSyslogDebugFeature As Boolean = False
            Dim szResult As String = ""
            LoginInfo = Nothing
            cookieJar = Nothing

            ' Incrementing the index and reading the pool inside the same lock gives each thread a
            ' distinct slot; for example, two threads entering together get indexes 1 and 2, never
            ' the same one.
            SyncLock g_oDelHsDeviceLock
                m_iDelHsThreadIndex = m_iDelHsThreadIndex + 1
                szIP = GetDelHsDeviceFromPool(m_iDelHsThreadIndex)
            End SyncLock

            ' An empty IP means the pool is used up. This Exit Do leaves the outer loop, so the
            ' thread finishes without logging anything for this pass.
            If szIP = "" Then
                Exit Do
            End If

            ' Continue Do goes to the outer Loop While test, which passes because szIP is not
            ' empty, so the thread moves on to the next pool entry with only this error logged.
            If g_dictSipPhone.ContainsKey(szIP) = False Then
                oDataLog.OperationLog(szIP, "Error: no device ip record in g_dictSipPhone")
                Continue Do
            End If

            oSipPhone = g_dictSipPhone(szIP)
            ' Both calls open the per-device log the same way; only the final flag differs, and it
            ' follows the login mode.
            If g_bIsWebLogin Then
                oDataLog.OpenLog(szIP, oSipPhone.m_szMac, oSipPhone.m_szLine1Extension, oSipPhone.m_szLine2Extension, oSipPhone.m_szStatus, "Delete HS", True)
            Else
                oDataLog.OpenLog(szIP, oSipPhone.m_szMac, oSipPhone.m_szLine1Extension, oSipPhone.m_szLine2Extension, oSipPhone.m_szStatus, "Delete HS", False)
            End If

            ' This block runs once (Loop While False). Every Exit Do inside it jumps straight to
            ' the shared outcome reporting below, with Ret holding the reason.
            Do
                ' The stop flag is read only here, once per device, so a device already past this
                ' point runs to its end even after a stop request.
                If g_bStopRequest Then
                    Ret = ErrorCode.StopRequest
                    oDataLog.OperationLog(szIP, "Stop request...")
                    Exit Do
                End If

                ' Both MAC checks later compare against this stored value, so a device without one
                ' is reported as not found before any login is tried.
                If oSipPhone.m_szMac = "" Then
                    Ret = ErrorCode.DeviceNotFound
                    oDataLog.OperationLog(szIP, "Device MAC address is empty")
                    Exit Do
                End If

                oSipPhone.m_szOperationHistory = "Login device..."
                EditGridItemFunc(oSipPhone)

                If g_bIsWebLogin Then
                    oDataLog.OperationLog(szIP, "Delete all handset thru web portal.")
                    ' The web login gets up to 4 attempts with no pause between them, and
                    ' LoginInfo is fetched again before each attempt.
                    For i = 0 To 3
                        LoginInfo = oSipSocket.GetPasswordFunc(oSipPhone.m_eModelSeries)
                        If i > 0 Then oDataLog.OperationLog(szIP, "Web login need retry ... #" & i)
                        If i > 0 Then oDataLog.HtmlLog(szIP, "Web login need retry ... #" & i)
                        Ret = g_oFirmwareThread.LoginWebPortalHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, LoginInfo.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, cookieJar, szResult)
                        If Ret = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIP, "Web login success ....")
                            Exit For
                        End If
                    Next
                Else
                    oDataLog.OperationLog(szIP, "Delete all handset thru telnet.")
                    LoginInfo = oSipSocket.GetPasswordFunc(oSipPhone.m_eModelSeries)
                    ' The telnet login gets up to 6 attempts. After each failure the socket is
                    ' closed and the loop waits 500 ms, which adds at most about 3 s of sleeps on
                    ' top of the connect attempts.
                    For i = 0 To 5
                        Ret = oSipSocket.TcpConnect(szIP, LoginInfo.szUsername, LoginInfo.szPwd)
                        If Ret = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIP, "Telnet success ....")
                            Exit For
                        Else
                            oSipSocket.TcpClose()
                            Thread.Sleep(500)
                            Application.DoEvents()
                        End If
                    Next i
                End If

                ' Only the web login fills szResult, so on the telnet path this log line shows
                ' just "Login fail".
                If Ret <> ErrorCode.Ok Then
                    oDataLog.OperationLog(szIP, "Login fail" & vbNewLine & szResult)
                    Exit Do
                End If

                oDataLog.OperationLog(szIP, "Login success")

                If Ret = ErrorCode.Ok Then

                    'get mac and firmware version
                    If g_bIsWebLogin Then
                        'get MAC address and firmware version
                        'Read current firmware version
                        If oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                            ' US series devices and other series use different readers. Only
                            ' the non-US reader takes the cookie container; the US reader
                            ' takes bHaveLoadHtmlCgiUrl instead.
                            For i = 0 To g_iWebRequestReTry
                                ' The retry count is inclusive: with g_iWebRequestReTry = 2, the
                                ' loop makes 3 attempts and logs retries #1 and #2.
                                If i > 0 Then oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & i)
                                If i > 0 Then oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & i)
                                Ret = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szResult)
                                If Ret = ErrorCode.Ok Then Exit For
                            Next
                        Else
                            For i = 0 To g_iWebRequestReTry
                                If i > 0 Then oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & i)
                                If i > 0 Then oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & i)
                                Ret = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, cookieJar, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szResult)
                                ' The non-US reader returns no flash size, so a placeholder
                                ' is stored instead.
                                szFlashSize = "-"
                                If Ret = ErrorCode.Ok Then Exit For
                            Next
                        End If
                    Else
                        ' On the telnet path, a single call without retry reads the MAC together
                        ' with the extension, registration and syslog details.
                        Ret = oSipSocket.GetDeviceInfoStatus(szIP, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                    End If
                    If Ret <> ErrorCode.Ok Then
                        Exit Do
                    End If

                    ' The stored MAC is compared without case, and colons are removed from the
                    ' reported MAC first, so "AA:BB:CC:DD:EE:FF" matches a stored "aabbccddeeff".
                    ' A mismatch means another device now answers at this IP, and handsets are not
                    ' deleted there.
                    If oSipPhone.m_szMac.ToLower() <> szMac.Replace(":", "").ToLower() Then
                        oDataLog.OperationLog(szIP, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                        oDataLog.OperationLog(szIP, "Expect : " & szIP & " map to " & oSipPhone.m_szMac.ToLower())
                        oDataLog.OperationLog(szIP, "Current: " & szIP & " map to " & szMac.Replace(":", "").ToLower())
                        Ret = ErrorCode.DeviceNotFound
                        Exit Do
                    End If

                End If

                oSipPhone.m_szOperationHistory = "Prepare to Delete HS ..."
                EditGridItemFunc(oSipPhone)
                oDataLog.OperationLog(szIP, "Prepare to Delete HS ...")

                ' On the web path, the deletion is a single HTTP request repeated up to
                ' g_iWebRequestReTry + 1 times. If every attempt fails, the pass ends with that
                ' error.
                If g_bIsWebLogin Then
                    For i = 0 To g_iWebRequestReTry
                        If i > 0 Then oSipPhone.m_szOperationHistory = "Delete HS retry..." : EditGridItemFunc(oSipPhone)
                        If i > 0 Then oDataLog.OperationLog(szIP, "Delete HS  retry..." & i)
                        If i > 0 Then oDataLog.HtmlLog(szIP, "Delete HS retry..." & i)

                        Ret = g_oFirmwareThread.StartHttpDelHsDeviceFunc(szIP, oSipPhone.m_eModelSeries, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, cookieJar, szResult)
                        If Ret = ErrorCode.Ok Then Exit For
                    Next
                    If Ret <> ErrorCode.Ok Then Exit Do
                Else
                    ' The telnet path counts an attempt as good only when WatchDogReset succeeds
                    ' and CheckWatchDogReset(szIP, 10) confirms it. It allows up to 3 attempts,
                    ' with a 500 ms pause after each failed one.
                    For i = 0 To 2
                        If i > 0 Then oSipPhone.m_szOperationHistory = "Delete HS retry..." : EditGridItemFunc(oSipPhone)
                        If i > 0 Then oDataLog.OperationLog(szIP, "Delete HS retry..." & i)
                        If i > 0 Then oDataLog.HtmlLog(szIP, "Delete HS retry..." & i)
                        Ret = oSipSocket.WatchDogReset(szIP)
                        If Ret = ErrorCode.Ok Then
                            Ret = oSipSocket.CheckWatchDogReset(szIP, 10)
                            If Ret = ErrorCode.Ok Then
                                Exit For
                            End If
                        End If
                        Thread.Sleep(500)
                    Next i

                    ' The telnet session is closed whether or not the reset succeeded, because a
                    ' new connection is opened after the device comes back.
                    oSipSocket.TcpClose()
                    If Ret <> ErrorCode.Ok Then
                        Exit Do
                    End If
                End If

                oSipPhone.m_szOperationHistory = "Deleting..."
                EditGridItemFunc(oSipPhone)
                ' The fixed wait runs before any ping, so the ping loop below looks for the device
                ' returning rather than catching it before it drops off the network.
                myForm.WaitTimeOutFunc(35)

                oDataLog.OperationLog(szIP, "Ping start...")
                ' The device counts as back only when two pings 1 s apart both succeed. There are
                ' up to 16 rounds, and each round that fails ends with a 5 s sleep, so the worst
                ' case is over 80 s of sleeps plus the ping timeouts.
                For i = 0 To 15
                    Ret = oSipSocket.PingFunction(szIP, g_iPingMillisecondsTimeout)
                    If Ret = ErrorCode.Ok Then
                        oDataLog.OperationLog(szIP, "Ping count = " & i)
                        Thread.Sleep(1000)
                        Ret = oSipSocket.PingFunction(szIP, g_iPingMillisecondsTimeout)
                        If Ret = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIP, "Ping2 count = " & i)
                            oDataLog.OperationLog(szIP, "Device is found")
                            Exit For
                        End If
                    End If
                    Thread.Sleep(5000)
                Next

                ' The second login reuses the LoginInfo from the first login. Web mode allows
                ' g_iWebRequestReTry + 1 attempts; telnet allows 6 attempts with 500 ms pauses.
                If Ret = ErrorCode.Ok Then
                    If g_bIsWebLogin Then
                        For i = 0 To g_iWebRequestReTry
                            If i > 0 Then oDataLog.OperationLog(szIP, "Web login need retry ... #" & i)
                            If i > 0 Then oDataLog.HtmlLog(szIP, "Web login need retry ... #" & i)
                            Ret = g_oFirmwareThread.LoginWebPortalHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, LoginInfo.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, cookieJar, szResult)
                            If Ret = ErrorCode.Ok Then Exit For
                        Next
                    Else
                        For i = 0 To 5
                            Ret = oSipSocket.TcpConnect(szIP, LoginInfo.szUsername, LoginInfo.szPwd)
                            If Ret = ErrorCode.Ok Then
                                oDataLog.OperationLog(szIP, "Telnet success ....")
                                Exit For
                            Else
                                oSipSocket.TcpClose()
                                Thread.Sleep(500)
                                Application.DoEvents()
                            End If
                        Next i
                    End If

                Else
                    ' No double ping reply in any round ends the pass as device not found.
                    Ret = ErrorCode.DeviceNotFound
                    Exit Do
                End If


                ' If the second login failed, the reads are skipped and Ret keeps the login error,
                ' which is later reported as a failure with status "Unknown".
                If Ret = ErrorCode.Ok Then

                    'get mac and firmware version
                    If g_bIsWebLogin Then
                        For i = 0 To g_iWebRequestReTry
                            If i > 0 Then oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & i)
                            If i > 0 Then oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & i)
                            ' Here the series check runs inside the retry loop, so each attempt
                            ' picks the reader that matches the device series.
                            If oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                                Ret = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szResult)
                            Else
                                Ret = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, cookieJar, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szResult)
                                szFlashSize = "-"
                            End If
                            If Ret = ErrorCode.Ok Then Exit For
                        Next
                        ' Phone information is read only after the version read succeeds, because
                        ' the MAC recheck below depends on szMac from that read.
                        If Ret = ErrorCode.Ok Then
                            If oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                                For i = 0 To g_iWebRequestReTry
                                    If i > 0 Then oDataLog.OperationLog(szIP, "Get home menu info need retry ... #" & i)
                                    If i > 0 Then oDataLog.HtmlLog(szIP, "Get home menu info need retry ... #" & i)
                                    Ret = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szResult)
                                    If Ret = ErrorCode.Ok Then Exit For
                                Next
                                ' For US series, both the home menu read and the phone info
                                ' read must succeed. The home menu read supplies the
                                ' page-layout flags that the phone info read takes
                                ' as input.
                                If Ret <> ErrorCode.Ok Then
                                    oDataLog.OperationLog(szIP, "Get home menu info fail." & vbNewLine & szResult)
                                    Exit Do
                                End If

                                For i = 0 To g_iWebRequestReTry
                                    If i > 0 Then oDataLog.OperationLog(szIP, "Get phone information need retry ... #" & i)
                                    If i > 0 Then oDataLog.HtmlLog(szIP, "Get phone information need retry ... #" & i)
                                    Ret = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveSyslogDebugFeature, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bSyslogEnable, szResult)
                                    If Ret = ErrorCode.Ok Then Exit For
                                Next
                            Else
                                For i = 0 To g_iWebRequestReTry
                                    If i > 0 Then oDataLog.HtmlLog(szIP, "Get phone information need retry ... #" & i)
                                    Ret = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szIP, LoginInfo.szUsername, LoginInfo.szPwd, oSipPhone.m_bHttps, cookieJar, szRoomNumber, szLine1Extension, szLine2Extension, bRegisterStatus, bSyslogEnable, szResult)
                                    ' The non-US reader does not report these flags, so both
                                    ' are forced to True. Status then depends only on
                                    ' bRegisterStatus.
                                    bHaveRegisterFile = True
                                    bIsSyslogSupport = True
                                    If Ret = ErrorCode.Ok Then Exit For
                                Next
                            End If
                        End If
                    Else
                        ' The telnet path again uses one call without retry for all fields,
                        ' including the MAC used in the recheck.
                        Ret = oSipSocket.GetDeviceInfoStatus(szIP, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                    End If

                    ' Status mapping: with no register file the status is "Ready". Otherwise it
                    ' follows bRegisterStatus, for example True gives "Registered" and False gives
                    ' "Unregistered".
                    If Ret = ErrorCode.Ok Then
                        If bHaveRegisterFile Then
                            If bRegisterStatus Then
                                oSipPhone.m_szStatus = "Registered"
                            Else
                                oSipPhone.m_szStatus = "Unregistered"
                            End If
                        Else
                            oSipPhone.m_szStatus = "Ready"
                        End If

                        ' The MAC is rechecked after the status is set. A mismatch turns Ret into
                        ' DeviceNotFound, so the outcome section then overwrites the status with
                        ' "Unknown".
                        If oSipPhone.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
                            oDataLog.OperationLog(szIP, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                            oDataLog.OperationLog(szIP, "Expect : " & szIP & " map to " & oSipPhone.m_szMac.ToLower())
                            oDataLog.OperationLog(szIP, "Current: " & szIP & " map to " & szMac.Replace(":", "").ToLower())
                            Ret = ErrorCode.DeviceNotFound
                        End If

                    End If

                End If
            Loop While False

            ' This closes the telnet session opened by the second login. It is also called in web
            ' mode and after early exits, so every pass ends with the socket closed.
            oSipSocket.TcpClose()
            ' The success and failure messages say "reboot" for the Delete HS run as well.
            If Ret = ErrorCode.Ok Then
                oSipPhone.m_szOperationHistory = "Device reboot success"
                EditGridItemFunc(oSipPhone)
                oDataLog.OperationLog(szIP, "Device reboot success")
            ElseIf Ret = ErrorCode.StopRequest Then
                oSipPhone.m_szOperationHistory = "Stop request"
                EditGridItemFunc(oSipPhone)
                oDataLog.OperationLog(szIP, "Stop request")
            Else
                ' Only DeviceNotFound updates the grid text. Other errors set the status to
                ' "Unknown" but leave the grid showing the last progress message, such as
                ' "Deleting...".
                If Ret = ErrorCode.DeviceNotFound Then
                    oSipPhone.m_szOperationHistory = "Warning: device not found"
                    EditGridItemFunc(oSipPhone)
                    oDataLog.OperationLog(szIP, "Device not found")
                    oSipPhone.m_szStatus = "Unknown"
                Else
                    oSipPhone.m_szStatus = "Unknown"
                End If
                oDataLog.OperationLog(szIP, "Device reboot fail, Error: [" & Ret.ToString() & "]")
            End If
            ' Blank lines separate this device's entries in its log from the next run. The HTML
            ' log gets them only in web mode, since only the web path writes to it.
            oDataLog.LogLineFeed(szIP, vbNewLine & vbNewLine)
            If g_bIsWebLogin Then
                oDataLog.HtmlLogLineFeed(szIP, vbNewLine & vbNewLine)
            End If

        Loop While (szIP <> "")

    End Sub
End Class
