' Discovers phones on the network and builds a parameter lookup for configuration. Worker threads
' in DiscoveryThreadProc take IP addresses from a shared pool and call DiscoverSipDevice for each
' one. They store the resulting clsSipPhone in g_dictSipPhone and update the device grid.
' DiscoverSipDevice pings the address, then either logs in to the web portal through
' ProcessWebLogin and reads pages through g_oFirmwareThread, or connects over telnet through
' clsSIPSocket, and every path ends by filling the phone object at SetResult. The methods poll
' g_bStopRequest so that a stop ends work between requests, while
' CreateCfgAndFieldNameToParamDictFunc separately merges default and uploaded parameter tables
' into one dictionary.
Imports System.IO.Ports
Imports SpreadsheetLight
Imports System.Threading
Imports System.Net


Partial Public Class clsCfgThread

    ''' <summary>
    ''' Builds a map from configuration and field keys to parameter values: the defaults go in
    ''' first, then uploaded values replace defaults whose key matches. The two default arrays are
    ''' parallel and indexed by position, as are the three upload arrays, so each group must share a
    ''' length. An upload key with no matching default is dropped, so the result never holds more
    ''' keys than the default list. A key repeated within either list makes Dictionary.Add throw.
    ''' </summary>
    Function CreateCfgAndFieldNameToParamDictFunc(aszExcelDefaultCfgToFieldName As String(), aszExcelDefaultParams As String(),
                                    aszExcelCfgName As String(), aszExcelFieldName As String(), aszExcelFieldParams As String()) As Dictionary(Of String, String)
        Dim dictCfgAndFieldNameToParam As Dictionary(Of String, String)

        Dim i As Integer
        Dim szCfgAndFieldName As String
        Dim szParam As String

        dictCfgAndFieldNameToParam = New Dictionary(Of String, String)

        szParam = ""
        For i = 0 To aszExcelDefaultCfgToFieldName.Length - 1
            szParam = aszExcelDefaultParams(i)
            ' Strips one pair of surrounding double quotes from a default value, e.g. "abc" in
            ' quotes becomes abc; the length check leaves a lone quote character as it is.
            ' Uploaded values are stored as given, with no stripping.
            If szParam.Length >= 2 AndAlso ((szParam.Substring(0, 1) = """") And (szParam.Substring(szParam.Length - 1, 1) = """")) Then
                szParam = szParam.Substring(1, szParam.Length - 2)
            End If

            dictCfgAndFieldNameToParam.Add(aszExcelDefaultCfgToFieldName(i), szParam)
        Next

        Dim dictUploadCfgAndFieldNameToParam As Dictionary(Of String, String)

        dictUploadCfgAndFieldNameToParam = New Dictionary(Of String, String)
        ' Upload keys are built as cfg name + "/" + field name, while default keys are used
        ' exactly as given, so a default key must already have that form to be overridden; e.g.
        ' cfg "Net" and field "Dhcp" give "Net/Dhcp".
        For i = 0 To aszExcelCfgName.Length - 1
            szCfgAndFieldName = aszExcelCfgName(i) + "/" + aszExcelFieldName(i)

            dictUploadCfgAndFieldNameToParam.Add(aszExcelCfgName(i) + "/" + aszExcelFieldName(i), aszExcelFieldParams(i))
        Next

        ' The loop enumerates the upload dictionary and changes only the result dictionary, so
        ' neither collection is modified during its own enumeration. Remove followed by Add
        ' replaces the value stored under an existing key.
        For Each szCfgAndFieldName In dictUploadCfgAndFieldNameToParam.Keys
            If dictCfgAndFieldNameToParam.ContainsKey(szCfgAndFieldName) Then
                dictCfgAndFieldNameToParam.Remove(szCfgAndFieldName)
                dictCfgAndFieldNameToParam.Add(szCfgAndFieldName, dictUploadCfgAndFieldNameToParam(szCfgAndFieldName))
            End If
        Next

        Return dictCfgAndFieldNameToParam
    End Function

    ''' <summary>
    ''' Tries web-portal logins against one address until one succeeds, choosing credentials and
    ''' protocol from g_eWebScanDeviceApproach. On return, oLoginInfo holds the username, password,
    ''' model series and HTTP/HTTPS choice of the last attempt, and oCookies and szErrorString come
    ''' from LoginWebPortalHttpFunc. The result is that call's code, or StopRequest when
    ''' g_bStopRequest is seen before an attempt.
    ''' </summary>
    Private Function ProcessWebLogin(ByVal szIpAddress As String, ByVal oSIPSocket As clsSIPSocket, ByRef oCookies As CookieContainer, ByRef oLoginInfo As LoginInfo, ByRef szErrorString As String) As ErrorCode
        Dim eRes As ErrorCode
        Dim bHaveLoadHtmlCgiUrl As Boolean
        eRes = ErrorCode.Ok
        bHaveLoadHtmlCgiUrl = False

        oDataLog.OperationLog(szIpAddress, "Find devices thru web portal.")

        Dim j As Integer
        ' Makes two passes. In the combined Gen2Gen1/Gen1Gen2 approaches the pass index decides
        ' which series is tried first; for the other approaches the second pass repeats the first.
        ' E.g. Gen1 makes at most four logins: HTTP, HTTPS, HTTP, HTTPS.
        For j = 0 To 1
            If g_bStopRequest Then
                eRes = ErrorCode.StopRequest
                Exit For
            End If


            Select Case g_eWebScanDeviceApproach
                Case EWebScanDeviceApproach.Gen1, EWebScanDeviceApproach.Gen2
                    If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1 Then
                        oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                    Else
                        oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.LS_Series)
                    End If

                    Dim i As Integer

                    ' Gen1 tries HTTP first and then HTTPS, while Gen2 tries HTTPS first and then
                    ' HTTP. The first Ok ends this inner loop and then the outer one.
                    For i = 0 To 1
                        szErrorString = ""
                        If g_bStopRequest Then
                            eRes = ErrorCode.StopRequest
                            Return eRes
                        End If

                        If i = 0 Then
                            If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1 Then
                                oLoginInfo.bIsHttps = False
                            Else
                                oLoginInfo.bIsHttps = True
                            End If
                        Else
                            If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1 Then
                                oLoginInfo.bIsHttps = True
                            Else
                                oLoginInfo.bIsHttps = False
                            End If
                        End If
                        eRes = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                        If eRes = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next
                ' Single-protocol approaches make one attempt per pass with a fixed series and
                ' protocol, returning at once on success. A failure falls through to the second
                ' pass, so at most two attempts are made.
                Case EWebScanDeviceApproach.Gen1Http, EWebScanDeviceApproach.Gen1Https
                    oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                    If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Https Then
                        oLoginInfo.bIsHttps = True
                    Else
                        oLoginInfo.bIsHttps = False
                    End If
                    If g_bStopRequest Then
                        eRes = ErrorCode.StopRequest
                        Return eRes
                    End If
                    eRes = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                    If eRes = ErrorCode.Ok Then
                        Return eRes
                    End If
                Case EWebScanDeviceApproach.Gen2Http, EWebScanDeviceApproach.Gen2Https
                    oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.LS_Series)
                    If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Https Then
                        oLoginInfo.bIsHttps = True
                    Else
                        oLoginInfo.bIsHttps = False
                    End If
                    If g_bStopRequest Then
                        eRes = ErrorCode.StopRequest
                        Return eRes
                    End If

                    eRes = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                    If eRes = ErrorCode.Ok Then
                        Return eRes
                    End If
                ' Credentials depend on which admin passwords are set. Only the LS password gives
                ' LS_Series, and only the CTM/CL password gives CTM_CL_Series. When both are set,
                ' the approach and pass decide the order; e.g. Gen2Gen1 tries LS_Series on pass 0
                ' and CTM_CL_Series on pass 1.
                Case EWebScanDeviceApproach.Gen2Gen1, EWebScanDeviceApproach.Gen1Gen2
                    If g_szLoginLSSeriesAdminPwd <> "" And g_szLoginCtmClSeriesAdminPwd = "" Then
                        oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.LS_Series)
                    ElseIf g_szLoginLSSeriesAdminPwd = "" And g_szLoginCtmClSeriesAdminPwd <> "" Then
                        oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                    ElseIf g_szLoginLSSeriesAdminPwd <> "" And g_szLoginCtmClSeriesAdminPwd <> "" Then
                        If g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1 Then
                            If j = 0 Then
                                oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.LS_Series)
                            Else
                                oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                            End If
                        Else
                            If j = 0 Then
                                oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
                            Else
                                oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.LS_Series)
                            End If
                        End If

                    End If
                    Dim i As Integer

                    ' Each credential set is tried over HTTPS first and then over HTTP.
                    For i = 0 To 1
                        If g_bStopRequest Then
                            eRes = ErrorCode.StopRequest
                            Return eRes
                        End If
                        If i = 0 Then
                            oLoginInfo.bIsHttps = True
                        Else
                            oLoginInfo.bIsHttps = False
                        End If
                        eRes = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                        If eRes = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next
            End Select
            ' Leaves the pass loop on success, so the second pass cannot overwrite oLoginInfo or
            ' the cookies.
            If eRes = ErrorCode.Ok Then
                Exit For
            End If
        Next

        Return (eRes)
    End Function
    ''' <summary>
    ''' Probes one address and returns a clsSipPhone that always carries the address and an error
    ''' code, even on failure. A failed ping gives DeviceNotFound without any login. Otherwise, when
    ''' g_bIsWebLogin is set, the web path logs in and reads firmware, handset and call settings,
    ''' then phone information, with retries. When it is not set, the telnet path reads everything
    ''' with one GetDeviceInfoStatus call. bRefreshHsStatus makes LS_Series phones re-check handsets
    ''' first, which adds a wait of over 100 seconds.
    ''' </summary>
    Private Function DiscoverSipDevice(ByVal szIpAddress As String, ByVal bRefreshHsStatus As Boolean) As clsSipPhone
        Dim oSipPhone As clsSipPhone
        Dim szMac As String
        Dim szModelNumber As String
        Dim szFirmwareVersion As String
        Dim szSerialNumber As String
        Dim szFrequencyBand As String
        Dim szFlashSize As String

        Dim oSIPSocket As clsSIPSocket

        oSipPhone = New clsSipPhone
        oSIPSocket = New clsSIPSocket()

        Dim oCookies As CookieContainer = Nothing
        Dim oLoginInfo As LoginInfo = New LoginInfo
        Dim szErrorString As String = ""

        Dim bHaveLoadHtmlCgiUrl As Boolean = False

        Dim szShortHandsetStatus As String = ""
        Dim bSupportRemoteMOH As Boolean = False
        Dim szCfgVer As String = ""

        szMac = ""
        szModelNumber = ""
        szFirmwareVersion = ""
        szSerialNumber = ""
        szFrequencyBand = ""
        szFlashSize = ""

        ' Four-slot arrays, indexes 0 to 3, hold per-handset data. They start empty or None, so
        ' slots the device does not fill still copy cleanly to the phone object.
        Dim aszHsVer(3) As String
        Dim aeHsRegStatus(3) As EHandsetRegStatus
        Dim aeHsLinkStatus(3) As EHandsetLinkStatus
        Dim aszAndroidVer(3) As String
        Dim aszHsIpei(3) As String
        For i As Integer = 0 To 3
            aszHsVer(i) = ""
            aszAndroidVer(i) = ""
            aszHsIpei(i) = ""
            aeHsRegStatus(i) = EHandsetRegStatus.None
            aeHsLinkStatus(i) = EHandsetLinkStatus.None
        Next

        Dim bIsCgiHotelInfoPage As Boolean = False
        Dim bMergeLine1Line2SipAccountPage As Boolean = False
        Dim bHaveFirmwareConfirmPage As Boolean = False
        Dim bHaveSyslogDebugFeature As Boolean = False
        Dim bIsSyslogSupport As Boolean = False
        Dim bSyslogEnabled As Boolean = False
        Dim bHaveRegisterFile As Boolean = False
        Dim bRegisterStatus As Boolean = False
        Dim bIsCordlessPhone As Boolean

        Dim szAccount1 As String = ""
        Dim szRoomNumber As String = ""
        Dim szAccount2 As String = ""
        Dim szLine1Extension As String = ""
        Dim szLine2Extension As String = ""

        Dim j As Integer
        Dim szSyslogStatus As String = ""

        ' Any PingFunction failure code is replaced by DeviceNotFound, so callers see only that
        ' code for an unreachable address.
        oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)

        If oSipPhone.m_eErrorCode <> ErrorCode.Ok Then
            oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
        ElseIf g_bIsWebLogin Then

            oSipPhone.m_eErrorCode = ProcessWebLogin(szIpAddress, oSIPSocket, oCookies, oLoginInfo, szErrorString)

            ' The whole read chain below is retried as a unit, with g_iWebRequestReTry + 1
            ' attempts in total. E.g. a retry value of 2 gives up to three attempts, and any
            ' failing step restarts from the firmware read.
            If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                oSipPhone.m_bHttps = oLoginInfo.bIsHttps
                For j = 0 To g_iWebRequestReTry
                    If g_bStopRequest Then
                        oSipPhone.m_eErrorCode = ErrorCode.StopRequest
                        GoTo SetResult
                    End If
                    If j > 0 Then
                        oDataLog.OperationLog(szIpAddress, "Web get firmware version need retry ... #" & j)
                    End If
                    If j > 0 Then
                        oDataLog.HtmlLog(szIpAddress, "Web get firmware version need retry ... #" & j)
                    End If


                    ' CTM_CL_Series firmware is read with username and password, while the
                    ' LS_Series reads pass the cookies kept from the login.
                    If oLoginInfo.eModelSeries = ModelSeries.CTM_CL_Series Then
                        oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szErrorString)
                    Else
                        oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, oCookies, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrorString)
                        If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                            ' The check-handset-status post is retried up to g_iWebRequestReTry +
                            ' 1 times. A final failure jumps straight to SetResult with that
                            ' error, skipping the handset and call-setting reads.
                            If bRefreshHsStatus Then
                                For k As Integer = 0 To g_iWebRequestReTry
                                    oSipPhone.m_eErrorCode = g_oFirmwareThread.SendLsSeriesPostActionHttpsWebRequest(
                                        szIpAddress,
                                        11,
                                        "https://" + szIpAddress + "/servicing_logs.kl1?do=checkhandsetstatus",
                                    "https://" + szIpAddress + "/servicing_logs.kl1",
                                    "",
                                    oCookies,
                                        szShortHandsetStatus,
                                    szErrorString)
                                    If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                                        Exit For
                                    End If
                                Next
                                If oSipPhone.m_eErrorCode <> ErrorCode.Ok Then
                                    oDataLog.OperationLog(szIpAddress, "Post check hs status fail." & vbCrLf & szErrorString)
                                    GoTo SetResult
                                End If

                                ' Waits 101 one-second steps, with w running from 0 to 100, for
                                ' the handsets to report. g_bStopRequest is checked every second,
                                ' so a stop ends the wait within about a second. Because this wait
                                ' sits inside the retry loop, a later failure in the chain repeats
                                ' both the post and the whole wait.
                                oDataLog.OperationLog(szIpAddress, "Wait for hs update status...")
                                For w As Integer = 0 To 100
                                    If g_bStopRequest Then
                                        oSipPhone.m_eErrorCode = ErrorCode.StopRequest
                                        GoTo SetResult
                                    End If
                                    Threading.Thread.Sleep(1000)
                                Next
                            End If


                            ' Fills the four-slot handset arrays declared above, using the session
                            ' cookies.
                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesHsVersionHttpFunc2(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, oCookies, aszHsVer, aeHsRegStatus, aeHsLinkStatus, aszAndroidVer, aszHsIpei, szErrorString)
                        End If

                        ' Call settings are read only after the handset read succeeds, and they
                        ' supply bSupportRemoteMOH.
                        If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesCallSettingsHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, oCookies, bSupportRemoteMOH, szErrorString)
                        End If
                    End If

                    If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                        Exit For
                    End If
                Next

                If oSipPhone.m_eErrorCode = ErrorCode.Ok Then

                    ' The home menu read must succeed before phone info is read, because its flags
                    ' (CGI hotel info page, merged Line1/Line2 SIP account page, syslog debug feature)
                    ' are inputs to ReadPhoneInfoHttpFunc.
                    If oLoginInfo.eModelSeries = ModelSeries.CTM_CL_Series Then
                        ' The home menu read is retried up to g_iWebRequestReTry + 1 times, and a
                        ' final failure is logged before jumping to SetResult.
                        For j = 0 To g_iWebRequestReTry
                            If j > 0 Then
                                oDataLog.HtmlLog(szIpAddress, "Get home menu info need retry ... #" & j)
                            End If

                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szErrorString)
                            If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                                Exit For
                            End If
                        Next

                        If oSipPhone.m_eErrorCode <> ErrorCode.Ok Then
                            oDataLog.OperationLog(szIpAddress, "Get home menu info fail." & vbCrLf & szErrorString)
                            GoTo SetResult
                        End If

                        For j = 0 To g_iWebRequestReTry
                            If j > 0 Then
                                oDataLog.HtmlLog(szIpAddress, "Get phone information need retry ... #" & j)
                            End If

                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveSyslogDebugFeature, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bSyslogEnabled, szErrorString)
                            If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                                Exit For
                            End If
                        Next
                    Else
                        ' LS_Series phone information comes from a single read. Both flags are
                        ' forced True after each attempt, so an LS phone always counts as having a
                        ' register file and syslog support, and its status texts depend only on
                        ' bRegisterStatus and bSyslogEnabled.
                        For j = 0 To g_iWebRequestReTry
                            If j > 0 Then
                                oDataLog.HtmlLog(szIpAddress, "Get phone information need retry ... #" & j)
                            End If

                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.bIsHttps, oCookies, szRoomNumber, szLine1Extension, szLine2Extension, bRegisterStatus, bSyslogEnabled, szErrorString)
                            bHaveRegisterFile = True
                            bIsSyslogSupport = True
                            If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                                Exit For
                            End If
                        Next
                    End If

                    ' Only this failure is logged here; the error code still reaches SetResult and
                    ' the caller.
                    If oSipPhone.m_eErrorCode <> ErrorCode.Ok Then
                        oDataLog.OperationLog(szIpAddress, "Read phone information fail." & vbCrLf & szErrorString)
                    End If
                End If
            End If
        Else
            oDataLog.OperationLog(szIpAddress, "Find devices thru telnet.")

            ' Telnet serves the CTM and CL series only, so their admin login is used.
            oLoginInfo = oSIPSocket.GetPasswordFunc(ModelSeries.CTM_CL_Series)
            ' A failed telnet connect keeps its error code and skips the device info read.
            oSipPhone.m_eErrorCode = oSIPSocket.TcpConnect(szIpAddress, oLoginInfo.szUsername, oLoginInfo.szPwd)

            If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
                oSipPhone.m_eErrorCode = oSIPSocket.GetDeviceInfoStatus(szIpAddress, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnabled)
            End If

        End If

' Reached by falling through or by GoTo from any failed or stopped step. Values not yet read stay
' at their empty defaults, so a partial result can still be stored.
SetResult:
        oSipPhone.m_szIp = szIpAddress
        oSipPhone.m_szRoomNumber = szRoomNumber
        oSipPhone.m_szLine1Extension = szLine1Extension
        oSipPhone.m_szLine2Extension = szLine2Extension
        ' Removes colons and upper-cases the MAC, e.g. "00:1a:2b:3c:4d:5e" becomes "001A2B3C4D5E".
        oSipPhone.m_szMac = szMac.Replace(":", "").ToUpper
        oSipPhone.m_szFirmwareVersion = szFirmwareVersion
        oSipPhone.m_szSerialNumber = szSerialNumber
        oSipPhone.m_szFrequnecyBand = szFrequencyBand
        oSipPhone.m_szModelNumber = szModelNumber
        oSipPhone.m_szCfgVer = szCfgVer
        oSipPhone.m_aszHsVer(0) = aszHsVer(0)
        oSipPhone.m_aszHsVer(1) = aszHsVer(1)
        oSipPhone.m_aszHsVer(2) = aszHsVer(2)
        oSipPhone.m_aszHsVer(3) = aszHsVer(3)
        oSipPhone.m_aeHsRegStatus(0) = aeHsRegStatus(0)
        oSipPhone.m_aeHsRegStatus(1) = aeHsRegStatus(1)
        oSipPhone.m_aeHsRegStatus(2) = aeHsRegStatus(2)
        oSipPhone.m_aeHsRegStatus(3) = aeHsRegStatus(3)
        oSipPhone.m_aszAndroidVer(0) = aszAndroidVer(0)
        oSipPhone.m_aszAndroidVer(1) = aszAndroidVer(1)
        oSipPhone.m_aszAndroidVer(2) = aszAndroidVer(2)
        oSipPhone.m_aszAndroidVer(3) = aszAndroidVer(3)
        oSipPhone.m_aeHsLinkStatus(0) = aeHsLinkStatus(0)
        oSipPhone.m_aeHsLinkStatus(1) = aeHsLinkStatus(1)
        oSipPhone.m_aeHsLinkStatus(2) = aeHsLinkStatus(2)
        oSipPhone.m_aeHsLinkStatus(3) = aeHsLinkStatus(3)
        oSipPhone.m_aszHsIpei(0) = aszHsIpei(0)
        oSipPhone.m_aszHsIpei(1) = aszHsIpei(1)
        oSipPhone.m_aszHsIpei(2) = aszHsIpei(2)
        oSipPhone.m_aszHsIpei(3) = aszHsIpei(3)
        ' szSyslogStatus is not assigned anywhere in this method, so this field stays empty unless
        ' the success branch below overwrites it.
        oSipPhone.m_szSyslogStatus = szSyslogStatus
        oSipPhone.m_eModelSeries = oLoginInfo.eModelSeries
        oSipPhone.m_bHttps = oLoginInfo.bIsHttps
        oSipPhone.m_bRemoteMOH = bSupportRemoteMOH
        oSipPhone.m_szFlashSize = szFlashSize


        If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
            ' A register file plus a registered status gives Registered, a register file alone
            ' gives Unregistered, and no register file gives Ready.
            If bHaveRegisterFile Then
                If bRegisterStatus Then
                    oSipPhone.m_szStatus = "Registered"
                Else
                    oSipPhone.m_szStatus = "Unregistered"
                End If
            Else
                oSipPhone.m_szStatus = "Ready"
            End If

            ' Syslog text follows the same pattern as the status: support plus enabled gives
            ' Enabled, support alone gives Disabled, and no support gives Not Supported.
            If bIsSyslogSupport Then
                If bSyslogEnabled Then
                    oSipPhone.m_szSyslogStatus = "Enabled"
                Else
                    oSipPhone.m_szSyslogStatus = "Disabled"
                End If
            Else
                oSipPhone.m_szSyslogStatus = "Not Supported"
            End If

            ' Only the telnet session gets an exit command, and only after a successful read.
            If g_bIsWebLogin = False Then
                oSIPSocket.SendExitCmd(szIpAddress, szErrorString)
            End If
        End If

        ' TcpClose runs on every path, including web login and a failed ping.
        oSIPSocket.TcpClose()

        Return oSipPhone
    End Function
    ''' <summary>
    ''' Worker loop run by each discovery thread. It takes the next IP from the shared pool, probes
    ''' it and records the result, repeating until the pool yields an empty address or a stop is
    ''' requested. aszParam(0) holds the RunTimeMode, which picks the log title and the success
    ''' text. Threads share the pool index, g_dictSipPhone and the finished count, each updated
    ''' under a lock.
    ''' </summary>
    Private Sub DiscoveryThreadProc(ByVal aszParam As Object)
        Dim eRunTimeMode As RunTimeMode
        Dim tmStart As DateTime
        Dim szIp As String = ""
        Dim oSipPhone As clsSipPhone = Nothing

        ' aszParam is typed Object, so this index is late-bound, and element 0 must hold a
        ' RunTimeMode value.
        eRunTimeMode = aszParam(0)

        Do
            tmStart = Now
            oSipPhone = Nothing

            ' Incrementing the shared index and fetching the address inside g_oPingLock gives each
            ' thread a different index.
            SyncLock g_oPingLock
                m_iPingThreadIndex += 1
                Dim iPingThreadIndex As Integer = m_iPingThreadIndex
                szIp = GetIpPingFromPool(m_iPingThreadIndex)
            End SyncLock

            ' A stop request or an empty address skips the probe and leaves oSipPhone as Nothing.
            If Not ((g_bStopRequest = True) Or (szIp = "")) Then
                If eRunTimeMode = RunTimeMode.IpRefresh Then
                    oDataLog.OpenDiscoveryLog(szIp, "Device Discovery", True)


                ElseIf eRunTimeMode = RunTimeMode.RefreshSelectedDevices Then
                    DoUpdateDeviceGridOperationHistory(szIp, "Refreshing...")
                    oDataLog.OpenDiscoveryLog(szIp, "Device Refresh", True)
                End If

                ShowScanningIp(szIp)
                ' bRefreshHsStatus is False here, so discovery never waits for handset status
                ' updates.
                oSipPhone = DiscoverSipDevice(szIp, False)
                ShowScanningIpClear(szIp)
                If oSipPhone.m_eErrorCode = ErrorCode.Ok Then

                    oSipPhone.m_szOperationHistory = ""
                    If eRunTimeMode = RunTimeMode.IpRefresh Then
                        oSipPhone.m_szOperationHistory = "Discover device success"
                    Else
                        oSipPhone.m_szOperationHistory = "Refresh device success"
                    End If
                    ' One handset that is registered, has a version and is out of range replaces
                    ' the success text with a warning. The first such slot ends the scan.
                    For i As Integer = 0 To 3
                        If oSipPhone.m_aeHsRegStatus(i) = EHandsetRegStatus.Registered And oSipPhone.m_aszHsVer(i) <> "" And oSipPhone.m_aeHsLinkStatus(i) = EHandsetLinkStatus.OutOfRange Then
                            oSipPhone.m_szOperationHistory = "Warning: at least one HS is out of range"
                            Exit For
                        End If
                    Next

                    oDataLog.OperationLog(szIp, "Room number: " & oSipPhone.m_szRoomNumber)
                    oDataLog.OperationLog(szIp, "Line1 extension: " & oSipPhone.m_szLine1Extension)
                    oDataLog.OperationLog(szIp, "Line2 extension: " & oSipPhone.m_szLine2Extension)
                    oDataLog.OperationLog(szIp, "MAC: " & oSipPhone.m_szMac)
                    oDataLog.OperationLog(szIp, "Device state: " & oSipPhone.m_szStatus)
                    oDataLog.OperationLog(szIp, "Firmware: " & oSipPhone.m_szFirmwareVersion)
                    oDataLog.OperationLog(szIp, "Serial Number: " & oSipPhone.m_szSerialNumber)
                    oDataLog.OperationLog(szIp, "Frequency Band: " & oSipPhone.m_szFrequnecyBand)
                    oDataLog.OperationLog(szIp, "Syslog status: " & oSipPhone.m_szSyslogStatus)

                    oDataLog.OperationLog(szIp, "ModelSeries: " & oSipPhone.m_eModelSeries.ToString)
                    oDataLog.OperationLog(szIp, "HttpHttps: " & IIf(oSipPhone.m_bHttps, "HTTPS", "HTTP"))
                    oDataLog.OperationLog(szIp, "Remote MOH: " & IIf(oSipPhone.m_bRemoteMOH, "Yes", "No"))
                    If g_bIsWebLogin Then
                        oDataLog.OperationLog(szIp, "FlashSize: " & oSipPhone.m_szFlashSize)
                    End If
                    oDataLog.OperationLog(szIp, "Success: Device is found")
                ElseIf g_bStopRequest Or oSipPhone.m_eErrorCode = ErrorCode.StopRequest Then
                    oSipPhone.m_szStatus = "Unknown"
                    oSipPhone.m_szOperationHistory = "Stop request"
                    oDataLog.OperationLog(szIp, "Stop request")

                ElseIf oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound Then
                    oSipPhone.m_szStatus = "Unknown"
                    oSipPhone.m_szOperationHistory = "Warning: device not found"
                    oDataLog.OperationLog(szIp, "Fail: Device not found, IP[" & szIp & "]")
                ElseIf oSipPhone.m_eErrorCode = ErrorCode.WebLoginFail Then
                    oSipPhone.m_szStatus = "Unknown"
                    oSipPhone.m_szOperationHistory = "Warning: login fail"
                    oDataLog.OperationLog(szIp, "Error: fail to web login, IP[" & szIp & "]")
                Else
                    ' Any other error code, such as a failed page read, is reported as partial
                    ' portal access.
                    oSipPhone.m_szStatus = "Unknown"
                    oSipPhone.m_szOperationHistory = "Warning: fail to access some portal pages"
                End If
            End If


            ' An empty address means this thread has no more work. It sleeps one second and leaves
            ' without touching the dictionary or the finished count.
            If szIp = "" Then
                Threading.Thread.Sleep(1000)
                Exit Sub
            End If

            ' Any earlier entry for the address is replaced. When a stop skipped the probe, the
            ' old entry is removed and nothing is added.
            SyncLock g_oSipPhoneDictionaryLock
                If g_dictSipPhone.ContainsKey(szIp) Then
                    g_dictSipPhone.Remove(szIp)
                End If

                If oSipPhone IsNot Nothing Then
                    g_dictSipPhone.Add(szIp, oSipPhone)
                End If
            End SyncLock

            If oSipPhone Is Nothing Then
                If g_bStopRequest Then
                    DoUpdateDeviceGridOperationHistory(szIp, "Stop request")
                End If
            Else
                If Not g_bStopRequest Then
                    ' Unreachable and login-failed devices only get a history update in the grid.
                    ' All other results, including partial page-read failures, are added as grid
                    ' rows; while stopping, only the history text is updated.
                    If (oSipPhone.m_eErrorCode <> ErrorCode.DeviceNotFound) And (oSipPhone.m_eErrorCode <> ErrorCode.WebLoginFail) Then
                        SipPhoneGridAdd(oSipPhone, ESipPhoneStatus.IPAddress)
                    Else
                        DoUpdateDeviceGridOperationHistory(szIp, oSipPhone.m_szOperationHistory)
                    End If
                Else
                    DoUpdateDeviceGridOperationHistory(szIp, oSipPhone.m_szOperationHistory)
                End If

            End If


            ' Blank lines separate per-address entries in the operation log, and also in the HTML
            ' log when web login is used.
            oDataLog.LogLineFeed(szIp, vbCrLf & vbCrLf)
            If g_bIsWebLogin Then
                oDataLog.HtmlLogLineFeed(szIp, vbCrLf & vbCrLf)
            End If

            Dim tsTime As TimeSpan

            tsTime = Now - tmStart

            ' Counts finished addresses under g_oSipPhoneDictionaryLock, while the comparison with
            ' the pool size below runs outside that lock.
            SyncLock g_oSipPhoneDictionaryLock
                m_iThreadIndexCount += 1
            End SyncLock

            ' Once every IP in the pool has been counted, the thread that finished last re-enables
            ' the GUI and resets g_iToolRunTimeStatus to RunTimeMode.Idle.
            If m_dictPingIPPool.Count = m_iThreadIndexCount Then
                DoEnableRefreshGUI()
                DoEnableButtonGUI()

                g_iToolRunTimeStatus = RunTimeMode.Idle
            End If

        Loop Until (szIp = "") Or (g_bStopRequest = True)
    End Sub

End Class
