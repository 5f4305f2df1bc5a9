Imports System.Threading
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing
Imports System.IO
Imports System.IO.File


Partial Public Class clsCfgThread


    ''' <summary>
    ''' Worker body for configuring phones. It loops until the pool hands back an empty IP. Nearly
    ''' all per-phone state is reset at the top of each pass so nothing read from one phone leaks
    ''' into the next. The method returns nothing; results are written into the shared clsSipPhone
    ''' record, the grid (through EditGridItemFunc) and oDataLog.
    ''' </summary>
    Private Sub WriteDeviceCfgProc()
        Dim szIpAddress As String
        Dim aszMasterRow() As String = Nothing
        Dim aszGoldenRow() As String = Nothing
        ' Names of the cfg files present on the device. GetCfgExistInDevice fills it, and only the
        ' single-master-file CTM path uses it, passing it to EditCfgContentPage.
        Dim aszCurrentCfgNameList() As String = Nothing
        Dim oSIPSocket As clsSIPSocket
        Dim oSipPhone As clsSipPhone
        Dim szFirmwareVersion As String
        Dim iFoundParamsNumberCTM As Integer
        Dim iFoundParamsNumberLS As Integer
        Dim iFoundExtNumberCTM As Integer
        Dim iFoundExtNumberLS As Integer
        Dim szErrorMessage As String
        Dim i1 As Integer
        Dim szAccount2 As String
        Dim szRoomNumber As String
        Dim szAccount1 As String
        Dim szCurrentMacAddress As String
        Dim szCurrentExtension1 As String
        Dim szCurrentExtension2 As String
        Dim szCurrentCfgVer As String = ""
        Dim szCurrentSerialNumber As String = ""
        Dim szCurrentFreqBand As String = ""
        Dim bRegisterStatus As Boolean = False
        Dim bIsCordlessPhone As Boolean = False
        Dim szModelNumber As String = ""
        Dim bSyslogEnable As Boolean = False
        Dim szCurrentExtension1InCfg As String = ""

        ' Maps a cfg file name such as "SIP_account_1.cfg" to that file's lines, keyed by line
        ' index 0, 1, 2…, each line being "key=value". The golden-folder CTM path copies the
        ' global golden content into this structure and then edits it.
        Dim dictCtmClSeriesGoldenMasterCfgContent As Dictionary(Of String, Dictionary(Of Integer, String)) = Nothing
        Dim dictCtmClSeriesNewMasterCfgContent As Dictionary(Of String, Dictionary(Of Integer, String)) = Nothing
        ' Holds the LS series Excel header to cell value pairs for one phone, without the
        ' MacAddress column. EditPhoneCfgTextFile applies it to the temp cfg.
        Dim dictExcelFieldToValue As Dictionary(Of String, String) = Nothing
        Dim szGoldenMasterRowKey As String
        Dim szGoldenMasterRowValue As String
        Dim szNewMasterRowValue As String
        Dim atGoldenCfgNameKeys As Object = Nothing
        Dim szGoldenCfgName As String
        Dim szGoldenFieldName As String
        ' Starts with one element and is grown with ReDim Preserve to one "cfgName/fieldName"
        ' entry per Excel column. It is the header list for the CTM row read.
        Dim aszGoldenMasterCfgParams(0) As String
        Dim atPushCfgNameKeys As Object = Nothing
        Dim szCurrentCfgNameKey As String
        Dim dictParams As Dictionary(Of Integer, String) = Nothing
        Dim iParamIndex As Integer
        Dim aszSplitResult() As String = Nothing
        ' Device facts read before the push. They only go into GetDeviceInfoStatus; the values
        ' shown on the grid come from the re-read after the reboot.
        Dim bPrePushHaveRegisterFile As Boolean
        Dim bPrePushRegisterStatus As Boolean
        Dim bPrePushIsCordlessPhone As Boolean
        Dim bIsHeaderExisted As Boolean = False
        Dim szLsNewParam As String
        Dim szLsConfigPath As String
        Dim bHaveLoadHtmlCgiUrl As Boolean = False
        Dim szCheckMsgInfo As String
        Dim aszLsDeviceMasterExcelRow() As String = Nothing

        ' Set when the model series' push checkbox is off. The phone then still counts as Ok and
        ' gets "Done" rather than "Push config success".
        Dim bIsPushCfgNotRun As Boolean = False
        Dim szOldExtension1 As String = Nothing
        ' Web session cookies from LoginWebPortalHttpFunc. Each later LS HTTP call gets the same
        ' container, so a login must run before those calls. Login runs again after the LS reboot.
        Dim dictWebCookies As Net.CookieContainer = Nothing
        Dim oUserPwd As LoginInfo = Nothing

        ' One pass per pooled IP. A fresh clsSIPSocket is made each pass, so a telnet session
        ' never carries over between phones.
        Do
            oSIPSocket = New clsSIPSocket()

            szAccount2 = ""
            szRoomNumber = ""
            szAccount1 = ""
            szCurrentMacAddress = ""
            szCurrentExtension1 = ""
            szCurrentExtension2 = ""
            szCurrentCfgVer = ""
            szModelNumber = ""
            szErrorMessage = ""
            iFoundExtNumberCTM = 0
            iFoundExtNumberLS = 0
            iFoundParamsNumberCTM = 0
            iFoundParamsNumberLS = 0
            szFirmwareVersion = ""
            i1 = 0
            bRegisterStatus = False
            bIsCordlessPhone = False
            bSyslogEnable = False

            ' These locals are declared inside the loop with an initializer, so VB resets them to
            ' False on every pass rather than keeping the value from the previous phone.
            Dim bHaveRegisterFile As Boolean = False
            Dim bIsSyslogSupport As Boolean = False
            Dim bIsPingFail As Boolean = False
            szCurrentExtension1InCfg = ""
            ' New containers each pass. The golden-folder merge below edits
            ' dictCtmClSeriesGoldenMasterCfgContent per phone, so it must start empty.
            dictCtmClSeriesGoldenMasterCfgContent = New Dictionary(Of String, Dictionary(Of Integer, String))
            dictCtmClSeriesNewMasterCfgContent = New Dictionary(Of String, Dictionary(Of Integer, String))
            dictExcelFieldToValue = New Dictionary(Of String, String)
            szGoldenMasterRowKey = ""
            szGoldenMasterRowValue = ""
            szNewMasterRowValue = ""
            atGoldenCfgNameKeys = New Object
            szGoldenCfgName = ""
            szGoldenFieldName = ""
            aszGoldenMasterCfgParams(0) = ""
            atPushCfgNameKeys = New Object
            szCurrentCfgNameKey = ""
            dictParams = New Dictionary(Of Integer, String)
            iParamIndex = 0
            bPrePushHaveRegisterFile = False
            bPrePushRegisterStatus = False
            bPrePushIsCordlessPhone = False
            szLsConfigPath = ""
            bHaveLoadHtmlCgiUrl = False
            szCheckMsgInfo = ""
            szOldExtension1 = ""
            bIsPushCfgNotRun = False

            dictWebCookies = Nothing
            oUserPwd = Nothing

            ' The index is bumped and the IP fetched under g_oWriteCfgLock, so that pair of steps
            ' is never interleaved with another thread holding the same lock. An empty string from
            ' the pool ends this worker.
            SyncLock (g_oWriteCfgLock)
                m_iWriteCfgThreadIndex = m_iWriteCfgThreadIndex + 1
                szIpAddress = GetIpWrtieCfgFromPool(m_iWriteCfgThreadIndex)
            End SyncLock
            If (szIpAddress = "") Then
                Exit Do
            End If

            ' With no record in g_dictSipPhone there is no object to report on. The pass is only
            ' logged, and the loop moves to the next IP without opening the per-device log.
            If g_dictSipPhone.ContainsKey(szIpAddress) = False Then
                oDataLog.OperationLog(szIpAddress, "Error: no device ip record in g_dictSipPhone")
            Else
                oSipPhone = g_dictSipPhone.Item(szIpAddress)
                ' Starts from Ok so the result handler below sees a failure only if a step in this
                ' pass set one.
                oSipPhone.m_eErrorCode = ErrorCode.Ok

                'open log file and html file
                oDataLog.OpenLog(szIpAddress, oSipPhone.m_szMac, oSipPhone.m_szLine1Extension, oSipPhone.m_szLine2Extension, oSipPhone.m_szStatus, "Config cfg", False)

                ' Single-pass block (Loop While False). Each Exit Do inside it jumps straight to
                ' the ping check and result handling after the loop, carrying whatever
                ' m_eErrorCode the failing step left.
                Do
                    ' The stop flag is checked once per phone, before any network work. A stop
                    ' raised mid-phone does not interrupt the steps already under way for that
                    ' phone.
                    If (g_bStopRequest = True) Then
                        oSipPhone.m_eErrorCode = ErrorCode.StopRequest
                        oDataLog.OperationLog(szIpAddress, "Operation stop request ....")
                        Exit Do
                    Else
                        'ping 
                        oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)
                        ' A failed first ping is reported on the grid right here and flagged with
                        ' bIsPingFail. The code after the block then skips the normal result
                        ' handling for this phone.
                        If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                            oDataLog.OperationLog(szIpAddress, "Device PING fail.")
                            oSipPhone.m_szStatus = "Unknown"
                            oSipPhone.m_szOperationHistory = "Warning: device not found"
                            EditGridItemFunc(oSipPhone)
                            bIsPingFail = True
                            Exit Do
                        Else

                            oSipPhone.m_szOperationHistory = "Login device..."
                            EditGridItemFunc(oSipPhone)

                            ' need to setup a web login working
                            For iRetry As Integer = 0 To 1
                                oUserPwd = oSIPSocket.GetPasswordFunc(oSipPhone.m_eModelSeries)
                                If (iRetry > 0) Then
                                    oDataLog.OperationLog(szIpAddress, "Web login need retry ... #" & iRetry)
                                End If
                                If (iRetry > 0) Then
                                    oDataLog.HtmlLog(szIpAddress, "Web login need retry ... #" & iRetry)
                                End If

                                oSipPhone.m_eErrorCode = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd, oUserPwd.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, dictWebCookies, szErrorMessage)

                                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                    Exit For
                                End If
                            Next

                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                oDataLog.OperationLog(szIpAddress, "Login web portal success")
                            Else
                                oDataLog.OperationLog(szIpAddress, "Web login error." & vbNewLine & szErrorMessage)
                                Exit Do
                            End If

                            ' The per-series checkbox gates the whole push. If it is off for this
                            ' phone's series, nothing below runs and the phone ends as Ok with "No
                            ' need to configure...".
                            If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series And myForm.chkEnableCtmClPushConfig.Checked = False) Or (oSipPhone.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsPushConfig.Checked = False) Then
                                bIsPushCfgNotRun = True
                                oSipPhone.m_szOperationHistory = "No need to configure..."
                                EditGridItemFunc(oSipPhone)
                            Else
                                If (myForm.chkPushCfgByMac.Checked = True) Then
                                    If (oSipPhone.m_szMac <> "") Then
                                        If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
                                            ' g_oAccessExcelLock serializes every read of the
                                            ' master file in this method. The count is taken only
                                            ' when the CTM push checkbox is on, which the gate
                                            ' above has already ensured for CTM phones.
                                            SyncLock (g_oAccessExcelLock)
                                                If (myForm.chkEnableCtmClPushConfig.Checked = True) Then
                                                    oSipPhone.m_eErrorCode = g_SL.ParamsExistCount(g_szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, "MacAddress", oSipPhone.m_szMac, iFoundParamsNumberCTM, szErrorMessage)
                                                    oDataLog.OperationLog(szIpAddress, szErrorMessage)
                                                End If
                                            End SyncLock
                                            ' The generic missing-column code is narrowed to the
                                            ' MAC variant so the result handler can name the
                                            ' MacAddress column in its message.
                                            If (oSipPhone.m_eErrorCode = ErrorCode.ColumnInMasterFileNotExist) Then
                                                oSipPhone.m_eErrorCode = ErrorCode.MacColumnInMasterFileNotExist
                                            End If

                                            If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                Exit Do
                                            End If
                                            ' i1 is reused as the match count here and as a loop
                                            ' index further down. Any MAC lookup error has already
                                            ' exited, so the count is valid at this point.
                                            i1 = iFoundParamsNumberCTM
                                        Else
                                            ' Any series that is not CTM_CL goes down this branch
                                            ' and is counted against the LS_Series sheet. If the
                                            ' LS checkbox is off, the count is never taken and
                                            ' stays at the 0 it was reset to.
                                            SyncLock (g_oAccessExcelLock)
                                                If (myForm.chkEnableLsPushConfig.Checked = True) Then
                                                    oSipPhone.m_eErrorCode = g_SL.ParamsExistCount(g_szMasterFilePath, ModelSeries.LS_Series.ToString, "MacAddress", oSipPhone.m_szMac, iFoundParamsNumberLS, szErrorMessage)
                                                    oDataLog.OperationLog(szIpAddress, szErrorMessage)
                                                End If
                                            End SyncLock
                                            If (oSipPhone.m_eErrorCode = ErrorCode.ColumnInMasterFileNotExist) Then
                                                oSipPhone.m_eErrorCode = ErrorCode.MacColumnInMasterFileNotExist
                                            End If

                                            If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                Exit Do
                                            End If
                                            i1 = iFoundParamsNumberLS
                                        End If

                                        ' Exactly one match continues. Zero matches gives
                                        ' MacRecordInMasterFileNotExist and more than one gives
                                        ' MacRecordInMasterFileDuplicated, so a MAC listed twice,
                                        ' for example, stops the phone before anything is written.
                                        If (i1 = 1) Then
                                            oDataLog.OperationLog(szIpAddress, "MacAddress: " + oSipPhone.m_szMac + " is in master file")
                                        ElseIf (i1 = 0) Then
                                            oSipPhone.m_eErrorCode = ErrorCode.MacRecordInMasterFileNotExist
                                            Exit Do
                                        ElseIf (i1 > 1) Then
                                            oSipPhone.m_eErrorCode = ErrorCode.MacRecordInMasterFileDuplicated
                                            Exit Do
                                        End If

                                    Else
                                        oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                        Exit Do
                                    End If
                                Else
                                    If (oSipPhone.m_szLine1Extension <> "") Then
                                        If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
                                            ' CTM extension lookup uses the column
                                            ' "SIP_account_1/user_name". That is the same
                                            ' "cfgName/fieldName" form built for the row read
                                            ' below, so the count and the later read look at the
                                            ' same column.
                                            SyncLock (g_oAccessExcelLock)
                                                If (myForm.chkEnableCtmClPushConfig.Checked = True) Then
                                                    oSipPhone.m_eErrorCode = g_SL.ParamsExistCount(g_szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, "SIP_account_1/user_name", oSipPhone.m_szLine1Extension, iFoundExtNumberCTM, szErrorMessage)
                                                End If
                                            End SyncLock
                                            If (oSipPhone.m_eErrorCode = ErrorCode.ColumnInMasterFileNotExist) Then
                                                oSipPhone.m_eErrorCode = ErrorCode.ExtColumnInMasterFileNotExist
                                            End If
                                            If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                Exit Do
                                            End If
                                            i1 = iFoundExtNumberCTM

                                            ' Only logs which CTM config source is in use. The cfg
                                            ' file count in the golden folder is informational and
                                            ' does not affect the push.
                                            If (myForm.chkEnableCtmClPushConfig.Checked = True) Then
                                                If (myForm.optPushConfigFileSetSelect.Checked = True) Then
                                                    If (myForm.chkNeedPhoneCfgFile.Checked = True) Then
                                                        Dim sFilePaths() As String = Directory.GetFiles(g_szGoldenCtmClSeriesCfgFolderPath, "*.cfg")
                                                        oDataLog.OperationLog(szIpAddress, "The Phone cfg folder contains " & sFilePaths.Length & " cfg files.")
                                                    End If
                                                Else
                                                    If (myForm.chkNeedPhoneCfgFile.Checked = True) Then
                                                        oDataLog.OperationLog(szIpAddress, "The single Phone cfg file is using.")
                                                    End If
                                                End If

                                            End If

                                        Else
                                            SyncLock (g_oAccessExcelLock)
                                                If (myForm.chkEnableLsPushConfig.Checked = True) Then
                                                    ' LS extension lookup uses the column
                                                    ' "sip_account.1.user_id", which is also the key for
                                                    ' the LS row read further down.
                                                    oSipPhone.m_eErrorCode = g_SL.ParamsExistCount(g_szMasterFilePath, ModelSeries.LS_Series.ToString, "sip_account.1.user_id", oSipPhone.m_szLine1Extension, iFoundExtNumberLS, szErrorMessage)
                                                End If
                                            End SyncLock
                                            If (oSipPhone.m_eErrorCode = ErrorCode.ColumnInMasterFileNotExist) Then
                                                oSipPhone.m_eErrorCode = ErrorCode.ExtColumnInMasterFileNotExist
                                            End If
                                            If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                Exit Do
                                            End If
                                            i1 = iFoundExtNumberLS
                                        End If

                                        ' Same 0 / 1 / many rule as the MAC lookup, mapped to the
                                        ' extension-specific error codes.
                                        If (i1 = 1) Then
                                            oDataLog.OperationLog(szIpAddress, "Line1 Extension: " + oSipPhone.m_szLine1Extension + " is in master file")
                                        ElseIf (i1 = 0) Then
                                            oSipPhone.m_eErrorCode = ErrorCode.ExtRecordInMasterFileNotExist
                                            Exit Do
                                        ElseIf (i1 > 1) Then
                                            oSipPhone.m_eErrorCode = ErrorCode.ExtensionInMasterFileDuplicated
                                            Exit Do
                                        End If

                                    Else
                                        oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                        Exit Do
                                    End If
                                End If

                                If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then

                                    ' Up to six telnet connection attempts (i1 0 to 5). After each
                                    ' failure the socket is closed, the thread sleeps 500 ms and
                                    ' pending window messages are pumped before the next try.
                                    For i1 = 0 To 5
                                        oSipPhone.m_eErrorCode = oSIPSocket.TcpConnect(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd)
                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                            Exit For
                                        Else
                                            oSIPSocket.TcpClose()
                                            Thread.Sleep(500)
                                            Application.DoEvents()
                                        End If
                                    Next

                                    ' Once telnet is up, the phone is first marked "Ready". Then
                                    ' its live identity is read so it can be checked against the
                                    ' grid before anything is written.
                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                        oSipPhone.m_szStatus = "Ready"
                                        oDataLog.OperationLog(szIpAddress, "Telnet success ....")

                                        ' Cleared before GetDeviceInfoStatus so nothing from an
                                        ' earlier phone is carried into the call.
                                        szRoomNumber = ""
                                        szCurrentExtension1 = ""
                                        szCurrentExtension2 = ""
                                        szCurrentMacAddress = ""
                                        szModelNumber = ""
                                        szCurrentSerialNumber = ""
                                        szCurrentFreqBand = ""
                                        szFirmwareVersion = ""
                                        szAccount1 = ""
                                        szAccount2 = ""
                                        bPrePushHaveRegisterFile = False
                                        bPrePushRegisterStatus = False
                                        bIsSyslogSupport = False
                                        bSyslogEnable = False
                                        oSipPhone.m_eErrorCode = oSIPSocket.GetDeviceInfoStatus(szIpAddress, szRoomNumber, szCurrentExtension1, szCurrentExtension2, szCurrentMacAddress, szModelNumber, szFirmwareVersion, szCurrentSerialNumber, szCurrentFreqBand, szAccount1, szAccount2, bPrePushHaveRegisterFile, bPrePushRegisterStatus, bPrePushIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                            oDataLog.OperationLog(szIpAddress, "Go to deivce config file path success ....")
                                            ' VB evaluates "a = b = False" as "(a = b) = False",
                                            ' so this branch runs when the MACs differ. The device
                                            ' MAC has its colons removed and both sides are
                                            ' lowercased. Example: the device reports
                                            ' "00:1A:2B:3C:4D:5E", giving "001a2b3c4d5e", which
                                            ' matches a stored "001A2B3C4D5E".
                                            If (oSipPhone.m_szMac.ToLower = szCurrentMacAddress.Replace(":", "").ToLower = False) Then
                                                oDataLog.OperationLog(szIpAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                                                oDataLog.OperationLog(szIpAddress, "Expect : " & szIpAddress & " map to " & oSipPhone.m_szMac.ToLower())
                                                oDataLog.OperationLog(szIpAddress, "Current: " & szIpAddress & " map to " & szCurrentMacAddress.Replace(":", "").ToLower())
                                                oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                Exit Do
                                            End If
                                            If (myForm.chkPushCfgByMac.Checked = False) Then
                                                oSipPhone.m_eErrorCode = oSIPSocket.GetDeviceCfgParam(szIpAddress, "SIP_account_1.cfg", "user_name", szOldExtension1)
                                                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                    ' The device value has its double quotes stripped
                                                    ' and is uppercased before an exact, case-sensitive
                                                    ' comparison with the grid value. Example: a device
                                                    ' value of "1001" in quotes becomes 1001. A read
                                                    ' failure exits with the error code from
                                                    ' GetDeviceCfgParam.
                                                    szOldExtension1 = szOldExtension1.Replace("""", "").ToUpper
                                                    oDataLog.OperationLog(szIpAddress, "Go to deivce config file path success ....")

                                                    If (szOldExtension1 = oSipPhone.m_szLine1Extension) Then
                                                        oDataLog.OperationLog(szIpAddress, "Device extension [" & szOldExtension1 & "] and datagrid extension [" & oSipPhone.m_szLine1Extension & "] is matched.")
                                                    Else
                                                        oDataLog.OperationLog(szIpAddress, "Device extension [" & szOldExtension1 & "] and datagrid extension [" & oSipPhone.m_szLine1Extension & "] does not matched.")
                                                        oSipPhone.m_eErrorCode = ErrorCode.ExtensionNotMatched
                                                        oSipPhone.m_szStatus = "Unknown"
                                                        Exit Do
                                                    End If
                                                Else
                                                    Exit Do
                                                End If
                                            End If
                                        Else
                                            Exit Do
                                        End If


                                        'make excel field name with params
                                        '==================================================================================================================
                                        For i1 = 0 To g_aszExcelCfgName.Length - 1
                                            ' Builds the header list for the CTM row read.
                                            ' Example: cfg name "SIP_account_1" and field
                                            ' "user_name" give "SIP_account_1/user_name".
                                            ' g_aszExcelFieldName is indexed by the same i1, so it
                                            ' must be at least as long as g_aszExcelCfgName.
                                            ReDim Preserve aszGoldenMasterCfgParams(i1)
                                            aszGoldenMasterCfgParams(i1) = g_aszExcelCfgName(i1) & "/" & g_aszExcelFieldName(i1)
                                        Next
                                        '==================================================================================================================

                                        SyncLock (g_oAccessExcelLock)
                                            ' Reads the phone's row under the Excel lock. In MAC
                                            ' mode the key column is MacAddress; in extension mode
                                            ' it is the extension column. aszMasterRow is then
                                            ' indexed by the same i1 as the headers, so the code
                                            ' relies on the row coming back in header order.
                                            If (myForm.chkPushCfgByMac.Checked = True) Then
                                                oSipPhone.m_eErrorCode = g_SL.ReadExcelCfgParams(g_szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, aszGoldenMasterCfgParams, "MacAddress", oSipPhone.m_szMac, aszMasterRow, szErrorMessage)
                                                If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                    oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                    Exit Do
                                                Else
                                                    szCurrentExtension1InCfg = ""
                                                    ' Picks the Excel extension out of the MAC-keyed row
                                                    ' for the ConfigPath edit later. If the header
                                                    ' appears more than once, the last match wins; an
                                                    ' empty cell fails the phone with
                                                    ' ExtensionInMasterFileNotExist.
                                                    For i1 = 0 To g_aszExcelCfgName.Length - 1
                                                        If (g_aszExcelCfgName(i1) & "/" & g_aszExcelFieldName(i1) = "SIP_account_1/user_name") Then
                                                            szCurrentExtension1InCfg = aszMasterRow(i1)
                                                        End If
                                                    Next
                                                    If (szCurrentExtension1InCfg = "") Then
                                                        oSipPhone.m_eErrorCode = ErrorCode.ExtensionInMasterFileNotExist
                                                        szErrorMessage = "Extension (SIP_account_1/user_name) not defined in record."
                                                    End If
                                                End If
                                            Else
                                                oSipPhone.m_eErrorCode = g_SL.ReadExcelCfgParams(g_szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, aszGoldenMasterCfgParams, "SIP_account_1/user_name", oSipPhone.m_szLine1Extension, aszMasterRow, szErrorMessage)
                                            End If

                                            ' Shared check for both lookup modes. In MAC mode a
                                            ' read error has already exited above, so only the
                                            ' empty-extension case reaches this point from that
                                            ' branch.
                                            If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                'Error: the extension does not defined in Excel.
                                                oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                Exit Do

                                            End If
                                        End SyncLock
                                        oDataLog.OperationLog(szIpAddress, "Read all cfg parameters from a master config file success.")

                                        '-----------------------------------------------------------------------
                                        oSipPhone.m_eErrorCode = oSIPSocket.GetCfgExistInDevice(szIpAddress, aszCurrentCfgNameList, szErrorMessage)
                                        If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                            oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                        Else
                                            oDataLog.OperationLog(szIpAddress, "Read all cfg names from a device success.")

                                            If (myForm.chkNeedPhoneCfgFile.Checked = True) Then
                                                oDataLog.OperationLog(szIpAddress, "Push config by using master config file and golden cfg folder.")
                                                ' in here we devide two parts, one is phone cfg, one is master cfg file.
                                                ' main thing is to read cfg from device, return the value and param to the global varibles from Excel or form or what...
                                                ' parse the local individual file by cfg, then use for help.
                                                '
                                                '===========================================================================================
                                                'A. read the cfg parameter from Excel, all cfg that exist in Golden master excel.
                                                'Get cfg parameters from Global Var
                                                atGoldenCfgNameKeys = g_dictCtmClSeriesGoldenMasterCfgNameToContent.Keys
                                                ' Copies the global golden table into the per-phone
                                                ' table. Each inner dictionary is stored by
                                                ' reference, so the merge below must never change
                                                ' one in place. It builds a new dictionary and swaps
                                                ' it in instead, which leaves the global golden
                                                ' content untouched for the next phone.
                                                For Each szGoldenMasterRowKey In atGoldenCfgNameKeys

                                                    dictCtmClSeriesGoldenMasterCfgContent.Add(szGoldenMasterRowKey, g_dictCtmClSeriesGoldenMasterCfgNameToContent.Item(szGoldenMasterRowKey))

                                                Next
                                                'B. read the cfg parameter value from Excel
                                                oDataLog.OperationLog(szIpAddress, "Prepare new cfg parameters coming from a master config file and cfg folders")
                                                ' Merges each Excel column into its cfg. The cfg
                                                ' name gets ".cfg" appended and every "_C46_" in the
                                                ' field name is replaced with ".". Example: file
                                                ' "SIP_account_1" and field "a_C46_b" target key
                                                ' "a.b" in "SIP_account_1.cfg", with the value from
                                                ' aszMasterRow at the same index.
                                                For i1 = 0 To g_aszExcelCfgName.Length - 1
                                                    'compare and get the param to change
                                                    szGoldenCfgName = g_aszExcelCfgName(i1) & ".cfg"
                                                    szGoldenFieldName = g_aszExcelFieldName(i1).Replace("_C46_", ".")  ' replace the value in field.
                                                    szGoldenMasterRowValue = aszMasterRow(i1)
                                                    '===========================================================================================
                                                    '-----------------------------------------------------------
                                                    'go to change then store and remove the key in dictionary.
                                                    '-----------------------------------------------------------
                                                    If (dictCtmClSeriesGoldenMasterCfgContent.ContainsKey(szGoldenCfgName) = True) Then
                                                        Dim atP1nCfgParams As Dictionary(Of Integer, String)
                                                        Dim dictNewMasterCfgDictionary As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
                                                        Dim dictNewMasterCfgParams As Dictionary(Of String, String) = New Dictionary(Of String, String)
                                                        Dim atNewMasterCfgNameKeys As Object = New Object
                                                        Dim iNewKey As Integer
                                                        Dim atNewMasterParamKeys As Object = New Object
                                                        Dim szNewMasterCfgParam As String
                                                        Dim aszParams() As String
                                                        Dim iNewCount As Integer = 0
                                                        '===========================================================================================
                                                        atP1nCfgParams = dictCtmClSeriesGoldenMasterCfgContent.Item(szGoldenCfgName)
                                                        atNewMasterCfgNameKeys = atP1nCfgParams.Keys
                                                        For Each iNewKey In atNewMasterCfgNameKeys
                                                            'params to dictionary for changes
                                                            aszParams = atP1nCfgParams.Item(iNewKey).Split(New Char() {"="c})
                                                            If (dictNewMasterCfgParams.ContainsKey(aszParams(0)) = False) Then
                                                                dictNewMasterCfgParams.Add(aszParams(0), aszParams(1))
                                                            End If
                                                        Next
                                                        'change the param(key)!! here this code modify the dictionary.
                                                        If (dictNewMasterCfgParams.ContainsKey(szGoldenFieldName) = True) Then
                                                            szNewMasterRowValue = dictNewMasterCfgParams.Item(szGoldenFieldName)
                                                            dictNewMasterCfgParams.Remove(szGoldenFieldName)
                                                            'Ignore alert_blink_breathing_color field empty with double quotation.
                                                            '-----------------------------------------------------------
                                                            If (szNewMasterRowValue.StartsWith("""", StringComparison.Ordinal) And szNewMasterRowValue.EndsWith("""", StringComparison.Ordinal)) Then
                                                                dictNewMasterCfgParams.Add(szGoldenFieldName, """" & szGoldenMasterRowValue & """")
                                                            Else
                                                                dictNewMasterCfgParams.Add(szGoldenFieldName, szGoldenMasterRowValue)
                                                            End If
                                                            '-----------------------------------------------------------
                                                        Else
                                                            'add the extra param
                                                            dictNewMasterCfgParams.Add(szGoldenFieldName, szGoldenMasterRowValue)
                                                        End If

                                                        ' Turns the key/value map back into lines
                                                        ' "key=value" keyed 0, 1, 2… in the map's
                                                        ' enumeration order. The push step below relies on
                                                        ' these contiguous indices.
                                                        atNewMasterParamKeys = dictNewMasterCfgParams.Keys
                                                        'transfer dictionary to the right structure!
                                                        For Each szNewMasterCfgParam In atNewMasterParamKeys
                                                            dictNewMasterCfgDictionary.Add(iNewCount, szNewMasterCfgParam & "=" & dictNewMasterCfgParams.Item(szNewMasterCfgParam))
                                                            iNewCount = iNewCount + 1
                                                        Next

                                                        'clear the cfg name and content,
                                                        dictCtmClSeriesGoldenMasterCfgContent.Remove(szGoldenCfgName)

                                                        '3. Add the new cfg content for a new Excel
                                                        dictCtmClSeriesGoldenMasterCfgContent.Add(szGoldenCfgName, dictNewMasterCfgDictionary)


                                                    Else
                                                        ' if the key is not there...
                                                        Dim dictNewCfgContent As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
                                                        ' A cfg that is not in the golden set is created
                                                        ' with a single line at index 0. Further columns for
                                                        ' that cfg go through the branch above and are
                                                        ' appended to it.
                                                        dictNewCfgContent.Add(0, szGoldenFieldName & "=" & szGoldenMasterRowValue)
                                                        '4. Add the new cfg file & content
                                                        dictCtmClSeriesGoldenMasterCfgContent.Add(szGoldenCfgName, dictNewCfgContent)
                                                    End If

                                                Next

                                                oDataLog.OperationLog(szIpAddress, "Start to push config into device.")
                                                '===========================================================================================
                                                atPushCfgNameKeys = dictCtmClSeriesGoldenMasterCfgContent.Keys
                                                For Each szCurrentCfgNameKey In atPushCfgNameKeys

                                                    oSipPhone.m_szOperationHistory = "Updating " & szCurrentCfgNameKey & "..."
                                                    EditGridItemFunc(oSipPhone)

                                                    '===========================================================================================
                                                    dictParams = dictCtmClSeriesGoldenMasterCfgContent.Item(szCurrentCfgNameKey)
                                                    ' Flattens the indexed lines into aszSplitResult by
                                                    ' looking up keys 0 to Count-1. Every cfg must
                                                    ' therefore use contiguous indices from 0, which the
                                                    ' merge above produces for the entries it builds.
                                                    For iParamIndex = 0 To dictParams.Count - 1
                                                        ReDim Preserve aszSplitResult(iParamIndex)
                                                        aszSplitResult(iParamIndex) = dictParams.Item(iParamIndex)
                                                    Next
                                                    '===========================================================================================
                                                    oSipPhone.m_eErrorCode = PageWriteCfgTextContent(oSIPSocket, szIpAddress, szCurrentCfgNameKey, aszSplitResult, szErrorMessage)
                                                    If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                        oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                        Exit Do
                                                    End If

                                                Next

                                            Else
                                                oDataLog.OperationLog(szIpAddress, "Push config by using a single master config file.")
                                                '4. do for one common config, read from Master excel file then push into device.
                                                UnifyExcelCfgName(g_aszExcelCfgName, aszGoldenRow)

                                                oDataLog.OperationLog(szIpAddress, "Start to push config into device.")
                                                '===========================================================================================
                                                For i1 = 0 To aszGoldenRow.Length - 1
                                                    oSipPhone.m_szOperationHistory = "Editing " & aszGoldenRow(i1) & "..."
                                                    EditGridItemFunc(oSipPhone)

                                                    oSipPhone.m_eErrorCode = EditCfgContentPage(oSIPSocket, szIpAddress, aszCurrentCfgNameList, aszGoldenRow(i1), ExcelFieldToParamsDictFunc(aszGoldenRow(i1), aszMasterRow), szErrorMessage)


                                                    If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                        oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                        Exit Do
                                                    End If

                                                Next
                                            End If

                                            'phone_settings.cfg


                                            oDataLog.OperationLog(szIpAddress, "Config << phone_settings.cfg >>")

                                            If (myForm.chkPushCfgByMac.Checked = True) Then
                                                oSipPhone.m_eErrorCode = EditCfgContentParam(oSIPSocket, szIpAddress, "phone_settings.cfg", "ConfigPath", szCurrentExtension1InCfg, szErrorMessage)
                                            Else
                                                oSipPhone.m_eErrorCode = EditCfgContentParam(oSIPSocket, szIpAddress, "phone_settings.cfg", "ConfigPath", szCurrentExtension1, szErrorMessage)
                                            End If
                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                oDataLog.OperationLog(szIpAddress, "Edit parameter success ....")
                                            Else
                                                oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                Exit Do
                                            End If

                                            oDataLog.OperationLog(szIpAddress, "Config << phone_settings.cfg >>")
                                            ' FactoryDefaultModeEnable is set to "0" as the last
                                            ' edit before the reset. A failure here stops the
                                            ' phone before it is rebooted.
                                            oSipPhone.m_eErrorCode = EditCfgContentParam(oSIPSocket, szIpAddress, "phone_settings.cfg", "FactoryDefaultModeEnable", "0", szErrorMessage)
                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                oDataLog.OperationLog(szIpAddress, "Edit parameter success ....")
                                            Else
                                                oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                Exit Do
                                            End If

                                            '3. reset the phone
                                            oSipPhone.m_szOperationHistory = "Rebooting..."
                                            EditGridItemFunc(oSipPhone)
                                            ' A pause precedes the reset. Up to three reset
                                            ' attempts follow (i1 0 to 2), each one counting only
                                            ' if CheckWatchDogReset with 10 also returns Ok. A 500
                                            ' ms sleep runs after each failed attempt.
                                            myForm.WaitTimeOutFunc(10)

                                            oDataLog.OperationLog(szIpAddress, "Device watchdog reset ....")
                                            For i1 = 0 To 2
                                                If (i1 > 0) Then
                                                    oDataLog.OperationLog(szIpAddress, "Reboot phone need retry ... #" & i1)
                                                End If
                                                oSipPhone.m_eErrorCode = oSIPSocket.WatchDogReset(szIpAddress)

                                                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                    oSipPhone.m_eErrorCode = oSIPSocket.CheckWatchDogReset(szIpAddress, 10)

                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        Exit For
                                                    End If
                                                End If
                                                Thread.Sleep(500)
                                            Next

                                            ' The telnet session is closed whatever the reset
                                            ' result, because the phone drops it on reboot. A new
                                            ' session is opened after the phone is back.
                                            oSIPSocket.TcpClose()

                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                oDataLog.OperationLog(szIpAddress, "Wait 35s, device rebooting")
                                                ' Waits for the reboot, then makes up to 16 ping
                                                ' rounds (i1 0 to 15) with a 5-unit wait after each
                                                ' failed round. A ping success counts only if a
                                                ' second ping one second later also succeeds, so a
                                                ' phone that answers once just after the reset is
                                                ' not taken as back.
                                                myForm.WaitTimeOutFunc(60)
                                                oDataLog.OperationLog(szIpAddress, "Ping start...")
                                                For i1 = 0 To 15
                                                    oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)
                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        oDataLog.OperationLog(szIpAddress, "Ping count = " & i1)
                                                        'FIX reset will report ping pass the first time.
                                                        ' increase 1 second to detect if its really pingable.
                                                        Thread.Sleep(1000)
                                                        oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)

                                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                            oDataLog.OperationLog(szIpAddress, "Ping2 count = " & i1)
                                                            oDataLog.OperationLog(szIpAddress, "Device is found")
                                                            Exit For
                                                        End If
                                                    End If
                                                    myForm.WaitTimeOutFunc(5)
                                                Next

                                                ' If no ping round passes, the failure becomes
                                                ' DeviceNotFound, which the handler shows as
                                                ' "Unreachable".
                                                If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                    oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                Else
                                                    'tcp connect...
                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        ' Reconnects telnet with the same six-attempt, 500
                                                        ' ms retry pattern as before the push. A failed
                                                        ' reconnect leaves the TcpConnect error, which ends
                                                        ' up as "Push config fail".
                                                        For i1 = 0 To 5
                                                            oSipPhone.m_eErrorCode = oSIPSocket.TcpConnect(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd)
                                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                                oDataLog.OperationLog(szIpAddress, "Telnet success ....")
                                                                Exit For
                                                            Else
                                                                oSIPSocket.TcpClose()
                                                                Thread.Sleep(500)
                                                                Application.DoEvents()
                                                            End If
                                                        Next
                                                    Else
                                                        oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                        Exit Do
                                                    End If

                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        'check SIP account register and get the register info

                                                        szRoomNumber = ""
                                                        szCurrentExtension1 = ""
                                                        szCurrentExtension2 = ""
                                                        szCurrentMacAddress = ""
                                                        szModelNumber = ""
                                                        szFirmwareVersion = ""
                                                        szAccount1 = ""
                                                        szAccount2 = ""
                                                        bHaveRegisterFile = False
                                                        bRegisterStatus = False
                                                        bIsCordlessPhone = False
                                                        bIsSyslogSupport = False
                                                        bSyslogEnable = False
                                                        ' Re-reads the phone after the reboot. The
                                                        ' extensions and room number from this call are what
                                                        ' the success branch writes back to the phone
                                                        ' record.
                                                        oSipPhone.m_eErrorCode = oSIPSocket.GetDeviceInfoStatus(szIpAddress, szRoomNumber, szCurrentExtension1, szCurrentExtension2, szCurrentMacAddress, szModelNumber, szFirmwareVersion, szCurrentSerialNumber, szCurrentFreqBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)

                                                        ' Status mapping: no register file gives "Ready".
                                                        ' With one, bRegisterStatus gives "Registered", and
                                                        ' without it "Unregistered".
                                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                            If (bHaveRegisterFile = True) Then
                                                                If (bRegisterStatus = True) Then
                                                                    oSipPhone.m_szStatus = "Registered"
                                                                Else
                                                                    oSipPhone.m_szStatus = "Unregistered"
                                                                End If
                                                            Else
                                                                oSipPhone.m_szStatus = "Ready"
                                                            End If

                                                            ' Repeats the IP to MAC check after the reboot. A
                                                            ' mismatch becomes DeviceNotFound; no Exit Do is
                                                            ' needed because this is the last step of the CTM
                                                            ' path.
                                                            If (oSipPhone.m_szMac.ToLower = szCurrentMacAddress.Replace(":", "").ToLower = False) Then
                                                                oDataLog.OperationLog(szIpAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                                                                oDataLog.OperationLog(szIpAddress, "Expect : " & szIpAddress & " map to " & oSipPhone.m_szMac.ToLower())
                                                                oDataLog.OperationLog(szIpAddress, "Current: " & szIpAddress & " map to " & szCurrentMacAddress.Replace(":", "").ToLower())
                                                                oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If

                                    Else
                                        oSipPhone.m_szStatus = "Unknown"
                                        Exit Do
                                    End If

                                Else
                                    ' Begin to push config into the LS series phone.


                                    For i1 = 0 To g_iWebRequestReTry
                                        'get the ext info by the http request

                                        szCurrentMacAddress = ""
                                        szModelNumber = ""
                                        szFirmwareVersion = ""
                                        szCurrentCfgVer = ""
                                        szErrorMessage = ""
                                        szCurrentSerialNumber = ""
                                        szCurrentFreqBand = ""
                                        oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd, oSipPhone.m_bHttps, dictWebCookies, szCurrentMacAddress, szModelNumber, szFirmwareVersion, szCurrentSerialNumber, szCurrentFreqBand, szCurrentCfgVer, szErrorMessage)

                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                            Exit For
                                        End If
                                    Next
                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                        oDataLog.OperationLog(szIpAddress, "Go to deivce config file path success ....")
                                        ' Same IP to MAC check as the CTM path, this time on the
                                        ' MAC reported by the web interface.
                                        If (oSipPhone.m_szMac.ToLower = szCurrentMacAddress.Replace(":", "").ToLower = False) Then
                                            oDataLog.OperationLog(szIpAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                                            oDataLog.OperationLog(szIpAddress, "Expect : " & szIpAddress & " map to " & oSipPhone.m_szMac.ToLower())
                                            oDataLog.OperationLog(szIpAddress, "Current: " & szIpAddress & " map to " & szCurrentMacAddress.Replace(":", "").ToLower())
                                            oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                            Exit Do
                                        End If

                                        'copy to the another config cfg and replace parameters.
                                        ' Use the m_szLsConfigFileDirectory + mac address + .cfg
                                        If (myForm.chkEnableLsPushConfig.Checked = True) Then
                                            ' In MAC mode a header-read failure shows a message
                                            ' box. The row read is then skipped, and the error
                                            ' code stops the file build at the check below.
                                            SyncLock (g_oAccessExcelLock)
                                                If (myForm.chkPushCfgByMac.Checked = True) Then
                                                    ' CheckExcelHeaderNameExisted fills
                                                    ' aszLsDeviceMasterExcelRow with the header list.
                                                    ' That list is passed to ReadExcelCfgParams as the
                                                    ' columns to read and is used below, index for index
                                                    ' with aszMasterRow.
                                                    oSipPhone.m_eErrorCode = g_SL.CheckExcelHeaderNameExisted(g_szMasterFilePath, ModelSeries.LS_Series.ToString, "MacAddress", aszLsDeviceMasterExcelRow, bIsHeaderExisted, szErrorMessage)

                                                    If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                        DoShowMsgBox("Error: [" & oSipPhone.m_eErrorCode.ToString & "] Read the excel header of LS series table fail.", MessageBoxButtons.OK)
                                                    End If

                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        oSipPhone.m_eErrorCode = g_SL.ReadExcelCfgParams(g_szMasterFilePath, ModelSeries.LS_Series.ToString, aszLsDeviceMasterExcelRow, "MacAddress", oSipPhone.m_szMac, aszMasterRow, szErrorMessage)
                                                        If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                            oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                            Exit Do
                                                        End If
                                                    End If
                                                Else
                                                    ' Extension mode reads the same sheet keyed by
                                                    ' "sip_account.1.user_id". A row-read failure here
                                                    ' is logged, and the Ok check below then skips the
                                                    ' file build.
                                                    oSipPhone.m_eErrorCode = g_SL.CheckExcelHeaderNameExisted(g_szMasterFilePath, ModelSeries.LS_Series.ToString, "sip_account.1.user_id", aszLsDeviceMasterExcelRow, bIsHeaderExisted, szErrorMessage)

                                                    If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                        DoShowMsgBox("Error: [" & oSipPhone.m_eErrorCode.ToString & "] Read the excel header of LS series table fail.", MessageBoxButtons.OK)
                                                    End If


                                                    If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                        oSipPhone.m_eErrorCode = g_SL.ReadExcelCfgParams(g_szMasterFilePath, ModelSeries.LS_Series.ToString, aszLsDeviceMasterExcelRow, "sip_account.1.user_id", oSipPhone.m_szLine1Extension, aszMasterRow, szErrorMessage)
                                                        If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                            oDataLog.OperationLog(szIpAddress, "Error: " & szErrorMessage)
                                                        End If
                                                    End If

                                                End If

                                            End SyncLock

                                        End If

                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then

                                            ' Pairs each LS header with its cell, leaving out
                                            ' MacAddress; a repeated header keeps its first value.
                                            ' Example: headers MacAddress and
                                            ' sip_account.1.user_id with cells 001a2b3c4d5e and
                                            ' 1001 give one entry, sip_account.1.user_id = 1001.
                                            dictExcelFieldToValue.Clear()
                                            For i1 = 0 To aszLsDeviceMasterExcelRow.Length - 1
                                                If (aszLsDeviceMasterExcelRow(i1) <> "MacAddress") Then
                                                    If (dictExcelFieldToValue.ContainsKey(aszLsDeviceMasterExcelRow(i1)) = False) Then
                                                        dictExcelFieldToValue.Add(aszLsDeviceMasterExcelRow(i1), aszMasterRow(i1))
                                                    End If
                                                End If
                                            Next

                                            If (myForm.chkPushCfgByMac.Checked = True) Then
                                                ' Names the temp cfg after the lookup key. Example:
                                                ' MAC 001A2B3C4D5E gives
                                                ' "<m_szLsConfigFileDirectory>\001A2B3C4D5E.cfg".
                                                ' g_szGoldenLsSeriesCfgFolderPath is copied as a
                                                ' single file over any earlier file with that name.
                                                szLsConfigPath = m_szLsConfigFileDirectory & "\" & oSipPhone.m_szMac & ".cfg"
                                            Else
                                                szLsConfigPath = m_szLsConfigFileDirectory & "\" & oSipPhone.m_szLine1Extension & ".cfg"
                                            End If
                                            File.Copy(g_szGoldenLsSeriesCfgFolderPath, szLsConfigPath, True)
                                            ' The per-phone Excel values go into the temp copy.
                                            ' Only after that succeeds are menu masks applied and
                                            ' the file uploaded.
                                            oSipPhone.m_eErrorCode = frmConfigExportAndGenerate.EditPhoneCfgTextFile(szLsConfigPath, ModelSeries.LS_Series.ToString, dictExcelFieldToValue)
                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                ' push the menu config 
                                                Dim dictMenuCfg As New Dictionary(Of String, String)
                                                ' With both the LS push and the handset menu options
                                                ' on, entries are read from the custom menu file.
                                                ' Only keys containing "hs_settings.menu_mask." are
                                                ' written into the temp cfg; other keys in that file
                                                ' are ignored.
                                                If (myForm.chkEnableLsPushConfig.Checked = True) And (myForm.chkEnableHsMenuConfig.Checked = True) Then
                                                    'Read the custom menu config item and include the push config file.
                                                    dictMenuCfg = frmConfigHsMenu.ReadCustomHsMenu(g_szHsCustomMenuForPushConfigFilePath)

                                                    For Each szLsNewParam In dictMenuCfg.Keys
                                                        If (szLsNewParam.IndexOf("hs_settings.menu_mask.") > -1) Then
                                                            frmConfigExportAndGenerate.ModifyPhoneCfgFileInSpecificSetting(szLsConfigPath, ModelSeries.LS_Series.ToString, szLsNewParam, dictMenuCfg.Item(szLsNewParam))
                                                        End If
                                                    Next
                                                End If

                                                oSipPhone.m_szOperationHistory = "Uploading config file"
                                                EditGridItemFunc(oSipPhone)

                                                ' Uploads the finished temp cfg with the existing
                                                ' session cookies. After a successful upload the
                                                ' temp file is deleted; a delete failure is only
                                                ' logged and does not fail the phone.
                                                oSipPhone.m_eErrorCode = g_oFirmwareThread.LsSeriesHttpWebPushCfgFile(szIpAddress, szLsConfigPath, oUserPwd.szUsername, oUserPwd.szPwd, oSipPhone.m_bHttps, dictWebCookies, szCheckMsgInfo, szErrorMessage)

                                                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                    Try
                                                        File.Delete(szLsConfigPath)
                                                    Catch ex As Exception
                                                        oDataLog.OperationLog(szIpAddress, "Error: The temp cfg cannot be removed." & vbNewLine & "Path: '" & szLsConfigPath & "'")
                                                    End Try

                                                    ' Same reboot wait as the CTM path: a 10-unit pause,
                                                    ' then up to 16 ping rounds with a one-second double
                                                    ' check and a 5-unit wait between failed rounds.
                                                    myForm.WaitTimeOutFunc(10)
                                                    For i1 = 0 To 15
                                                        oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)
                                                        If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                            oDataLog.OperationLog(szIpAddress, "Ping count = " & i1)
                                                            'FIX reset will report ping pass the first time.
                                                            ' increase 1 second to detect if its really pingable.
                                                            Thread.Sleep(1000)
                                                            oSipPhone.m_eErrorCode = oSIPSocket.PingFunction(szIpAddress, g_iPingMillisecondsTimeout)

                                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                                oDataLog.OperationLog(szIpAddress, "Ping2 count = " & i1)
                                                                oDataLog.OperationLog(szIpAddress, "Device is found")
                                                                Exit For
                                                            End If
                                                        End If
                                                        myForm.WaitTimeOutFunc(5)
                                                    Next

                                                    If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                        oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                    Else
                                                        'Merge the LS & CTM Firmare backend 
                                                        '=======================================================
                                                        For i1 = 0 To g_iWebRequestReTry
                                                            If (i1 > 0) Then
                                                                oDataLog.OperationLog(szIpAddress, "Web login need retry ... #" & i1)
                                                            End If
                                                            If (i1 > 0) Then
                                                                oDataLog.HtmlLog(szIpAddress, "Web login need retry ... #" & i1)
                                                            End If
                                                            bHaveLoadHtmlCgiUrl = False
                                                            szErrorMessage = ""
                                                            oSipPhone.m_eErrorCode = g_oFirmwareThread.LoginWebPortalHttpFunc(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd, oUserPwd.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, dictWebCookies, szErrorMessage)

                                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                                Exit For
                                                            End If
                                                        Next

                                                        If (oSipPhone.m_eErrorCode <> ErrorCode.Ok) Then
                                                            oDataLog.OperationLog(szIpAddress, "Web login error." & vbNewLine & szErrorMessage)
                                                        Else
                                                            '=======================================================

                                                            For i1 = 0 To g_iWebRequestReTry
                                                                If (i1 > 0) Then
                                                                    oDataLog.OperationLog(szIpAddress, "Web get firmware version need retry ... #" & i1)
                                                                End If
                                                                If (i1 > 0) Then
                                                                    oDataLog.HtmlLog(szIpAddress, "Web get firmware version need retry ... #" & i1)
                                                                End If
                                                                szCurrentMacAddress = ""
                                                                szModelNumber = ""
                                                                szFirmwareVersion = ""
                                                                szCurrentCfgVer = ""
                                                                szErrorMessage = ""
                                                                szCurrentSerialNumber = ""
                                                                szCurrentFreqBand = ""
                                                                oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd, oSipPhone.m_bHttps, dictWebCookies, szCurrentMacAddress, szModelNumber, szFirmwareVersion, szCurrentSerialNumber, szCurrentFreqBand, szCurrentCfgVer, szErrorMessage)

                                                                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                                    Exit For
                                                                End If
                                                            Next
                                                            ' An empty szFirmwareVersion after the read is reported as
                                                            ' WebFirmwareVersionNotFound.
                                                            If (szFirmwareVersion = "") Then
                                                                oSipPhone.m_eErrorCode = ErrorCode.WebFirmwareVersionNotFound
                                                            Else
                                                                'check the mac address
                                                                If (szCurrentMacAddress <> "") Then
                                                                    ' The MAC is checked with the same colon-stripped,
                                                                    ' lowercased comparison. Only a matching phone has
                                                                    ' its room number, extensions and registration read,
                                                                    ' with up to g_iWebRequestReTry + 1 attempts.
                                                                    If (oSipPhone.m_szMac.ToLower = szCurrentMacAddress.Replace(":", "").ToLower = True) Then
                                                                        'check the sip registration status
                                                                        For i1 = 0 To g_iWebRequestReTry
                                                                            If (i1 > 0) Then
                                                                                oDataLog.HtmlLog(szIpAddress, "Get phone information need retry ... #" & i1)
                                                                            End If
                                                                            szRoomNumber = ""
                                                                            szCurrentExtension1 = ""
                                                                            szCurrentExtension2 = ""
                                                                            bRegisterStatus = False
                                                                            bSyslogEnable = False
                                                                            szErrorMessage = ""
                                                                            oSipPhone.m_eErrorCode = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szIpAddress, oUserPwd.szUsername, oUserPwd.szPwd, oSipPhone.m_bHttps, dictWebCookies, szRoomNumber, szCurrentExtension1, szCurrentExtension2, bRegisterStatus, bSyslogEnable, szErrorMessage)
                                                                            bHaveRegisterFile = True
                                                                            bIsSyslogSupport = True

                                                                            If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                                                                                Exit For
                                                                            End If
                                                                        Next
                                                                    Else
                                                                        oDataLog.OperationLog(szIpAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                                                                        oDataLog.OperationLog(szIpAddress, "Expect : " & szIpAddress & " map to " & oSipPhone.m_szMac.ToLower())
                                                                        oDataLog.OperationLog(szIpAddress, "Current: " & szIpAddress & " map to " & szCurrentMacAddress.Replace(":", "").ToLower())
                                                                        oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound
                                                                        Exit Do
                                                                    End If
                                                                Else
                                                                    'shall not happen here. found and disappeared timing...
                                                                    oSipPhone.m_eErrorCode = ErrorCode.WebMacAddressNotFound
                                                                    Exit Do
                                                                End If
                                                            End If

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If


                                    End If

                                End If
                            End If
                        End If

                    End If
                Loop While False

                ' A phone that failed the first ping was already marked "Unknown" on the grid. It
                ' skips the telnet close, the result mapping and the log separator, and the loop
                ' moves straight to the next IP.
                If (bIsPingFail = True) Then
                    Continue Do
                End If

                ' Closes any telnet session left open by the CTM path, whatever the result.
                oSIPSocket.TcpClose()

                ' On success the values read back in this pass are written into the shared record,
                ' then the record is re-added to g_dictSipPhone under g_oSipPhoneDictionaryLock.
                ' Because oSipPhone is the same object fetched from the dictionary, this replaces
                ' the entry with itself, now updated.
                If (oSipPhone.m_eErrorCode = ErrorCode.Ok) Then
                    oSipPhone.m_szRoomNumber = szRoomNumber
                    oSipPhone.m_szLine1Extension = szCurrentExtension1
                    oSipPhone.m_szLine2Extension = szCurrentExtension2
                    oSipPhone.m_szCfgVer = szCurrentCfgVer
                    oSipPhone.m_szSerialNumber = szCurrentSerialNumber
                    oSipPhone.m_szFrequnecyBand = szCurrentFreqBand

                    SyncLock (g_oSipPhoneDictionaryLock)
                        If (g_dictSipPhone.ContainsKey(szIpAddress) = True) Then
                            g_dictSipPhone.Remove(szIpAddress)
                        End If
                        g_dictSipPhone.Add(szIpAddress, oSipPhone)
                    End SyncLock

                    ' A skipped push is reported as "Done" rather than as a push success, though
                    ' both count as Ok.
                    If (bIsPushCfgNotRun = True) Then
                        oSipPhone.m_szOperationHistory = "Done"
                    Else
                        oSipPhone.m_szOperationHistory = "Push config success"
                    End If
                    EditGridItemFunc(oSipPhone)

                    oDataLog.OperationLog(szIpAddress, "Push config finish")
                Else
                    ' A stop request gets its own message. Every other failure code is turned into
                    ' a grid message; only DeviceNotFound also changes the status, to
                    ' "Unreachable".
                    If (oSipPhone.m_eErrorCode = ErrorCode.StopRequest) Then
                        oSipPhone.m_szOperationHistory = "Stop request"
                        EditGridItemFunc(oSipPhone)
                    Else
                        Dim szErrorCodeMsg As String = ""
                        Select Case (oSipPhone.m_eErrorCode)
                            Case ErrorCode.DeviceNotFound
                                oSipPhone.m_szStatus = "Unreachable"
                                szErrorCodeMsg = "Fail: device not found."
                            Case ErrorCode.MacRecordInMasterFileNotExist
                                szErrorCodeMsg = "Fail: device record (by mac) not found in Excel file"
                            Case ErrorCode.ExtensionInMasterFileNotExist, ErrorCode.ExtRecordInMasterFileNotExist
                                ' The missing-extension and missing-column messages name the
                                ' column that was searched for the phone's series. That is
                                ' SIP_account_1/user_name for CTM_CL and sip_account.1.user_id for
                                ' every other series.
                                If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
                                    szErrorCodeMsg = "Fail: ext information not found in column[SIP_account_1/user_name] of Excel file"
                                Else
                                    szErrorCodeMsg = "Fail: ext information not found in column[sip_account.1.user_id] of Excel file"
                                End If
                            Case ErrorCode.ExtensionNotMatched
                                szErrorCodeMsg = "Fail: device record (by ext) not found in Excel file."
                            Case ErrorCode.MacColumnInMasterFileNotExist
                                szErrorCodeMsg = "Fail: mac column[MacAdress] not found in Excel file."
                            Case ErrorCode.ExtColumnInMasterFileNotExist
                                If (oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
                                    szErrorCodeMsg = "Fail: ext column[SIP_account_1/user_name] not found in Excel file."
                                Else
                                    szErrorCodeMsg = "Fail: ext column[sip_account.1.user_id] not found in Excel file."
                                End If
                            Case ErrorCode.FileOpenByOtherProcess
                                szErrorCodeMsg = "Fail: Excel file is opened by other process."
                            Case ErrorCode.MacRecordInMasterFileDuplicated
                                szErrorCodeMsg = "Fail: duplicate mac record found in Excel file."
                            Case ErrorCode.ExtensionInMasterFileDuplicated
                                szErrorCodeMsg = "Fail: duplicate ext record found in Excel file."
                            ' Any code not listed, including web login, telnet, reset and upload
                            ' failures, shows the generic "Push config fail". The log line below
                            ' still records the exact ErrorCode name.
                            Case Else
                                szErrorCodeMsg = "Push config fail"
                        End Select
                        oSipPhone.m_szOperationHistory = szErrorCodeMsg
                        EditGridItemFunc(oSipPhone)
                    End If
                    oDataLog.OperationLog(szIpAddress, "Config cfg fail, Error: [" & oSipPhone.m_eErrorCode.ToString & "]")
                End If
                ' Ends this phone's section of the per-device log for every phone that reached
                ' result handling.
                oDataLog.LogLineFeed(szIpAddress, vbCrLf & vbCrLf)
            End If

        Loop While (szIpAddress <> "")

    End Sub

End Class
