' Pushes firmware to a list of phone addresses using a pool of worker threads. FirmwareDLThread
' loads the addresses into a keyed pool and hands FirmwareDLproc to StartDeviceThread, which
' starts a coordinating background thread that launches up to g_iMaxOfDlThread workers, joins them
' and then restores the UI. Each worker repeatedly claims the next pool key under m_oIpCountLock
' and takes one device through ping, login, optional reboot, version read, base firmware upload,
' reboot wait, second login and version check. When their options are checked, LS devices also get
' handset, deskset and MOH uploads. The pool must be filled before the workers start, because the
' worker count is taken from its size.
Imports System.Threading
Imports System.Net

Partial Public Class clsFirmwareThread
    ''' <summary>
    ''' Grid and queue view that workers report to. Every per-device status change goes through
    ''' EditGridItemFunc or ShowScanningIpClear on this object, from worker threads.
    ''' </summary>
    Private myCfgThreadForm As clsCfgThread
    ''' <summary>
    ''' One pool serves the firmware, password and LS syslog jobs; the buttons let only one run at
    ''' a time. Workers take the next key under m_oIpCountLock.
    ''' </summary>
    Private m_dictFirmwareIPPool As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Last pool key handed out. InitFirmwareIPPool sets it to -1, and each worker increments it
    ''' inside the lock before reading, so the keys are handed out as 0, 1, 2 and so on, each to
    ''' exactly one worker.
    ''' </summary>
    Private m_iIpThreadIndex As Integer
    ''' <summary>
    ''' Guards only the increment-and-read of m_iIpThreadIndex. Without it, two workers could read
    ''' the same key and flash the same device twice.
    ''' </summary>
    Private m_oIpCountLock As New Object()

    ''' <summary>
    ''' Keeps the main form, which supplies checkboxes, waits and UpdateSipInfo, and the grid view,
    ''' which gets progress, for use by the worker threads. It also creates the log writer they
    ''' share.
    ''' </summary>
    Public Sub New(ByVal MainFrom As frmMain, ByVal CfgThreadForm As clsCfgThread)
        myForm = MainFrom
        myCfgThreadForm = CfgThreadForm
        oDataLog = New clsDataLog
    End Sub

    ''' <summary>
    ''' Returns as soon as the coordinating thread starts. Completion is signalled later, through
    ''' g_bDeviceConfigThreadEnd and the finish message.
    ''' </summary>
    Public Sub FirmwareDLThread(ByVal aszIPAddress() As String)
        InitFirmwareIPPool(aszIPAddress)
        StartDeviceThread(AddressOf FirmwareDLproc, g_iMaxOfDlThread)
    End Sub

    ''' <summary>
    ''' An empty result is the signal for no more work: a worker that gets it leaves its loop. Past
    ''' the last key, every later call also returns an empty string, so all workers drain out.
    ''' </summary>
    Private Function GetIpLoadFirmwareFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictFirmwareIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictFirmwareIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Runs on the caller's thread before any worker exists, so the dictionary is filled without
    ''' the lock.
    ''' </summary>
    Private Sub InitFirmwareIPPool(ByVal aszIPAddress() As String)
        ' Starting at -1 makes the first locked increment yield key 0, the first address.
        m_iIpThreadIndex = -1
        m_dictFirmwareIPPool.Clear()
        ' Keys are array positions, so a repeated address gets two keys and is processed twice. An
        ' empty array leaves the pool empty, and no worker is started.
        For iLoop As Integer = 0 To aszIPAddress.Length - 1 Step 1
            m_dictFirmwareIPPool.Add(iLoop, aszIPAddress(iLoop))
        Next
        ' Shows the full queue in the UI before any device is touched.
        myCfgThreadForm.ShowDeviceQueue(aszIPAddress)
    End Sub

    ''' <summary>
    ''' Starts min(pool size, iMaxThread) workers on a background thread, joins them, then shows
    ''' the finish message and returns the UI and run status to idle.
    ''' </summary>
    Private Sub StartDeviceThread(ByVal oWorker As ThreadStart, ByVal iMaxThread As Integer)
        ' Cleared before the coordinating thread starts, so anything polling the flag never sees a
        ' stale True from the previous run.
        g_bDeviceConfigThreadEnd = False
        ' Joins happen on this extra thread rather than the caller's, so the UI thread stays free
        ' while workers block on network waits. IsBackground lets the process exit without waiting
        ' for it.
        Dim threadDevice As New Thread(Sub() StartDeviceProc(oWorker, iMaxThread))
        threadDevice.IsBackground = True
        threadDevice.Start()
    End Sub

    ''' <summary>
    ''' Builds, starts and joins the workers, then does the end-of-run UI steps in a fixed order.
    ''' All workers run the same delegate and share the pool, so the work is split dynamically
    ''' rather than by preassigned ranges.
    ''' </summary>
    Private Sub StartDeviceProc(ByVal oWorker As ThreadStart, ByVal iMaxThread As Integer)
        Dim iLoop As Integer
        ' Never starts more workers than there are addresses. For example, 5 addresses with a
        ' limit of 3 gives 3 workers, and 2 addresses with a limit of 3 gives 2.
        Dim iThreadCount As Integer = Math.Min(m_dictFirmwareIPPool.Count, iMaxThread)
        ' With an empty pool the count is 0, and this declares an empty array. Both loops are then
        ' skipped, and the run goes straight to the finish message.
        Dim oDeviceThread(iThreadCount - 1) As Thread
        For iLoop = 0 To iThreadCount - 1 Step 1
            oDeviceThread(iLoop) = New Thread(oWorker)
            ' The name is just the worker's start order, "0", "1" and so on, and helps tell the
            ' threads apart when debugging.
            oDeviceThread(iLoop).Name = iLoop.ToString
            oDeviceThread(iLoop).IsBackground = True
            oDeviceThread(iLoop).Start()
        Next
        ' Waits for every worker in turn. The finish message and UI reset below must not run while
        ' any device is still in progress.
        For iLoop = 0 To iThreadCount - 1 Step 1
            oDeviceThread(iLoop).Join()
        Next
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        ' Reset before DoEnableButtonGUI, which keeps the scan controls disabled while the status
        ' still says UpdateFirmware.
        g_iToolRunTimeStatus = RunTimeMode.Idle
        DoEnableButtonGUI()
        ' Set last, so a poller sees the end only after the run status and buttons have been
        ' restored.
        g_bDeviceConfigThreadEnd = True
    End Sub

    ''' <summary>
    ''' Worker body. It loops claiming pool addresses until the pool is exhausted. For each device,
    ''' every path ends at one of three labels. Exit_ThreadProc is the common finish: it writes grid
    ''' text, logs and UpdateSipInfo. Phone_Firmware_Version_Already_Update skips the upload and
    ''' goes to login and verification. NextDevice skips everything, as when there is no record or a
    ''' non-LS device already has the firmware.
    ''' </summary>
    Private Sub FirmwareDLproc()
        Dim szSendName As String
        Dim oSipSocket As New clsSIPSocket
        Dim oPhoneInfo As clsSipPhone = Nothing
        Dim eReturn As ErrorCode
        Dim szErrorString As String = ""
        Dim szRoomNumber As String = ""
        Dim szLine1Extension As String = ""
        Dim szLine2Extension As String = ""
        Dim szDeviceState As String = ""
        Dim szCurrentFirmwareVersion As String = ""
        Dim szSerialNumber As String = ""
        Dim szFrequencyBand As String = ""
        Dim szCfgVer As String = ""
        Dim szModelNumber As String = ""
        Dim szMac As String = ""
        Dim bIsSyslogSupport As Boolean = False
        Dim bSyslogEnable As Boolean = False
        Dim szFlashSuffix As String = ""
        Dim iCount As Integer
        Dim oLoginInfo As LoginInfo = Nothing
        Dim iLoginCount As Integer
        Dim bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, bPhoneInfoOK As Boolean
        Dim bHaveLoadHtmlCgiUrl As Boolean = False
        Dim bIsCgiHotelInfoPage As Boolean = False
        Dim bMergeLine1Line2SipAccountPage As Boolean = False
        Dim szSyslogStatus As String = ""
        Dim iDoWhileCount As Integer
        Dim szImageBaseFirmwarePath As String = ""
        Dim szDevLoadBaseFirmwarePath As String = ""
        Dim SplitArray() As String = Nothing
        Dim bVersionIsNew As Boolean = True
        Dim iFirmwareRetry As Integer
        Dim bBaseFirmwareUpdateEnabled As Boolean = False
        Dim oCookies As CookieContainer = Nothing

        ' All per-device state is reset at the top of each pass. The GoTo jumps can leave values
        ' from the previous device, such as the flags, cookies or version strings, which would
        ' otherwise leak into the next one.
        Do
            oSipSocket = New clsSIPSocket
            szErrorString = ""
            szRoomNumber = ""
            szLine1Extension = ""
            szLine2Extension = ""
            szDeviceState = ""
            szCurrentFirmwareVersion = ""
            szSerialNumber = ""
            szFrequencyBand = ""
            szCfgVer = ""
            szModelNumber = ""
            szMac = ""
            bIsSyslogSupport = False
            bSyslogEnable = False
            szFlashSuffix = ""
            iCount = 0
            oLoginInfo = Nothing
            iLoginCount = 0
            bHaveRegisterFile = False
            bRegisterStatus = False
            bIsCordlessPhone = False
            bHaveFirmwareConfirmPage = False
            bHaveSyslogDebugFeature = False
            bPhoneInfoOK = False
            bHaveLoadHtmlCgiUrl = False
            bIsCgiHotelInfoPage = False
            bMergeLine1Line2SipAccountPage = False
            szSyslogStatus = ""
            iDoWhileCount = 0
            szImageBaseFirmwarePath = ""
            szDevLoadBaseFirmwarePath = ""
            SplitArray = Nothing
            bVersionIsNew = True
            bBaseFirmwareUpdateEnabled = False
            oCookies = Nothing

            ' The increment and the read happen together under the lock, so two workers can never
            ' claim the same key.
            SyncLock m_oIpCountLock
                Me.m_iIpThreadIndex = Me.m_iIpThreadIndex + 1
                szSendName = Me.GetIpLoadFirmwareFromPool(Me.m_iIpThreadIndex)
            End SyncLock
            ' An empty name means the pool is exhausted, and this is the only way out of the Do
            ' loop.
            If szSendName = "" Then
                Exit Do
            End If

            ' Without a scanned record there is no phone object to update. The worker goes
            ' straight to NextDevice with no grid change and no log separator.
            If Not g_dictSipPhone.ContainsKey(szSendName) Then
                oDataLog.OperationLog(szSendName, "Error: no device ip record in g_dictSipPhone")
                GoTo NextDevice
            End If
            oPhoneInfo = g_dictSipPhone(szSendName)

            ' Opens this device's log section with the values recorded at scan time, before
            ' anything is changed.
            oDataLog.OpenLog(szSendName, oPhoneInfo.m_szMac, oPhoneInfo.m_szLine1Extension, oPhoneInfo.m_szLine2Extension, oPhoneInfo.m_szStatus, "Firmware upload", True)

            ' Base upload attempts run from 0 to 2, so three in total. A failed upload that is not
            ' terminal reboots the device and comes back here for the next attempt, and the third
            ' failure ends the device.
            iFirmwareRetry = 2
            For iDoWhileCount = 0 To iFirmwareRetry
                If iDoWhileCount > 0 Then
                    oDataLog.OperationLog(szSendName, "Upload firmware need retry ... #" & iDoWhileCount)
                End If
                If iDoWhileCount > 0 Then
                    oDataLog.HtmlLog(szSendName, "Upload firmware need retry ... #" & iDoWhileCount)
                End If

                ' Stop requests are checked before each network step. Every stop leaves through
                ' Exit_ThreadProc, which shows "Stop request".
                If g_bStopRequest Then
                    eReturn = ErrorCode.StopRequest
                    GoTo Exit_ThreadProc
                End If
                ' A device that does not answer ping gets status "Unknown" and is given up at
                ' once, with no retry.
                eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                If eReturn <> ErrorCode.Ok Then
                    If eReturn = ErrorCode.StopRequest Then
                        oPhoneInfo.m_szStatus = "Unknown"
                        GoTo Exit_ThreadProc
                    End If

                    oDataLog.OperationLog(szSendName, "Device PING fail.")
                    eReturn = ErrorCode.DeviceNotFound
                    oPhoneInfo.m_szStatus = "Unknown"
                    GoTo Exit_ThreadProc
                End If

                oPhoneInfo.m_szOperationHistory = "Login device..."
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)

                ' Two login attempts. Credentials are looked up by model series on each attempt,
                ' and on failure szErrorString holds the text logged with the error.
                For iLoginCount = 0 To 1
                    If g_bStopRequest Then
                        eReturn = ErrorCode.StopRequest
                        GoTo Exit_ThreadProc
                    End If
                    oLoginInfo = oSipSocket.GetPasswordFunc(oPhoneInfo.m_eModelSeries)

                    If iLoginCount > 0 Then
                        oDataLog.OperationLog(szSendName, "Web login need retry ... #" & iLoginCount)
                    End If
                    If iLoginCount > 0 Then
                        oDataLog.HtmlLog(szSendName, "Web login need retry ... #" & iLoginCount)
                    End If

                    ' The same oCookies and bHaveLoadHtmlCgiUrl variables are passed to the later
                    ' reboot, read and upload calls, so one login session is carried through the
                    ' device's steps.
                    eReturn = LoginWebPortalHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                    If eReturn = ErrorCode.Ok Then
                        Exit For
                    End If
                Next

                If eReturn = ErrorCode.Ok Then
                    oDataLog.OperationLog(szSendName, "Login web portal success")
                Else
                    oDataLog.OperationLog(szSendName, "Web login error." & vbCrLf & szErrorString)
                    GoTo Exit_ThreadProc
                End If

                ' With the option on, the device is rebooted before uploading, by web request or
                ' by a telnet watchdog reset. The worker then waits for it to return and logs in
                ' again.
                If g_bRebootBeforeUpload Then
                    oPhoneInfo.m_szOperationHistory = "Prepare to upload..."
                    myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                    oDataLog.OperationLog(szSendName, "Prepare to upload...")
                    If g_bIsWebLogin Then 'By http
                        ' g_iWebRequestReTry is a retry count, so this makes up to
                        ' g_iWebRequestReTry + 1 attempts. An attempt counts as good only when the
                        ' reboot request succeeds and CheckWatchDogReset confirms the reset within
                        ' its limit of 80.
                        For iCount = 0 To g_iWebRequestReTry
                            If iCount > 0 Then
                                oPhoneInfo.m_szOperationHistory = "Prepare to upload retry..."
                                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                                oDataLog.OperationLog(szSendName, "Prepare to upload retry..." & iCount)
                                oDataLog.HtmlLog(szSendName, "Prepare to upload retry..." & iCount)
                            End If
                            eReturn = g_oFirmwareThread.StartHttpRebootDeviceFunc(szSendName, oPhoneInfo.m_eModelSeries, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szErrorString)
                            If eReturn = ErrorCode.Ok Then
                                eReturn = oSipSocket.CheckWatchDogReset(szSendName, 80)
                                If eReturn = ErrorCode.Ok Then
                                    Exit For
                                End If
                            End If
                        Next

                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                    Else
                        ' Three tries at a telnet watchdog reset, each confirmed by
                        ' CheckWatchDogReset with a limit of 10, with a 500 ms pause after a
                        ' failed try.
                        For iCount = 0 To 2
                            If iCount > 0 Then
                                oPhoneInfo.m_szOperationHistory = "Prepare to upload retry..."
                                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                                oDataLog.OperationLog(szSendName, "Prepare to upload retry..." & iCount)
                                oDataLog.HtmlLog(szSendName, "Prepare to upload retry..." & iCount)
                            End If

                            eReturn = oSipSocket.WatchDogReset(szSendName)
                            If eReturn = ErrorCode.Ok Then
                                eReturn = oSipSocket.CheckWatchDogReset(szSendName, 10)
                                If eReturn = ErrorCode.Ok Then
                                    Exit For
                                End If
                            End If
                            Threading.Thread.Sleep(500)
                        Next

                        ' The telnet session is closed whatever the outcome, since the device is
                        ' rebooting.
                        oSipSocket.TcpClose()
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    ' A fixed 60-second pause before polling, giving the device time to go down
                    ' and start coming back.
                    myForm.WaitTimeOutFunc(60)

                    oDataLog.OperationLog(szSendName, "Ping start...")

                    ' Up to 31 polls. A device counts as back only if two pings one second apart
                    ' both succeed, which filters out a single reply during startup. Between polls
                    ' there is a 5-second sleep.
                    For iCount = 0 To 30
                        eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)

                        If eReturn = ErrorCode.Ok Then
                            oDataLog.OperationLog(szSendName, "Ping count = " & iCount)
                            Threading.Thread.Sleep(1000)

                            eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                            If eReturn = ErrorCode.Ok Then
                                oDataLog.OperationLog(szSendName, "Ping2 count = " & iCount)
                                oDataLog.OperationLog(szSendName, "Device is found")
                                Exit For
                            End If
                        End If
                        Threading.Thread.Sleep(5000)
                    Next

                    If eReturn = ErrorCode.Ok Then

                        ' Logs in again in the same mode used for the reboot, since the reboot
                        ' ended the earlier session.
                        If g_bIsWebLogin Then
                            For iCount = 0 To g_iWebRequestReTry
                                If iCount > 0 Then
                                    oDataLog.OperationLog(szSendName, "Web login need retry ... #" & iCount)
                                End If
                                If iCount > 0 Then
                                    oDataLog.HtmlLog(szSendName, "Web login need retry ... #" & iCount)
                                End If

                                eReturn = g_oFirmwareThread.LoginWebPortalHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)
                                If eReturn = ErrorCode.Ok Then
                                    Exit For
                                End If
                            Next
                        Else
                            ' Up to six telnet connects, closing the socket and pausing 500 ms
                            ' after each failure.
                            For iCount = 0 To 5
                                eReturn = oSipSocket.TcpConnect(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd)

                                If eReturn = ErrorCode.Ok Then
                                    oDataLog.OperationLog(szSendName, "Telnet success ....")
                                    Exit For
                                Else
                                    oSipSocket.TcpClose()
                                    Threading.Thread.Sleep(500)
                                    Application.DoEvents()
                                End If
                            Next
                        End If

                    Else
                        ' The device never answered two pings in a row within the polling window.
                        eReturn = ErrorCode.DeviceNotFound
                        GoTo Exit_ThreadProc
                    End If
                End If

                'Get Web Reqeust information
                If (oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series And Not myForm.chkEnableCtmClSeriesFirmwareUpdate.Checked) Or (oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And Not myForm.chkEnableLsSeriesFirmwareUpdate.Checked) Then
                    ' The series' base-update checkbox is off. The worker skips the version read
                    ' and the upload and goes straight to the second login and the info stage,
                    ' where the version comparison is also skipped.
                    bBaseFirmwareUpdateEnabled = False
                    oDataLog.OperationLog(szSendName, "No need to update base firmware because the feature disable.")
                    GoTo Phone_Firmware_Version_Already_Update
                Else
                    ' Recorded so that the verification stage knows whether to compare the device
                    ' version with the image.
                    bBaseFirmwareUpdateEnabled = True
                End If

                ' CTM reads the home menu first. Its output flags, such as bHaveFirmwareConfirmPage
                ' and the page-layout and syslog flags, are passed to the later firmware page,
                ' upload and phone info calls.
                If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                    ' CTM devices use the CTM image path, and must read the home menu before the
                    ' firmware version can be read.
                    szImageBaseFirmwarePath = g_szCtmClSeriesFirmwareFilePath
                    oDataLog.OperationLog(szSendName, "Local base firmware file path: " & szImageBaseFirmwarePath)

                    ' Same pattern as the other web reads: up to g_iWebRequestReTry + 1 attempts,
                    ' with retries logged to both logs.
                    For iCount = 0 To g_iWebRequestReTry
                        If g_bStopRequest Then
                            eReturn = ErrorCode.StopRequest
                            GoTo Exit_ThreadProc
                        End If

                        If iCount > 0 Then
                            oDataLog.OperationLog(szSendName, "Get home menu info need retry ... #" & iCount)
                        End If
                        If iCount > 0 Then
                            oDataLog.HtmlLog(szSendName, "Get home menu info need retry ... #" & iCount)
                        End If

                        eReturn = ReadWebPortalHomeMenuHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szErrorString)
                        If eReturn = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next

                    If eReturn = ErrorCode.Ok Then
                        oDataLog.OperationLog(szSendName, "Get home menu info success.")
                    Else
                        oDataLog.OperationLog(szSendName, "Get home menu info fail." & vbCrLf & szErrorString)
                        GoTo Exit_ThreadProc
                    End If

                    ' In telnet mode the device's flash size is read over telnet, so a file that
                    ' does not fit the device is rejected before any upload.
                    If Not g_bIsWebLogin Then
                        For iCount = 0 To 5
                            If g_bStopRequest Then
                                eReturn = ErrorCode.StopRequest
                                GoTo Exit_ThreadProc
                            End If
                            eReturn = oSipSocket.TcpConnect(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd)
                            If eReturn = ErrorCode.Ok Then
                                oDataLog.OperationLog(szSendName, "Telnet success ....")
                                Exit For
                            Else
                                oSipSocket.TcpClose()
                                Threading.Thread.Sleep(500)
                                Application.DoEvents()
                            End If
                        Next

                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If

                        ' The flash size query is made from the device config directory, so this
                        ' step must come first.
                        eReturn = oSipSocket.GoToDeviceConfigDirectory(szSendName)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If

                        ' GetDeviceFlashSize returns a flash suffix, which is compared with the
                        ' image file name.
                        eReturn = oSipSocket.GetDeviceFlashSize(szSendName, szFlashSuffix)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If

                        ' Takes the file name from the path. For example, "C:\fw\img_s.bin" splits
                        ' on backslashes into three parts, and the last one, "img_s.bin", is used.
                        SplitArray = szImageBaseFirmwarePath.Split("\"c)
                        ' This check fails when the suffix is empty, as well as when the file
                        ' name, ignoring case, does not contain it. A device reporting suffix "s"
                        ' accepts "IMG_S.bin" but rejects "img.bin".
                        If Not (szFlashSuffix <> "" And InStr(SplitArray(SplitArray.Length - 1).ToLower, szFlashSuffix.ToLower) > 0) Then
                            'File type mis-matched
                            oDataLog.OperationLog(szSendName, "Input file type mis-matched. The device is " & szFlashSuffix & ", but image file is " & SplitArray(SplitArray.Length - 1))
                            eReturn = ErrorCode.ImageFileTypeMisMatched
                            GoTo Exit_ThreadProc
                        End If

                        'To close telnet session, go to root path
                        eReturn = oSipSocket.SendExitCmd(szSendName, szErrorString)
                        oSipSocket.TcpClose()
                        ' The 8-second pause after leaving telnet gives the device time to settle
                        ' before the web requests that follow.
                        Threading.Thread.Sleep(8000)
                    End If

                    ' Reads MAC, model, version, serial number and frequency band over HTTP. The
                    ' MAC and version are checked right after the loop.
                    For iCount = 0 To g_iWebRequestReTry
                        If g_bStopRequest Then
                            eReturn = ErrorCode.StopRequest
                            GoTo Exit_ThreadProc
                        End If

                        If iCount > 0 Then
                            oDataLog.OperationLog(szSendName, "Web get firmware version need retry ... #" & iCount)
                        End If
                        If iCount > 0 Then
                            oDataLog.HtmlLog(szSendName, "Web get firmware version need retry ... #" & iCount)
                        End If

                        eReturn = ReadFirmwareVersionHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szCurrentFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSuffix, szErrorString)
                        If eReturn = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next
                Else
                    ' Any series other than CTM takes this path, with the LS image and a
                    ' cookie-based version read that also returns the config version.
                    szImageBaseFirmwarePath = g_szLsSeriesFirmwareFilePath
                    oDataLog.OperationLog(szSendName, "New base firmware file path: " & szImageBaseFirmwarePath)

                    For iCount = 0 To g_iWebRequestReTry
                        If g_bStopRequest Then
                            eReturn = ErrorCode.StopRequest
                            GoTo Exit_ThreadProc
                        End If

                        ' The retries here are not logged, unlike the CTM reads. They stop at the
                        ' first success or when the retry count runs out.
                        eReturn = ReadLsSeriesFirmwareVersionHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szMac, szModelNumber, szCurrentFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrorString)
                        If eReturn = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next
                End If

                ' All version-read failures, from either series, meet here.
                If eReturn = ErrorCode.Ok Then
                    If szCurrentFirmwareVersion = "" Then
                        eReturn = ErrorCode.WebFirmwareVersionNotFound
                        GoTo Exit_ThreadProc
                    Else
                        If szMac <> "" Then
                            ' Compares the MAC with colons removed and case ignored. For example,
                            ' "00:1A:2B:3C:4D:5E" from the device matches a stored "001a2b3c4d5e".
                            ' A mismatch means the address now leads to a different device, so
                            ' nothing is uploaded to it.
                            If oPhoneInfo.m_szMac.ToLower = szMac.Replace(":", "").ToLower Then
                                'Pass
                            Else
                                oDataLog.OperationLog(szSendName, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                                oDataLog.OperationLog(szSendName, "Expect : " & szSendName & " map to " & oPhoneInfo.m_szMac.ToLower)
                                oDataLog.OperationLog(szSendName, "Current: " & szSendName & " map to " & szMac.Replace(":", "").ToLower)
                                eReturn = ErrorCode.DeviceNotFound
                                GoTo Exit_ThreadProc
                            End If
                        Else
                            'Read Web alive fail
                            eReturn = ErrorCode.WebMacAddressNotFound
                            GoTo Exit_ThreadProc
                        End If

                        'To compare base firmware version
                        SplitArray = szImageBaseFirmwarePath.Split("\"c)

                        'To check the image file name and device flash file is the same.
                        szDevLoadBaseFirmwarePath = SplitArray(SplitArray.Length - 1)

                        ' Unlike the telnet check, this one applies only when a suffix is known.
                        ' An empty suffix lets any file name through.
                        If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                            If szFlashSuffix <> "" AndAlso InStr(szDevLoadBaseFirmwarePath.ToLower, szFlashSuffix.ToLower) = 0 Then
                                'File type mis-matched
                                oDataLog.OperationLog(szSendName, "Input file type mis-matched. The device is " & szFlashSuffix & ", but image file is " & SplitArray(SplitArray.Length - 1))
                                eReturn = ErrorCode.ImageFileTypeMisMatched
                                GoTo Exit_ThreadProc
                            End If
                        End If

                        If g_bCompareDownloadImageMode Then
                            ' A True result means the image version differs from the device, so
                            ' the upload runs. False means the device already has it. Without
                            ' compare mode, bVersionIsNew stays True, and the upload always runs.
                            bVersionIsNew = CompareImageAndDeviceVersionCheck(oPhoneInfo.m_eModelSeries, szDevLoadBaseFirmwarePath, szCurrentFirmwareVersion)
                        End If
                    End If
                Else
                    oDataLog.OperationLog(szSendName, "Web get base firmware version error." & vbCrLf & szErrorString)
                    GoTo Exit_ThreadProc
                End If

                ' Logged before the upload, so the log keeps the version the device had.
                oDataLog.OperationLog(szSendName, "Previous base firmware version is " & szCurrentFirmwareVersion)

                'Start to upload firmware
                If bVersionIsNew Then
                    ' Upload path. A successful upload leaves the attempt loop. A failure either
                    ' ends the device or reboots it and starts the next attempt.
                    oPhoneInfo.m_szOperationHistory = "Uploading base firmware..."
                    myCfgThreadForm.EditGridItemFunc(oPhoneInfo)

                    If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                        If g_bStopRequest Then
                            eReturn = ErrorCode.StopRequest
                            GoTo Exit_ThreadProc
                        End If
                        ' CTM devices must first be moved to the firmware page, passing the
                        ' home-menu flags, before the upload request is accepted.
                        eReturn = ToFirmwarePageHttpFunc(szSendName, szImageBaseFirmwarePath, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, bHaveFirmwareConfirmPage, szErrorString)
                        If eReturn <> ErrorCode.Ok Then
                            oDataLog.OperationLog(szSendName, "Get failure result in firmware upgrade ." & vbCrLf & szErrorString)
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    If g_bStopRequest Then
                        eReturn = ErrorCode.StopRequest
                        GoTo Exit_ThreadProc
                    End If
                    ' The same call serves both series. The CTM page flags and the LS cookies are
                    ' both passed, and each series uses its own.
                    eReturn = UploadBaseFirmwareHttpFunc(szSendName, szImageBaseFirmwarePath, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_eModelSeries, oPhoneInfo.m_bHttps, oCookies, bHaveLoadHtmlCgiUrl, bHaveFirmwareConfirmPage, szErrorString)
                    ' A stop raised during the upload replaces whatever the upload returned, so a
                    ' stopped run is never reported as a success or a plain failure.
                    If g_bStopRequest Then
                        eReturn = ErrorCode.StopRequest
                        GoTo Exit_ThreadProc
                    End If
                    If eReturn = ErrorCode.Ok Then
                        oDataLog.OperationLog(szSendName, "Upload firmware success")
                        oDataLog.OperationLog(szSendName, "Waiting for device reboot...")
                        oPhoneInfo.m_szOperationHistory = "Waiting for device reboot..."
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                        ' Waits for the device to reset after a good upload. A missing reset fails
                        ' the device.
                        eReturn = oSipSocket.CheckWatchDogReset(szSendName, 80)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                        oDataLog.OperationLog(szSendName, "Device rebooting...")
                        oPhoneInfo.m_szOperationHistory = "Device rebooting..."
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                        ' CTM devices get an extra 100-second wait here. The polling after the
                        ' loop then waits for all series.
                        If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                            oDataLog.OperationLog(szSendName, "Wait 100s, waiting for device to wake up ...")
                            myForm.WaitTimeOutFunc(100)
                        End If
                        ' Leaves the attempt loop to the post-upload ping, which is reached only
                        ' from here.
                        Exit For
                    Else
                        ' A call in progress or an invalid base file will not change on retry, so
                        ' they end the device at once, as does a failure on the last attempt. Only
                        ' attempts 0 and 1 can reach the reboot below.
                        If eReturn = ErrorCode.WebUpgradeResultFailCallInProgress Or eReturn = ErrorCode.WebUpgradeResultFailInvalidBsFirmwareFile OrElse iDoWhileCount = iFirmwareRetry Then
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    If g_bStopRequest Then
                        eReturn = ErrorCode.StopRequest
                        GoTo Exit_ThreadProc
                    End If
                    ' Shows the retry in the grid and the log before the reboot.
                    oPhoneInfo.m_szOperationHistory = "Base firmware upload retry..."
                    myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                    oDataLog.OperationLog(szSendName, "Base firmware upload retry...")
                    'After firmware upgrade failure, need to reboot device
                    For iCount = 0 To g_iWebRequestReTry
                        If iCount > 0 Then
                            oDataLog.OperationLog(szSendName, "Reboot phone retry ... #" & iCount)
                        End If
                        If iCount > 0 Then
                            oDataLog.HtmlLog(szSendName, "Reboot phone retry ... #" & iCount)
                        End If

                        ' Reboots the device after a failed upload, so the next attempt starts
                        ' from a fresh boot. The reset must be confirmed as in the
                        ' reboot-before-upload path.
                        eReturn = StartHttpRebootDeviceFunc(szSendName, oPhoneInfo.m_eModelSeries, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szErrorString)
                        If eReturn = ErrorCode.Ok Then
                            eReturn = oSipSocket.CheckWatchDogReset(szSendName, 80)
                            If eReturn = ErrorCode.Ok Then
                                Exit For
                            End If
                        End If
                    Next
                    If eReturn = ErrorCode.Ok Then
                        oDataLog.OperationLog(szSendName, "Device rebooting...")
                    Else
                        oDataLog.OperationLog(szSendName, "Device fail to reboot ..." & vbCrLf & szErrorString)
                        GoTo Exit_ThreadProc
                    End If

                    ' A fixed startup wait before polling: 100 seconds for CTM and 70 seconds for
                    ' every other series.
                    If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                        oDataLog.OperationLog(szSendName, "Wait 100s, waiting for device to wake up ...")
                        myForm.WaitTimeOutFunc(100)
                    Else 'ModelSeries.LS_Series
                        oDataLog.OperationLog(szSendName, "Wait 70s, waiting for device to wake up ...")
                        myForm.WaitTimeOutFunc(70)
                    End If

                    ' Up to 16 polls, with the same rule of two pings one second apart.
                    For iCount = 0 To 15
                        eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                        If eReturn = ErrorCode.Ok Then
                            oDataLog.OperationLog(szSendName, "Ping count = " & iCount)
                            Threading.Thread.Sleep(1000)

                            eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                            If eReturn = ErrorCode.Ok Then
                                oDataLog.OperationLog(szSendName, "Ping2 count = " & iCount)
                                oDataLog.OperationLog(szSendName, "Device is found")
                                Exit For
                            End If
                        End If
                        Threading.Thread.Sleep(5000)
                    Next

                    If eReturn = ErrorCode.Ok Then
                        ' The device is back, so the next attempt starts again from ping and
                        ' login.
                        Continue For
                    End If

                    ' The device did not return after the reboot, so no further attempt is made.
                    eReturn = ErrorCode.DeviceNotFound
                    GoTo Exit_ThreadProc
                Else
                    ' No upload was needed, because the device already has the image version.
                    oPhoneInfo.m_szOperationHistory = "Base firmware version is already " & szCurrentFirmwareVersion
                    myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                    oDataLog.OperationLog(szSendName, "The device has the same base firmware version (" & szCurrentFirmwareVersion & "), no need to upgrade base firmware.")

                    ' And binds tighter than Or, so this reads as an LS device with handset update
                    ' checked, an LS device with deskset update checked, or an LS device with remote
                    ' MOH checked. Those go on to the stage where the extra uploads happen, and
                    ' anything else ends this device here.
                    If oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesHsFirmwareUpdate.Checked Or oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesDskFirmwareUpdate.Checked Or oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesRemoteMOH.Checked Then
                        'Must to do web request
                        GoTo Phone_Firmware_Version_Already_Update
                    Else
                        ' This clears the scanning address, closes the Telnet session and jumps
                        ' past Exit_ThreadProc. The grid keeps the "already" text, UpdateSipInfo is
                        ' not called, and no blank lines are written to the logs for this device.
                        myCfgThreadForm.ShowScanningIpClear(szSendName)
                        oSipSocket.TcpClose()
                        GoTo NextDevice
                    End If
                End If
            Next iDoWhileCount

            ' Reached only after a successful upload, because every other way out of the attempt
            ' loop jumps to a label.
            oDataLog.OperationLog(szSendName, "Ping start ....")

            ' Up to 31 polls, with the same two-ping rule. Here the gap is WaitTimeOutFunc(5)
            ' instead of a sleep, and a stop request is honoured on each pass.
            For iCount = 0 To 30
                If g_bStopRequest Then
                    eReturn = ErrorCode.StopRequest
                    GoTo Exit_ThreadProc
                End If

                eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                If eReturn = ErrorCode.Ok Then
                    oDataLog.OperationLog(szSendName, "Ping count = " & iCount)
                    Threading.Thread.Sleep(1000)

                    eReturn = oSipSocket.PingFunction(szSendName, g_iPingMillisecondsTimeout)
                    If eReturn = ErrorCode.Ok Then
                        oDataLog.OperationLog(szSendName, "Ping2 count = " & iCount)
                        oDataLog.OperationLog(szSendName, "Device is found")
                        Exit For
                    End If
                End If
                myForm.WaitTimeOutFunc(5)
            Next

            ' A stop is kept as StopRequest so the grid shows "Stop request". Any other failure
            ' becomes DeviceNotFound.
            If eReturn <> ErrorCode.Ok Then
                If eReturn = ErrorCode.StopRequest Then
                    GoTo Exit_ThreadProc
                Else
                    eReturn = ErrorCode.DeviceNotFound
                    GoTo Exit_ThreadProc
                End If
            End If

            ' A further 150-second wait after the device answers ping. Its result is checked for
            ' StopRequest just below, so a stop during the wait skips verification.
            eReturn = myForm.WaitTimeOutFunc(150)

' Also reached directly from the feature-disabled and LS already-current paths, with eReturn still
' Ok from the first login.
Phone_Firmware_Version_Already_Update:
            If eReturn = ErrorCode.StopRequest Then
                GoTo Exit_ThreadProc
            End If

            'Start to upload firmware process is success?
            'Check the firmware is update or not.
            For iCount = 0 To g_iWebRequestReTry
                If iCount > 0 Then
                    oDataLog.OperationLog(szSendName, "Login web portal retry ... #" & iCount)
                End If
                If iCount > 0 Then
                    oDataLog.HtmlLog(szSendName, "Login web portal retry ... #" & iCount)
                End If

                ' The cookies are cleared before each attempt, so the login starts a new session
                ' instead of reusing one from before the reboot.
                oCookies = Nothing
                If eReturn = ErrorCode.StopRequest Then
                    GoTo Exit_ThreadProc
                End If

                ' The login always uses the phone's series, not the series of the login info
                ' object used for the first login.
                eReturn = LoginWebPortalHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_eModelSeries, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, oCookies, szErrorString)

                If eReturn = ErrorCode.Ok Then
                    Exit For
                End If

                ' Five seconds between login attempts, to give a device that is still starting
                ' time to answer.
                myForm.WaitTimeOutFunc(5)
            Next

            ' A failed second login is logged here, and the non-Ok result falls through to
            ' Exit_ThreadProc, where it becomes the grid text.
            If eReturn <> ErrorCode.Ok Then
                oDataLog.OperationLog(szSendName, "Web login error." & vbCrLf & szErrorString)
            Else
                oDataLog.OperationLog(szSendName, "Login web portal again success ....")

                ' Reads the version again after the upload, with the same series split as before.
                For iCount = 0 To g_iWebRequestReTry
                    If eReturn = ErrorCode.StopRequest Then
                        GoTo Exit_ThreadProc
                    End If

                    If iCount > 0 Then
                        oDataLog.OperationLog(szSendName, "Web get firmware version need retry ... #" & iCount)
                    End If
                    If iCount > 0 Then
                        oDataLog.HtmlLog(szSendName, "Web get firmware version need retry ... #" & iCount)
                    End If

                    'Reset common data
                    szMac = ""
                    szModelNumber = ""
                    szCurrentFirmwareVersion = ""
                    szSerialNumber = ""
                    szFrequencyBand = ""
                    szCfgVer = ""
                    szErrorString = ""
                    ' The outputs are cleared on every attempt, so a failed read cannot leave the
                    ' pre-upload version behind and make the check below pass by mistake.
                    If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                        eReturn = ReadFirmwareVersionHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szCurrentFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSuffix, szErrorString)

                        If eReturn = ErrorCode.Ok Then
                            Exit For
                        End If
                    Else
                        eReturn = ReadLsSeriesFirmwareVersionHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szMac, szModelNumber, szCurrentFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrorString)
                        ' The LS read has no flash suffix, so it is cleared to keep a stale value
                        ' out of the CTM-only suffix logic.
                        szFlashSuffix = ""

                        If eReturn = ErrorCode.Ok Then
                            Exit For
                        End If
                    End If
                Next

                ' No version after the retries leaves WebFirmwareVersionNotFound, which falls
                ' through to Exit_ThreadProc.
                If szCurrentFirmwareVersion = "" Then
                    eReturn = ErrorCode.WebFirmwareVersionNotFound
                Else

                    If szMac <> "" Then
                        ' The MAC is checked again after the reboot, because the device may have
                        ' come back on a different address and another device may now answer
                        ' there.
                        If oPhoneInfo.m_szMac.ToLower = szMac.Replace(":", "").ToLower Then
                            'Pass
                        Else

                            'DHCP
                            oDataLog.OperationLog(szSendName, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                            oDataLog.OperationLog(szSendName, "Expect : " & szSendName & " map to " & oPhoneInfo.m_szMac.ToLower)
                            oDataLog.OperationLog(szSendName, "Current: " & szSendName & " map to " & szMac.Replace(":", "").ToLower)
                            eReturn = ErrorCode.DeviceNotFound
                            GoTo Exit_ThreadProc
                        End If
                    Else
                        'Read Web alive fail
                        eReturn = ErrorCode.WebMacAddressNotFound
                        GoTo Exit_ThreadProc
                    End If

                    'To upload another firmware
                    If oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesHsFirmwareUpdate.Checked Then
                        ' The extra LS uploads run in a fixed order: handset, then deskset, then
                        ' MOH. Each needs its own checkbox, and the first failure ends the device
                        ' without trying the rest.
                        If eReturn = ErrorCode.StopRequest Then
                            GoTo Exit_ThreadProc
                        End If
                        oDataLog.OperationLog(szSendName, "Local handset firmware file path: " & g_szLsSeriesHsFirmwareFilePath)
                        oPhoneInfo.m_szOperationHistory = "Uploading handset firmware..."
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                        eReturn = UploadHsFirmware(szSendName, g_szLsSeriesHsFirmwareFilePath, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szErrorString)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    ' Deskset or color handset firmware upload, using the same session cookies as
                    ' the handset step.
                    If oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesDskFirmwareUpdate.Checked Then
                        If eReturn = ErrorCode.StopRequest Then
                            GoTo Exit_ThreadProc
                        End If
                        oDataLog.OperationLog(szSendName, "Local deskset firmware file path: " & g_szLsSeriesDskFirmwareFilePath)
                        oPhoneInfo.m_szOperationHistory = "Uploading deskset/color handset firmware..."
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                        eReturn = UploadDskFirmware(szSendName, g_szLsSeriesDskFirmwareFilePath, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szErrorString)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    ' The MOH upload takes the same upload arguments as the base firmware call,
                    ' with the MOH file path in place of the image.
                    If oPhoneInfo.m_eModelSeries = ModelSeries.LS_Series And myForm.chkEnableLsSeriesRemoteMOH.Checked Then
                        If eReturn = ErrorCode.StopRequest Then
                            GoTo Exit_ThreadProc
                        End If
                        oDataLog.OperationLog(szSendName, "Local remote MOH file path: " & g_szLsSeriesRemoteMohFilePath)
                        oPhoneInfo.m_szOperationHistory = "Uploading MOH file ..."
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                        eReturn = UploadMohFileStartHttpFunc(szSendName, g_szLsSeriesRemoteMohFilePath, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_eModelSeries, oPhoneInfo.m_bHttps, oCookies, bHaveLoadHtmlCgiUrl, bHaveFirmwareConfirmPage, szErrorString)
                        If eReturn <> ErrorCode.Ok Then
                            GoTo Exit_ThreadProc
                        End If
                    End If

                    'Get web portal home menu page information
                    If eReturn = ErrorCode.Ok Then 'Read CTM-Cl series web home menu page
                        ' This collects line and registration details for the grid. In web mode,
                        ' CTM reads the home menu and then phone info, while LS reads phone info
                        ' with the session cookies. In telnet mode, GetDeviceInfoStatus supplies
                        ' the same fields; its MAC, version, serial number, frequency band and
                        ' account outputs are not used after this block.
                        If g_bIsWebLogin Then
                            ' In web mode, CTM needs the home menu flags refreshed after the
                            ' reboot, because ReadPhoneInfoHttpFunc picks its page layout from
                            ' them.
                            If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                                For iCount = 0 To g_iWebRequestReTry
                                    If eReturn = ErrorCode.StopRequest Then
                                        GoTo Exit_ThreadProc
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.OperationLog(szSendName, "Get home menu info need retry ... #" & iCount)
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.HtmlLog(szSendName, "Get home menu info need retry ... #" & iCount)
                                    End If

                                    eReturn = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szErrorString)
                                    If eReturn = ErrorCode.Ok Then
                                        Exit For
                                    End If
                                Next

                                If eReturn <> ErrorCode.Ok Then
                                    oDataLog.OperationLog(szSendName, "Get home menu info fail." & vbCrLf & szErrorString)
                                    GoTo Exit_ThreadProc
                                End If

                                For iCount = 0 To g_iWebRequestReTry
                                    If iCount > 0 Then
                                        oDataLog.OperationLog(szSendName, "Get phone information need retry ... #" & iCount)
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.HtmlLog(szSendName, "Get phone information need retry ... #" & iCount)
                                    End If

                                    If eReturn = ErrorCode.StopRequest Then
                                        GoTo Exit_ThreadProc
                                    End If
                                    eReturn = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveSyslogDebugFeature, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bSyslogEnable, szErrorString)
                                    If eReturn = ErrorCode.Ok Then
                                        Exit For
                                    End If
                                Next
                            Else
                                For iCount = 0 To g_iWebRequestReTry
                                    If eReturn = ErrorCode.StopRequest Then
                                        GoTo Exit_ThreadProc
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.OperationLog(szSendName, "Get phone information need retry ... #" & iCount)
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.HtmlLog(szSendName, "Get phone information need retry ... #" & iCount)
                                    End If

                                    eReturn = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd, oPhoneInfo.m_bHttps, oCookies, szRoomNumber, szLine1Extension, szLine2Extension, bRegisterStatus, bSyslogEnable, szErrorString)
                                    bHaveRegisterFile = True 'Base model is always registered
                                    bIsSyslogSupport = True
                                    If eReturn = ErrorCode.Ok Then
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            ' In telnet mode, up to six connects, with the same close-and-pause
                            ' handling after each failure.
                            For iCount = 0 To 5
                                If eReturn = ErrorCode.StopRequest Then
                                    GoTo Exit_ThreadProc
                                End If

                                eReturn = oSipSocket.TcpConnect(szSendName, oLoginInfo.szUsername, oLoginInfo.szPwd)
                                If eReturn = ErrorCode.Ok Then
                                    oDataLog.OperationLog(szSendName, "Telnet success ....")
                                    Exit For
                                Else
                                    oSipSocket.TcpClose()
                                    Threading.Thread.Sleep(500)
                                    Application.DoEvents()
                                End If
                            Next

                            If eReturn = ErrorCode.Ok Then
                                ' Holders for GetDeviceInfoStatus outputs this stage does not use,
                                ' so the version and MAC checked above are not overwritten.
                                Dim szTelnetMac As String = ""
                                Dim szTelnetFirmwareVersion As String = ""
                                Dim szTelnetSerialNumber As String = ""
                                Dim szTelnetFrequencyBand As String = ""
                                Dim szTelnetAccount1 As String = ""
                                Dim szTelnetAccount2 As String = ""

                                For iCount = 0 To g_iWebRequestReTry
                                    If eReturn = ErrorCode.StopRequest Then
                                        GoTo Exit_ThreadProc
                                    End If
                                    If iCount > 0 Then
                                        oDataLog.OperationLog(szSendName, "Get phone information need retry ... #" & iCount)
                                    End If

                                    ' Only the room number, extensions, model, registration,
                                    ' cordless and syslog values from this call feed the grid
                                    ' update.
                                    eReturn = oSipSocket.GetDeviceInfoStatus(szSendName, szRoomNumber, szLine1Extension, szLine2Extension, szTelnetMac, szModelNumber, szTelnetFirmwareVersion, szTelnetSerialNumber, szTelnetFrequencyBand, szTelnetAccount1, szTelnetAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                                    If eReturn = ErrorCode.Ok Then
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        ' Grid states come from two flags. No registration file gives "Ready", and
                        ' with one the result is "Registered" or "Unregistered" depending on the
                        ' status.
                        If eReturn = ErrorCode.Ok Then
                            bPhoneInfoOK = True
                            If bHaveRegisterFile Then 'Registered
                                If bRegisterStatus Then
                                    szDeviceState = "Registered"
                                Else
                                    szDeviceState = "Unregistered"
                                End If
                            Else
                                szDeviceState = "Ready"
                            End If
                            oDataLog.OperationLog(szSendName, "Device state: " & szDeviceState)
                            ' Syslog is "Not Supported" unless the device reports support.
                            ' Otherwise it is "Enabled" or "Disabled".
                            If bIsSyslogSupport Then
                                If bSyslogEnable Then
                                    szSyslogStatus = "Enabled"
                                Else
                                    szSyslogStatus = "Disabled"
                                End If
                            Else
                                szSyslogStatus = "Not Supported"
                            End If
                        End If

                        ' The phone info read must succeed before the version check. If it fails,
                        ' the device is failed with the version error text.
                        If eReturn = ErrorCode.Ok Then
                            If szCurrentFirmwareVersion <> "" Then
                                oDataLog.OperationLog(szSendName, "The device base firmware version: '" & szCurrentFirmwareVersion & "'")
                                ' With base updates disabled, szDevLoadBaseFirmwarePath was never
                                ' set, so the comparison is skipped rather than run against an
                                ' empty file name.
                                If bBaseFirmwareUpdateEnabled = False Then
                                    GoTo Phone_Firmware_Version_Already_Update_200
                                End If

                                ' A False result means the running version now matches the image,
                                ' which confirms the upload or the already-current state. True
                                ' means the device is still on a different version after the
                                ' upload.
                                If CompareImageAndDeviceVersionCheck(oPhoneInfo.m_eModelSeries, szDevLoadBaseFirmwarePath, szCurrentFirmwareVersion) = False Then
                                    oDataLog.OperationLog(szSendName, "Upload base firmware success to " & szCurrentFirmwareVersion)
                                    GoTo Phone_Firmware_Version_Already_Update_200
                                Else
                                    oDataLog.OperationLog(szSendName, "Device firmware version: '" & szCurrentFirmwareVersion.Replace("SIP_", "") & "'")
                                    oDataLog.OperationLog(szSendName, "Image file version     : '" & TrimFirmwareImageName(szDevLoadBaseFirmwarePath) & "'")
                                    oDataLog.OperationLog(szSendName, "Error: Device firmware version does not match with the selected file.")
                                    eReturn = ErrorCode.FirmwareVersionNotMatched
                                    GoTo Exit_ThreadProc
                                End If
                            Else
                                'Read Web alive fail
                                eReturn = ErrorCode.WebFirmwareVersionNotFound
                                GoTo Exit_ThreadProc
                            End If
                        Else
                            oDataLog.OperationLog(szSendName, "Web get firmware version error." & vbCrLf & szErrorString)
                            GoTo Exit_ThreadProc
                        End If

' The info stage and the checks above meet here before the telnet session is closed.
Phone_Firmware_Version_Already_Update_200:
                        ' The exit command is sent only when telnet was used and the info read
                        ' succeeded, so a session is known to be open. Its result becomes the
                        ' device's final result.
                        If bPhoneInfoOK And Not g_bIsWebLogin Then
                            'To close telnet session, go to root path
                            eReturn = oSipSocket.SendExitCmd(szSendName, szErrorString)
                        End If
                    End If
                End If
            End If

' Common finish for every device except the NextDevice paths. The scanning address is always
' cleared and any telnet session closed, whatever the outcome.
Exit_ThreadProc:
            myCfgThreadForm.ShowScanningIpClear(szSendName)
            oSipSocket.TcpClose()

            ' On success, UpdateSipInfo stores the values read in this pass and returns the phone
            ' record, which replaces oPhoneInfo before the grid text is written.
            If eReturn = ErrorCode.Ok Then
                oPhoneInfo = myForm.UpdateSipInfo(szSendName, szRoomNumber, szLine1Extension, szLine2Extension, szDeviceState, szCurrentFirmwareVersion, szSerialNumber, szFrequencyBand, szModelNumber, szCfgVer, szSyslogStatus)
                ' Every branch here sets "Upload success", whether or not the base update was
                ' enabled, and for either series.
                If bBaseFirmwareUpdateEnabled = False Then
                    If oPhoneInfo.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                        oPhoneInfo.m_szOperationHistory = "Upload success"
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                    Else 'ModelSeries.LS_Series
                        oPhoneInfo.m_szOperationHistory = "Upload success"
                        myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                    End If
                Else
                    oPhoneInfo.m_szOperationHistory = "Upload success"
                    myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                End If
                oDataLog.OperationLog(szSendName, "Upload firmware finish")
            Else
                ' Maps the final error code to grid text. Codes not listed here get the plain
                ' "Upload fail".
                If eReturn = ErrorCode.StopRequest Then
                    oPhoneInfo.m_szOperationHistory = "Stop request"
                ElseIf eReturn = ErrorCode.DeviceNotFound Or eReturn = ErrorCode.PingFunctionError Then
                    oPhoneInfo.m_szOperationHistory = "Warning: device not found"
                ElseIf eReturn = ErrorCode.TcpNoConnection Then
                    oPhoneInfo.m_szOperationHistory = "Upload firmware fail: telnet session disconnected"
                ElseIf eReturn = ErrorCode.WebUpgradeResultFailCallInProgress Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: call in progress"
                ElseIf eReturn = ErrorCode.WebUpgradeResultFailInvalidBsFirmwareFile Or eReturn = ErrorCode.ImageFileTypeMisMatched Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: invalid base firmware file"
                ElseIf eReturn = ErrorCode.WebUpgradeResultFailInvalidHsFirmwareFile Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: invalid handset firmware file"
                ElseIf eReturn = ErrorCode.WebUpgradeResultFailInvalidMohFile Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: invalid MOH file"
                ElseIf eReturn = ErrorCode.FirmwareVersionNotMatched Then
                    oPhoneInfo.m_szOperationHistory = "Upload base firmware fail: firmware version does not match file version"
                ElseIf eReturn = ErrorCode.HsFirmwareVersionNotMatched Then
                    oPhoneInfo.m_szOperationHistory = "Upload handset firmware fail: firmware version does not match file version"
                ElseIf eReturn = ErrorCode.WebPageShowConnectionProblem Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: http session disconnected"
                ElseIf eReturn = ErrorCode.WebStateUnInitialized Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: WebStateUnInitialized"
                ElseIf eReturn = ErrorCode.WebUpgradeResultFail Then
                    oPhoneInfo.m_szOperationHistory = "Upload fail: webUpgradeResultFail"
                Else
                    oPhoneInfo.m_szOperationHistory = "Upload fail"
                End If
                ' The same text goes to the grid and the operation log, followed by the raw error
                ' code name.
                myCfgThreadForm.EditGridItemFunc(oPhoneInfo)
                oDataLog.OperationLog(szSendName, oPhoneInfo.m_szOperationHistory)

                oDataLog.OperationLog(szSendName, "Upload firmware fail. Error: [" & eReturn.ToString & "]")
            End If

            ' Blank lines separate this device's entries from the next in both logs.
            oDataLog.LogLineFeed(szSendName, vbCrLf & vbCrLf)
            oDataLog.HtmlLogLineFeed(szSendName, vbCrLf & vbCrLf)

' Reached only with a non-empty address, so the loop condition always holds here. Workers end only
' through the Exit Do on an exhausted pool.
NextDevice:
        Loop While szSendName <> ""

    End Sub

End Class
