' Runs the per-device workers for two scan flows: a manual discovery scan, and a monitor scan that
' first loads a master Excel file. There is also a telnet helper for the handset sync report. Each
' worker takes the next IP from a shared pool by raising an index under a lock, then discovers the
' device and logs what it found. It stores the result in the global phone dictionary, updates the
' device grid, and records summary data in per-scan dictionaries. A separate completion counter
' lets the last worker to finish produce the report, restore the GUI and settle schedule-scan
' settings. ScanAndCompareWithMasterExcelFile resets monitor state and starts
' StartScheduleScanProc, which validates the Excel data before queuing one worker per pooled IP.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading
Imports SpreadsheetLight
Imports System.Web

Partial Public Class clsCfgThread
#Region "Monitor scan variable"
#End Region

    ' Manual scan discovery thread proc
    Private Sub ManualScanThreadProc()

        ' Stays empty when the pool has no address for this worker's index, and the code then
        ' jumps straight to SCAN_END.
        Dim szScanningIP As String = ""
        Dim oSipPhone As clsSipPhone = Nothing
        Dim bExceptionHappen As Boolean

        ' The increment and the pool read share one lock, so two concurrent workers can never take
        ' the same pool position.
        SyncLock g_oScanDiscoveryPingLock
            m_iScanDiscoveryIpThreadIndex += 1
            szScanningIP = GetScanDiscoveryIpFromPool(m_iScanDiscoveryIpThreadIndex)
        End SyncLock

        ' A stop request or an empty address skips discovery but still reaches SCAN_END. Every
        ' queued worker must reach the completion counter at the end, or the last-worker wrap-up
        ' would never run.
        If (g_bStopRequest Or szScanningIP = "") Then
            GoTo SCAN_END
        End If


        'Open Device Discovery log for this thread
        oDataLog.OpenDiscoveryLog(szScanningIP, "Device Discovery and Scan", g_bIsWebLogin)
        ' Scan the device

        SyncLock m_oScanIpLock
            ' The display update is serialized under m_oScanIpLock, the same lock the monitor
            ' workers use to claim their pool index.
            ShowScanningIp(szScanningIP)
        End SyncLock

        DoUpdateDeviceGridOperationHistory(szScanningIP, "Manual scan device...")

        ' The handset-detection checkbox is passed straight through as the second argument of
        ' DiscoverSipDevice.
        If myForm.chkMonitorHsDetection.Checked = True Then
            oSipPhone = DiscoverSipDevice(szScanningIP, True)
        Else
            oSipPhone = DiscoverSipDevice(szScanningIP, False)
        End If
        ' The address is cleared from the scanning display as soon as discovery returns, whatever
        ' the result.
        ShowScanningIpClear(szScanningIP)

        If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
            oSipPhone.m_szOperationHistory = "Manual scan device success"
            ' Checks the four handset slots, 0 to 3. A slot only triggers the warning if it is
            ' registered, reports a non-empty version and is out of range. The first such slot
            ' replaces the success text, and Exit For keeps a single warning.
            For index As Integer = 0 To 3
                If (oSipPhone.m_aeHsRegStatus(index) = EHandsetRegStatus.Registered And oSipPhone.m_aszHsVer(index) <> "" And oSipPhone.m_aeHsLinkStatus(index) = EHandsetLinkStatus.OutOfRange) Then
                    oSipPhone.m_szOperationHistory = "Warning: at least one HS is out of range"
                    Exit For
                End If
            Next
            'Add operation Log
            oDataLog.OperationLog(szScanningIP, "Room number: " & oSipPhone.m_szRoomNumber)
            oDataLog.OperationLog(szScanningIP, "Line1 extension: " & oSipPhone.m_szLine1Extension)
            oDataLog.OperationLog(szScanningIP, "Line2 extension: " & oSipPhone.m_szLine2Extension)
            oDataLog.OperationLog(szScanningIP, "MAC: " & oSipPhone.m_szMac)
            oDataLog.OperationLog(szScanningIP, "Device state: " & oSipPhone.m_szStatus)
            oDataLog.OperationLog(szScanningIP, "Firmware: " & oSipPhone.m_szFirmwareVersion)
            oDataLog.OperationLog(szScanningIP, "Serial Number: " & oSipPhone.m_szSerialNumber)
            oDataLog.OperationLog(szScanningIP, "Frequency Band: " & oSipPhone.m_szFrequnecyBand)
            oDataLog.OperationLog(szScanningIP, "Syslog status: " & oSipPhone.m_szSyslogStatus)
            oDataLog.OperationLog(szScanningIP, "ModelSeries: " & oSipPhone.m_eModelSeries.ToString())
            ' IIf returns an Object, but both branches here are string literals, so the
            ' concatenation yields plain text.
            oDataLog.OperationLog(szScanningIP, "HttpHttps: " & IIf(oSipPhone.m_bHttps, "HTTPS", "HTTP"))
            oDataLog.OperationLog(szScanningIP, "Remote MOH: " & IIf(oSipPhone.m_bRemoteMOH, "Yes", "No"))
            ' Flash size is only written to the log in web-login mode.
            If g_bIsWebLogin Then
                oDataLog.OperationLog(szScanningIP, "FlashSize: " & oSipPhone.m_szFlashSize)
            End If
            oDataLog.OperationLog(szScanningIP, "Success: Device is found")
        Else
            ' The stop check comes first, so a global stop labels the device "Stop request" even
            ' if discovery returned a different error. Every failure branch sets the status to
            ' "Unknown".
            If (g_bStopRequest Or oSipPhone.m_eErrorCode = ErrorCode.StopRequest) Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Stop request"
                oDataLog.OperationLog(szScanningIP, "Stop request")
            ElseIf (oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound) Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: device not found"
                oDataLog.OperationLog(szScanningIP, "Fail: Device not found, IP[" & szScanningIP & "]")
            ElseIf oSipPhone.m_eErrorCode = ErrorCode.WebLoginFail Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: login fail"
                oDataLog.OperationLog(szScanningIP, "Error: fail to web login, IP[" & szScanningIP & "]")
            Else
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: fail to access some portal pages"
            End If
        End If

SCAN_END:
        ' Dictionary.Add throws on a duplicate key, so an earlier result for the same IP is
        ' removed first. The newest scan then replaces it.
        SyncLock g_oSipPhoneDictionaryLock

            If g_dictSipPhone.ContainsKey(szScanningIP) = True Then
                g_dictSipPhone.Remove(szScanningIP)
            End If
            g_dictSipPhone.Add(szScanningIP, oSipPhone)
            ' The progress bar does not advance once a stop has been requested.
            If g_bStopRequest = False Then
                DoIncrementMonitorScanProgressBar()
            End If
        End SyncLock

        bExceptionHappen = False
        If g_bStopRequest = False Then
            ' Devices that were not found or failed login are kept out of the grid; only their
            ' history cell is updated. Every other result, including partial portal access, first
            ' clears failed-scan grid entries keyed by MAC and by Line1 extension. It then adds
            ' the row keyed by IP.
            If (oSipPhone.m_eErrorCode <> ErrorCode.DeviceNotFound And
                    oSipPhone.m_eErrorCode <> ErrorCode.WebLoginFail) Then
                DoSipPhoneGridRemoveFailScan(oSipPhone, ESipPhoneStatus.MacAddress)
                DoSipPhoneGridRemoveFailScan(oSipPhone, ESipPhoneStatus.Line1Extension)
                SipPhoneGridAdd(oSipPhone, ESipPhoneStatus.IPAddress)
            Else
                DoUpdateDeviceGridOperationHistory(szScanningIP, oSipPhone.m_szOperationHistory)
            End If
        Else
            ' After a stop, a failure while updating the grid is caught. It only suppresses the
            ' summary record below; the worker still reaches the log line feed and the completion
            ' counter.
            Try
                DoUpdateDeviceGridOperationHistory(szScanningIP, oSipPhone.m_szOperationHistory)
            Catch ex As Exception
                bExceptionHappen = True
            End Try
        End If


        If bExceptionHappen = False Then

            ' Builds comma-joined IPEI lists of registered handsets. For example, if slots 0 and 2
            ' are synchronized with IPEIs A and B, the list is "A,B". An empty string means no
            ' such handset.
            Dim szHsSyncList As String = ""
            Dim aszHsOutOfRangeList As String = ""

            For iCount = 0 To 3
                If (oSipPhone.m_aeHsRegStatus(iCount) = EHandsetRegStatus.Registered And oSipPhone.m_aeHsLinkStatus(iCount) = EHandsetLinkStatus.OutOfRange) Then
                    If aszHsOutOfRangeList = "" Then
                        aszHsOutOfRangeList = oSipPhone.m_aszHsIpei(iCount)
                    Else
                        aszHsOutOfRangeList = aszHsOutOfRangeList & "," & oSipPhone.m_aszHsIpei(iCount)
                    End If
                End If
                If (oSipPhone.m_aeHsRegStatus(iCount) = EHandsetRegStatus.Registered And oSipPhone.m_aeHsLinkStatus(iCount) = EHandsetLinkStatus.Synchronized) Then
                    If szHsSyncList = "" Then
                        szHsSyncList = oSipPhone.m_aszHsIpei(iCount)
                    Else
                        szHsSyncList = szHsSyncList & "," & oSipPhone.m_aszHsIpei(iCount)
                    End If
                End If
            Next

            If (m_dictScanDiscoveryIpRegisterStatus.ContainsKey(oSipPhone.m_szMac) = False) Then
                Dim szRegisterStatus As String = ""

                If oSipPhone.m_szStatus = "Registered" Then
                    szRegisterStatus = "Y"
                Else
                    szRegisterStatus = "N"
                End If

                m_dictScanDiscoveryIpRegisterStatus.Add(oSipPhone.m_szMac, _
                        oSipPhone.m_szRoomNumber & ";" _
                        & oSipPhone.m_szLine1Extension & ";" _
                        & oSipPhone.m_szLine2Extension & ";" _
                        & szScanningIP & ";" _
                        & oSipPhone.m_szMac & ";" _
                        & szRegisterStatus & ";" _
                        & szHsSyncList & ";" _
                        & aszHsOutOfRangeList & ";" _
                        & oSipPhone.m_szFirmwareVersion & ";" _
                        & oSipPhone.m_szSerialNumber & ";" _
                        & oSipPhone.m_szFrequnecyBand)

            End If

        End If

        ' Two blank lines separate this device's entries in the text log; the HTML log gets them
        ' only in web-login mode.
        oDataLog.LogLineFeed(szScanningIP, vbCrLf & vbCrLf)
        If g_bIsWebLogin Then
            oDataLog.HtmlLogLineFeed(szScanningIP, vbCrLf & vbCrLf)
        End If

     
        ' The pool index counts workers started, while this counter counts workers finished. The
        ' worker that makes the count equal the pool size is the last one and does the wrap-up
        ' exactly once. With five pooled IPs, the fifth worker to finish generates the report.
        SyncLock m_oScanThreadCountLock
            m_iScanDiscoveryIpThreadIndexCount = m_iScanDiscoveryIpThreadIndexCount + 1
            If m_dictScanDiscoveryIPPool.Count = m_iScanDiscoveryIpThreadIndexCount Then
                ' All scan discovery have finished
                g_szReportEndTime = Now.ToString("yyyy/MM/dd HH:mm:ss")
                ' The report is generated while the count lock is still held, so no other worker
                ' can pass this point meanwhile.
                GenerateScanDiscoveryReport()
                ' Hide the progress bar 
                DoLabelProgressHide()
                DoEnableButtonGUI()


                ' In schedule-scan mode, a time slot of 0 ends the schedule: the mode flag is
                ' saved as "0" and the IP range index is cleared. Any other slot keeps the
                ' schedule and only refreshes the next scan time.
                If g_iToolRunTimeStatus = RunTimeMode.ScheduleScan Then
                    If g_iTimeSlot = 0 Then
                        SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "0")
                        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", "")
                        g_bScheduleScanMode = False
                        DoEnableStartScheduleScanButton()
                    Else
                        DoUpdateNextScanTime()
                    End If
                End If

                DoShowBalloonTip("Manual scan finished.")
                ' The run-time status returns to Idle only after the report and the GUI updates
                ' are done.
                g_iToolRunTimeStatus = RunTimeMode.Idle

            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Resets monitor state before any worker exists. Setting the index to -1 makes the first
    ''' worker's increment yield pool position 0, and the finished count restarts at 0 for the
    ''' completion check.
    ''' </summary>
    Public Sub ScanAndCompareWithMasterExcelFile(ByVal aszUnitScanIpElement() As String)
        ' This function is only call in manual scan to copy IP list from monitor tab sheet
        ' Clear Monitor value
        m_iScanIpThreadIndex = -1
        m_iScanIpThreadIndexCount = 0
        m_iScanDeviceMacIndex = -1

        ' Create a Dictionary to hold the ip address to be scan
        InitScanIPPool(aszUnitScanIpElement)
        ' Clears every monitor dictionary so entries from an earlier run cannot leak into this
        ' report. The pool is rebuilt first because the queue loop and the completion check both
        ' use its Count.
        m_dictMonitorExcelTargetIdentity.Clear()
        m_dictMonitorDeviceExtension.Clear()
        m_dictMonitorDeviceRegisterStatus.Clear()
        m_dictMonitorDeviceInfo.Clear()

        m_dictDeviceInfoFromExcel.Clear()

        'Show the progress bar
        InitMonitorScanProgressBar(aszUnitScanIpElement.Length)
        ' assign the thread process proc
        Dim thrScanAndCompareWithMasterFile As New System.Threading.Thread(AddressOf StartScheduleScanProc)
        ' A background thread keeps the Excel reading and queuing off the UI thread and does not
        ' keep the process alive on exit.
        thrScanAndCompareWithMasterFile.IsBackground = True
        'Start the thread
        thrScanAndCompareWithMasterFile.Start()
    End Sub

    'Get Device Info From Excel
    Private Function GetDeviceInfoFromExcel() As ErrorCode
        Dim aszRoomNumberInfo As String() = Nothing
        Dim aszInfo() As String = Nothing
        Dim eResult As ErrorCode

        Dim szErrorMsg As String = ""

        ' The MAC checkbox picks which column is read with the room number. Each returned row is
        ' expected as "room;identity".
        If myForm.chkMonitorByMac.Checked Then
            eResult = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "roomnumber;MacAddress", aszRoomNumberInfo, szErrorMsg)
        Else
            eResult = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "roomnumber;extension", aszRoomNumberInfo, szErrorMsg)
        End If
        If eResult <> ErrorCode.Ok Then
            Return eResult
        End If

        ' The key is the lowercased identity and the value keeps its original case. For example,
        ' the row "101;AA:BB" is stored under "aa:bb" with the value "101;AA:BB". On duplicate
        ' keys the first row wins. A successful read that returns Nothing is still reported as
        ' ReadExcelFail.
        If aszRoomNumberInfo IsNot Nothing Then
            For index As Integer = 0 To aszRoomNumberInfo.Length - 1 Step 1
                aszInfo = aszRoomNumberInfo(index).Split(";"c)
                If m_dictDeviceInfoFromExcel.ContainsKey(aszInfo(1).ToLower()) = False Then
                    m_dictDeviceInfoFromExcel.Add(aszInfo(1).ToLower(), aszInfo(0) & ";" & aszInfo(1))
                End If
            Next

            ' The result is set by assigning to the function name rather than with Return.
            GetDeviceInfoFromExcel = ErrorCode.Ok
        Else
            GetDeviceInfoFromExcel = ErrorCode.ReadExcelFail
        End If

    End Function

    Private Sub StartScheduleScanProc()
        Dim aszExcelRowItemIdentity() As String = Nothing
        Dim szMonitorExcelTargetIdentity As String
        Dim iCount As Integer
        Dim iDeviceInfoCount As Integer
        Dim eErrorCode As ErrorCode
        Dim szTemp As String = ""
        Dim szFieldInExcelFile As String

        'Read device info from Excel file
        eErrorCode = GetDeviceInfoFromExcel()
        If eErrorCode <> ErrorCode.Ok Then
            MsgBox("Error: [" & eErrorCode.ToString() & "] Read device info from Excel file fail.", vbOKOnly, g_szMsgBoxTitle)
            GoTo THREAD_STOP
        End If

        If myForm.chkMonitorByMac.Checked Then
            szFieldInExcelFile = "MAC Address"
            eErrorCode = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "MacAddress", aszExcelRowItemIdentity, szTemp)
        Else
            szFieldInExcelFile = "extension"
            eErrorCode = g_SL.ReadExcelParamsInAllSheet(g_szScanMasterFilePath, "extension", aszExcelRowItemIdentity, szTemp)
        End If

        If eErrorCode <> ErrorCode.Ok Then
            MsgBox("Error: [" & eErrorCode.ToString() & "] Read " & szFieldInExcelFile & " from Excel file fail.", vbOKOnly, g_szMsgBoxTitle)
            GoTo THREAD_STOP
        End If

        ' A Nothing array and an empty array are both rejected with the same message.
        If aszExcelRowItemIdentity Is Nothing Then
            MsgBox("Error: The Excel file has no " & szFieldInExcelFile & ".", vbOKOnly, g_szMsgBoxTitle)
            GoTo THREAD_STOP
        End If

        If aszExcelRowItemIdentity.Length <= 0 Then
            MsgBox("Error: The Excel file has no " & szFieldInExcelFile & ".", vbOKOnly, g_szMsgBoxTitle)
            GoTo THREAD_STOP
        End If

        'Put the excel value in Dictionary
        For iCount = 0 To aszExcelRowItemIdentity.Length - 1 Step 1
            szMonitorExcelTargetIdentity = aszExcelRowItemIdentity(iCount).ToLower()
            If szMonitorExcelTargetIdentity.Trim() <> "" Then
                If m_dictMonitorExcelTargetIdentity.ContainsValue(szMonitorExcelTargetIdentity) = False Then
                    m_dictMonitorExcelTargetIdentity.Add(iCount, szMonitorExcelTargetIdentity)
                Else
                    MsgBox("Error: The " & szFieldInExcelFile & " [" & aszExcelRowItemIdentity(iCount) & "] " & "in Excel file is duplicated.", vbOKOnly, g_szMsgBoxTitle)
                    GoTo THREAD_STOP
                End If
            End If
        Next

        ' Queues one work item per pooled IP. The worker does not read the passed number; it takes
        ' its IP through the shared index under m_oScanIpLock.
        For iDeviceInfoCount = 0 To m_dictScanIPPool.Count - 1 Step 1
            ThreadPool.QueueUserWorkItem(AddressOf ManualScanWithMasterFileCompareThreadProc, iDeviceInfoCount)
        Next

        Exit Sub

' Failure path: restores the progress label and buttons, then always clears the schedule-scan
' settings. The normal end of a run does this only when the time slot is 0.
THREAD_STOP:

        DoLabelProgressHide()

        DoEnableButtonGUI()

        SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "0")
        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", "")
        g_bScheduleScanMode = False
        DoEnableStartScheduleScanButton()
        g_iToolRunTimeStatus = RunTimeMode.Idle

    End Sub

    'Monitor by comparing Excel file(the file which contains room number and extension number) row item is sent from outside
    Private Sub ManualScanWithMasterFileCompareThreadProc()
        Dim szScanningIP As String = ""
        Dim oSipPhone As clsSipPhone = Nothing

        Dim bExceptionHappen As Boolean
        Dim oMonitorDeviceInfo As New MonitorDeviceInfo

        ' This lock both claims the pool position and orders the index increments, starting from
        ' the -1 set in ScanAndCompareWithMasterExcelFile.
        SyncLock m_oScanIpLock
            m_iScanIpThreadIndex = m_iScanIpThreadIndex + 1
            szScanningIP = GetScanIpFromPool(m_iScanIpThreadIndex)
        End SyncLock

        ' Same early jump as the discovery worker, so a stopped or surplus worker still reaches
        ' the completion counter.
        If (g_bStopRequest Or szScanningIP = "") Then
            GoTo SCAN_END
        End If


        'Open Device Discovery log for this thread
        oDataLog.OpenDiscoveryLog(szScanningIP, "Monitor Scan", g_bIsWebLogin)
        ' Scan the device
        ShowScanningIp(szScanningIP)
        DoUpdateDeviceGridOperationHistory(szScanningIP, "Manual scan device...")

        If myForm.chkMonitorHsDetection.Checked = True Then
            oSipPhone = DiscoverSipDevice(szScanningIP, True)
        Else
            oSipPhone = DiscoverSipDevice(szScanningIP, False)
        End If
        ShowScanningIpClear(szScanningIP)

        If oSipPhone.m_eErrorCode = ErrorCode.Ok Then
            ' Unlike the discovery worker, success is written to the grid history straight away,
            ' before the handset check may turn it into a warning.
            DoUpdateDeviceGridOperationHistory(szScanningIP, "Manual scan device success")
            oSipPhone.m_szOperationHistory = "Manual scan device success"
            For index As Integer = 0 To 3
                If (oSipPhone.m_aeHsRegStatus(index) = EHandsetRegStatus.Registered And oSipPhone.m_aszHsVer(index) <> "" And oSipPhone.m_aeHsLinkStatus(index) = EHandsetLinkStatus.OutOfRange) Then
                    oSipPhone.m_szOperationHistory = "Warning: at least one HS is out of range"
                    Exit For
                End If
            Next
            'Add operation Log
            oDataLog.OperationLog(szScanningIP, "Room number: " & oSipPhone.m_szRoomNumber)
            oDataLog.OperationLog(szScanningIP, "Line1 extension: " & oSipPhone.m_szLine1Extension)
            oDataLog.OperationLog(szScanningIP, "Line2 extension: " & oSipPhone.m_szLine2Extension)
            oDataLog.OperationLog(szScanningIP, "MAC: " & oSipPhone.m_szMac)
            oDataLog.OperationLog(szScanningIP, "Device state: " & oSipPhone.m_szStatus)
            oDataLog.OperationLog(szScanningIP, "Firmware: " & oSipPhone.m_szFirmwareVersion)
            oDataLog.OperationLog(szScanningIP, "Serial Number: " & oSipPhone.m_szSerialNumber)
            oDataLog.OperationLog(szScanningIP, "Frequency Band: " & oSipPhone.m_szFrequnecyBand)
            oDataLog.OperationLog(szScanningIP, "Syslog status: " & oSipPhone.m_szSyslogStatus)
            oDataLog.OperationLog(szScanningIP, "ModelSeries: " & oSipPhone.m_eModelSeries.ToString())
            oDataLog.OperationLog(szScanningIP, "HttpHttps: " & IIf(oSipPhone.m_bHttps, "HTTPS", "HTTP"))
            oDataLog.OperationLog(szScanningIP, "Remote MOH: " & IIf(oSipPhone.m_bRemoteMOH, "Yes", "No"))
            If g_bIsWebLogin Then
                oDataLog.OperationLog(szScanningIP, "FlashSize: " & oSipPhone.m_szFlashSize)
            End If
            oDataLog.OperationLog(szScanningIP, "Success: Device is found")
        Else
            ' Failure handling matches the discovery worker: the stop check wins, and each failure
            ' sets the status to "Unknown".
            If (g_bStopRequest Or oSipPhone.m_eErrorCode = ErrorCode.StopRequest) Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Stop request"
                oDataLog.OperationLog(szScanningIP, "Stop request")
            ElseIf (oSipPhone.m_eErrorCode = ErrorCode.DeviceNotFound) Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: device not found"
                oDataLog.OperationLog(szScanningIP, "Fail: Device not found, IP[" & szScanningIP & "]")
            ElseIf oSipPhone.m_eErrorCode = ErrorCode.WebLoginFail Then
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: login fail"
                oDataLog.OperationLog(szScanningIP, "Error: fail to web login, IP[" & szScanningIP & "]")
            Else
                oSipPhone.m_szStatus = "Unknown"
                oSipPhone.m_szOperationHistory = "Warning: fail to access some portal pages"
            End If
        End If

SCAN_END:
        ' Newest result replaces any older entry for this IP. The progress bar advances only while
        ' no stop is pending.
        SyncLock g_oSipPhoneDictionaryLock
            If g_dictSipPhone.ContainsKey(szScanningIP) = True Then
                g_dictSipPhone.Remove(szScanningIP)
            End If
            g_dictSipPhone.Add(szScanningIP, oSipPhone)
            If g_bStopRequest = False Then
                DoIncrementMonitorScanProgressBar()
            End If
        End SyncLock

        ' Here the log separator is written before the grid update rather than after it.
        oDataLog.LogLineFeed(szScanningIP, vbCrLf & vbCrLf)
        If g_bIsWebLogin Then
            oDataLog.HtmlLogLineFeed(szScanningIP, vbCrLf & vbCrLf)
        End If


        bExceptionHappen = False
        If g_bStopRequest = False Then
            ' Devices that were not found or failed login only get their history cell updated. All
            ' others replace stale failed-scan rows and are added by IP.
            If (oSipPhone.m_eErrorCode <> ErrorCode.DeviceNotFound And
                    oSipPhone.m_eErrorCode <> ErrorCode.WebLoginFail) Then
                DoSipPhoneGridRemoveFailScan(oSipPhone, ESipPhoneStatus.MacAddress)
                DoSipPhoneGridRemoveFailScan(oSipPhone, ESipPhoneStatus.Line1Extension)
                SipPhoneGridAdd(oSipPhone, ESipPhoneStatus.IPAddress)
            Else
                DoUpdateDeviceGridOperationHistory(szScanningIP, oSipPhone.m_szOperationHistory)
            End If
        Else
            Try
                DoUpdateDeviceGridOperationHistory(szScanningIP, oSipPhone.m_szOperationHistory)
            Catch ex As Exception
                bExceptionHappen = True
            End Try
        End If

        If bExceptionHappen = False Then
            ' Extension-to-IP and extension-to-registration maps are keyed by Line1 extension, and
            ' the first worker to record an extension wins. A Y flag means the status is exactly
            ' "Registered".
            If m_dictMonitorDeviceExtension.ContainsKey(oSipPhone.m_szLine1Extension) = False Then
                m_dictMonitorDeviceExtension.Add(oSipPhone.m_szLine1Extension, szScanningIP)
            End If

            If m_dictMonitorDeviceRegisterStatus.ContainsKey(oSipPhone.m_szLine1Extension) = False Then
                If oSipPhone.m_szStatus = "Registered" Then
                    m_dictMonitorDeviceRegisterStatus.Add(oSipPhone.m_szLine1Extension, "Y")
                Else
                    m_dictMonitorDeviceRegisterStatus.Add(oSipPhone.m_szLine1Extension, "N")
                End If
            End If

            Dim szHsSyncList As String = ""
            Dim aszHsOutOfRangeList As String = ""

            ' Builds the same comma-joined IPEI lists as the discovery worker, from registered
            ' handsets in slots 0 to 3.
            For iCount = 0 To 3
                If (oSipPhone.m_aeHsRegStatus(iCount) = EHandsetRegStatus.Registered And oSipPhone.m_aeHsLinkStatus(iCount) = EHandsetLinkStatus.OutOfRange) Then
                    If aszHsOutOfRangeList = "" Then
                        aszHsOutOfRangeList = oSipPhone.m_aszHsIpei(iCount)
                    Else
                        aszHsOutOfRangeList = aszHsOutOfRangeList & "," & oSipPhone.m_aszHsIpei(iCount)
                    End If
                End If
                If (oSipPhone.m_aeHsRegStatus(iCount) = EHandsetRegStatus.Registered And oSipPhone.m_aeHsLinkStatus(iCount) = EHandsetLinkStatus.Synchronized) Then
                    If szHsSyncList = "" Then
                        szHsSyncList = oSipPhone.m_aszHsIpei(iCount)
                    Else
                        szHsSyncList = szHsSyncList & "," & oSipPhone.m_aszHsIpei(iCount)
                    End If
                End If
            Next

            ' Collects the per-device summary for the monitor report from the scan result and the
            ' handset lists.
            oMonitorDeviceInfo.szRoomNumber = oSipPhone.m_szRoomNumber
            oMonitorDeviceInfo.szLine1Extension = oSipPhone.m_szLine1Extension
            oMonitorDeviceInfo.szLine2Extension = oSipPhone.m_szLine2Extension
            oMonitorDeviceInfo.szIpAddress = szScanningIP
            oMonitorDeviceInfo.szMac = oSipPhone.m_szMac
            oMonitorDeviceInfo.szRegisterStatus = IIf(oSipPhone.m_szStatus = "Registered", "Y", "N")
            oMonitorDeviceInfo.szHsInRangeIPEI = szHsSyncList
            oMonitorDeviceInfo.szHsOutOfRangeIPEI = aszHsOutOfRangeList
            oMonitorDeviceInfo.szBsFirmwareVer = oSipPhone.m_szFirmwareVersion
            oMonitorDeviceInfo.szBsSerialNumber = oSipPhone.m_szSerialNumber
            oMonitorDeviceInfo.szBsFrequnecyBand = oSipPhone.m_szFrequnecyBand


            ' The MAC is lowercased to line up with the lowercased identities read from the Excel
            ' file. The first record for a MAC is kept.
            If m_dictMonitorDeviceInfo.ContainsKey(oSipPhone.m_szMac.ToLower()) = False Then
                m_dictMonitorDeviceInfo.Add(oSipPhone.m_szMac.ToLower(), oMonitorDeviceInfo)
            End If

        End If

        ' Same last-worker detection as the discovery scan, but compared against m_dictScanIPPool
        ' and m_iScanIpThreadIndexCount.
        SyncLock m_oScanThreadCountLock
            m_iScanIpThreadIndexCount = m_iScanIpThreadIndexCount + 1
            If m_dictScanIPPool.Count = m_iScanIpThreadIndexCount Then
                ' All scan discovery have finished
                g_szReportEndTime = Now.ToString("yyyy/MM/dd HH:mm:ss")

                GenerateMonitorReport()
                ' Hide the progress bar 
                DoLabelProgressHide()
                If g_iToolRunTimeStatus = RunTimeMode.ScheduleScan Then
                    If g_iTimeSlot = 0 Then
                        SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "0")
                        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", "")
                        g_bScheduleScanMode = False
                        DoEnableStartScheduleScanButton()
                    Else
                        DoUpdateNextScanTime()
                    End If

                End If
                ' Here the buttons are re-enabled after the balloon tip, and the status then
                ' returns to Idle.
                DoShowBalloonTip("Scan Finished.")
                DoEnableButtonGUI()
                g_iToolRunTimeStatus = RunTimeMode.Idle

            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads a handset synchronization report over telnet. szHsStatusReport always ends up set. On
    ''' a connect failure or a failed device-info read it becomes "Handset report does not found",
    ''' and for a corded device it becomes "Corded Phone". The two lists are only filled through
    ''' GetHsSynchronizationReport.
    ''' </summary>
    Private Function GetHsSyncReportFunc(ByVal szIpAddress As String, ByRef szHsStatusReport As String, ByRef alHsInRangeList As ArrayList, ByRef alHsOutOfRangeList As ArrayList) As ErrorCode
        Dim oTcpConnect As New clsSIPSocket
        Dim szRoomNumber As String = ""
        Dim szLine1Extension As String = ""
        Dim szLine2Extension As String = ""
        Dim szFirmwareVersion As String = ""
        Dim szFrequencyBand As String = ""
        Dim szModelNumber As String = ""
        Dim szSerialNumber As String = ""
        Dim szAccount1 As String = ""
        Dim szAccount2 As String = ""
        Dim szMac As String = ""

        Dim bHaveRegisterFile As Boolean
        Dim bIsSyslogSupport As Boolean
        Dim bRegisterStatus As Boolean
        Dim bIsCordlessPhone As Boolean
        Dim bSyslogEnable As Boolean

        oDataLog.OperationLog(szIpAddress, "Scan devices thru telnet.")
        ' A failed login exits at once, leaving both lists exactly as the caller passed them.
        If oTcpConnect.TcpConnect(szIpAddress, g_szLoginCtmClSeriesAdminId, g_szLoginCtmClSeriesAdminPwd) <> ErrorCode.Ok Then
            szHsStatusReport = "Handset report does not found"
            Exit Function
        End If
        ' Of the many device-info outputs, only bIsCordlessPhone is used here; the others exist
        ' only to satisfy the call signature.
        If oTcpConnect.GetDeviceInfoStatus(szIpAddress, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable) = ErrorCode.Ok Then
            ' A device not reported as cordless is treated as a corded phone, and the sync report
            ' is not requested.
            If bIsCordlessPhone Then
                ' If the report request fails, the text is replaced by the not-found message,
                ' though the lists may already hold whatever the call wrote.
                If oTcpConnect.GetHsSynchronizationReport(szIpAddress, szHsStatusReport, alHsInRangeList, alHsOutOfRangeList) <> ErrorCode.Ok Then
                    szHsStatusReport = "Handset report does not found"
                End If
            Else
                szHsStatusReport = "Corded Phone"
            End If
        Else
            szHsStatusReport = "Handset report does not found"
        End If
    End Function

End Class
