' Keeps a device grid and scan progress bar in step with worker threads, and rewrites
' configuration files on devices from spreadsheet data. GUI updates re-enter themselves through
' Control.Invoke when called off the UI thread, and phone data reaches the grid as a dictionary
' keyed by ESipPhoneStatus column. The config path starts in EditCfgContentPage, which reads the
' device file or seeds fields from the default-value tables. UpdateCfgTextFunc then merges
' spreadsheet values in, writes the text and checks it with VerifyCfgFunc, trying up to three
' times. The spreadsheet data is read from global arrays that are matched by index, and the
' default tables are read under a SyncLock.
Imports CynoRel.clsSipPhone
Imports CynoRel.clsSIPSocket
Imports CynoRel.clsLed
Imports System.Threading
Imports SpreadsheetLight
Imports System.Runtime.InteropServices
Imports System.IO.Ports

Partial Public Class clsCfgThread
    ''' <summary>
    ''' Delegate types whose signatures match the UI-updating methods, so a worker thread can hand
    ''' those methods to Control.Invoke and have them run on the UI thread.
    ''' </summary>
    Private Delegate Sub m_delEnableStartScheduleScanButton()
    Private Delegate Sub m_delEnableRefreshGUI()
    Private Delegate Sub m_delEnableDeviceRebootButton(ByVal bEnable As Boolean)
    Private Delegate Sub m_delEnableUploadButtonGUI(ByVal bEnabled As Boolean)
    Private Delegate Sub m_delGetGridInfo(ByRef aszObject As Object)
    Private Delegate Sub m_delShowDeviceRebootStatus(ByVal szShow As String)
    Private Delegate Sub m_delTotalTestCount()
    Private Delegate Sub m_delFailCount(ByVal iFailCount As Integer)
    Private Delegate Sub m_delResetLoopCount()
    Private Delegate Sub m_delLabelProgressHide()
    Private Delegate Sub m_delEnableButtonGUI()

    ''' <summary>
    ''' The dictionary maps each ESipPhoneStatus member, used as an Integer key, to the text for
    ''' that grid cell. The second argument carries the status key through unchanged.
    ''' </summary>
    Private Delegate Sub m_delAddItemToGrid(ByVal dictDataGridValue As System.Collections.Generic.Dictionary(Of Integer, String),ByVal eKey As ESipPhoneStatus)
    Private Delegate Sub m_delIncrementMonitorScanProgressBar()

#Region "Cross-thread operate GUI:  UI-Thread invorker delegate.(Avoid invalid cross-thread exception)"

    ''' <summary>
    ''' Delegates for showing a balloon tip or a message box from a worker thread through the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub UIThreadBalloonTipDelegate(ByVal iTimeout As Integer,ByVal szTitle As String, ByVal szText As String,ByVal oIcon As ToolTipIcon)

    Private Delegate Sub UIThreadMsgBoxDelegate(ByVal szMsg As String,ByVal oButtons As MessageBoxButtons,ByVal szTitle As String)


#End Region
  
    ''' <summary>
    ''' Adds one step to the scan progress bar. The ProgressBar Value setter throws when the value
    ''' would pass Maximum, so callers must not step more times than the maximum set in
    ''' InitMonitorScanProgressBar.
    ''' </summary>
    Private Sub DoIncrementMonitorScanProgressBar()
        If myForm.oScanProgressBar.InvokeRequired Then
            ' Invoke blocks until the UI thread has run this same method, where InvokeRequired is
            ' False, so the increment happens exactly once.
            myForm.Invoke(New m_delIncrementMonitorScanProgressBar(AddressOf DoIncrementMonitorScanProgressBar))
            Return
        End If
        myForm.oScanProgressBar.Value += 1
    End Sub

    ''' <summary>
    ''' Hides the progress label, using the same self-reinvoke pattern as the progress bar step.
    ''' </summary>
    Private Sub DoLabelProgressHide()
        If myForm.lblProgressShow.InvokeRequired Then
            myForm.Invoke(New m_delLabelProgressHide(AddressOf DoLabelProgressHide))
            Return
        End If

        myForm.lblProgressShow.Visible = False
    End Sub

    ''' <summary>
    ''' Does a linear scan of grid column 4 for the given IP address and returns the first matching
    ''' row. When no row matches, the default 0 is returned, which looks the same as a match in the
    ''' first row.
    ''' </summary>
    Public Function GetGridIndex(szIpAddress As String) As Integer
        Dim iGridIndex As Integer
        For i = 0 To myForm.dgvSipPhone.Rows.Count - 1
            ' The cell Value is an Object compared to a String, so the comparison is late-bound.
            If myForm.dgvSipPhone(4, i).Value = szIpAddress Then
                iGridIndex = i
                Exit For
            End If
        Next

        Return iGridIndex
    End Function

    ''' <summary>
    ''' Marks each queued device as "Queuing..." in its shared phone object and redraws its row. IPs
    ''' that are not keys in g_dictSipPhone are skipped without notice.
    ''' </summary>
    Public Sub ShowDeviceQueue(aszIpAddress() As String)
        Dim oSipPhone As clsSipPhone = Nothing
        For Each szIp In aszIpAddress
            If g_dictSipPhone.ContainsKey(szIp) Then
                oSipPhone = g_dictSipPhone(szIp)
                oSipPhone.m_szOperationHistory = "Queuing..."
                EditGridItemFunc(oSipPhone)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Builds a row in which every column is blank except the IP and the operation history, and
    ''' hands it to DoUpdateRowToDeviceNotFound. Unlike SipPhoneGridAdd, it adds no TimeStamp or
    ''' handset link status keys.
    ''' </summary>
    Public Sub UpdateRowToDeviceNotFoundFunc(szIp As String, szOperationHistory As String)
        Dim dictDataGridValue As New Dictionary(Of Integer, String)
        ' Dictionary.Add throws on a repeated key, so each ESipPhoneStatus member may appear only
        ' once in this list.
        dictDataGridValue.Add(ESipPhoneStatus.RoomNumber, "")
        dictDataGridValue.Add(ESipPhoneStatus.Line1Extension, "")
        dictDataGridValue.Add(ESipPhoneStatus.Line2Extension, "")
        dictDataGridValue.Add(ESipPhoneStatus.MacAddress, "")
        dictDataGridValue.Add(ESipPhoneStatus.IPAddress, szIp)
        dictDataGridValue.Add(ESipPhoneStatus.Status, "")
        dictDataGridValue.Add(ESipPhoneStatus.CurrentFirmware, "")
        dictDataGridValue.Add(ESipPhoneStatus.ModelNumber, "")
        dictDataGridValue.Add(ESipPhoneStatus.SerialNumber, "")
        dictDataGridValue.Add(ESipPhoneStatus.CfgVer, "")
        dictDataGridValue.Add(ESipPhoneStatus.FrequencyBand, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs1Ver, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs2Ver, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs3Ver, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs4Ver, "")
        dictDataGridValue.Add(ESipPhoneStatus.SyslogStatus, "")
        dictDataGridValue.Add(ESipPhoneStatus.OperationHistory, szOperationHistory)
        dictDataGridValue.Add(ESipPhoneStatus.ModelSeries, "")
        dictDataGridValue.Add(ESipPhoneStatus.HttpHttps, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs1AndroidVer, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs2AndroidVer, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs3AndroidVer, "")
        dictDataGridValue.Add(ESipPhoneStatus.Hs4AndroidVer, "")
        dictDataGridValue.Add(ESipPhoneStatus.RemoteMOH, "")
        DoUpdateRowToDeviceNotFound(dictDataGridValue)
    End Sub

    ''' <summary>
    ''' Takes a snapshot of one phone's fields as grid cell text, keyed by column, and passes it
    ''' with eKey to DoAddItemToGrid.
    ''' </summary>
    Public Sub SipPhoneGridAdd(oSipPhone As clsSipPhone,eKey As ESipPhoneStatus)
        Dim dictDataGridValue As New Dictionary(Of Integer, String)
        With oSipPhone
            dictDataGridValue.Add(ESipPhoneStatus.RoomNumber, .m_szRoomNumber)
            dictDataGridValue.Add(ESipPhoneStatus.Line1Extension, .m_szLine1Extension)
            dictDataGridValue.Add(ESipPhoneStatus.Line2Extension, .m_szLine2Extension)
            dictDataGridValue.Add(ESipPhoneStatus.MacAddress, .m_szMac)
            dictDataGridValue.Add(ESipPhoneStatus.IPAddress, .m_szIp)
            dictDataGridValue.Add(ESipPhoneStatus.Status, .m_szStatus)
            dictDataGridValue.Add(ESipPhoneStatus.CurrentFirmware, .m_szFirmwareVersion)
            dictDataGridValue.Add(ESipPhoneStatus.ModelNumber, .m_szModelNumber)
            dictDataGridValue.Add(ESipPhoneStatus.SerialNumber, .m_szSerialNumber)
            dictDataGridValue.Add(ESipPhoneStatus.CfgVer, .m_szCfgVer)
            dictDataGridValue.Add(ESipPhoneStatus.FrequencyBand, .m_szFrequnecyBand)
            ' Handset arrays are indexed 0 to 3 for handsets 1 to 4, so each array must hold at
            ' least four elements or Add throws IndexOutOfRangeException.
            dictDataGridValue.Add(ESipPhoneStatus.Hs1Ver, .m_aszHsVer(0))
            dictDataGridValue.Add(ESipPhoneStatus.Hs2Ver, .m_aszHsVer(1))
            dictDataGridValue.Add(ESipPhoneStatus.Hs3Ver, .m_aszHsVer(2))
            dictDataGridValue.Add(ESipPhoneStatus.Hs4Ver, .m_aszHsVer(3))
            dictDataGridValue.Add(ESipPhoneStatus.SyslogStatus, .m_szSyslogStatus)
            dictDataGridValue.Add(ESipPhoneStatus.OperationHistory, .m_szOperationHistory)
            ' Stamps the row with local time when it is built, as zero-padded 24-hour "yyyy-MM-dd
            ' HH:mm:ss".
            dictDataGridValue.Add(ESipPhoneStatus.TimeStamp, Now.ToString("yyyy-MM-dd HH:mm:ss"))
            dictDataGridValue.Add(ESipPhoneStatus.ModelSeries, .m_eModelSeries.ToString)

            'ESipPhoneStatus.HttpHttps
            dictDataGridValue.Add(ESipPhoneStatus.HttpHttps, IIf(.m_szIp <> "", IIf(.m_bHttps,"HTTPS","HTTP"), ""))
            ' The Android version is shown only when the handset link status is non-zero and the
            ' handset is registered; otherwise the cell is blank. IIf evaluates both branches, so
            ' the version element is read in every case.
            dictDataGridValue.Add(ESipPhoneStatus.Hs1AndroidVer, IIf(.m_aeHsLinkStatus(0) <> 0,IIf(.m_aeHsRegStatus(0) = EHandsetRegStatus.Registered,.m_aszAndroidVer(0), ""), ""))
            dictDataGridValue.Add(ESipPhoneStatus.Hs2AndroidVer, IIf(.m_aeHsLinkStatus(1) <> 0,IIf(.m_aeHsRegStatus(1) = EHandsetRegStatus.Registered,.m_aszAndroidVer(1), ""), ""))
            dictDataGridValue.Add(ESipPhoneStatus.Hs3AndroidVer, IIf(.m_aeHsLinkStatus(2) <> 0,IIf(.m_aeHsRegStatus(2) = EHandsetRegStatus.Registered,.m_aszAndroidVer(2), ""), ""))
            dictDataGridValue.Add(ESipPhoneStatus.Hs4AndroidVer, IIf(.m_aeHsLinkStatus(3) <> 0,IIf(.m_aeHsRegStatus(3) = EHandsetRegStatus.Registered,.m_aszAndroidVer(3), ""), ""))

            ' Blank when the phone has no IP; otherwise "Yes" or "No" from m_bRemoteMOH.
            dictDataGridValue.Add(ESipPhoneStatus.RemoteMOH, IIf(.m_szIp <> "", IIf(.m_bRemoteMOH, "Yes", "No"), ""))

            ' The raw link statuses go in as extra keys so the row can use them; they are not
            ' cells shown by the other row builders here.
            dictDataGridValue.Add(ESipPhoneStatus.Hs1LinkStatus, .m_aeHsLinkStatus(0))
            dictDataGridValue.Add(ESipPhoneStatus.Hs2LinkStatus, .m_aeHsLinkStatus(1))
            dictDataGridValue.Add(ESipPhoneStatus.Hs3LinkStatus, .m_aeHsLinkStatus(2))
            dictDataGridValue.Add(ESipPhoneStatus.Hs4LinkStatus, .m_aeHsLinkStatus(3))
        End With
        DoAddItemToGrid(dictDataGridValue, eKey)
    End Sub

    ''' <summary>
    ''' A thin pass-through to DoEditGridItem, which redraws the row for this phone from its current
    ''' fields.
    ''' </summary>
    Public Sub EditGridItemFunc(oSIPPhone As clsSipPhone)
        DoEditGridItem(oSIPPhone)
    End Sub

    ''' <summary>
    ''' Touches the form's controls directly, without an InvokeRequired check, so it must run on the
    ''' UI thread. It disables the stop button and resets the bar to 0 of iMaximum.
    ''' </summary>
    Private Sub InitMonitorScanProgressBar(iMaximum As Integer)
        myForm.cmdScheduleStop.Enabled = False
        myForm.oScanProgressBar.Visible = True
        myForm.oScanProgressBar.Maximum = iMaximum
        myForm.oScanProgressBar.Minimum = 0
        myForm.oScanProgressBar.Value = 0
    End Sub

    ''' <summary>
    ''' Does a case-insensitive lookup of a cfg name among the device's file names, trimming only
    ''' the device side. An empty list returns False.
    ''' </summary>
    Private Function CheckCfgExistInDevice(aszCfgNameInDevice() As String, szCfgName As String) As Boolean
        Dim bResult As Boolean = False
        For i = 0 To aszCfgNameInDevice.Length - 1
            'device return lower case "static_o1.cfg" vs source "Static_O1.cfg"
            If aszCfgNameInDevice(i).Trim.ToLower = szCfgName.ToLower Then
                bResult = True
                Exit For
            End If
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' g_aszExcelCfgName and g_aszExcelFieldName are matched index by index with
    ''' aszExcelFieldParams. Each column whose cfg name plus ".cfg" equals szExcelCfgName
    ''' (case-sensitive) adds its field and value. For example, cfg "Static_O1" with field "a_C46_b"
    ''' and value "5" gives "a.b" mapped to "5" for "Static_O1.cfg".
    ''' </summary>
    Private Function ExcelFieldToParamsDictFunc(szExcelCfgName As String, aszExcelFieldParams() As String) As System.Collections.Generic.Dictionary(Of String, String)
        Dim dictExcelFieldNameToParams As New Dictionary(Of String, String)
        Dim szFieldName As String = ""

        For i = 0 To g_aszExcelCfgName.Length - 1

            If szExcelCfgName = g_aszExcelCfgName(i) & ".cfg" Then
                szFieldName = g_aszExcelFieldName(i).Replace("_C46_", ".")
                ' Two columns that map to the same field name make Add throw ArgumentException.
                ' aszExcelFieldParams must be at least as long as the global name arrays.
                dictExcelFieldNameToParams.Add(szFieldName, aszExcelFieldParams(i))
            End If
        Next

        Return dictExcelFieldNameToParams
    End Function

    ''' <summary>
    ''' Collects distinct cfg names from "cfg/field" entries, using the text before the first "/",
    ''' and appends ".cfg". For example, {"A/x","B/y","A/z"} gives {"A.cfg","B.cfg"}. For an empty
    ''' input, the result is a one-element array whose element is Nothing.
    ''' </summary>
    Public Sub UnifyExcelCfgName(aszSourceName() As String, ByRef aszUniqueCfgName() As String)
        Dim szUniqueCfgName(0) As String
        Dim aszSourceTemp() As String
        Dim iAppendIndex As Integer = 0
        Dim szHistorystring As String = ""

        For i = 0 To aszSourceName.Length - 1
            aszSourceTemp = aszSourceName(i).Split("/")

            ' The history is a comma-joined string, and a name is skipped when its ".cfg" form
            ' already stands in it between commas. First-seen order is kept.
            If InStr(szHistorystring & ",", "," & aszSourceTemp(0) & ".cfg,") Then
                'Already append, do nothing.
            Else
                ' The array grows by one only when a new name is appended, so its length always
                ' equals iAppendIndex after the append.
                ReDim Preserve szUniqueCfgName(iAppendIndex)
                szHistorystring += "," & aszSourceTemp(0) & ".cfg"
                szUniqueCfgName(iAppendIndex) = aszSourceTemp(0) & ".cfg"
                iAppendIndex += 1
            End If

        Next

        aszUniqueCfgName = szUniqueCfgName
    End Sub

    ''' <summary>
    ''' Builds the full field-to-value map for one cfg file and passes it to UpdateCfgTextFunc to
    ''' merge and write. If the device has the file, its lines are read with cat and parsed. If the
    ''' file holds only "#" lines, or the device lacks the file, the map is seeded from the
    ''' default-value tables instead. Each failure sets szError and returns through the label with
    ''' the error code.
    ''' </summary>
    Private Function EditCfgContentPage(oSIPSocket As clsSIPSocket, szIpAddress As String, aszDeviceCfgName() As String, szExcelCfgName As String, dictExcelFieldNameToParams As Dictionary(Of String, String), ByRef szError As String) As ErrorCode
        Dim aszCfgCatCommand() As String = Nothing
        Dim szCfgContent As String = ""
        Dim aszTempCfg() As String = Nothing
        Dim eResult As ErrorCode
        Dim dictDeviceFieldNameToParams As New Dictionary(Of String, String)
        Dim aszDefaultFieldName() As String = Nothing
        Dim aszDefaultParams() As String = Nothing

        ' Device file names are matched case-insensitively, so "Static_O1.cfg" matches a device
        ' listing of "static_o1.cfg".
        If CheckCfgExistInDevice(aszDeviceCfgName, szExcelCfgName) Then
            ' cat current cfg content:
            eResult = oSIPSocket.CatFileContentFunc(szIpAddress, szExcelCfgName, szCfgContent)
            If eResult = ErrorCode.Ok Then
                ' prepare cfg content to cfg file format:
                Try
                    ' Content with no "=" at all is taken as a file whose values are all empty,
                    ' and is handled in the Else branch.
                    If InStr(szCfgContent, "=") > 0 Then
                        aszCfgCatCommand = Split(szCfgContent, vbLf)

                        ' The first and last lines of the cat output are skipped. Split on "="
                        ' with limit 2 keeps values that contain "=". For example,
                        ' "x\nA=1\nB=p=q\ny" gives A→"1" and B→"p=q". A trailing CR stays in the
                        ' value until UpdateCfgTextFunc strips it.
                        For cfg_index = 1 To aszCfgCatCommand.Length - 2
                            If InStr(aszCfgCatCommand(cfg_index), "=") > 0 Then
                                aszTempCfg = Split(aszCfgCatCommand(cfg_index), "=", 2)
                                'Avoid duplicated field name.
                                If Not dictDeviceFieldNameToParams.ContainsKey(aszTempCfg(0)) Then
                                    dictDeviceFieldNameToParams.Add(aszTempCfg(0), aszTempCfg(1))
                                Else
                                    szError = "Device's cfg contains duplicated field name."
                                    eResult = ErrorCode.CfgEditFail
                                    GoTo TASK_FAIL_EDIT_PAGE
                                End If

                            End If
                        Next
                    Else 'Cfg file dump all value are empty.
                        'New added 20171103:
                        If InStr(szCfgContent, "#") > 0 And InStr(szCfgContent, "=") = 0 Then
                            'Copy device cfg content to dict.
                            DeviceCfgLineDefaultContentFunc(szExcelCfgName, aszDefaultFieldName, aszDefaultParams)
                            ' Seeding needs both default arrays to be non-empty and of equal
                            ' length. AndAlso stops the Length checks from running on Nothing.
                            If aszDefaultFieldName IsNot Nothing AndAlso aszDefaultParams IsNot Nothing AndAlso (aszDefaultFieldName.Length > 0 And aszDefaultParams.Length > 0 And aszDefaultFieldName.Length = aszDefaultParams.Length) Then
                                'Add empty value field to dictionary:
                                For default_index = 0 To aszDefaultFieldName.Length - 1
                                    If Not dictDeviceFieldNameToParams.ContainsKey(aszDefaultFieldName(default_index)) Then
                                        dictDeviceFieldNameToParams.Add(aszDefaultFieldName(default_index), aszDefaultParams(default_index))
                                    Else
                                        szError = "'DefaultValues' spreadsheet contains duplicated field name."
                                        eResult = ErrorCode.ExcelFieldDuplicated
                                        GoTo TASK_FAIL_EDIT_PAGE
                                    End If
                                Next

                            Else
                                szError = "Pepare default value fail."
                                ' A failure to prepare the defaults is reported with the
                                ' TcpStringNotFound code.
                                eResult = ErrorCode.TcpStringNotFound
                                GoTo TASK_FAIL_EDIT_PAGE
                            End If
                        Else
                            szError = "Get empty cfg or receive unexpected string."
                            eResult = ErrorCode.TcpStringNotFound
                            GoTo TASK_FAIL_EDIT_PAGE
                        End If
                    End If


                Catch ex As Exception
                    ' Any exception while parsing, such as a line with odd structure, is reported
                    ' as a format error with the exception text attached.
                    szError = "Cat cfg contents at unexpected format." & vbCrLf & ex.ToString
                    eResult = ErrorCode.TcpStringNotFound
                    GoTo TASK_FAIL_EDIT_PAGE
                End Try
                ' merge excel cfg parameter into device cfg:
                eResult = UpdateCfgTextFunc(oSIPSocket, szIpAddress, szExcelCfgName, dictDeviceFieldNameToParams, dictExcelFieldNameToParams, szError)
            Else
                ' eResult keeps the code returned by CatFileContentFunc, so the caller sees the
                ' cat failure itself.
                szError = "Cat cfg contents no resposne."
                dictDeviceFieldNameToParams = Nothing
                GoTo TASK_FAIL_EDIT_PAGE
            End If
        Else
            'New added 20171103:
            'Add empty value field to dictionary:
            DeviceCfgLineDefaultContentFunc(szExcelCfgName, aszDefaultFieldName, aszDefaultParams)
            ' Same check and seeding as the "#"-only branch, used here because the file does not
            ' yet exist on the device.
            If aszDefaultFieldName IsNot Nothing AndAlso aszDefaultParams IsNot Nothing AndAlso (aszDefaultFieldName.Length > 0 And aszDefaultParams.Length > 0 And aszDefaultFieldName.Length = aszDefaultParams.Length) Then
                For default_index = 0 To aszDefaultFieldName.Length - 1
                    If Not dictDeviceFieldNameToParams.ContainsKey(aszDefaultFieldName(default_index)) Then
                        dictDeviceFieldNameToParams.Add(aszDefaultFieldName(default_index), aszDefaultParams(default_index))
                    Else
                        szError = "'DefaultValues' spreadsheet contains duplicated field name."
                        eResult = ErrorCode.ExcelFieldDuplicated
                        GoTo TASK_FAIL_EDIT_PAGE
                    End If
                Next
            Else
                szError = "Pepare default value fail."
                eResult = ErrorCode.TcpStringNotFound
                GoTo TASK_FAIL_EDIT_PAGE
            End If
            'Copy device cfg content to dict.
            eResult = UpdateCfgTextFunc(oSIPSocket, szIpAddress, szExcelCfgName, dictDeviceFieldNameToParams, dictExcelFieldNameToParams, szError)
        End If
        ' Clears only this local reference; the dictionary was already consumed by
        ' UpdateCfgTextFunc.
        dictDeviceFieldNameToParams = Nothing

        GoTo TASK_OK_EDIT_PAGE

' Both labels return eResult, so success and failure leave the function the same way; the labels
' only mark which path was taken.
TASK_FAIL_EDIT_PAGE:
        Return eResult

TASK_OK_EDIT_PAGE:
        Return eResult
    End Function


    ''' <summary>
    ''' Convert Excel cfg name to device cfg name without .cfg, then use device cfg name to find Excel_defaultParams
    ''' db add new param and value.
    ''' </summary>
    ''' <param name="szExcelCfgName"></param>
    ''' <param name="szFieldName"></param>
    ''' <param name="szParams"></param>
    ''' <returns></returns>
    Private Function DeviceCfgLineDefaultContentFunc(szExcelCfgName As String,ByRef szFieldName() As String,ByRef szParams() As String) As String
        'Convert object cfg name to device cfg name:
        Dim i As Integer
        Dim szDeviceCfgFileNameWithoutCFG As String = ""
        Dim szContent As String = ""

        Dim iCount As Integer = 0
        Dim aszTemp() As String


        ' Replace removes every ".cfg" in the name, not only the suffix.
        szDeviceCfgFileNameWithoutCFG = szExcelCfgName.Replace(".cfg", "")
        szContent = ""

        ' The lock serializes reads of the shared default tables across worker threads that
        ' configure devices at the same time.
        SyncLock g_oReturnCfgDefaultLineContent
            For i = 0 To g_aszExcelDefaultCfgToFieldName.Length - 1
                ' Entries are "cfgname/fieldname", matched on the cfg name without ".cfg" before
                ' the slash. The output arrays grow by one for each match. When nothing matches, they
                ' stay as the caller passed them, and callers treat Nothing as a failure.
                If g_aszExcelDefaultCfgToFieldName(i).StartsWith(szDeviceCfgFileNameWithoutCFG & "/") Then
                    aszTemp = g_aszExcelDefaultCfgToFieldName(i).Split("/")
                    ReDim Preserve szFieldName(iCount)
                    ReDim Preserve szParams(iCount)
                    ' The text after the first "/" becomes the field name, with "_C46_" replaced
                    ' by "." to match the device's field spelling.
                    szFieldName(iCount) = aszTemp(1).Replace("_C46_", ".")
                    szParams(iCount) = g_aszExcelDefaultParams(i)
                    iCount += 1

                End If
            Next
        End SyncLock

        ' Always returns an empty string; the real results come back through the ByRef arrays.
        Return szContent
    End Function


    ''' <summary>
    ''' Merges spreadsheet values into the device field map, rebuilds the file as "key=value" lines,
    ''' then writes and verifies it. Existing keys are overwritten and missing keys are appended,
    ''' with each change logged. The caller's dictionary is changed in place.
    ''' </summary>
    Private Function UpdateCfgTextFunc(oSIPSocket As clsSIPSocket, szIpAddress As String, szExcelCfgName As String, dictDeviceFieldNameToParams As Dictionary(Of String, String), dictExcelFieldNameToParams As Dictionary(Of String, String), ByRef szError As String) As ErrorCode
        Dim aszFieldName As System.Collections.ICollection = Nothing
        Dim szTargetString As String = ""
        Dim sFieldName As String = ""
        Dim eResult As ErrorCode
        Dim i As Integer


        'Start update parameters items into current cfg parameters dictionary:
        oDataLog.OperationLog(szIpAddress, "Config << " & szExcelCfgName & " >>")
        For	Each sFieldName In dictExcelFieldNameToParams.Keys
            ' With Or, an empty-string value takes this branch because it IsNot Nothing. Only a
            ' Nothing value reaches the Else branch, since Nothing <> "" is False for VB strings.
            If dictExcelFieldNameToParams.Item(sFieldName) IsNot Nothing Or dictExcelFieldNameToParams.Item(sFieldName) <> "" Then
                'Exists the fieldname in dictionary or not?
                If dictDeviceFieldNameToParams.ContainsKey(sFieldName) Then
                    'To fix stings compare issue, add this line "replace" for compare.
                    dictDeviceFieldNameToParams(sFieldName) = dictDeviceFieldNameToParams(sFieldName).Replace(vbCr, "")
                    ' CR and LF are both stripped so the empty and quote checks below see the bare
                    ' value.
                    dictDeviceFieldNameToParams(sFieldName) = dictDeviceFieldNameToParams(sFieldName).Replace(vbLf, "")
                    ' An empty device value is replaced without a log line.
                    If dictDeviceFieldNameToParams(sFieldName) = "" Then
                        dictDeviceFieldNameToParams(sFieldName) = dictExcelFieldNameToParams.Item(sFieldName)
                    ElseIf dictDeviceFieldNameToParams(sFieldName).Length > 1 And dictDeviceFieldNameToParams(sFieldName).Substring(0, 1) = Chr(34) And dictDeviceFieldNameToParams(sFieldName).Substring(dictDeviceFieldNameToParams(sFieldName).Length - 1, 1) = Chr(34) Then
                        dictDeviceFieldNameToParams(sFieldName) = Chr(34) & dictExcelFieldNameToParams.Item(sFieldName) & Chr(34)
                        oDataLog.OperationLog(szIpAddress, "ATE change field:  " & sFieldName & "=" & Chr(34) & dictExcelFieldNameToParams.Item(sFieldName) & Chr(34))
                    Else
                        dictDeviceFieldNameToParams(sFieldName) = dictExcelFieldNameToParams.Item(sFieldName)
                        oDataLog.OperationLog(szIpAddress, "ATE change field:  " & sFieldName & "=" & dictExcelFieldNameToParams.Item(sFieldName))
                    End If
                Else
                    'Move parameters into cfg dictionary:
                    dictDeviceFieldNameToParams.Add(sFieldName, dictExcelFieldNameToParams.Item(sFieldName))
                    ' Fields the device file lacks are appended to the map and logged as new.
                    oDataLog.OperationLog(szIpAddress, "ATE add new field:  " & sFieldName & "=" & dictExcelFieldNameToParams.Item(sFieldName))
                End If
            Else 'dictExcelFieldNameToParams.Item(sFieldName) = "" 20171103 New added.
                If dictDeviceFieldNameToParams.ContainsKey(sFieldName) Then
                    'Move parameters into cfg dictionary:
                    dictDeviceFieldNameToParams(sFieldName) = ""
                    oDataLog.OperationLog(szIpAddress, "ATE change field:  " & sFieldName & "= (empty)")
                Else
                    'Move parameters into cfg dictionary:
                    dictDeviceFieldNameToParams.Add(sFieldName, "")
                    oDataLog.OperationLog(szIpAddress, "ATE add new field:  " & sFieldName & "= (empty)")
                End If
            End If
        Next
        'Start merge string in dictionary.
        aszFieldName = dictDeviceFieldNameToParams.Keys
        ' Joins every map entry in the dictionary's enumeration order as one "key=value" line
        ' ending in LF. For example, A→"1", B→"2" gives "A=1\nB=2\n".
        For Each sFieldName In aszFieldName
            szTargetString += sFieldName & "=" & dictDeviceFieldNameToParams(sFieldName) & vbLf
        Next

        'write content into file then verify, re-try 3 times:
        For i = 1 To 3
            ' Makes up to three write attempts and stops at the first that passes verification.
            ' The result of the last attempt is returned. A write failure becomes
            ' TcpCatWriteStringFail, while szError keeps the message set by CatWriteInLinux.
            If i = 1 Then
                oDataLog.OperationLog(szIpAddress, "Write and verify cfg ...")
            Else
                oDataLog.OperationLog(szIpAddress, "Re-write and verify cfg ...")
            End If
            eResult = oSIPSocket.CatWriteInLinux(szIpAddress, szExcelCfgName, szTargetString, szError)
            If eResult = ErrorCode.Ok Then
                eResult = VerifyCfgFunc(oSIPSocket, szIpAddress, szExcelCfgName, szTargetString, szError)
                If eResult = ErrorCode.Ok Then
                    oDataLog.OperationLog(szIpAddress, "Write cfg to device success")
                    Exit For
                End If
            Else
                eResult = ErrorCode.TcpCatWriteStringFail
            End If
        Next

        Return eResult
    End Function

    ''' <summary>
    ''' Writes the given lines as they are, each followed by LF, with no merge against the device's
    ''' current content. It uses the same three-try write and verify loop as UpdateCfgTextFunc.
    ''' </summary>
    Private Function PageWriteCfgTextContent(oSIPSocket As clsSIPSocket, szIpAddress As String, szCfgName As String, aszCfgContent() As String, ByRef szError As String) As ErrorCode
        Dim szTargetString As String = ""

        Dim eResult As ErrorCode
        Dim i As Integer


        'Start update parameters items into current cfg parameters dictionary:
        oDataLog.OperationLog(szIpAddress, "Config << " & szCfgName & " >>")
        For i = 0 To aszCfgContent.Length - 1
            szTargetString += aszCfgContent(i) & vbLf
            ' Each line is logged before the write, so the log holds the intended content even
            ' when the write fails.
            oDataLog.OperationLog(szIpAddress, "ATE write field:  " & aszCfgContent(i))
        Next

        'write content into file then verify, re-try 3 times:
        For i = 1 To 3
            If i = 1 Then
                oDataLog.OperationLog(szIpAddress, "Write and verify cfg ...")
            Else
                oDataLog.OperationLog(szIpAddress, "Re-write and verify cfg ...")
            End If
            eResult = oSIPSocket.CatWriteInLinux(szIpAddress, szCfgName, szTargetString, szError)
            If eResult = ErrorCode.Ok Then
                eResult = VerifyCfgFunc(oSIPSocket, szIpAddress, szCfgName, szTargetString, szError)
                If eResult = ErrorCode.Ok Then
                    oDataLog.OperationLog(szIpAddress, "Write cfg to device success")
                    Exit For
                End If
            Else
                eResult = ErrorCode.TcpCatWriteStringFail
            End If
        Next

        Return eResult
    End Function


    ''' <summary>
    ''' Reads the file back, drops the first and last lines of the output, rejoins the rest with LF,
    ''' and passes when the target text occurs anywhere in it. For example, target "A=1\nB=2\n"
    ''' against output "x\nA=1\nB=2\ny" passes. Extra lines before or after the target do not fail
    ''' the check.
    ''' </summary>
    Private Function VerifyCfgFunc(oSIPSocket As clsSIPSocket, szIpAddress As String, szCfgFileName As String, szTargetString As String, ByRef szError As String) As ErrorCode
        Dim eResult As ErrorCode
        Dim aszCfgCatCommand() As String = Nothing
        Dim szFoundString As String = ""
        Dim szOutput As String = ""

        ' szError is cleared so a message from an earlier failed attempt does not survive a
        ' passing verify.
        szError = ""
        'cat cfg content into array again and compare:
        eResult = oSIPSocket.CatFileContentFunc(szIpAddress, szCfgFileName, szOutput)
        If eResult = ErrorCode.Ok Then
            aszCfgCatCommand = szOutput.Split(vbLf)
            ' CR is removed from the target only; lines read from the device are compared as they
            ' come.
            szTargetString = szTargetString.Replace(vbCr, "")
        Else
            szError = "Cat device cfg contents fail in verification."
            ' Any cat failure is reported as TcpStringNotFound, whatever code CatFileContentFunc
            ' returned.
            Return ErrorCode.TcpStringNotFound
        End If

        For cfg_index = 1 To aszCfgCatCommand.Length - 2
            szFoundString = szFoundString & aszCfgCatCommand(cfg_index) & vbLf
        Next

        If InStr(szFoundString, szTargetString) > 0 Then
            Return ErrorCode.Ok
        Else
            oDataLog.OperationLog(szIpAddress, "verify << " & szCfgFileName & " >> ....fail")
            oDataLog.OperationLog(szIpAddress, "Source params:")
            ' Line feeds are shown as "^" so the expected and actual content each fit on one log
            ' line for comparison.
            oDataLog.OperationLog(szIpAddress, szTargetString.Replace(vbLf, "^"))
            oDataLog.OperationLog(szIpAddress, "Read params from device:")
            oDataLog.OperationLog(szIpAddress, szFoundString.Replace(vbLf, "^"))
            szError = "Cfg verificaiton fail."
            Return ErrorCode.CfgVerifyFail
        End If

    End Function

End Class
