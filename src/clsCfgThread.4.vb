' Drives per-device maintenance jobs and loads configuration text. RebootDeviceThreadPro is a
' worker loop: it claims IPs from a shared pool under a lock, logs into each device over web or
' telnet, and checks that the reported MAC matches the record. It then triggers a reboot, waits
' and pings until the device answers, logs in again, and records the final status through
' PostExecute. CopyGoldenCfgSetContents and CopySingleGoldenCfgContents turn .cfg text into
' dictionaries of line index to text, keyed by cfg name. ConfigPcapInDevice and
' ConfigPrintLogInDevice fill a shared pool and start a background coordinator that runs a bounded
' set of workers, joins them, and then returns the GUI to idle.
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading
Imports System.Web
Imports SpreadsheetLight

Partial Public Class clsCfgThread
    'Device pool

    Private Sub RebootDeviceThreadPro()
        Dim szIP As String
        Dim myPhone As clsSipPhone

        Dim oSipSocket As clsSIPSocket
        Dim szMac As String, szFirmwareVersion As String, szSerialNumber As String, szFrequencyBand As String, szFlashSize As String, szAccount1 As String, szCfgVer As String, szAccount2 As String
        Dim szRoomNumber As String, szLine1Extension As String, szLine2Extension As String, szModelNumber As String
        Dim eRet As ErrorCode
        Dim iCount As Integer
        Dim myLoginInfo As LoginInfo
        Dim bHaveRegisterFile As Boolean, bRegisterStatus As Boolean, bIsCordlessPhone As Boolean
        Dim bHaveLoadHtmlCgiUrl As Boolean, bIsSyslogSupport As Boolean, bSyslogEnable As Boolean
        Dim bHaveSyslogDebugFeature As Boolean, bHaveFirmwareConfirmPage As Boolean, bIsCgiHotelInfoPage As Boolean, bMergeLine1Line2SipAccountPage As Boolean
        Dim szErrorMessage As String
        Dim tmpCookie As System.Net.CookieContainer = Nothing

        Do
            ' Each device gets a fresh clsSIPSocket, and PostExecute closes it, so a telnet
            ' session from the previous device is not reused.
            oSipSocket = New clsSIPSocket
            szIP = ""
            ' Every per-device result is reset on each pass, so a read that fails or skips a field
            ' cannot leave the previous device's value behind.
            szMac = "" : szFirmwareVersion = "" : szSerialNumber = "" : szFrequencyBand = "" : szFlashSize = "" : szAccount1 = "" : szAccount2 = ""
            szRoomNumber = "" : szLine1Extension = "" : szLine2Extension = "" : szModelNumber = ""
            szCfgVer = ""
            bHaveRegisterFile = False : bRegisterStatus = False : bIsCordlessPhone = False
            bHaveLoadHtmlCgiUrl = False : bIsSyslogSupport = False : bSyslogEnable = False
            bHaveSyslogDebugFeature = False : bHaveFirmwareConfirmPage = False : bIsCgiHotelInfoPage = False : bMergeLine1Line2SipAccountPage = False
            myLoginInfo = Nothing

            szErrorMessage = ""
            tmpCookie = Nothing

            ' Increment and lookup happen under one lock, so each worker thread claims a distinct
            ' pool index and no two threads reboot the same IP.
            SyncLock g_oRebootDeviceLock
                m_iRebootDeviceThreadIndex = m_iRebootDeviceThreadIndex + 1
                szIP = GetIpRebootDeviceFromPool(m_iRebootDeviceThreadIndex)
            End SyncLock

            ' An empty IP means the pool is exhausted and ends this worker. The Loop Until at the
            ' bottom tests the same condition.
            If szIP = "" Then
                Exit Do
            End If

            ' An IP with no phone record is only logged. Continue Do reaches the Loop Until test
            ' with a non-empty szIP, so the next IP is claimed without passing through
            ' PostExecute.
            If g_dictSipPhone.ContainsKey(szIP) = False Then
                oDataLog.OperationLog(szIP, "Error: no device ip record in g_dictSipPhone")
                Continue Do
            Else
                myPhone = CType(g_dictSipPhone(szIP), clsSipPhone)

                ' Both branches are identical apart from the last OpenLog argument, which carries
                ' the login mode.
                If g_bIsWebLogin = True Then
                    oDataLog.OpenLog(szIP, myPhone.m_szMac, myPhone.m_szLine1Extension, myPhone.m_szLine2Extension, myPhone.m_szStatus, "Reboot device", True)
                Else
                    oDataLog.OpenLog(szIP, myPhone.m_szMac, myPhone.m_szLine1Extension, myPhone.m_szLine2Extension, myPhone.m_szStatus, "Reboot device", False)
                End If
            End If

            ' Within this method g_bStopRequest is tested only here, once per device. A stop
            ' therefore takes effect before a device's login, never in the middle of a reboot
            ' already under way.
            If g_bStopRequest = True Then
                eRet = ErrorCode.StopRequest
                oDataLog.OperationLog(szIP, "Stop request...")
                GoTo PostExecute
            End If

            ' Without a stored MAC the identity checks further down cannot be made, so the device
            ' is reported as not found.
            If myPhone.m_szMac = "" Then
                eRet = ErrorCode.DeviceNotFound
                oDataLog.OperationLog(szIP, "Device MAC address is empty")
                GoTo PostExecute
            Else
            End If

            myPhone.m_szOperationHistory = "Login device..."
            EditGridItemFunc(myPhone)

            If g_bIsWebLogin = True Then
                oDataLog.OperationLog(szIP, "Reboot devices thru web portal.")
                ' Web login makes up to four attempts (iCount 0 to 3), fetching the credentials
                ' again on each attempt. Retry notes go to both the operation log and the HTML log
                ' only from the second attempt on.
                For iCount = 0 To 3
                    myLoginInfo = oSipSocket.GetPasswordFunc(myPhone.m_eModelSeries)

                    If iCount > 0 Then
                        oDataLog.OperationLog(szIP, "Web login need retry ... #" & CStr(iCount))
                    End If

                    If iCount > 0 Then
                        oDataLog.HtmlLog(szIP, "Web login need retry ... #" & CStr(iCount))
                    End If

                    eRet = g_oFirmwareThread.LoginWebPortalHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myLoginInfo.eModelSeries, myPhone.m_bHttps, bHaveLoadHtmlCgiUrl, tmpCookie, szErrorMessage)

                    If eRet = ErrorCode.Ok Then
                        oDataLog.OperationLog(szIP, "Web login success ....")
                        Exit For
                    End If
                Next
            Else
                oDataLog.OperationLog(szIP, "Reboot devices thru telnet.")
                ' Telnet login fetches the credentials once and makes up to six attempts (iCount 0
                ' to 5). After a failed attempt the socket is closed, the thread sleeps 500 ms and
                ' pumps DoEvents. When all six fail, eRet keeps the last failure.
                myLoginInfo = oSipSocket.GetPasswordFunc(myPhone.m_eModelSeries)
                iCount = 0
                Do
                    eRet = oSipSocket.TcpConnect(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd)
                    If eRet = ErrorCode.Ok Then
                        oDataLog.OperationLog(szIP, "Telnet success ....")
                        Exit Do
                    Else
                        oSipSocket.TcpClose()
                        Thread.Sleep(500)
                        Application.DoEvents()
                    End If
                    iCount = iCount + 1
                Loop Until iCount > 5
            End If

            ' Any login failure skips the reboot entirely and goes to PostExecute, which closes
            ' the socket and marks the status Unknown.
            If eRet = ErrorCode.Ok Then
                oDataLog.OperationLog(szIP, "Login success")
            Else
                oDataLog.OperationLog(szIP, "Login fail" & vbCrLf & szErrorMessage)
                GoTo PostExecute
            End If

            '----------------------------------------------------------
            'Save device info
            '----------------------------------------------------------
            If eRet = ErrorCode.Ok Then

                ' Before rebooting, the device's identity is read. Each web read makes
                ' g_iWebRequestReTry + 1 attempts and stops at the first Ok.
                If g_bIsWebLogin = True Then
                    If myPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                        For iCount = 0 To g_iWebRequestReTry
                            If iCount > 0 Then
                                oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                            End If

                            If iCount > 0 Then
                                oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                            End If

                            eRet = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szErrorMessage)

                            If eRet = ErrorCode.Ok Then
                                Exit For
                            End If
                        Next
                    Else
                        For iCount = 0 To g_iWebRequestReTry
                            If iCount > 0 Then
                                oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                            End If

                            If iCount > 0 Then
                                oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                            End If

                            ' Unlike the CL read, the LS read uses the session cookie and also
                            ' returns the cfg version.
                            eRet = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, tmpCookie, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrorMessage)
                            ' LS phones report no flash size, so "-" is stored in its place.
                            szFlashSize = "-"

                            If eRet = ErrorCode.Ok Then
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' Over telnet, one call returns the identity together with the line and
                    ' registration details.
                    eRet = oSipSocket.GetDeviceInfoStatus(szIP, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                End If

                If eRet <> ErrorCode.Ok Then
                    GoTo PostExecute
                End If

                ' The stored MAC and the reported MAC are compared case-insensitively after colons
                ' are stripped. For example, "00:1A:2B:3C:4D:5E" becomes "001a2b3c4d5e" and
                ' matches a stored "001A2B3C4D5E". A mismatch means another device now answers at
                ' this IP, so the reboot is abandoned as DeviceNotFound.
                If myPhone.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
                    oDataLog.OperationLog(szIP, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                    oDataLog.OperationLog(szIP, "Expect : " & szIP & " map to " & myPhone.m_szMac.ToLower)
                    oDataLog.OperationLog(szIP, "Current: " & szIP & " map to " & szMac.Replace(":", "").ToLower)
                    eRet = ErrorCode.DeviceNotFound

                    GoTo PostExecute
                End If
            Else
            End If


            ' Device info has been read and the MAC verified at this point, so only the recorded
            ' device is ever rebooted.
            myPhone.m_szOperationHistory = "Prepare to reboot..."
            EditGridItemFunc(myPhone)
            oDataLog.OperationLog(szIP, "Prepare to reboot...")

            If g_bIsWebLogin = True Then
                ' Each web attempt sends the reboot request and then calls CheckWatchDogReset with
                ' 80. Only when both return Ok does the loop end; otherwise the whole request is
                ' sent again.
                For iCount = 0 To g_iWebRequestReTry
                    If iCount > 0 Then
                        myPhone.m_szOperationHistory = "Reboot retry..."
                        EditGridItemFunc(myPhone)
                        oDataLog.OperationLog(szIP, "Reboot retry..." & CStr(iCount))
                        oDataLog.HtmlLog(szIP, "Reboot retry..." & CStr(iCount))
                    End If

                    eRet = g_oFirmwareThread.StartHttpRebootDeviceFunc(szIP, myPhone.m_eModelSeries, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, tmpCookie, szErrorMessage)

                    If eRet = ErrorCode.Ok Then
                        eRet = oSipSocket.CheckWatchDogReset(szIP, 80)
                        If eRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    End If
                Next


                ' On success, control goes to Rebooting, the same point the telnet branch reaches
                ' by falling through.
                If eRet <> ErrorCode.Ok Then
                    GoTo PostExecute
                Else
                    GoTo Rebooting
                End If
            Else
                ' Telnet reboot makes up to three attempts, each a WatchDogReset followed by
                ' CheckWatchDogReset with 10. Only failed attempts sleep 500 ms, because success
                ' exits before the sleep.
                For iCount = 0 To 2
                    If iCount > 0 Then
                        myPhone.m_szOperationHistory = "Reboot retry..."
                        EditGridItemFunc(myPhone)
                        oDataLog.OperationLog(szIP, "Reboot retry..." & CStr(iCount))
                        oDataLog.HtmlLog(szIP, "Reboot retry..." & CStr(iCount))
                    End If

                    eRet = oSipSocket.WatchDogReset(szIP)

                    If eRet = ErrorCode.Ok Then
                        eRet = oSipSocket.CheckWatchDogReset(szIP, 10)
                        If eRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    End If

                    Thread.Sleep(500)
                Next
                ' The telnet session is closed whatever the outcome. The post-reboot TcpConnect
                ' reopens it on the same socket object.
                oSipSocket.TcpClose()
                If eRet <> ErrorCode.Ok Then
                    GoTo PostExecute
                End If
            End If

Rebooting:

            myPhone.m_szOperationHistory = "Rebooting..."
            EditGridItemFunc(myPhone)
            ' A fixed wait through the form's WaitTimeOutFunc comes before polling, so the first
            ' pings are not sent right after the reboot command.
            myForm.WaitTimeOutFunc(35)

            oDataLog.OperationLog(szIP, "Ping start...")
            ' Polling runs up to 16 rounds. The device counts as found only when two pings a
            ' second apart both succeed, and any round that does not confirm ends with a 5 s
            ' sleep. For example, if round 3's first ping succeeds and its second fails, the loop
            ' sleeps 5 s and tries round 4. If round 15 also fails, eRet is not Ok and the code
            ' below sets DeviceNotFound.
            For iCount = 0 To 15
                eRet = oSipSocket.PingFunction(szIP, g_iPingMillisecondsTimeout)
                If eRet = ErrorCode.Ok Then
                    oDataLog.OperationLog(szIP, "Ping count = " & CStr(iCount))
                    Thread.Sleep(1000)
                    eRet = oSipSocket.PingFunction(szIP, g_iPingMillisecondsTimeout)
                    If eRet = ErrorCode.Ok Then
                        oDataLog.OperationLog(szIP, "Ping2 count = " & CStr(iCount))
                        oDataLog.OperationLog(szIP, "Device is found")
                        Exit For
                    End If
                End If
                Thread.Sleep(5000)
            Next

            If eRet = ErrorCode.Ok Then
                ' The reboot drops the earlier connection, so the device is logged into again with
                ' the same credentials. Web login here makes g_iWebRequestReTry + 1 attempts
                ' instead of the fixed four used before the reboot.
                If g_bIsWebLogin = True Then
                    For iCount = 0 To g_iWebRequestReTry
                        If iCount > 0 Then
                            oDataLog.OperationLog(szIP, "Web login need retry ... #" & CStr(iCount))
                        End If

                        If iCount > 0 Then
                            oDataLog.HtmlLog(szIP, "Web login need retry ... #" & CStr(iCount))
                        End If

                        eRet = g_oFirmwareThread.LoginWebPortalHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myLoginInfo.eModelSeries, myPhone.m_bHttps, bHaveLoadHtmlCgiUrl, tmpCookie, szErrorMessage)

                        If eRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next
                Else
                    ' This reconnect repeats the six-attempt telnet loop used for the first login.
                    iCount = 0
                    Do
                        eRet = oSipSocket.TcpConnect(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd)
                        If eRet = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIP, "Telnet success ....")
                            Exit Do
                        Else
                            oSipSocket.TcpClose()
                            Thread.Sleep(500)
                            Application.DoEvents()
                        End If
                        iCount = iCount + 1
                    Loop Until iCount > 5
                End If

            Else
                eRet = ErrorCode.DeviceNotFound
                GoTo PostExecute
            End If

            If eRet = ErrorCode.Ok Then
                If g_bIsWebLogin = True Then

                    ' Here the series is chosen inside each attempt, and the result refreshes the
                    ' MAC used by the second identity check.
                    For iCount = 0 To g_iWebRequestReTry
                        If iCount > 0 Then
                            oDataLog.OperationLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                        End If

                        If iCount > 0 Then
                            oDataLog.HtmlLog(szIP, "Web get firmware version need retry ... #" & CStr(iCount))
                        End If

                        If myPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                            eRet = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szErrorMessage)
                        Else
                            eRet = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, tmpCookie, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrorMessage)
                            szFlashSize = "-"
                        End If


                        If eRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next

                    ' For BA phones the home menu must be read first, because the
                    ' bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage and
                    ' bHaveSyslogDebugFeature it fills are passed into ReadPhoneInfoHttpFunc. A home
                    ' menu failure ends this device here, while a phone info failure falls through
                    ' to the eRet check below.
                    If eRet = ErrorCode.Ok Then
                        If myPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                            For iCount = 0 To g_iWebRequestReTry
                                If iCount > 0 Then
                                    oDataLog.OperationLog(szIP, "Get home menu info need retry ... #" & CStr(iCount))
                                End If

                                If iCount > 0 Then
                                    oDataLog.HtmlLog(szIP, "Get home menu info need retry ... #" & CStr(iCount))
                                End If

                                eRet = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szErrorMessage)

                                If eRet = ErrorCode.Ok Then
                                    Exit For
                                End If
                            Next

                            If eRet <> ErrorCode.Ok Then
                                oDataLog.OperationLog(szIP, "Get home menu info fail." & vbCrLf & szErrorMessage)
                                GoTo PostExecute
                            End If

                            For iCount = 0 To g_iWebRequestReTry
                                If iCount > 0 Then
                                    oDataLog.OperationLog(szIP, "Get phone information need retry ... #" & CStr(iCount))
                                End If

                                If iCount > 0 Then
                                    oDataLog.HtmlLog(szIP, "Get phone information need retry ... #" & CStr(iCount))
                                End If

                                eRet = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveSyslogDebugFeature, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bSyslogEnable, szErrorMessage)

                                If eRet = ErrorCode.Ok Then
                                    Exit For
                                End If
                            Next
                        Else
                            ' For LS phones, bHaveRegisterFile and bIsSyslogSupport are forced
                            ' True on every attempt, so an LS phone's status always ends as
                            ' Registered or Unregistered, never Ready. Retries here are written
                            ' only to the HTML log.
                            For iCount = 0 To g_iWebRequestReTry
                                If iCount > 0 Then
                                    oDataLog.HtmlLog(szIP, "Get phone information need retry ... #" & CStr(iCount))
                                End If

                                eRet = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szIP, myLoginInfo.szUsername, myLoginInfo.szPwd, myPhone.m_bHttps, tmpCookie, szRoomNumber, szLine1Extension, szLine2Extension, bRegisterStatus, bSyslogEnable, szErrorMessage)
                                bHaveRegisterFile = True
                                bIsSyslogSupport = True

                                If eRet = ErrorCode.Ok Then
                                    Exit For
                                End If
                            Next

                        End If

                    End If
                Else
                    ' Over telnet, a single call re-reads everything the web path gathers in
                    ' several steps.
                    eRet = oSipSocket.GetDeviceInfoStatus(szIP, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                End If

                ' Status comes from two flags: with no register file the status is "Ready",
                ' otherwise the registration result gives "Registered" or "Unregistered".
                If eRet = ErrorCode.Ok Then
                    If bHaveRegisterFile Then
                        If bRegisterStatus Then
                            myPhone.m_szStatus = "Registered"
                        Else
                            myPhone.m_szStatus = "Unregistered"
                        End If
                    Else
                        myPhone.m_szStatus = "Ready"
                    End If

                    ' The MAC is checked again after the reboot. A mismatch turns success into
                    ' DeviceNotFound, and PostExecute then overwrites the status just set with
                    ' "Unknown".
                    If myPhone.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
                        oDataLog.OperationLog(szIP, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                        oDataLog.OperationLog(szIP, "Expect : " & szIP & " map to " & myPhone.m_szMac.ToLower)
                        oDataLog.OperationLog(szIP, "Current: " & szIP & " map to " & szMac.Replace(":", "").ToLower)
                        eRet = ErrorCode.DeviceNotFound
                    Else

                    End If
                End If
            Else
            End If
' Every device that has a phone record ends here, whether it succeeded, stopped or failed. Ok and
' StopRequest update the grid text. DeviceNotFound adds a warning to the grid, and any other error
' only sets the status to Unknown and logs the error code.
PostExecute:
            oSipSocket.TcpClose()
            If eRet = ErrorCode.Ok Then
                myPhone.m_szOperationHistory = "Device reboot success"
                EditGridItemFunc(myPhone)

                oDataLog.OperationLog(szIP, "Device reboot success")
            ElseIf eRet = ErrorCode.StopRequest Then
                myPhone.m_szOperationHistory = "Stop request"
                EditGridItemFunc(myPhone)
                oDataLog.OperationLog(szIP, "Stop request")
            Else
                If eRet = ErrorCode.DeviceNotFound Then
                    myPhone.m_szOperationHistory = "Warning: device not found"
                    EditGridItemFunc(myPhone)
                    oDataLog.OperationLog(szIP, "Device not found")
                    myPhone.m_szStatus = "Unknown"
                Else
                    myPhone.m_szStatus = "Unknown"
                End If
                oDataLog.OperationLog(szIP, "Device reboot fail, Error: [" + eRet.ToString + "]")
            End If

            ' Blank lines separate one device's entries from the next. The HTML log exists only in
            ' web mode, so it is fed only then.
            oDataLog.LogLineFeed(szIP, vbCrLf & vbCrLf)
            If g_bIsWebLogin = True Then
                oDataLog.HtmlLogLineFeed(szIP, vbCrLf & vbCrLf)
            End If
        Loop Until szIP = ""
    End Sub

    ''' <summary>
    ''' Each *.cfg file directly in the folder, apart from five excluded names, is loaded under its
    ''' file name, and loading stops at the first failure. If no file is loaded, eRet is never
    ''' assigned, so the function returns ErrorCode's default value.
    ''' </summary>
    Private Function CopyGoldenCfgSetContents(ByVal szFolderPath As String, ByRef dictMasterCfgNameToContent As Dictionary(Of String, Dictionary(Of Integer, String))) As ErrorCode
        Dim objDir As DirectoryInfo = New DirectoryInfo(szFolderPath)
        Dim aFiles As FileInfo() = objDir.GetFiles("*.cfg")
        Dim szFileName As String
        Dim dictNoDirectCopyPathFile As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim dictSpecifyFieldAndMultiField As Dictionary(Of String, Array) = New Dictionary(Of String, Array)
        Dim eRet As ErrorCode

        ' The dictionary serves only as a set of excluded names; its values are unused. Lookups
        ' use the default case-sensitive comparer, so "Star_Codes.cfg" would not be excluded.
        dictNoDirectCopyPathFile.Add("appl_version_log.cfg", "")
        dictNoDirectCopyPathFile.Add("dhcp_server.cfg", "")
        dictNoDirectCopyPathFile.Add("star_codes.cfg", "")
        dictNoDirectCopyPathFile.Add("subscribe_settings.cfg", "")
        dictNoDirectCopyPathFile.Add("tr69_setting.cfg", "")

        For Each myFile In aFiles
            szFileName = myFile.Name

            If dictNoDirectCopyPathFile.ContainsKey(szFileName) = False Then
                ' A file name the caller's dictionary already holds makes the Add inside
                ' ReadCfgContent throw. That failure is reported as FileCannotAccess and ends the
                ' loop.
                eRet = ReadCfgContent(szFolderPath & "\" & szFileName, szFileName, dictMasterCfgNameToContent)
                If eRet <> ErrorCode.Ok Then
                    Exit For
                End If
            End If
        Next

        Return eRet
    End Function

    Private Function ReadCfgContent(ByVal szFilePath As String, ByVal szCfgName As String, ByRef dictCfgNameToContent As Dictionary(Of String, Dictionary(Of Integer, String))) As ErrorCode
        ' Loads one file into a map of line index to line text and adds it under szCfgName. The
        ' text is split on LF only, so lines from CRLF files keep their trailing CR. Any error,
        ' including a name already in the dictionary, is shown in a message box and returned as
        ' FileCannotAccess.
        Dim eRet As ErrorCode
        Dim myReader As StreamReader
        Dim aszContents As String() = Nothing
        Dim dictCount2ContentSingleCfg As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

        Try
            myReader = New StreamReader(szFilePath)
            aszContents = myReader.ReadToEnd.Split(vbLf)
            myReader.Close()

            ' The last split element is dropped because it is empty when the file ends with LF.
            ' For example, "a\nb\n" gives {"a","b",""} and stores keys 0 and 1. "a\nb" with no
            ' final LF gives {"a","b"}, so only "a" is kept. An empty file adds an empty
            ' dictionary.
            For i As Integer = 0 To aszContents.Length - 2 'for file last linefeed character
                dictCount2ContentSingleCfg.Add(i, aszContents(i))
            Next
            dictCfgNameToContent.Add(szCfgName, dictCount2ContentSingleCfg)
            eRet = ErrorCode.Ok
        Catch ex As Exception
            DoShowMsgBox(ex.Message, MessageBoxButtons.OK)
            eRet = ErrorCode.FileCannotAccess
        End Try

        Return eRet
    End Function

    'Read all contants in one cfg
    Private Function CopySingleGoldenCfgContents(ByVal szFilePath As String, ByRef dictMasterCfgNameToContent As Dictionary(Of String, Dictionary(Of Integer, String))) As ErrorCode
        Dim myReader As StreamReader
        Dim aszContents As String() = Nothing

        Dim dictNoDirectCopyPathFile As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim dictSpecifyFieldAndMultiField As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim dictMasterCfgContens As Dictionary(Of String, Dictionary(Of Integer, String)) = New Dictionary(Of String, Dictionary(Of Integer, String))
        Dim key As Object = New Object
        Dim szKeyCfgName As String
        Dim eRet As ErrorCode
        Dim dictUniqueCfgName As Dictionary(Of String, Integer)

        ' Names in this set are skipped when the per-cfg dictionaries are built.
        dictNoDirectCopyPathFile.Add("appl_version_log.cfg", "")
        dictNoDirectCopyPathFile.Add("dhcp_server.cfg", "")
        dictNoDirectCopyPathFile.Add("star_codes.cfg", "")
        dictNoDirectCopyPathFile.Add("subscribe_settings.cfg", "")
        dictNoDirectCopyPathFile.Add("tr69_setting.cfg", "")

        '----------------------------------------------------------
        'Read golden cfg file and push info to dictMasterCfgContens
        '----------------------------------------------------------
        Try
            myReader = New StreamReader(szFilePath)
            ' The text is split on LF only, so CRLF lines keep a trailing CR.
            ' GetCountToFieldParams trims it and GetUniqueCfgName tests for it.
            aszContents = myReader.ReadToEnd.Split(vbLf)
            myReader.Close()

        Catch ex As Exception
            DoShowMsgBox(ex.Message, MessageBoxButtons.OK)
            eRet = ErrorCode.FileCannotAccess
            GoTo PostExecute
        End Try

        '----------------------------------------------------------
        'Get Different cfg name list
        '----------------------------------------------------------
        dictUniqueCfgName = GetUniqueCfgName(aszContents)


        ' For each distinct cfg name, GetCountToFieldParams scans the whole content again, so the
        ' work grows with the number of names times the number of lines.
        For Each key In dictUniqueCfgName.Keys
            szKeyCfgName = CStr(key)
            If dictNoDirectCopyPathFile.ContainsKey(szKeyCfgName) = True Then
                Continue For
            End If
            Dim dictCountToFieldParams As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            dictCountToFieldParams = GetCountToFieldParams(aszContents, szKeyCfgName)

            dictMasterCfgContens.Add(szKeyCfgName, dictCountToFieldParams)
        Next

        ' The ByRef parameter is replaced only after every name has been processed.
        dictMasterCfgNameToContent = dictMasterCfgContens
        eRet = ErrorCode.Ok

PostExecute:
        Return eRet
    End Function

    '----------------------------------------------------------
    'Get items like cfg name + count + fields name + field = field value
    '----------------------------------------------------------
    Private Function GetCountToFieldParams(ByVal aszCfgContent As String(), ByVal szCfgName As String) As Dictionary(Of Integer, String)
        ' Produces, for one cfg name, a map from 0, 1, 2 and so on to each matching line's text
        ' after ".cfg.", in file order.
        Dim dictCountWithFieldParams As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        Dim aszSplits As String()
        Dim szMasterCfgCfgName As String
        Dim aszSplitDot As String() = {".cfg."}
        Dim iCount As Integer

        szMasterCfgCfgName = szCfgName

        iCount = 0
        For i As Integer = 0 To aszCfgContent.Length - 1
            If aszCfgContent(i).IndexOf("/*") >= 0 Then
                Continue For
            End If
            ' The trailing dot keeps one name from matching a longer one. For example, "a.cfg"
            ' matches "a.cfg.x" but not "a.cfg2.x". Ordinal comparison makes the match
            ' case-sensitive.
            If aszCfgContent(i).StartsWith(szMasterCfgCfgName & ".", StringComparison.Ordinal) Then
                aszSplits = aszCfgContent(i).Split(aszSplitDot, StringSplitOptions.None)
                ' Trim also removes the CR left by splitting CRLF text on LF.
                dictCountWithFieldParams.Add(iCount, aszSplits(1).Trim)
                iCount = iCount + 1
            End If
        Next

        Return dictCountWithFieldParams
    End Function

    '----------------------------------------------------------
    'Get All cfg name list
    '----------------------------------------------------------
    Private Function GetUniqueCfgName(ByVal aszCfgContent As String()) As Dictionary(Of String, Integer)
        ' The dictionary acts as a set of names; the stored 0 values are never read.
        Dim dictUniqueCfgName As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        Dim aszParseByDotWord As String()
        Dim szCfgName As String

        For i As Integer = 0 To aszCfgContent.Length - 1
            If aszCfgContent(i).IndexOf("/*") >= 0 Then
                Continue For
            End If
            ' This skips empty lines and lines made only of CR or LF. A line holding only spaces
            ' passes and is parsed.
            If aszCfgContent(i) <> "" And aszCfgContent(i).Trim(vbCr).Trim(vbLf) <> "" Then
                ' The cfg name is the first two dot-separated pieces, so "sip.cfg.line1.proxy"
                ' gives "sip.cfg". Every line that reaches this point must contain at least one
                ' dot, or index 1 is out of range.
                aszParseByDotWord = aszCfgContent(i).Split("."c)

                szCfgName = aszParseByDotWord(0) & "." & aszParseByDotWord(1)
                If dictUniqueCfgName.ContainsKey(szCfgName) = False Then
                    dictUniqueCfgName.Add(szCfgName, 0)
                End If
            End If
        Next

        Return dictUniqueCfgName
    End Function

    ''' <summary>
    ''' The shared index is reset before the pool is filled. With the increment-then-lookup pattern
    ''' that RebootDeviceThreadPro uses, -1 makes the first index claimed 0. The status label is set
    ''' directly, so this must run on the form's thread; the work moves to a background coordinator
    ''' so the caller returns at once.
    ''' </summary>
    Public Sub ConfigPcapInDevice(ByVal aszIPAddress As String())
        m_iConfigPcapThreadIndex = -1
        Call InitWriteCfgIPPool(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        myForm.objStripStatusLabel.Text = "Config PCAP trace ... please wait"
        Dim oHandleThread As Thread = New Thread(AddressOf StartConfigPcapProc)
        oHandleThread.IsBackground = True
        oHandleThread.Start()
    End Sub

    ''' <summary>
    ''' Copies the pool into an array for ShowDeviceQueue. The copy reads keys 0 through Count - 1,
    ''' so the pool must be keyed that way. It then runs min(pool size, g_iMaxOfCfgThread) workers.
    ''' For example, 10 IPs with a maximum of 4 start 4 threads, and 2 IPs start 2.
    ''' </summary>
    Private Sub StartConfigPcapProc()
        Dim i As Integer
        Dim iNumOfThread As Integer
        Dim aszArray() As String = Nothing
        Dim oDeviceHandleThread() As Thread

        For i = 0 To m_dictWriteCfgIPPool.Count - 1
            ReDim Preserve aszArray(i)
            aszArray(i) = m_dictWriteCfgIPPool(i)
        Next

        Call ShowDeviceQueue(aszArray)

        If m_dictWriteCfgIPPool.Count >= g_iMaxOfCfgThread Then
            iNumOfThread = g_iMaxOfCfgThread
        Else
            iNumOfThread = m_dictWriteCfgIPPool.Count
        End If

        ' With an empty pool, iNumOfThread is 0 and ReDim to -1 makes an empty array, so no worker
        ' starts and the finish steps run at once.
        ReDim oDeviceHandleThread(iNumOfThread - 1)

        For i = 0 To iNumOfThread - 1
            oDeviceHandleThread(i) = New Thread(AddressOf ConfigPcapProc)
            oDeviceHandleThread(i).Name = i.ToString
            oDeviceHandleThread(i).IsBackground = True
            oDeviceHandleThread(i).Start()
        Next

        ' Joining every worker before the finish steps ensures g_bDeviceConfigThreadEnd becomes
        ' True and the buttons are re-enabled only after all devices are done.
        For i = 0 To iNumOfThread - 1
            oDeviceHandleThread(i).Join()
        Next

        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True
    End Sub

    Private Sub ConfigPcapProc()
    End Sub

    ''' <summary>
    ''' Works like ConfigPcapInDevice but uses its own thread index, status text and coordinator,
    ''' StartConfigPrintLogProc.
    ''' </summary>
    Public Sub ConfigPrintLogInDevice(ByVal aszIPAddress As String())
        m_iConfigPrintLogThreadIndex = -1
        Call InitWriteCfgIPPool(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        myForm.objStripStatusLabel.Text = "Config print log ... please wait"
        Dim oHandleThread As Thread = New Thread(AddressOf StartConfigPrintLogProc)
        oHandleThread.IsBackground = True
        oHandleThread.Start()
    End Sub

    ''' <summary>
    ''' Uses the same pool copy, thread sizing, join and finish sequence as StartConfigPcapProc,
    ''' with ConfigPrintLogProc as the worker body.
    ''' </summary>
    Private Sub StartConfigPrintLogProc()
        Dim i As Integer
        Dim iNumOfThread As Integer
        Dim aszArray() As String = Nothing
        Dim oDeviceHandleThread() As Thread

        For i = 0 To m_dictWriteCfgIPPool.Count - 1
            ReDim Preserve aszArray(i)
            aszArray(i) = m_dictWriteCfgIPPool(i)
        Next

        Call ShowDeviceQueue(aszArray)

        If m_dictWriteCfgIPPool.Count >= g_iMaxOfCfgThread Then
            iNumOfThread = g_iMaxOfCfgThread
        Else
            iNumOfThread = m_dictWriteCfgIPPool.Count
        End If

        ' As in the PCAP path, an empty pool gives a zero-length array and no worker threads.
        ReDim oDeviceHandleThread(iNumOfThread - 1)

        For i = 0 To iNumOfThread - 1
            oDeviceHandleThread(i) = New Thread(AddressOf ConfigPrintLogProc)
            oDeviceHandleThread(i).Name = i.ToString
            oDeviceHandleThread(i).IsBackground = True
            oDeviceHandleThread(i).Start()
        Next

        For i = 0 To iNumOfThread - 1
            oDeviceHandleThread(i).Join()
        Next

        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True
    End Sub

End Class
