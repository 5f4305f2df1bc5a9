' Runs configuration jobs on many phones in parallel. A public entry method fills a shared address
' pool and starts a coordinator thread. The coordinator starts up to g_iMaxOfCfgThread worker
' threads, joins them all, then re-enables the GUI, sets the run mode to Idle and raises
' g_bDeviceConfigThreadEnd. ConfigPrintLogProc and ImportDeviceCfgProc each take the next address
' by incrementing a shared index under g_oWriteCfgLock and stop when the pool yields an empty
' address. They handle one device at a time through login, edit or push and read-back, then jump
' to one result label, where the outcome goes into the device's clsSipPhone, its grid row and its
' log. Two helpers rewrite a key=value config file over the socket session: they read it, merge
' the new values, write it and verify it, trying up to three times.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports SpreadsheetLight
Imports System.Collections.Generic
Partial Public Class clsCfgThread
    ''' <summary>
    ''' Worker that sets up print logging over a TCP login session. Each pass takes one address,
    ''' edits print_log_settings.cfg unless the device reports small flash, then reads the device
    ''' back and refreshes its record. Every path of a pass ends at WriteCfgEnd, where the socket is
    ''' closed and oRet alone chooses the result text.
    ''' </summary>
    Private Sub ConfigPrintLogProc()
        Dim szIPAddress As String
        Dim oSIPSocket As clsSIPSocket = Nothing
        Dim oSipPhone As clsSipPhone = Nothing
        Do
            ' These strings each have an initializer, so they are reset to empty at the top of
            ' every pass and no text from the previous device reaches UpdateSipInfo.
            Dim szRoomNumber As String = ""
            Dim szLine1Extension As String = ""
            Dim szLine2Extension As String = ""
            Dim szMac As String = ""
            Dim szModelNumber As String = ""
            Dim szFirmwareVersion As String = ""
            Dim szSerialNumber As String = ""
            Dim szFrequencyBand As String = ""
            Dim szStatus As String = ""
            Dim szConfigVer As String = ""
            Dim bHaveRegisterFile As Boolean
            Dim bRegisterStatus As Boolean
            Dim bIsSyslogSupport As Boolean
            Dim bSyslogEnable As Boolean
            Dim bIsCordlessPhone As Boolean

            Dim oRet As ErrorCode
            Dim iWriteCfgTry As Integer
            Dim szAccount1 As String = ""
            Dim szAccount2 As String = ""
            Dim szSyslogStatus As String = ""
            Dim szMessage As String = ""
            Dim szDeviceFlashSize As String = ""
            ' A new socket object is made for each device, and WriteCfgEnd closes it before the
            ' next pass creates another.
            oSIPSocket = New clsSIPSocket
            ' The increment and the pool read happen under one lock, so two workers sharing
            ' m_iConfigPrintLogThreadIndex never take the same index.
            SyncLock g_oWriteCfgLock
                m_iConfigPrintLogThreadIndex += 1
                szIPAddress = GetIpWrtieCfgFromPool(m_iConfigPrintLogThreadIndex)
            End SyncLock
            ' An empty address means the pool is used up and the worker returns, so the Loop While
            ' test at the bottom is only reached with a non-empty address.
            If szIPAddress = "" Then
                Exit Sub
            End If
            ' This record is the one whose operation history and grid row are updated for every
            ' outcome below.
            oSipPhone = g_dictSipPhone.Item(szIPAddress)

            oDataLog.OpenLog(szIPAddress, oSipPhone.m_szMac, oSipPhone.m_szLine1Extension, oSipPhone.m_szLine2Extension, oSipPhone.m_szStatus, "Config Print Log", False)
            ' The stop flag is checked once per device, before login. A stop raised later lets the
            ' current device run to its end.
            If g_bStopRequest Then
                oRet = ErrorCode.StopRequest
                oDataLog.OperationLog(szIPAddress, "Operation stop request ....")
            Else
                'Login here
                For iWriteCfgTry = 0 To 5
                    ' Up to six connect attempts use the CTM/CL admin credentials. After each
                    ' failure the socket is closed and the thread waits 500 ms, so an unreachable
                    ' device takes at least about 3 s before it is given up.
                    oRet = oSIPSocket.TcpConnect(szIPAddress, g_szLoginCtmClSeriesAdminId, g_szLoginCtmClSeriesAdminPwd)
                    If oRet = ErrorCode.Ok Then
                        Exit For
                    End If
                    oSIPSocket.TcpClose()
                    Thread.Sleep(500)
                    Application.DoEvents()
                Next iWriteCfgTry
                If oRet = ErrorCode.Ok Then
                    If szStatus = "Unknown" Then
                        szStatus = "Ready"
                    End If
                    oDataLog.OperationLog(szIPAddress, "Telnet success ....")
                    ' A failure here ends the device with the code from GoToDeviceConfigDirectory.
                    ' It shows as "Write config fail" unless it is one of the codes named at the
                    ' end.
                    oRet = oSIPSocket.GoToDeviceConfigDirectory(szIPAddress)
                    If oRet <> ErrorCode.Ok Then
                        GoTo WriteCfgEnd
                    End If
                    oDataLog.OperationLog(szIPAddress, "Go to deivce config file path success ....")
                Else
                    ' "Unknown" is set for a failed login but never reaches UpdateSipInfo, which
                    ' is only called when oRet is Ok.
                    szStatus = "Unknown"
                    GoTo WriteCfgEnd
                End If
                ' Flash size picks the branch. The value ".small", compared case-insensitively,
                ' yields SyslogFeatureNotSupport, shown as "Device SysLog not enabled". Any other
                ' value goes on to the edit. A failed size read skips both and ends with its own
                ' code.
                oRet = oSIPSocket.GetDeviceFlashSize(szIPAddress, szDeviceFlashSize)
                If oRet = ErrorCode.Ok Then
                    If szDeviceFlashSize.ToLower = ".small" Then
                        oDataLog.OperationLog(szIPAddress, "The device is small flash size. It does not support for SysLog feature.")
                        oRet = ErrorCode.SyslogFeatureNotSupport
                    Else
                        ' The row is updated before the edit, so the grid shows progress while the
                        ' file is rewritten.
                        oSipPhone.m_szOperationHistory = "Editing print log settings config..."
                        Call EditGridItemFunc(oSipPhone)
                        oDataLog.OperationLog(szIPAddress, "Config << print_log_settings.cfg >>")
                        ' Every pair in g_dictPrintLogFieldToParams is merged into the file in one
                        ' read-write-verify cycle, and szMessage carries the reason when it fails.
                        oRet = EditCfgContentMultipleParam(oSIPSocket, szIPAddress, "print_log_settings.cfg", g_dictPrintLogFieldToParams, szMessage)
                        If oRet = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIPAddress, "Edit parameter success ....")
                        Else
                            oDataLog.OperationLog(szIPAddress, "Error: " & szMessage)
                            GoTo WriteCfgEnd
                        End If
                        oDataLog.OperationLog(szIPAddress, "Create file ....")
                        ' After the edit, a file named BoaUpdateLoggingDebugReq is created under
                        ' tmp/ in the same session. A failure ends the device with the code from
                        ' CreateNewLinuxFile.
                        oRet = oSIPSocket.CreateNewLinuxFile(szIPAddress, "tmp/", "BoaUpdateLoggingDebugReq")
                        If oRet = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIPAddress, "Create file success ....")
                        Else
                            oDataLog.OperationLog(szIPAddress, "Create file fail ....")
                            GoTo WriteCfgEnd
                        End If
                        ' The result of WaitTimeOutFunc(10) is not looked at here, so the
                        ' read-back follows whatever it returns.
                        myForm.WaitTimeOutFunc(10)
                        ' There is a single read-back attempt. If it fails, the status texts stay
                        ' empty and the device ends with that code as "Write config fail".
                        oRet = oSIPSocket.GetDeviceInfoStatus(szIPAddress, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2, bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
                        If oRet = ErrorCode.Ok Then
                            ' A present register file with registration on gives "Registered", a
                            ' present file with registration off gives "Unregistered", and no
                            ' register file gives "Ready".
                            If bHaveRegisterFile = True Then
                                If bRegisterStatus = True Then
                                    szStatus = "Registered"
                                Else
                                    szStatus = "Unregistered"
                                End If
                            Else
                                szStatus = "Ready"
                            End If
                            ' The syslog column is set from the syslog flags: supported and enabled
                            ' gives "Enabled", supported only gives "Disabled", otherwise "Not
                            ' Supported".
                            If bIsSyslogSupport = True Then
                                If bSyslogEnable = True Then
                                    szSyslogStatus = "Enabled"
                                Else
                                    szSyslogStatus = "Disabled"
                                End If
                            Else
                                szSyslogStatus = "Not Supported"
                            End If
                        End If
                    End If
                End If
            End If
WriteCfgEnd:
            ' Every path reaches this close, including a failed login, whose attempts were each
            ' closed already.
            oSIPSocket.TcpClose()
            ' Only a device that was read back gets its record refreshed; the config version,
            ' which is not read here, stays as it was.
            If oRet = ErrorCode.Ok Then
                myForm.UpdateSipInfo(szIPAddress, szRoomNumber, szLine1Extension, szLine2Extension, szStatus, szFirmwareVersion, szSerialNumber, szFrequencyBand, szModelNumber, oSipPhone.m_szCfgVer, szSyslogStatus)
                oSipPhone.m_szOperationHistory = "Write config Success"
                EditGridItemFunc(oSipPhone)
                oDataLog.OperationLog(szIPAddress, "Write config Success")
            Else
                ' Each named code gets its own history text. Any other code, such as a failed
                ' connect, edit, file creation or read-back, gives "Write config fail".
                If oRet = ErrorCode.StopRequest Then
                    oSipPhone.m_szOperationHistory = "Stop request"
                    EditGridItemFunc(oSipPhone)
                    oDataLog.OperationLog(szIPAddress, "Stop request")
                ElseIf oRet = ErrorCode.DeviceNotFound Then
                    oSipPhone.m_szOperationHistory = "Warning: device not found"
                    EditGridItemFunc(oSipPhone)
                ElseIf oRet = ErrorCode.SyslogFeatureNotSupport Then
                    oSipPhone.m_szOperationHistory = "Device SysLog not enabled"
                    EditGridItemFunc(oSipPhone)
                Else
                    oSipPhone.m_szOperationHistory = "Write config fail"
                    EditGridItemFunc(oSipPhone)
                End If
                ' Every failure, whatever its grid text, is logged with the ErrorCode name in
                ' brackets.
                oDataLog.OperationLog(szIPAddress, "Config cfg fail, Error: [" & oRet.ToString & "]")
            End If
            ' Two blank lines separate this run from the next one in the device's log.
            oDataLog.LogLineFeed(szIPAddress, vbCrLf & vbCrLf)
        Loop While szIPAddress <> ""
    End Sub

    ''' <summary>
    ''' Prepares an edit run: resets the edit index to -1, fills the shared pool from the given
    ''' addresses, clears the end flag and sets the status text. It then starts the coordinator on a
    ''' background thread and returns at once.
    ''' </summary>
    Public Sub EditCfgParamInDevice(ByVal aszIPAddress() As String)
        m_iEditCfgParamThreadIndex = -1
        InitWriteCfgIPPool(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        myForm.objStripStatusLabel.Text = "Edit config files ... please wait"
        Dim oStartWriteCfgThread As Thread = New Thread(AddressOf StartEditCfgParamProc)
        ' As a background thread, the coordinator does not keep the process alive if the
        ' application exits while it runs.
        oStartWriteCfgThread.IsBackground = True
        oStartWriteCfgThread.Start()
    End Sub
    ''' <summary>
    ''' Coordinator for an edit run. It shows the queued addresses, starts the workers, waits for
    ''' all of them and then reports the end of the run.
    ''' </summary>
    Private Sub StartEditCfgParamProc()
        Dim i As Integer
        Dim iThreadCount As Integer
        Dim szTempIpPool() As String = Nothing
        ' The pool is read by index 0 to Count-1, and the array grows by one slot per entry so
        ' ShowDeviceQueue gets the addresses in pool order.
        For i = 0 To m_dictWriteCfgIPPool.Count - 1
            ReDim Preserve szTempIpPool(i)
            szTempIpPool(i) = m_dictWriteCfgIPPool.Item(i)
        Next i

        ShowDeviceQueue(szTempIpPool)

        Dim writeCfgThrd() As Thread
        ' The worker count is the smaller of the pool size and g_iMaxOfCfgThread. For example, 25
        ' addresses with a limit of 8 start 8 workers, which share the 25 addresses through the
        ' index counter. An empty pool gives a zero-length array, so no worker starts and the
        ' message appears at once.
        If m_dictWriteCfgIPPool.Count >= g_iMaxOfCfgThread Then
            iThreadCount = g_iMaxOfCfgThread
        Else
            iThreadCount = m_dictWriteCfgIPPool.Count
        End If
        ReDim writeCfgThrd(iThreadCount - 1)
        For i = 0 To iThreadCount - 1
            writeCfgThrd(i) = New Thread(AddressOf EditDeviceCfgParamProc)
            ' Each worker is named by its position, 0 to count-1.
            writeCfgThrd(i).Name = i.ToString
            writeCfgThrd(i).IsBackground = True
            writeCfgThrd(i).Start()
        Next i
        ' Join waits on each worker in turn, so the finishing steps below run only after every
        ' worker has left its loop.
        For i = 0 To iThreadCount - 1
            writeCfgThrd(i).Join()
        Next i
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        ' Set last, so anything waiting on it already sees g_iToolRunTimeStatus as Idle.
        g_bDeviceConfigThreadEnd = True
    End Sub

    Private Sub EditDeviceCfgParamProc()

    End Sub
    ''' <summary>
    ''' Reads a config file over the socket session, parses it into key/value pairs, overlays every
    ''' pair from dictUserFieldToParams, and rebuilds the text. It then writes and verifies the
    ''' result, returning the last ErrorCode, with szError set by the cat, write or verify step.
    ''' </summary>
    Private Function EditCfgContentMultipleParam(ByVal oSIPSocket As clsSIPSocket, ByVal szIpAddress As String, ByVal szDeviceCfgName As String, dictUserFieldToParams As Dictionary(Of String, String), ByRef szError As String) As ErrorCode
        Dim szCatMessage As String = ""
        Dim szConfigureContent As String = ""
        Dim szSplitString() As String = Nothing
        Dim dictDeviceCfgParams As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim oRet As ErrorCode

        ' If the cat fails, nothing is written, and szError gets a fixed text in place of any
        ' detail.
        oRet = oSIPSocket.CatFileContentFunc(szIpAddress, szDeviceCfgName, szCatMessage)
        If oRet = ErrorCode.Ok Then
            If szCatMessage <> "" Then
                Dim i As Integer
                Dim szTempString As String
                Dim szKeyCandidate() As String
                ' Carriage returns are removed, so files with CRLF and with LF line ends split the
                ' same way.
                szCatMessage = szCatMessage.Replace(vbCr, "")
                szSplitString = szCatMessage.Split(CChar(vbLf))
                ' Only pieces 1 to Length-2 are parsed, so the first line and the last piece are
                ' dropped and not written back. For example, "L0\nA=1\nB=\"x\"\n" splits into four
                ' pieces; the loop reads A=1 and B="x", while L0 and the empty tail are left out.
                For i = 1 To szSplitString.Length - 2
                    ' The line splits at its first "=" only, so a value may hold "=". A line
                    ' with no "=" makes index 1 throw.
                    szKeyCandidate = szSplitString(i).Split({"="c}, 2)
                    ' Spaces are removed from the key but not from the value, so " A = 1" becomes
                    ' key "A" with value " 1". A second line with the same key makes Add throw.
                    dictDeviceCfgParams.Add(szKeyCandidate(0).Replace(" ", ""), szKeyCandidate(1))
                Next i
                ' Each user key either replaces an existing value or is added as new. Quoting
                ' follows the old value: an old value "abc" in quotes with new value x gives x in
                ' quotes, while old abc gives plain x. A value that is a single quote mark counts
                ' as quoted, since both tests find it at position 1.
                For Each szKey As String In dictUserFieldToParams.Keys
                    If dictDeviceCfgParams.ContainsKey(szKey) Then
                        szTempString = dictDeviceCfgParams.Item(szKey)
                        dictDeviceCfgParams.Remove(szKey)
                        If InStr(szTempString, """") = 1 And InStrRev(szTempString, """") = szTempString.Length Then
                            dictDeviceCfgParams.Add(szKey, """" & dictUserFieldToParams.Item(szKey) & """")
                            oDataLog.OperationLog(szIpAddress, "ATE change field:  " & szKey & "=""" & dictUserFieldToParams.Item(szKey) & """")
                        Else
                            dictDeviceCfgParams.Add(szKey, dictUserFieldToParams.Item(szKey))
                            oDataLog.OperationLog(szIpAddress, "ATE change field:  " & szKey & "=" & dictUserFieldToParams.Item(szKey))
                        End If
                    Else
                        ' Keys not already in the file are written without quotes.
                        dictDeviceCfgParams.Add(szKey, dictUserFieldToParams.Item(szKey))
                        oDataLog.OperationLog(szIpAddress, "ATE add new field:  " & szKey & "=" & dictUserFieldToParams.Item(szKey))
                    End If
                Next
            Else
                ' For an empty file the file is written from the new values alone.
                For Each szKey As String In dictUserFieldToParams.Keys
                    dictDeviceCfgParams.Add(szKey, dictUserFieldToParams.Item(szKey))
                Next
            End If
            ' The text is rebuilt in the dictionary's enumeration order as key=value lines, each
            ' ending in LF, including the last one. User values go in exactly as given.
            For Each szKey As String In dictDeviceCfgParams.Keys
                szConfigureContent &= szKey & "=" & dictDeviceCfgParams.Item(szKey) & vbLf
            Next

            Dim iWriteCfgTry As Integer
            ' Up to three write-and-verify rounds. A failed write becomes TcpCatWriteStringFail
            ' and the loop goes on; a failed verify keeps VerifyCfgFunc's code. After the third
            ' failure, that last code is returned.
            For iWriteCfgTry = 1 To 3
                If iWriteCfgTry = 1 Then
                    oDataLog.OperationLog(szIpAddress, "Write and verify cfg ...")
                Else
                    oDataLog.OperationLog(szIpAddress, "Re-write and verify cfg ...")
                End If
                oRet = oSIPSocket.CatWriteInLinux(szIpAddress, szDeviceCfgName, szConfigureContent, szError)
                If oRet = ErrorCode.Ok Then
                    oRet = VerifyCfgFunc(oSIPSocket, szIpAddress, szDeviceCfgName, szConfigureContent, szError)
                    If oRet <> ErrorCode.Ok Then
                        Continue For
                    End If
                    oDataLog.OperationLog(szIpAddress, "Write cfg to device success")
                    Exit For
                Else
                    oRet = ErrorCode.TcpCatWriteStringFail
                End If
            Next iWriteCfgTry
            EditCfgContentMultipleParam = oRet
        Else
            EditCfgContentMultipleParam = oRet
            szError = "Cat device cfg file error."
        End If
    End Function
    ''' <summary>
    ''' Single-field form of the edit. It keeps the file's lines in their order, rewrites the lines
    ''' holding the field, and appends the field if no line holds it. Write, verify and retry work
    ''' as in EditCfgContentMultipleParam.
    ''' </summary>
    Private Function EditCfgContentParam(ByVal oSIPSocket As clsSIPSocket, ByVal szIpAddress As String, ByVal szDeviceCfgName As String, ByVal szCfgFieldName As String, ByVal szParam As String, ByRef szError As String) As ErrorCode
        Dim szCatMessage As String = ""
        Dim szConfigureContent As String = ""
        Dim szSplitString() As String = Nothing
        Dim szCfgField() As String = Nothing
        Dim i As Integer
        Dim bFieldFound As Boolean = False
        Dim oRet As ErrorCode
        oRet = oSIPSocket.CatFileContentFunc(szIpAddress, szDeviceCfgName, szCatMessage)
        If oRet = ErrorCode.Ok Then
            If szCatMessage <> "" Then
                szCatMessage = szCatMessage.Replace(vbCr, "")
                szSplitString = szCatMessage.Split(CChar(vbLf))
                ' As in the multi-field form, the first line and the last split piece are not
                ' copied into the new content.
                For i = 1 To szSplitString.Length - 2
                    ' The match is a plain substring test for the field name followed by "=".
                    ' Every line containing that text anywhere is replaced by the new pair; for
                    ' example, with field "id", a line "sid=5" also matches.
                    If InStr(szSplitString(i), szCfgFieldName & "=") > 0 Then
                        szCfgField = szSplitString(i).Split({"="c}, 2)
                        ' Quoting follows the old value, all that follows the first "=".
                        If InStr(szCfgField(1), """") = 1 And InStrRev(szCfgField(1), """") = szCfgField(1).Length Then
                            szConfigureContent &= szCfgFieldName & "=""" & szParam & """" & vbLf
                            oDataLog.OperationLog(szIpAddress, "ATE change field:  " & szCfgFieldName & "=""" & szParam & """")
                        Else
                            szConfigureContent &= szCfgFieldName & "=" & szParam & vbLf
                            oDataLog.OperationLog(szIpAddress, "ATE change field:  " & szCfgFieldName & "=" & szParam)
                        End If
                        bFieldFound = True
                    Else
                        ' Lines that do not match are copied unchanged, including lines without
                        ' "=".
                        szConfigureContent &= szSplitString(i) & vbLf
                        oDataLog.OperationLog(szIpAddress, "ATE keep field:  " & szSplitString(i))
                    End If
                Next i
                ' A field missing from the file is appended at the end without quotes.
                If bFieldFound = False Then
                    szConfigureContent &= szCfgFieldName & "=" & szParam & vbLf
                    oDataLog.OperationLog(szIpAddress, "ATE add new field:  " & szCfgFieldName & "=" & szParam)
                End If
            Else
                ' An empty file is replaced by the single new line.
                szConfigureContent = szCfgFieldName & "=" & szParam & vbLf
            End If
            Dim iWriteCfgTry As Integer
            For iWriteCfgTry = 1 To 3
                If iWriteCfgTry = 1 Then
                    oDataLog.OperationLog(szIpAddress, "Write and verify cfg ...")
                Else
                    oDataLog.OperationLog(szIpAddress, "Re-write and verify cfg ...")
                End If
                oRet = oSIPSocket.CatWriteInLinux(szIpAddress, szDeviceCfgName, szConfigureContent, szError)
                If oRet = ErrorCode.Ok Then
                    oRet = VerifyCfgFunc(oSIPSocket, szIpAddress, szDeviceCfgName, szConfigureContent, szError)
                    If oRet <> ErrorCode.Ok Then
                        Continue For
                    End If
                    oDataLog.OperationLog(szIpAddress, "Write cfg to device success")
                    Exit For
                Else
                    oRet = ErrorCode.TcpCatWriteStringFail
                End If
            Next iWriteCfgTry
            EditCfgContentParam = oRet
        Else
            EditCfgContentParam = oRet
            szError = "Cat device cfg file error."
        End If
    End Function

    ''' <summary>
    ''' Prepares an import run the same way as EditCfgParamInDevice, using m_iWriteCfgThreadIndex
    ''' and the ImportDeviceCfgProc workers.
    ''' </summary>
    Public Sub ImportSingleCfgToDevice(ByVal aszIPAddress() As String)
        ' Reset to -1, so the first increment in ImportDeviceCfgProc yields index 0, the first
        ' address in the pool.
        m_iWriteCfgThreadIndex = -1
        InitWriteCfgIPPool(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        myForm.objStripStatusLabel.Text = "Pushing config file..."
        Dim oStartWriteCfgThread As Thread = New Thread(AddressOf StartImportSingleCfgProc)
        oStartWriteCfgThread.IsBackground = True
        oStartWriteCfgThread.Start()
    End Sub
    ''' <summary>
    ''' Same coordinator steps as StartEditCfgParamProc, but each worker runs ImportDeviceCfgProc.
    ''' </summary>
    Private Sub StartImportSingleCfgProc()
        Dim i As Integer
        Dim iThreadCount As Integer
        Dim szTempIpPool() As String = Nothing
        For i = 0 To m_dictWriteCfgIPPool.Count - 1
            ReDim Preserve szTempIpPool(i)
            szTempIpPool(i) = m_dictWriteCfgIPPool.Item(i)
        Next i

        ShowDeviceQueue(szTempIpPool)

        Dim writeCfgThrd() As Thread
        If m_dictWriteCfgIPPool.Count >= g_iMaxOfCfgThread Then
            iThreadCount = g_iMaxOfCfgThread
        Else
            iThreadCount = m_dictWriteCfgIPPool.Count
        End If
        ReDim writeCfgThrd(iThreadCount - 1)
        For i = 0 To iThreadCount - 1
            writeCfgThrd(i) = New Thread(AddressOf ImportDeviceCfgProc)
            writeCfgThrd(i).Name = i.ToString
            writeCfgThrd(i).IsBackground = True
            writeCfgThrd(i).Start()
        Next i
        For i = 0 To iThreadCount - 1
            writeCfgThrd(i).Join()
        Next i
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True
    End Sub

    ''' <summary>
    ''' Worker that pushes the golden LS-series config through the web portal. For each device it
    ''' pings, logs in, checks the MAC, pushes, waits for the device to answer pings again, then
    ''' logs in and reads it back. Every path except a failed first ping ends at ConfigHistoryDone,
    ''' where oRet decides what is stored and shown.
    ''' </summary>
    Private Sub ImportDeviceCfgProc()
        Dim szIPAddress As String
        Dim oSIPSocket As clsSIPSocket = New clsSIPSocket
        ' The socket object serves every device this worker handles. oSipPhone is replaced per
        ' device with the record from g_dictSipPhone.
        Dim oSipPhone As clsSipPhone = New clsSipPhone
        Dim oRet As ErrorCode
        Dim szMessage As String

        Dim szSerialNumber As String
        Dim szFrequencyBand As String
        Dim szFirmwareVersion As String
        Dim szCfgVer As String
        Dim szMac As String = ""
        Dim szModelNumber As String
        Dim szLine1ExtensionRead As String
        Dim szLine2ExtensionRead As String
        Dim bRegisterStatus As Boolean
        Dim bIsSyslogSupport As Boolean
        Dim bSyslogEnable As Boolean
        Dim bHaveRegisterFile As Boolean
        Dim szSyslogStatus As String = ""
        Dim szRoomNumber As String = ""
        Dim bHaveLoadHtmlCgiUrl As Boolean = False
        Dim szKeyFileThatHasBeenWriteIn As String = ""
        Dim bNoNeedConfig As Boolean = False
        Dim oCookieCollection As CookieContainer = Nothing
        Dim tLoginInfo As LoginInfo = Nothing

        Do
            ' All per-device values are cleared at the top of each pass. A failed read therefore
            ' leaves empty values rather than the previous device's, and each device starts with
            ' no cookie container or login info.
            szFirmwareVersion = ""
            szSerialNumber = ""
            szFrequencyBand = ""
            szMessage = ""
            szRoomNumber = ""
            szCfgVer = ""
            szModelNumber = ""
            szLine1ExtensionRead = ""
            szLine2ExtensionRead = ""
            bHaveRegisterFile = False
            bRegisterStatus = False
            bIsSyslogSupport = False
            bSyslogEnable = False
            szSyslogStatus = ""
            szMac = ""
            bHaveLoadHtmlCgiUrl = False
            szKeyFileThatHasBeenWriteIn = ""
            bNoNeedConfig = False
            oCookieCollection = Nothing
            tLoginInfo = Nothing

            SyncLock g_oWriteCfgLock
                m_iWriteCfgThreadIndex += 1
                szIPAddress = GetIpWrtieCfgFromPool(m_iWriteCfgThreadIndex)
            End SyncLock
            If szIPAddress = "" Then
                ' An empty address ends the worker. Exit Do leaves without running the result
                ' block.
                Exit Do
            End If
            ' Addresses with no phone record are skipped without any log or grid update.
            If g_dictSipPhone.ContainsKey(szIPAddress) = False Then
                Continue Do
            End If
            oSipPhone = g_dictSipPhone.Item(szIPAddress)


            oDataLog.OpenLog(szIPAddress, oSipPhone.m_szMac, oSipPhone.m_szLine1Extension, oSipPhone.m_szLine2Extension, oSipPhone.m_szStatus, "Import cfg", False)
            If g_bStopRequest Then
                oRet = ErrorCode.StopRequest
                oDataLog.OperationLog(szIPAddress, "Stop request ....")
            Else
                ' A failed first ping marks the row "Warning: device not found" and moves to the
                ' next address. Continue Do skips ConfigHistoryDone, so that device gets no socket
                ' close, no result log line and no line feed.
                oRet = oSIPSocket.PingFunction(szIPAddress, g_iPingMillisecondsTimeout)
                If oRet <> ErrorCode.Ok Then
                    oDataLog.OperationLog(szIPAddress, "Device PING fail.")
                    DoUpdateDeviceGridOperationHistory(szIPAddress, "Warning: device not found")
                    Continue Do
                End If
                DoUpdateDeviceGridOperationHistory(szIPAddress, "Login device...")
                For iLoginTry As Integer = 0 To 1
                    ' Credentials come from GetPasswordFunc for the record's model series, and
                    ' oCookieCollection is passed to every later web call of this device.
                    tLoginInfo = oSIPSocket.GetPasswordFunc(oSipPhone.m_eModelSeries)
                    If iLoginTry > 0 Then
                        oDataLog.OperationLog(szIPAddress, "Web login need retry ... #" & CStr(iLoginTry))
                    End If
                    If iLoginTry > 0 Then
                        oDataLog.HtmlLog(szIPAddress, "Web login need retry ... #" & CStr(iLoginTry))
                    End If
                    oRet = g_oFirmwareThread.LoginWebPortalHttpFunc(szIPAddress, tLoginInfo.szUsername, tLoginInfo.szPwd, tLoginInfo.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, oCookieCollection, szMessage)
                    If oRet = ErrorCode.Ok Then
                        Exit For
                    End If
                Next iLoginTry
                If oRet = ErrorCode.Ok Then
                    oDataLog.OperationLog(szIPAddress, "Login web portal success")
                Else
                    oDataLog.OperationLog(szIPAddress, "Web login error." & vbCrLf & szMessage)
                    GoTo ConfigHistoryDone
                End If
                ' A CTM/CL device takes no LS config file: it jumps out with oRet still Ok. It is
                ' reported as "Done", and its record keeps the values that it had.
                If oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
                    bNoNeedConfig = True
                    oSipPhone.m_szOperationHistory = "No need to configure..."
                    Call EditGridItemFunc(oSipPhone)
                    GoTo ConfigHistoryDone
                End If
                ' Up to g_iWebRequestReTry + 1 attempts. If all fail, the push block is skipped
                ' and the device ends with that code as "Push config file fail".
                For iWebRequestTry As Integer = 0 To g_iWebRequestReTry
                    oRet = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIPAddress, tLoginInfo.szUsername, tLoginInfo.szPwd, oSipPhone.m_bHttps, oCookieCollection, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szMessage)
                    If oRet = ErrorCode.Ok Then
                        Exit For
                    End If
                Next iWebRequestTry
                If oRet = ErrorCode.Ok Then
                    'in the case power cycle late change ip, and those device already finished configure
                    If oSipPhone.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
                        oDataLog.OperationLog(szIPAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                        oDataLog.OperationLog(szIPAddress, "Expect : " & szIPAddress & " map to " & oSipPhone.m_szMac.ToLower)
                        oDataLog.OperationLog(szIPAddress, "Current: " & szIPAddress & " map to " & szMac.Replace(":", "").ToLower)
                        oRet = ErrorCode.DeviceNotFound
                        GoTo ConfigHistoryDone
                    End If

                    oSipPhone.m_szOperationHistory = "Pushing config file..."
                    Call EditGridItemFunc(oSipPhone)
                    ' The push sends files from g_szGoldenLsSeriesCfgFolderPath using this
                    ' session's cookies. Any failure code, such as
                    ' CannotSaveBaseSettingsCallInProgress, goes straight to the result block with
                    ' its own history text.
                    oRet = g_oFirmwareThread.LsSeriesHttpWebPushCfgFile(szIPAddress, g_szGoldenLsSeriesCfgFolderPath, tLoginInfo.szUsername, tLoginInfo.szPwd, oSipPhone.m_bHttps, oCookieCollection, szKeyFileThatHasBeenWriteIn, szMessage)

                    If oRet <> ErrorCode.Ok Then
                        GoTo ConfigHistoryDone
                    End If
                    ' Here the result of the wait is checked, and any non-Ok result ends the
                    ' device before the ping checks.
                    oRet = myForm.WaitTimeOutFunc(10)
                    If oRet <> ErrorCode.Ok Then
                        GoTo ConfigHistoryDone
                    End If
                    Dim iPingTry As Integer
                    ' Up to 16 rounds. A round counts only when two pings 1 s apart both answer;
                    ' otherwise the thread waits 5 s. Giving up therefore takes at least 80 s plus
                    ' ping timeouts. A StopRequest from either ping ends the device at once.
                    For iPingTry = 0 To 15
                        oRet = oSIPSocket.PingFunction(szIPAddress, g_iPingMillisecondsTimeout)
                        If oRet = ErrorCode.StopRequest Then
                            GoTo ConfigHistoryDone
                        End If
                        If oRet = ErrorCode.Ok Then
                            oDataLog.OperationLog(szIPAddress, "Ping count = " & CStr(iPingTry))
                            Thread.Sleep(1000)
                            oRet = oSIPSocket.PingFunction(szIPAddress, g_iPingMillisecondsTimeout)
                            If oRet = ErrorCode.StopRequest Then
                                GoTo ConfigHistoryDone
                            End If
                            If oRet = ErrorCode.Ok Then
                                oDataLog.OperationLog(szIPAddress, "Ping2 count = " & CStr(iPingTry))
                                oDataLog.OperationLog(szIPAddress, "Device is found")
                                Exit For
                            End If
                        End If
                        Thread.Sleep(5000)
                    Next iPingTry

                    If oRet <> ErrorCode.Ok Then
                        oRet = ErrorCode.DeviceNotFound
                        GoTo ConfigHistoryDone
                    End If
                    ' After the device answers again, it is logged into anew with up to three
                    ' attempts, and the stop flag is checked before each one.
                    For iLoginTry As Integer = 0 To 2
                        If g_bStopRequest Then
                            oRet = ErrorCode.StopRequest
                            GoTo ConfigHistoryDone
                        End If
                        If iLoginTry > 0 Then
                            oDataLog.OperationLog(szIPAddress, "Web login need retry ... #" & CStr(iLoginTry))
                        End If
                        If iLoginTry > 0 Then
                            oDataLog.HtmlLog(szIPAddress, "Web login need retry ... #" & CStr(iLoginTry))
                        End If
                        oRet = g_oFirmwareThread.LoginWebPortalHttpFunc(szIPAddress, tLoginInfo.szUsername, tLoginInfo.szPwd, tLoginInfo.eModelSeries, oSipPhone.m_bHttps, bHaveLoadHtmlCgiUrl, oCookieCollection, szMessage)
                        If oRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next iLoginTry
                    If oRet <> ErrorCode.Ok Then
                        oDataLog.OperationLog(szIPAddress, "Web login error." & vbCrLf & szMessage)
                        GoTo ConfigHistoryDone
                    End If
                    ' The firmware page is read again after the push; the szCfgVer from this read
                    ' is what gets stored in the record.
                    For iWebRequestTry As Integer = 0 To g_iWebRequestReTry
                        If g_bStopRequest Then
                            oRet = ErrorCode.StopRequest
                            GoTo ConfigHistoryDone
                        End If
                        If iWebRequestTry > 0 Then
                            oDataLog.OperationLog(szIPAddress, "Web get firmware version need retry ... #" & CStr(iWebRequestTry))
                        End If
                        If iWebRequestTry > 0 Then
                            oDataLog.HtmlLog(szIPAddress, "Web get firmware version need retry ... #" & CStr(iWebRequestTry))
                        End If
                        oRet = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szIPAddress, tLoginInfo.szUsername, tLoginInfo.szPwd, oSipPhone.m_bHttps, oCookieCollection, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szMessage)
                        If oRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next iWebRequestTry
                    ' An empty firmware version is treated as a failed read whatever oRet says.
                    If szFirmwareVersion = "" Then
                        oRet = ErrorCode.WebFirmwareVersionNotFound
                        GoTo ConfigHistoryDone
                    End If
                    ' The MAC check is repeated after the push, and an empty MAC is an error of
                    ' its own, WebMacAddressNotFound.
                    If szMac <> "" Then
                        If oSipPhone.m_szMac.ToLower <> szMac.Replace(":", "").ToLower Then
                            oDataLog.OperationLog(szIPAddress, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
                            oDataLog.OperationLog(szIPAddress, "Expect : " & szIPAddress & " map to " & oSipPhone.m_szMac.ToLower)
                            oDataLog.OperationLog(szIPAddress, "Current: " & szIPAddress & " map to " & szMac.Replace(":", "").ToLower)
                            oRet = ErrorCode.DeviceNotFound
                            GoTo ConfigHistoryDone
                        End If
                    Else
                        oRet = ErrorCode.WebMacAddressNotFound
                        GoTo ConfigHistoryDone
                    End If
                    ' A stop request leaves this loop with StopRequest, which then falls through
                    ' to ConfigHistoryDone like any other failure.
                    For iWebRequestTry As Integer = 0 To g_iWebRequestReTry
                        If g_bStopRequest Then
                            oRet = ErrorCode.StopRequest
                            Exit For
                        End If
                        If iWebRequestTry > 0 Then
                            oDataLog.HtmlLog(szIPAddress, "Get phone information need retry ... #" & CStr(iWebRequestTry))
                        End If
                        oRet = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szIPAddress, tLoginInfo.szUsername, tLoginInfo.szPwd, oSipPhone.m_bHttps, oCookieCollection, szRoomNumber, szLine1ExtensionRead, szLine2ExtensionRead, bRegisterStatus, bSyslogEnable, szMessage)
                        ' Both flags are set True on every attempt whatever the result, so a
                        ' pushed device is recorded as Registered or Unregistered and with syslog
                        ' Enabled or Disabled.
                        bHaveRegisterFile = True
                        bIsSyslogSupport = True
                        If oRet = ErrorCode.Ok Then
                            Exit For
                        End If
                    Next iWebRequestTry
                End If
            End If
ConfigHistoryDone:
            oSIPSocket.TcpClose()
            ' Only on success, and only when a file was pushed, are the read-back values copied
            ' into the phone record.
            If oRet = ErrorCode.Ok Then
                If bNoNeedConfig Then
                    oSipPhone.m_szOperationHistory = "Done"
                    ' The timestamp is day, abbreviated month name, four-digit year and 24-hour
                    ' time, formatted with the oCIintl culture. It is set only on these success
                    ' paths.
                    oSipPhone.m_szTimeStamp = Now.ToString("dd/MMM/yyyy HH:mm:ss", oCIintl)
                    Call EditGridItemFunc(oSipPhone)
                Else
                    ' The values stored here come from the post-push reads, not from the first
                    ' firmware read.
                    oSipPhone.m_szCfgVer = szCfgVer
                    oSipPhone.m_szRoomNumber = szRoomNumber
                    oSipPhone.m_szLine1Extension = szLine1ExtensionRead
                    oSipPhone.m_szLine2Extension = szLine2ExtensionRead
                    If bHaveRegisterFile Then
                        If bRegisterStatus Then
                            oSipPhone.m_szStatus = "Registered"
                        Else
                            oSipPhone.m_szStatus = "Unregistered"
                        End If
                    Else
                        oSipPhone.m_szStatus = "Ready"
                    End If

                    If bIsSyslogSupport = True Then
                        If bSyslogEnable Then
                            szSyslogStatus = "Enabled"
                        Else
                            szSyslogStatus = "Disabled"
                        End If
                    Else
                        szSyslogStatus = "Not Supported"
                    End If

                    oSipPhone.m_szSyslogStatus = szSyslogStatus
                    oSipPhone.m_szOperationHistory = "Push config file success"
                    oSipPhone.m_szTimeStamp = Now.ToString("dd/MMM/yyyy HH:mm:ss", oCIintl)
                    Call EditGridItemFunc(oSipPhone)
                End If
                oDataLog.OperationLog(szIPAddress, "Push config file success")
            Else
                ' ExtensionNotMatched and any code not listed show the same "Push config file
                ' fail". The timestamp is not updated for any failure.
                If oRet = ErrorCode.StopRequest Then
                    oSipPhone.m_szOperationHistory = "Stop request"
                ElseIf oRet = ErrorCode.CannotSaveBaseSettingsCallInProgress Then
                    oSipPhone.m_szOperationHistory = "Fail: a call is in progress"
                ElseIf oRet = ErrorCode.CannotSaveBaseSettingsConfigFileError Then
                    oSipPhone.m_szOperationHistory = "Fail: config file error"
                ElseIf oRet = ErrorCode.ExtensionNotMatched Then
                    oSipPhone.m_szOperationHistory = "Push config file fail"
                ElseIf oRet = ErrorCode.DeviceNotFound Then
                    oSipPhone.m_szOperationHistory = "Warning: device not found"
                Else
                    oSipPhone.m_szOperationHistory = "Push config file fail"
                End If
                Call EditGridItemFunc(oSipPhone)
                oDataLog.OperationLog(szIPAddress, "Push config file fail, Error: [" & oRet.ToString & "]")
            End If
            oDataLog.LogLineFeed(szIPAddress, vbCrLf & vbCrLf)
        Loop While szIPAddress <> ""
    End Sub
    ''' <summary>
    ''' Prepares a full write run like the other entry points, but first empties
    ''' g_dictCtmClSeriesGoldenMasterCfgNameToContent, so the run starts with an empty
    ''' name-to-content map before StartWriteCfgProc is started.
    ''' </summary>
    Public Sub WriteCfgToDevice(ByVal aszIPAddress() As String)
        m_iWriteCfgThreadIndex = -1
        g_dictCtmClSeriesGoldenMasterCfgNameToContent.Clear()
        InitWriteCfgIPPool(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        myForm.objStripStatusLabel.Text = "Pushing config files ... please wait"
        Dim oStartWriteCfgThread As Thread = New Thread(AddressOf StartWriteCfgProc)
        oStartWriteCfgThread.IsBackground = True
        oStartWriteCfgThread.Start()
    End Sub

End Class
