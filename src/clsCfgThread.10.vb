' Builds the plain-text results report after a scan, writes it to a log file, copies a summary
' into g_szSummaryReportInTab, optionally emails it, and starts a password-update pass.
' GenerateMonitorReport compares the devices found (m_dictMonitorDeviceInfo) with the target list
' from the spreadsheet (m_dictMonitorExcelTargetIdentity) and sorts them into online,
' not-reachable and not-listed groups. GenerateScanDiscoveryReport has no target list, so it
' reports every record in m_dictScanDiscoveryIpRegisterStatus as online and flags the unregistered
' ones. Both reports parse the same nine-field semicolon record, use NumOfUnitRegistered for
' counts, and finish by calling the DoSchedule* display helpers. UpdateDeviceRootPwd clears the
' shared grid and dictionaries, then queues one thread-pool work item per entry in the update IP
' pool.
Imports System.Net.Sockets
Imports System.Threading
Imports SpreadsheetLight
Imports System.IO
Imports System.Web
Partial Public Class clsCfgThread
    '===========================Module variable list====================================
    '****globle variable****

    '****thread variable****

    Private Sub GenerateMonitorReport()
        Dim szErrMsgText As String = ""
        Dim szFileName As String = ""
        Dim iErrCode As modGlobal.ErrorCode
        Dim szAdditionalInfo As String = ""
        Dim iMonitorDeviceInfoKeyCompareIndex As Integer
        Dim oMonitorDeviceInfo As modGlobal.MonitorDeviceInfo
        Dim oMonitorDeviceInfoKeys As Object
        Dim szMonitorDeviceInfoKey As String
        Dim szChildPhoneInfoInReport As String = ""
        ' Key is the lower-cased MAC and value is the Line1 extension of each device matched to
        ' the target list. The lost-unit pass searches keys in MAC mode and values in extension
        ' mode, so both must be filled here.
        Dim dictMonitorDeviceSummaryIdentityList As New Dictionary(Of String, String)
        Dim bIsMonitorUnitAbNormal As Boolean = False
        Dim bIsRegisterStatusExpcted As Boolean = True
        Dim bCanSendAlert As Boolean = False

        Dim szAlertEmailSubject As String = ""
        Dim iSendMailRetry As Integer
        Dim szHsDetailReport As String = ""
        Dim szHsDetailReportForEmailAlert As String = ""

        ' Online and offline entries are semicolon-joined strings, so Sort orders them by their
        ' first field (room number) and then by the rest of the text.
        Dim liOnline As New List(Of String)
        Dim liOffline As New List(Of String)
        Dim liNewPhoneOnline As New List(Of String)

        Dim szOnlineSmartPhoneForInTabReport As String = ""
        Dim szOnlineSmartPhone As String = ""
        Dim szOnlineSmartPhoneInTab As String = ""
        Dim szHsElement As String()


        '****Generate monitor report****
        Dim szMonitorType As String = ""
        ' Offline and not-listed counts are taken from the list sizes after both passes, and all
        ' three counts are added to give the total unit figure.
        Dim intLostUnitNumber As Integer = 0
        Dim intNotInExcelNumber As Integer = 0
        Dim intRegisteredUnitCountInBrowseWeblist As Integer = 0


        Dim intMonitoredDeviceInfoIndex As Integer
        Dim szMonitorInfoExtension As String


        ' First pass: every discovered device is either matched to a target identity or, if it
        ' reports a base firmware version, recorded as not listed.
        oMonitorDeviceInfoKeys = m_dictMonitorDeviceInfo.Keys

        '-----------Monitoring extension checking-----------------
        For Each szMonitorDeviceInfoKey In oMonitorDeviceInfoKeys
            ' Reset for each device. The report loop further down works this flag out again from
            ' the record fields, so this value only matters inside this iteration.
            bIsRegisterStatusExpcted = True

            oMonitorDeviceInfo = m_dictMonitorDeviceInfo(szMonitorDeviceInfoKey)
            ' The identity used for matching is the MAC address or the Line1 extension, depending
            ' on the checkbox. It is lower-cased before ContainsValue, so the target dictionary
            ' must hold lower-case values for a match. A matched device is stored as nine fields:
            ' room, line1, line2, IP, MAC, register status, in-range IPEIs, out-of-range IPEIs,
            ' base firmware.
            If myForm.chkMonitorByMac.Checked = True Then
                szMonitorInfoExtension = oMonitorDeviceInfo.szMac
            Else
                szMonitorInfoExtension = oMonitorDeviceInfo.szLine1Extension
            End If

            '****Extension was in Excel list****
            If m_dictMonitorExcelTargetIdentity.ContainsValue(szMonitorInfoExtension.ToLower) Then
                'List the detail
                liOnline.Add(oMonitorDeviceInfo.szRoomNumber & ";" _
                                    & oMonitorDeviceInfo.szLine1Extension & ";" _
                                    & oMonitorDeviceInfo.szLine2Extension & ";" _
                                    & oMonitorDeviceInfo.szIpAddress & ";" _
                                    & oMonitorDeviceInfo.szMac & ";" _
                                    & oMonitorDeviceInfo.szRegisterStatus & ";" _
                                    & oMonitorDeviceInfo.szHsInRangeIPEI & ";" _
                                    & oMonitorDeviceInfo.szHsOutOfRangeIPEI & ";" _
                                    & oMonitorDeviceInfo.szBsFirmwareVer _
                                    )

                '****Register status checking****
                If oMonitorDeviceInfo.szRegisterStatus = "Y" Then
                    ' Only an exact "Y" counts as registered. Any other value, including an empty
                    ' status, marks the run as abnormal.
                    intRegisteredUnitCountInBrowseWeblist += 1
                Else
                    bIsMonitorUnitAbNormal = True
                    bIsRegisterStatusExpcted = False
                End If

                '****Handset detail information of out of range****
                If oMonitorDeviceInfo.szHsOutOfRangeIPEI <> "" Then
                    ' A non-empty out-of-range handset list also makes the unit abnormal, even
                    ' when it is registered.
                    bIsMonitorUnitAbNormal = True
                    bIsRegisterStatusExpcted = False
                End If

                ' Dictionary.Add throws if two matched devices report the same MAC
                ' (case-insensitively, since it is lower-cased), so each MAC is expected to appear
                ' once among matched devices.
                dictMonitorDeviceSummaryIdentityList.Add(oMonitorDeviceInfo.szMac.ToLower, oMonitorDeviceInfo.szLine1Extension)
                '****IP Address was not in Excel list****
            Else
                ' An unmatched device with a blank or whitespace-only firmware field is dropped
                ' from every list. It appears in no count and no report row.
                If oMonitorDeviceInfo.szBsFirmwareVer.Trim <> "" Then
                    liNewPhoneOnline.Add(oMonitorDeviceInfo.szIpAddress & ";" & oMonitorDeviceInfo.szLine1Extension)
                End If
            End If

        Next

        '-----------End Monitoring extension checking-----------------

        '-----------Lost unit check-----------------
        oMonitorDeviceInfoKeys = m_dictMonitorExcelTargetIdentity.Keys

        ' Second pass: each target from the spreadsheet that was not matched in the first pass
        ' becomes a NOT REACHABLE entry of the form "<info from
        ' m_dictDeviceInfoFromExcel>;<identity>".
        For Each iMonitorDeviceInfoKeyCompareIndex In oMonitorDeviceInfoKeys
            If myForm.chkMonitorByMac.Checked Then
                ' MAC mode looks up the lower-cased MAC keys. The target identity is used as is,
                ' so it has to be lower-case as well.
                If Not dictMonitorDeviceSummaryIdentityList.ContainsKey(m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)) Then
                    liOffline.Add(m_dictDeviceInfoFromExcel(m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)) & ";" _
                        & m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)
                        )
                End If
            Else
                ' Extension mode searches the stored Line1 extensions (the values), which were not
                ' lower-cased, so the comparison is case-sensitive here.
                If Not dictMonitorDeviceSummaryIdentityList.ContainsValue(m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)) Then
                    liOffline.Add(m_dictDeviceInfoFromExcel(m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)) & ";" _
                        & m_dictMonitorExcelTargetIdentity(iMonitorDeviceInfoKeyCompareIndex)
                        )
                End If
            End If
        Next
        '-----------End Lost unit check-----------------

        '-----------Sorting List-------------
        liOnline.Sort()
        ' Sorting here makes the three report sections list units in a stable order by their
        ' leading field.
        liNewPhoneOnline.Sort()
        liOffline.Sort()

        ' Any unreachable target or any unlisted device marks the whole run abnormal, which the
        ' fail-only alert option checks before sending.
        If liNewPhoneOnline.Count > 0 _
            Or liOffline.Count > 0 Then
            bIsMonitorUnitAbNormal = True
        End If

        intLostUnitNumber = liOffline.Count
        intNotInExcelNumber = liNewPhoneOnline.Count

        ' Example: 3 offline + 20 online + 2 not listed gives 25, the figure shown as both
        ' "Scanned" and "under monitoring list".
        Dim iTotalUnitNumber As Integer = intLostUnitNumber _
                                        + liOnline.Count _
                                        + intNotInExcelNumber

        '-----------Text file generation-----------
        szFileName = g_szReportStartTime
        ' Removing spaces, slashes and colons from the start time leaves only characters that are
        ' valid in a file name. The same name is used as the report file and passed to the email
        ' sender.
        szFileName = szFileName.Replace(" ", "")
        szFileName = szFileName.Replace("/", "")
        szFileName = szFileName.Replace(":", "")
        szFileName = "VT_Monitor_" & szFileName & ".txt"

        ' Cleared first so the text from DoSchedulePrepareIpRangeInReport is not appended to a
        ' previous run's IP-range text before it goes into the header.
        g_szSchedulePrepareIpRangeInReport = ""
        DoSchedulePrepareIpRangeInReport()

        szErrMsgText &= "========================================================" & vbCrLf
        szErrMsgText &= "CynoRel SIP phone monitoring summary:" & vbCrLf
        szErrMsgText &= g_szSchedulePrepareIpRangeInReport & vbCrLf
        szErrMsgText &= "Start Time:                           " & g_szReportStartTime & vbCrLf
        szErrMsgText &= "End Time:                             " & g_szReportEndTime & vbCrLf
        szErrMsgText &= vbCrLf
        szErrMsgText &= "Scanned CynoRel phone: " & iTotalUnitNumber & vbCrLf
        szErrMsgText &= vbCrLf
        szErrMsgText &= CStr(iTotalUnitNumber) & " units under monitoring list" & vbCrLf
        ' PadRight(5) keeps the labels lined up for counts up to five digits. For example, 42
        ' becomes "42   " followed by "units ONLINE".
        szErrMsgText &= "    " & CStr(liOnline.Count).PadRight(5, " "c) & "units ONLINE   ( " & intRegisteredUnitCountInBrowseWeblist & " Registered )" & vbCrLf
        szErrMsgText &= "    " & CStr(intLostUnitNumber).PadRight(5, " "c) & "units NOT REACHABLE" & vbCrLf
        If liNewPhoneOnline.Count > 0 Then
            szErrMsgText &= "    " & CStr(intNotInExcelNumber).PadRight(5, " "c) & "units NOT LIST IN MASTER CONFIG FILE" & vbCrLf
        End If


        ' The second column header follows the checkbox, because offline entries carry whichever
        ' identity was used for matching.
        If myForm.chkMonitorByMac.Checked Then
            szErrMsgText &= vbCrLf & "NOT REACHABLE phone info:" & vbCrLf _
                            & "Room number    MAC Address" & vbCrLf
        Else
            szErrMsgText &= vbCrLf & "NOT REACHABLE phone info:" & vbCrLf _
                            & "Room number    Extension" & vbCrLf
        End If

        If liOffline.Count > 0 Then
            For intMonitoredDeviceInfoIndex = 0 To liOffline.Count - 1
                ' Offline entries have two fields: index 0 is printed under Room number and index
                ' 1 under the identity column, upper-cased.
                szHsElement = liOffline(intMonitoredDeviceInfoIndex).Split(";"c)
                szErrMsgText &= szHsElement(0).PadRight(15, " "c) _
                        & szHsElement(1).PadRight(15, " "c).ToUpper _
                        & vbCrLf

                ' Every unreachable unit is also added to the on-screen grid with status
                ' "Unknown", keyed by MAC or Line1 extension. The existence check stops a unit
                ' from being added twice across repeated report runs.
                Dim tempoClsSipPhone As New clsSipPhone

                If myForm.chkMonitorByMac.Checked Then
                    ' The grid gets the upper-cased MAC, while matching used lower case.
                    ' DoIsDeviceExistInGrid therefore compares against the upper-case form.
                    Dim szMacElement As String = szHsElement(1).ToUpper
                    tempoClsSipPhone.m_szMac = szMacElement
                    tempoClsSipPhone.m_szStatus = "Unknown"
                    If DoIsDeviceExistInGrid(tempoClsSipPhone, ESipPhoneStatus.MacAddress) = False Then
                        SipPhoneGridAdd(tempoClsSipPhone, ESipPhoneStatus.MacAddress)
                    End If
                Else
                    tempoClsSipPhone.m_szLine1Extension = szHsElement(1)
                    tempoClsSipPhone.m_szStatus = "Unknown"
                    If DoIsDeviceExistInGrid(tempoClsSipPhone, ESipPhoneStatus.Line1Extension) = False Then
                        SipPhoneGridAdd(tempoClsSipPhone, ESipPhoneStatus.Line1Extension)
                    End If
                End If
            Next
        End If

        If liOnline.Count > 0 Then
            For intMonitoredDeviceInfoIndex = 0 To liOnline.Count - 1

                ' Online records always have nine fields because the first pass built them that
                ' way, so indexes 0 to 8 are always present.
                szHsElement = liOnline(intMonitoredDeviceInfoIndex).Split(";"c)

                bIsRegisterStatusExpcted = True
                ' Works out again, per unit, whether it is registered with no handsets out of
                ' range. FailSetsOnly uses this to decide whether the unit's rows are included.
                If szHsElement(5) <> "Y" Or szHsElement(7) <> "" Then
                    bIsRegisterStatusExpcted = False
                End If

                ' The MAC and register status columns are upper-cased for display, and the
                ' firmware column is left unpadded because it is last.
                szOnlineSmartPhone = szHsElement(0).PadRight(15, " "c) _
                        & szHsElement(1).PadRight(20, " "c) _
                        & szHsElement(2).PadRight(20, " "c) _
                        & szHsElement(3).PadRight(20, " "c) _
                        & szHsElement(4).PadRight(20, " "c).ToUpper _
                        & szHsElement(5).PadRight(20, " "c).ToUpper _
                        & szHsElement(8) _
                        & vbCrLf

                ' The handset detail block is built only for units that report at least one
                ' in-range or out-of-range IPEI.
                If szHsElement(6) <> "" _
                                Or szHsElement(7) <> "" Then
                    ' Spaces are removed and the list is split on commas. An empty field splits
                    ' into one empty element, and the padding loop below extends both arrays to
                    ' exactly four entries. For example, "A1, B2" becomes {"A1","B2","",""}.
                    Dim aszHsInRangeDetail As String() = szHsElement(6).Replace(" ", "").Split(","c)
                    Dim aszHsOutOfRangeDetail As String()

                    ' The padding means indexes 0 to 3 can be read below without going out of
                    ' range. IPEIs beyond the fourth are never printed.
                    If aszHsInRangeDetail.Length < 4 Then
                        For intAddArrayIndex As Integer = aszHsInRangeDetail.Length To 3
                            ReDim Preserve aszHsInRangeDetail(intAddArrayIndex)
                            aszHsInRangeDetail(intAddArrayIndex) = ""
                        Next
                    End If
                    aszHsOutOfRangeDetail = szHsElement(7).Replace(" ", "").Split(","c)
                    If aszHsOutOfRangeDetail.Length < 4 Then
                        For intAddArrayIndex As Integer = aszHsOutOfRangeDetail.Length To 3
                            ReDim Preserve aszHsOutOfRangeDetail(intAddArrayIndex)
                            aszHsOutOfRangeDetail(intAddArrayIndex) = ""
                        Next
                    End If

                    szOnlineSmartPhoneForInTabReport = ""

                    ' At most four handset rows per unit. The first row always prints, even when
                    ' both lists are empty at index 0.
                    For intIPEIAccount As Integer = 0 To 3
                        'first row holds room number and extension, following rows hold the remaining IPEI
                        If intIPEIAccount = 0 Then
                            ' First row: room and extension padded to 15 each, then the in-range
                            ' IPEI padded to 20, then the out-of-range IPEI.
                            szOnlineSmartPhoneForInTabReport &= szHsElement(0).PadRight(15, " "c) _
                            & szHsElement(1).PadRight(15, " "c) _
                            & aszHsInRangeDetail(intIPEIAccount).PadRight(20, " "c) _
                            & aszHsOutOfRangeDetail(intIPEIAccount) _
                            & vbCrLf


                        Else

                            ' Stops at the first index where both lists are empty, so an empty
                            ' slot in the middle hides any later IPEIs.
                            If aszHsInRangeDetail(intIPEIAccount) = "" And aszHsOutOfRangeDetail(intIPEIAccount) = "" Then
                                Exit For
                            ElseIf aszHsInRangeDetail(intIPEIAccount) <> "" Then
                                ' PadLeft right-aligns, so the in-range IPEI ends at column 40 and
                                ' the out-of-range IPEI ends at column 60.
                                szOnlineSmartPhoneForInTabReport &= aszHsInRangeDetail(intIPEIAccount).PadLeft(40, " "c) _
                            & aszHsOutOfRangeDetail(intIPEIAccount).PadLeft(20, " "c) _
                            & vbCrLf
                            Else
                                ' With no in-range IPEI at this index, only the out-of-range IPEI
                                ' is printed, right-aligned to end at column 60.
                                szOnlineSmartPhoneForInTabReport &= aszHsOutOfRangeDetail(intIPEIAccount).PadLeft(60, " "c) _
                            & vbCrLf
                            End If
                        End If
                    Next
                    ' Each unit's block ends with a dashed separator, so blocks stay apart when
                    ' several units are appended together.
                    szOnlineSmartPhoneForInTabReport &= "------------------------------------------------------------------------------------" & vbCrLf

                    ' Full includes every unit and FailSetsOnly only abnormal ones; any other
                    ' value leaves the handset detail empty.
                    If g_iTextReportContentFormatIndex = EmailTextReportContentSelect.Full Then 'show all ipei
                        szHsDetailReport &= szOnlineSmartPhoneForInTabReport

                    ElseIf g_iTextReportContentFormatIndex = EmailTextReportContentSelect.FailSetsOnly Then 'only abnormal units
                        If bIsRegisterStatusExpcted = False Then
                            szHsDetailReport &= szOnlineSmartPhoneForInTabReport
                        End If
                    End If
                End If

                ' With any format other than Full or FailSetsOnly no rows are added, and the
                ' ONLINE section header below is then omitted.
                If g_iTextReportContentFormatIndex = EmailTextReportContentSelect.Full Then 'show all ipei
                    szOnlineSmartPhoneInTab &= szOnlineSmartPhone
                ElseIf g_iTextReportContentFormatIndex = EmailTextReportContentSelect.FailSetsOnly Then 'only abnormal units
                    If bIsRegisterStatusExpcted = False Then

                        szOnlineSmartPhoneInTab &= szOnlineSmartPhone
                    End If
                End If
            Next
        End If

        ' This section appears only if at least one row was added, so a FailSetsOnly run where
        ' every unit is healthy leaves out the ONLINE table completely.
        If szOnlineSmartPhoneInTab <> "" Then
            szErrMsgText &= vbCrLf & "ONLINE phone info:" & vbCrLf _
                            & "Room number    Line1 Extension     Line2 Extension     IP Address          MAC                 Registered          Base firmware" & vbCrLf
            szErrMsgText &= szOnlineSmartPhoneInTab
            szErrMsgText &= vbCrLf & "(Remarks: Y = registered, N = unregistered)" & vbCrLf & vbCrLf
        End If

        ' Not-listed entries are "IP;Line1 extension", printed with the IP padded to 20 and the
        ' extension upper-cased.
        If liNewPhoneOnline.Count > 0 Then
            szErrMsgText &= vbCrLf & "NOT LIST IN MASTER CONFIG FILE phone info:" & vbCrLf _
                            & "IP Address          Extension" & vbCrLf
            For intMonitoredDeviceInfoIndex = 0 To liNewPhoneOnline.Count - 1
                szHsElement = liNewPhoneOnline(intMonitoredDeviceInfoIndex).Split(";"c)
                szErrMsgText &= szHsElement(0).PadRight(20, " "c) _
                        & szHsElement(1).ToUpper _
                        & vbCrLf
            Next
            szErrMsgText &= vbCrLf & vbCrLf
        End If

        ' The handset section header is added only when some unit produced detail under the
        ' current content format.
        If szHsDetailReport <> "" Then
            szErrMsgText &= vbCrLf & "Handset Detail:" & vbCrLf _
                & "------------------------------------------------------------------------------------" & vbCrLf _
                & "Room number    Extension      In range(IPEI)      Out of range(IPEI)" & vbCrLf _
                & "------------------------------------------------------------------------------------" & vbCrLf _
                & szHsDetailReport _
                & vbCrLf _
                & vbCrLf
        End If



        ' A stopped run still writes a report, and this line marks it as ended by request.
        If g_bStopRequest = True Then
            szErrMsgText &= "         End test by stop request"
        End If
        szErrMsgText &= vbCrLf & vbCrLf & vbCrLf
        ' The same text is written to the file and kept in g_szSummaryReportInTab, and it is also
        ' the email body below.
        oDataLog.WriteMonitorReport(szFileName, szErrMsgText)

        g_szSummaryReportInTab = szErrMsgText

        ' An alert goes out only for a scheduled scan that was not stopped, with email alerts
        ' switched on. The fail-only option further restricts it to abnormal runs.
        If g_bStopRequest = False _
            AndAlso g_iToolRunTimeStatus = RunTimeMode.ScheduleScan Then
            If g_szEmailAlertMode = True Then
                If myForm.chkFailSetAlertOnly.Checked = True Then
                    If bIsMonitorUnitAbNormal = True Then
                        bCanSendAlert = True
                    Else
                        bCanSendAlert = False
                    End If
                Else
                    ' Without the fail-only option, every completed scheduled scan sends the
                    ' report, whether or not anything is abnormal.
                    bCanSendAlert = True

                End If
            End If
        End If

        If bCanSendAlert = True Then
            DoWriteProgressShow("Sending email alert ... please wait")
            ' Up to three attempts. iErrCode keeps the result of the last attempt, which the
            ' failure check below reads.
            For iSendMailRetry = 0 To 2
                iErrCode = g_oEmailAlert.SendEmail(g_szEmailSmtpServer, _
                                                    g_iEmailSmtpPort, _
                                                    g_szEmailUserName, _
                                                    g_szEmailFrom, _
                                                    g_szEmailPwd, _
                                                    g_szEmailTo, _
                                                    g_bRequireSSL, _
                                                    "CynoRel Phone Scheduled Scan Summary", _
                                                    szErrMsgText, _
                                                    szFileName, _
                                                    szAdditionalInfo)
                ' Leaves the loop on the first success, so a successful send is not repeated.
                If iErrCode = ErrorCode.OK Then
                    Exit For
                End If

            Next
            '****Error processing****
            If iErrCode <> ErrorCode.OK Then
                ' MsgBox is modal, so the display updates that follow wait until the user closes
                ' it.
                MsgBox("Error: [Failure sending mail]. " & vbCrLf & _
                "Alert mail send fail. Unable to connect to the remote server." _
                , MsgBoxStyle.OkOnly _
                , g_szMsgBoxTitle)
            End If
        End If

        ' These display updates run after reporting and any email. Substring(11, 5) takes five
        ' characters starting at index 11 of the end time and throws if the string is shorter than
        ' 16 characters.
        DoScheduleWriteTextBoxSummary()
        DoScheduleScanTimestand("Last scan end time: " & g_szReportEndTime.Substring(11, 5))
        DoScheduleScanOnlineUnitNum(liOnline.Count)
        DoScheduleScanLostUnitNum(intLostUnitNumber)

    End Sub

    ''' <summary>
    ''' Discovery version of the report: every record in m_dictScanDiscoveryIpRegisterStatus is
    ''' treated as online, and a unit is abnormal when it is unregistered or has a handset out of
    ''' range. The file text is both written and emailed, while g_szSummaryReportInTab gets a
    ''' shorter summary of its own.
    ''' </summary>
    Private Sub GenerateScanDiscoveryReport()
        Dim oDeviceStatusMac As Object
        Dim szMacKey As String

        Dim liOnline As New List(Of String)

        Dim szFileName As String = ""
        Dim szOnlineSmartPhoneInTab As String = ""
        Dim aszOnlineSmartPhoneInTab As String()
        Dim aszOnlineSmartPhoneDetail As String() = Nothing
        Dim iLoopIndex As Integer

        Dim iOnlineSmartPhoneDetailNumber As Integer = 0

        Dim iErrCode As modGlobal.ErrorCode
        Dim szAdditionalInfo As String = ""

        Dim bIsMonitorDeviceAbNormal As Boolean = False
        Dim bIsRegisterStatusExpcted As Boolean = True
        Dim szHsDetailReportForEmailAlert As String = ""

        Dim bCanSendAlert As Boolean = False

        Dim szOnlineSmartPhone As String = ""
        Dim szOnlineSmartPhoneForInTabReport As String = ""

        'different with monitor report !
        Dim szMonitorType As String = ""
        ' Builds the file name the same way as the monitor report, by removing spaces, slashes and
        ' colons from the start time.
        szFileName = g_szReportStartTime
        szFileName = szFileName.Replace(" ", "")
        szFileName = szFileName.Replace("/", "")
        szFileName = szFileName.Replace(":", "")
        szFileName = "VT_Monitor_" & szFileName & ".txt"

        g_szSchedulePrepareIpRangeInReport = ""
        DoSchedulePrepareIpRangeInReport()
        szOnlineSmartPhoneInTab &= "========================================================" & vbCrLf
        szOnlineSmartPhoneInTab &= "CynoRel SIP phone monitoring summary:" & vbCrLf
        szOnlineSmartPhoneInTab &= g_szSchedulePrepareIpRangeInReport & vbCrLf
        szOnlineSmartPhoneInTab &= "Start Time:                           " & g_szReportStartTime & vbCrLf
        szOnlineSmartPhoneInTab &= "End Time:                             " & g_szReportEndTime & vbCrLf
        szOnlineSmartPhoneInTab &= vbCrLf
        ' Scanned, under-monitoring and online counts are all the dictionary size, because
        ' discovery has no target list to compare against.
        szOnlineSmartPhoneInTab &= "Scanned CynoRel phone: " & m_dictScanDiscoveryIpRegisterStatus.Count & vbCrLf

        szOnlineSmartPhoneInTab &= vbCrLf
        szOnlineSmartPhoneInTab &= m_dictScanDiscoveryIpRegisterStatus.Count.ToString & " units under monitoring list" & vbCrLf
        szOnlineSmartPhoneInTab &= "    " & m_dictScanDiscoveryIpRegisterStatus.Count.ToString.PadRight(5, " "c) & "units ONLINE   ( " & NumOfUnitRegistered(False) & " Registered )" & vbCrLf
        szOnlineSmartPhoneInTab &= vbCrLf

        szOnlineSmartPhoneInTab &= vbCrLf & "ONLINE phone info:" & vbCrLf _
                        & "Room number    Line1 Extension     Line2 Extension     IP Address          MAC id              Registered          Base firmware" & vbCrLf
        '-----------Sort general phone list-----------------
        oDeviceStatusMac = m_dictScanDiscoveryIpRegisterStatus.Keys
        ' Collects the stored record strings (not the keys) so they can be sorted by their first
        ' field, the room number.
        For Each szMacKey In oDeviceStatusMac

            liOnline.Add(m_dictScanDiscoveryIpRegisterStatus(szMacKey))
        Next

        liOnline.Sort()

        '-----------End Sort general phone list-----------------

        If liOnline.Count > 0 Then
            For iLoopIndex = 0 To liOnline.Count - 1
                bIsRegisterStatusExpcted = True 'reset for each element
                aszOnlineSmartPhoneInTab = liOnline(iLoopIndex).Split(";"c)


                ' Uses the same nine-field layout as the monitor report, but the MAC and status
                ' columns are not upper-cased in this table.
                szOnlineSmartPhone = aszOnlineSmartPhoneInTab(0).PadRight(15, " "c) _
                        & aszOnlineSmartPhoneInTab(1).PadRight(20, " "c) _
                        & aszOnlineSmartPhoneInTab(2).PadRight(20, " "c) _
                        & aszOnlineSmartPhoneInTab(3).PadRight(20, " "c) _
                        & aszOnlineSmartPhoneInTab(4).PadRight(20, " "c) _
                        & aszOnlineSmartPhoneInTab(5).PadRight(20, " "c) _
                        & aszOnlineSmartPhoneInTab(8) _
                        & vbCrLf
                ' Registration is tested by looking for ";Y" anywhere in the whole record, not by
                ' comparing field 5. NumOfUnitRegistered uses the same test, so the counts agree
                ' with this list.
                If InStr(liOnline(iLoopIndex), ";Y") = 0 Then
                    ' Grows the array by one for each unregistered record. It stays Nothing when
                    ' every record contains ";Y".
                    ReDim Preserve aszOnlineSmartPhoneDetail(iOnlineSmartPhoneDetailNumber)
                    aszOnlineSmartPhoneDetail(iOnlineSmartPhoneDetailNumber) = liOnline(iLoopIndex)
                    iOnlineSmartPhoneDetailNumber += 1
                    bIsMonitorDeviceAbNormal = True
                    bIsRegisterStatusExpcted = False
                End If

                ' Only an out-of-range IPEI makes the unit abnormal here. In-range IPEIs alone
                ' just produce detail rows.
                If aszOnlineSmartPhoneInTab(6) <> "" _
                                Or aszOnlineSmartPhoneInTab(7) <> "" Then

                    If aszOnlineSmartPhoneInTab(7) <> "" Then
                        bIsRegisterStatusExpcted = False
                        bIsMonitorDeviceAbNormal = True
                    End If


                    ' Same padding to four IPEI slots and the same row layout as in
                    ' GenerateMonitorReport.
                    Dim aszHsInRangeDetail As String() = aszOnlineSmartPhoneInTab(6).Replace(" ", "").Split(","c)
                    Dim aszHsOutOfRangeDetail As String()

                    If aszHsInRangeDetail.Length < 4 Then
                        For intAddArrayIndex As Integer = aszHsInRangeDetail.Length To 3
                            ReDim Preserve aszHsInRangeDetail(intAddArrayIndex)
                            aszHsInRangeDetail(intAddArrayIndex) = ""
                        Next
                    End If
                    aszHsOutOfRangeDetail = aszOnlineSmartPhoneInTab(7).Replace(" ", "").Split(","c)
                    If aszHsOutOfRangeDetail.Length < 4 Then
                        For intAddArrayIndex As Integer = aszHsOutOfRangeDetail.Length To 3
                            ReDim Preserve aszHsOutOfRangeDetail(intAddArrayIndex)
                            aszHsOutOfRangeDetail(intAddArrayIndex) = ""
                        Next
                    End If

                    szOnlineSmartPhoneForInTabReport = ""

                    For intIPEIAccount As Integer = 0 To 3
                        'first row holds room number and extension, following rows hold the remaining IPEI
                        If intIPEIAccount = 0 Then

                            szOnlineSmartPhoneForInTabReport &= aszOnlineSmartPhoneInTab(0).PadRight(15, " "c) _
                            & aszOnlineSmartPhoneInTab(1).PadRight(15, " "c) _
                            & aszHsInRangeDetail(intIPEIAccount).PadRight(20, " "c) _
                            & aszHsOutOfRangeDetail(intIPEIAccount) _
                            & vbCrLf

                        Else

                            If aszHsInRangeDetail(intIPEIAccount) = "" And aszHsOutOfRangeDetail(intIPEIAccount) = "" Then
                                Exit For
                            ElseIf aszHsInRangeDetail(intIPEIAccount) <> "" Then
                                szOnlineSmartPhoneForInTabReport &= aszHsInRangeDetail(intIPEIAccount).PadLeft(40, " "c) _
                            & aszHsOutOfRangeDetail(intIPEIAccount).PadLeft(20, " "c) _
                            & vbCrLf
                            Else
                                szOnlineSmartPhoneForInTabReport &= aszHsOutOfRangeDetail(intIPEIAccount).PadLeft(60, " "c) _
                            & vbCrLf
                            End If
                        End If
                    Next
                    szOnlineSmartPhoneForInTabReport &= "------------------------------------------------------------------------------------" & vbCrLf

                    ' Handset blocks follow the content format: all units for Full, only abnormal
                    ' units for FailSetsOnly, none otherwise.
                    If g_iTextReportContentFormatIndex = EmailTextReportContentSelect.Full Then 'show all ipei
                        szHsDetailReportForEmailAlert &= szOnlineSmartPhoneForInTabReport

                    ElseIf g_iTextReportContentFormatIndex = EmailTextReportContentSelect.FailSetsOnly Then 'only abnormal units
                        If bIsRegisterStatusExpcted = False Then
                            szHsDetailReportForEmailAlert &= szOnlineSmartPhoneForInTabReport
                        End If
                    End If
                End If

                ' The unit's table row follows the same format rule, so unregistered or
                ' out-of-range units are the only ones listed under FailSetsOnly.
                If g_iTextReportContentFormatIndex = EmailTextReportContentSelect.Full Then 'show all ipei
                    szOnlineSmartPhoneInTab &= szOnlineSmartPhone
                ElseIf g_iTextReportContentFormatIndex = EmailTextReportContentSelect.FailSetsOnly Then 'only abnormal units
                    If bIsRegisterStatusExpcted = False Then
                        szOnlineSmartPhoneInTab &= szOnlineSmartPhone
                    End If
                End If
            Next
        End If

        '====================handset detail====================================================
        szOnlineSmartPhoneInTab &= vbCrLf & "(Remarks: Y = registered, N = unregistered)" & vbCrLf & vbCrLf & vbCrLf
        ' The handset detail header is added only when at least one block was collected under the
        ' current format.
        If szHsDetailReportForEmailAlert <> "" Then
            szOnlineSmartPhoneInTab &= vbCrLf & "Handset Detail:" & vbCrLf _
                & "------------------------------------------------------------------------------------" & vbCrLf _
                & "Room number    Extension      In range(IPEI)      Out of range(IPEI)" & vbCrLf _
                & "------------------------------------------------------------------------------------" & vbCrLf _
                & szHsDetailReportForEmailAlert _
                & vbCrLf _
                & vbCrLf
        End If

        '====================End Handset detail================================================
        If g_bStopRequest = True Then
            szOnlineSmartPhoneInTab &= "         End test by stop request"
        End If
        szOnlineSmartPhoneInTab &= vbCrLf & vbCrLf & vbCrLf
        ' The file gets the full table, and g_szSummaryReportInTab is rebuilt below as a shorter
        ' on-screen summary.
        oDataLog.WriteMonitorReport(szFileName, szOnlineSmartPhoneInTab)
        g_szSummaryReportInTab = "" 'for monitoring to display un register device number
        '------------------------------------------------------------------------------------------------------
        g_szSummaryReportInTab &= "Summary:" & vbCrLf & "Start Time: " & g_szReportStartTime & vbCrLf & "Scanned CynoRel phone: " & liOnline.Count & vbCrLf & vbCrLf
        g_szSummaryReportInTab &= liOnline.Count.ToString & " units under monitoring list" & vbCrLf
        g_szSummaryReportInTab &= "    " & liOnline.Count.ToString.PadRight(5, " "c) & "units ONLINE   ( " & NumOfUnitRegistered(False) & " Registered )" & vbCrLf & vbCrLf

        ' The two counts differ only when some record lacks ";Y", and every such record was stored
        ' in aszOnlineSmartPhoneDetail above. So the array is never Nothing inside this block.
        If liOnline.Count <> NumOfUnitRegistered(False) Then
            g_szSummaryReportInTab &= "NOT REGISTERED phones info:" & vbCrLf _
                        & "Room number            Extension        IP Address       MAC id           Registered       Base firmware" & vbCrLf
            ' The summary table uses a narrower layout (23/17 columns) and leaves out Line2, field
            ' 2.
            For iLoopIndex = 0 To aszOnlineSmartPhoneDetail.Length - 1
                aszOnlineSmartPhoneInTab = aszOnlineSmartPhoneDetail(iLoopIndex).Split(";"c)
                g_szSummaryReportInTab &= aszOnlineSmartPhoneInTab(0).PadRight(23, " "c) _
                        & aszOnlineSmartPhoneInTab(1).PadRight(17, " "c) _
                        & aszOnlineSmartPhoneInTab(3).PadRight(17, " "c) _
                        & aszOnlineSmartPhoneInTab(4).PadRight(17, " "c).ToUpper _
                        & aszOnlineSmartPhoneInTab(5).PadRight(17, " "c) _
                        & aszOnlineSmartPhoneInTab(8) _
                        & vbCrLf

            Next
        End If


        ' The variable is reused to build the summary's handset list, so the file-report content
        ' is cleared first.
        szHsDetailReportForEmailAlert = ""

        If liOnline.Count > 0 Then

            For iLoopIndex = 0 To liOnline.Count - 1
                aszOnlineSmartPhoneInTab = liOnline(iLoopIndex).Split(";"c)
                ' Any unit with in-range or out-of-range IPEIs gets a row, but only the
                ' out-of-range list (field 7) is printed. Units with only in-range handsets show
                ' an empty third column.
                If aszOnlineSmartPhoneInTab(6) <> "" _
                                    Or aszOnlineSmartPhoneInTab(7) <> "" Then

                    szHsDetailReportForEmailAlert &= aszOnlineSmartPhoneInTab(0).PadRight(23, " "c) _
                        & aszOnlineSmartPhoneInTab(1).PadRight(17, " "c) _
                        & aszOnlineSmartPhoneInTab(7) _
                        & vbCrLf

                End If
            Next
        End If

        If szHsDetailReportForEmailAlert <> "" Then
            g_szSummaryReportInTab &= vbCrLf & "Handset Detail:" & vbCrLf _
                        & "Room number            Extension        Out of range(IPEI)" & vbCrLf & szHsDetailReportForEmailAlert _
                        & vbCrLf
        End If
        ' The summary names the generated file so the user can find the full report.
        g_szSummaryReportInTab &= vbCrLf & vbCrLf & "Detail log file """ & szFileName & """ generated" & vbCrLf
        If g_bStopRequest = True Then
            g_szSummaryReportInTab &= "Remarks: Stop request" & vbCrLf
        End If

        ' Same alert conditions as the monitor report. The abnormal flag here covers unregistered
        ' units and out-of-range handsets.
        If g_bStopRequest = False _
            AndAlso g_iToolRunTimeStatus = RunTimeMode.ScheduleScan Then
            If g_szEmailAlertMode = True Then
                If myForm.chkFailSetAlertOnly.Checked = True Then
                    If bIsMonitorDeviceAbNormal = True Then
                        bCanSendAlert = True
                    Else
                        bCanSendAlert = False
                    End If
                Else
                    bCanSendAlert = True
                End If
            End If

        End If

        If bCanSendAlert = True Then
            DoWriteProgressShow("Sending email alert ... please wait")
            ' Up to three send attempts. Unlike the monitor report, the email body is the full
            ' file text, not the on-screen summary.
            For iLoopIndex = 0 To 2
                iErrCode = g_oEmailAlert.SendEmail(g_szEmailSmtpServer, _
                                                    g_iEmailSmtpPort, _
                                                    g_szEmailUserName, _
                                                    g_szEmailFrom, _
                                                    g_szEmailPwd, _
                                                    g_szEmailTo, _
                                                    g_bRequireSSL, _
                                                    "CynoRel Phone Scheduled Scan Summary", _
                                                    szOnlineSmartPhoneInTab, _
                                                    szFileName, _
                                                    szAdditionalInfo)
                If iErrCode = ErrorCode.OK Then
                    Exit For
                End If

            Next
            '****Error processing****
            If iErrCode <> ErrorCode.OK Then
                ' On final failure, szAdditionalInfo is written to the system log under the email
                ' log name before the modal message is shown.
                oDataLog.WriteSystemLog(SystemLogName.Send_Monitoring_Report_Email.ToString _
                                        , szAdditionalInfo)
                MsgBox("Failure to send mail. " _
                , MsgBoxStyle.OkOnly _
                , g_szMsgBoxTitle)
            End If
        End If
        DoScheduleWriteTextBoxSummary()


        DoScheduleScanTimestand("Last scan end time: " & g_szReportEndTime.Substring(11, 5))
        DoScheduleScanOnlineUnitNum(liOnline.Count)
        ' The lost-unit figure for discovery is online minus registered. For example, 30 records
        ' with 27 containing ";Y" shows 3.
        DoScheduleDiscoveryScanLostUnitNum(liOnline.Count - NumOfUnitRegistered(False))

    End Sub

    ''' <summary>
    ''' For each character szContent is short of iPadLen, two spaces are appended, so the result is
    ''' longer than iPadLen. For example, ("ab", 5) adds 3 × 2 spaces and returns 8 characters.
    ''' Input that is already long enough is returned unchanged.
    ''' </summary>
    Private Function PadRightSpaceFunc(szContent As String, iPadLen As Int32) As String
        Dim i As Integer
        If iPadLen > szContent.Length Then
            For i = 1 To iPadLen - szContent.Length
                szContent &= "  "
            Next
        End If

        Return szContent
    End Function


    '*******************************************************************************
    'Purpose:   Count number of Register units
    'Input:     bExcelCompare as boolean
    'Output:    Number of registration
    'Comment:   Based on the bExcelCompare flag to know which type of report needs to count register units.
    '           If bExcelCompare = True: Use for monitor report, else use for summary report of periodic scan
    '           or periodic discovery.
    '
    '           This function will call where requires to show the information in the summary scan result 
    '           report after scan test.
    '*******************************************************************************
    Private Function NumOfUnitRegistered(ByVal bExcelCompare As Boolean) As Integer
        Dim oDeviceStatusMac As Object
        Dim szMacKey As String
        Dim iNumOfRegister As Integer = 0

        ' The monitor branch compares the register-status field exactly with "Y". In this file the
        ' function is called only with False.
        If bExcelCompare = True Then
            oDeviceStatusMac = m_dictMonitorDeviceInfo.Keys
            For Each szMacKey In oDeviceStatusMac
                If m_dictMonitorDeviceInfo(szMacKey).szRegisterStatus = "Y" Then
                    iNumOfRegister += 1
                End If
            Next
        Else
            ' The discovery branch counts records that contain ";Y" anywhere, the same test
            ' GenerateScanDiscoveryReport uses to collect unregistered units.
            oDeviceStatusMac = m_dictScanDiscoveryIpRegisterStatus.Keys
            For Each szMacKey In oDeviceStatusMac
                If InStr(m_dictScanDiscoveryIpRegisterStatus(szMacKey), ";Y") > 0 Then
                    iNumOfRegister += 1
                End If
            Next
        End If

        Return iNumOfRegister
    End Function

    ''' <summary>
    ''' Resets both class-level counters before any work item is queued, and prepares the update IP
    ''' pool from the given addresses.
    ''' </summary>
    Public Sub UpdateDeviceRootPwd(ByVal aszIpElement() As String)
        m_iUpdatePwdThreadIndex = -1
        m_iUpdatePwdThreadIndexCount = 0

        ' The pool must be prepared before the loop below, because the number of work items is
        ' read from m_dictUpdateIPPool.
        InitUpdatePwdIPPool(aszIpElement)

        'Reset dictionary and table row
        g_dictSipPhone.Clear()
        ' Empties the shared phone dictionary, the grid rows and the discovery status records
        ' before the workers run, so results from earlier scans do not mix with this pass.
        myForm.dgvSipPhone.Rows.Clear()
        m_dictScanDiscoveryIpRegisterStatus.Clear()

        ' Queues one work item per pool entry. The count is read once, when the loop starts.
        For i As Integer = 0 To m_dictUpdateIPPool.Count - 1
            ThreadPool.QueueUserWorkItem(New WaitCallback( _
            Sub(a0 As Object)
                ' The loop index is passed as the state argument, but the callback ignores a0 and
                ' every work item calls UpdatePwdThreadProc in the same way.
                UpdatePwdThreadProc()
            End Sub), _
                i
            )
        Next
    End Sub

End Class
