' Reads status values from the web portal of LS series devices over HTTP or HTTPS. Each function
' builds a URL for a .kl1 page and fetches it with SendHttpWebRequest. It logs the URL and the raw
' body through oDataLog.HtmlLog, then scrapes values by splitting the HTML on line feeds and
' matching fixed cell markers at fixed line offsets from them. The caller's cookie container is
' sent only on HTTPS; plain HTTP sends Nothing. Results come back through ByRef parameters with a
' modGlobal.ErrorCode, and a failed request returns its code before any parsing.
Imports SpreadsheetLight
Imports System.Net
Partial Public Class clsFirmwareThread

    ''' <summary>
    ''' Logger used by every function here before its first request. HtmlLog gets URLs, raw page
    ''' bodies and request errors, and OperationLog gets the parsed values.
    ''' </summary>
    Dim oDataLog As clsDataLog

#Region "Http AP Setting"
    ''' <summary>
    ''' Scrapes system_handset_status.kl1 for handset slots 1 to 4: firmware version, Android
    ''' version, and the room number of each registered handset. Each room number goes into the
    ''' in-range or out-of-range list according to the link state. The two lists belong to the
    ''' caller and are only appended to here, never cleared.
    ''' </summary>
    Public Function ReadLsSeriesHsVersionHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, _
                                                  ByRef szHs1Ver As String, ByRef szHs2Ver As String, ByRef szHs3Ver As String, ByRef szHs4Ver As String, _
                                                  ByRef szHs1AndroidVer As String, ByRef szHs2AndroidVer As String, ByRef szHs3AndroidVer As String, ByRef szHs4AndroidVer As String, _
                                                  ByRef alInRangeHsList As ArrayList, ByRef alOutRangeHsList As ArrayList, _
                                                  ByRef szErrorString As String) As modGlobal.ErrorCode
        Dim szResponseString As String = ""
        Dim Err As modGlobal.ErrorCode
        Dim szUrl As String = ""
        Dim szPage As String = "system_handset_status.kl1"
        Dim szResult() As String
        Dim i As Integer
        Dim szHssStatus As String
        Dim bIsAndroidType As Boolean = False

        ' Only the four firmware versions are reset. The Android version outputs keep the caller's
        ' values unless a registered row for that handset is found.
        szHs1Ver = ""
        szHs2Ver = ""
        szHs3Ver = ""
        szHs4Ver = ""

        oDataLog.HtmlLog(szIpAddress, "<< GetHsVersion >>")

        ' HTTPS requests carry the caller's cookie container and HTTP requests pass Nothing; the
        ' query string is the same for both.
        If bIsHttps = True Then
            szUrl = "https://" & szIpAddress & "/" & szPage & "?bypass=changepassword"
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)

        Else ' For http
            szUrl = "http://" & szIpAddress & "/" & szPage & "?bypass=changepassword"
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
        End If
        ' The body is logged before the error check, so whatever came back is recorded even when
        ' the request failed.
        oDataLog.HtmlLog(szIpAddress, szResponseString)

        ' On failure the code from SendHttpWebRequest is returned with its szErrorString, and the
        ' versions stay empty.
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If

        ' The whole response is lowered first, so the Android column header is found in any letter
        ' case. When it is present, every registered row reads its Android version from the fifth
        ' line after the marker; otherwise "-" is stored.
        If (szResponseString.ToLower().Contains("<th>android version") = True) Then
            bIsAndroidType = True
        End If

        Dim szHsRoomNumber As String
        ' The split is on line feeds only, so each line may still end in a carriage return, which
        ' is stripped per cell below.
        szResult = szResponseString.Split(Chr(&HA))
        ' Row layout from the marker line i: i+2 registration state, i+3 room number, i+4 firmware
        ' version, i+5 Android version, i+7 link state. The IndexOf test on "Registered" is
        ' case-sensitive, so a cell reading "Unregistered" does not pass it.
        For i = 0 To szResult.Length - 1
            ''' HANDSET 1 STATUS full status "<td>1:</td>" --> find "Registered" under "StatusTitle"
            If szResult(i).IndexOf("<td>1:</td>") > -1 AndAlso szResult(i + 2).IndexOf("Registered") > -1 Then
                ' Example: "  <td>1.2.3 </td>" plus a carriage return becomes "1.2.3". Every space
                ' is removed, including any inside the version text.
                szHs1Ver = szResult(i + 4)
                szHs1Ver = szHs1Ver.Replace(Chr(&HD), "")
                szHs1Ver = szHs1Ver.Replace("<td>", "")
                szHs1Ver = szHs1Ver.Replace("</td>", "")
                szHs1Ver = szHs1Ver.Replace(" ", "")
                ' Unlike the version, the room number keeps its inner spaces and is only trimmed
                ' when added to a list. For example, "<td> 101 </td>" is stored as "101".
                szHsRoomNumber = szResult(i + 3)
                szHsRoomNumber = szHsRoomNumber.Replace(Chr(&HD), "")
                szHsRoomNumber = szHsRoomNumber.Replace("<td>", "")
                szHsRoomNumber = szHsRoomNumber.Replace("</td>", "")
                ' The link state is compared exactly after trimming. Text other than
                ' "Synchronized" or "Out Of Range", including a change of letter case, adds the
                ' room number to neither list.
                szHssStatus = szResult(i + 7).Replace(Chr(&HD), "").Replace("<td>", "").Replace("</td>", "").Trim()
                If (szHssStatus = "Synchronized") Then
                    alInRangeHsList.Add(szHsRoomNumber.Trim)
                ElseIf (szHssStatus = "Out Of Range") Then
                    alOutRangeHsList.Add(szHsRoomNumber.Trim)
                End If
                If (bIsAndroidType = True) Then
                    szHs1AndroidVer = szResult(i + 5)
                    szHs1AndroidVer = szHs1AndroidVer.Replace(Chr(&HD), "")
                    szHs1AndroidVer = szHs1AndroidVer.Replace("<td>", "")
                    szHs1AndroidVer = szHs1AndroidVer.Replace("</td>", "")
                    szHs1AndroidVer = szHs1AndroidVer.Replace(" ", "")
                Else
                    szHs1AndroidVer = "-"
                End If
            End If

            ' Same steps as handset 1, for the row marked "<td>2:</td>".
            If szResult(i).IndexOf("<td>2:</td>") > -1 AndAlso szResult(i + 2).IndexOf("Registered") > -1 Then
                szHs2Ver = szResult(i + 4)
                szHs2Ver = szHs2Ver.Replace(Chr(&HD), "")
                szHs2Ver = szHs2Ver.Replace("<td>", "")
                szHs2Ver = szHs2Ver.Replace("</td>", "")
                szHs2Ver = szHs2Ver.Replace(" ", "")
                szHsRoomNumber = szResult(i + 3)
                szHsRoomNumber = szHsRoomNumber.Replace(Chr(&HD), "")
                szHsRoomNumber = szHsRoomNumber.Replace("<td>", "")
                szHsRoomNumber = szHsRoomNumber.Replace("</td>", "")
                szHssStatus = szResult(i + 7).Replace(Chr(&HD), "").Replace("<td>", "").Replace("</td>", "").Trim()
                If (szHssStatus = "Synchronized") Then
                    alInRangeHsList.Add(szHsRoomNumber.Trim)
                ElseIf (szHssStatus = "Out Of Range") Then
                    alOutRangeHsList.Add(szHsRoomNumber.Trim)
                End If
                If (bIsAndroidType = True) Then
                    szHs2AndroidVer = szResult(i + 5)
                    szHs2AndroidVer = szHs2AndroidVer.Replace(Chr(&HD), "")
                    szHs2AndroidVer = szHs2AndroidVer.Replace("<td>", "")
                    szHs2AndroidVer = szHs2AndroidVer.Replace("</td>", "")
                    szHs2AndroidVer = szHs2AndroidVer.Replace(" ", "")
                Else
                    szHs2AndroidVer = "-"
                End If
            End If

            ' Same steps as handset 1, for the row marked "<td>3:</td>".
            If szResult(i).IndexOf("<td>3:</td>") > -1 AndAlso szResult(i + 2).IndexOf("Registered") > -1 Then
                szHs3Ver = szResult(i + 4)
                szHs3Ver = szHs3Ver.Replace(Chr(&HD), "")
                szHs3Ver = szHs3Ver.Replace("<td>", "")
                szHs3Ver = szHs3Ver.Replace("</td>", "")
                szHs3Ver = szHs3Ver.Replace(" ", "")
                szHsRoomNumber = szResult(i + 3)
                szHsRoomNumber = szHsRoomNumber.Replace(Chr(&HD), "")
                szHsRoomNumber = szHsRoomNumber.Replace("<td>", "")
                szHsRoomNumber = szHsRoomNumber.Replace("</td>", "")
                szHssStatus = szResult(i + 7).Replace(Chr(&HD), "").Replace("<td>", "").Replace("</td>", "").Trim()
                If (szHssStatus = "Synchronized") Then
                    alInRangeHsList.Add(szHsRoomNumber.Trim)
                ElseIf (szHssStatus = "Out Of Range") Then
                    alOutRangeHsList.Add(szHsRoomNumber.Trim)
                End If
                If (bIsAndroidType = True) Then
                    szHs3AndroidVer = szResult(i + 5)
                    szHs3AndroidVer = szHs3AndroidVer.Replace(Chr(&HD), "")
                    szHs3AndroidVer = szHs3AndroidVer.Replace("<td>", "")
                    szHs3AndroidVer = szHs3AndroidVer.Replace("</td>", "")
                    szHs3AndroidVer = szHs3AndroidVer.Replace(" ", "")
                Else
                    szHs3AndroidVer = "-"
                End If
            End If

            ' Same steps as handset 1, for the row marked "<td>4:</td>".
            If szResult(i).IndexOf("<td>4:</td>") > -1 AndAlso szResult(i + 2).IndexOf("Registered") > -1 Then
                szHs4Ver = szResult(i + 4)
                szHs4Ver = szHs4Ver.Replace(Chr(&HD), "")
                szHs4Ver = szHs4Ver.Replace("<td>", "")
                szHs4Ver = szHs4Ver.Replace("</td>", "")
                szHs4Ver = szHs4Ver.Replace(" ", "")
                szHsRoomNumber = szResult(i + 3)
                szHsRoomNumber = szHsRoomNumber.Replace(Chr(&HD), "")
                szHsRoomNumber = szHsRoomNumber.Replace("<td>", "")
                szHsRoomNumber = szHsRoomNumber.Replace("</td>", "")
                szHssStatus = szResult(i + 7).Replace(Chr(&HD), "").Replace("<td>", "").Replace("</td>", "").Trim()
                If (szHssStatus = "Synchronized") Then
                    alInRangeHsList.Add(szHsRoomNumber.Trim)
                ElseIf (szHssStatus = "Out Of Range") Then
                    alOutRangeHsList.Add(szHsRoomNumber.Trim)
                End If
                If (bIsAndroidType = True) Then
                    szHs4AndroidVer = szResult(i + 5)
                    szHs4AndroidVer = szHs4AndroidVer.Replace(Chr(&HD), "")
                    szHs4AndroidVer = szHs4AndroidVer.Replace("<td>", "")
                    szHs4AndroidVer = szHs4AndroidVer.Replace("</td>", "")
                    szHs4AndroidVer = szHs4AndroidVer.Replace(" ", "")
                Else
                    szHs4AndroidVer = "-"
                End If
            End If
        Next

        ' Err can only be Ok here, because every failure returned earlier; a page with no matching
        ' rows still counts as success.
        Return Err
    End Function
#End Region

#Region "Http Read Firmware Version LS series"
    ''' <summary>
    ''' Reads MAC, model, firmware version, serial number, frequency band and configuration version from
    ''' the rows of system_status.kl1 ("&lt;td&gt;Label:&lt;/td&gt;" with the value on the next line). A page
    ''' without firmware version or MAC is an error.
    ''' </summary>
    Public Function ReadLsSeriesFirmwareVersionHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, _
                                                        ByRef szMac As String, ByRef szModelNumber As String, ByRef szFirmwareVersion As String, _
                                                        ByRef szSerialNumber As String, ByRef szFrequencyBand As String, ByRef szCfgVer As String, _
                                                        ByRef szErrorString As String) As modGlobal.ErrorCode
        Dim szResponseString As String = ""
        Dim Err As modGlobal.ErrorCode
        Dim szResult() As String
        ' The URL is built once, and the protocol is the only part that depends on bIsHttps.
        Dim szUrl As String = If(bIsHttps, "https://", "http://") & szIpAddress & "/system_status.kl1?bypass=changepassword"

        ' Every output, including the error text, is cleared first, so a successful call returns
        ' szErrorString as "".
        szMac = ""
        szModelNumber = ""
        szFirmwareVersion = ""
        szSerialNumber = ""
        szFrequencyBand = ""
        szCfgVer = ""
        szErrorString = ""

        oDataLog.HtmlLog(szIpAddress, "<< GetFirmwareVersion >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        ' Cookies go only with HTTPS, the same rule as the other readers.
        Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, If(bIsHttps, oCookies, Nothing), szResponseString, szErrorString)
        oDataLog.HtmlLog(szIpAddress, szResponseString)
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If

        ' Carriage returns are removed from the whole body before the split, so the lines handed
        ' to GetLsSeriesTableValue end without them.
        szResult = szResponseString.Replace(Chr(&HD), "").Split(Chr(&HA))
        ' Each label is looked up separately from the top of the page. A missing row leaves that
        ' output as "", and only the firmware version and MAC are checked afterwards.
        szMac = GetLsSeriesTableValue(szResult, "MAC Address")
        szModelNumber = GetLsSeriesTableValue(szResult, "Model")
        szFirmwareVersion = GetLsSeriesTableValue(szResult, "Firmware Version")
        szSerialNumber = GetLsSeriesTableValue(szResult, "Serial Number")
        szFrequencyBand = GetLsSeriesTableValue(szResult, "Frequency Band")
        szCfgVer = GetLsSeriesTableValue(szResult, "Configuration Version")
        ' Logged before validation, so empty fields show up as [] in the operation log.
        oDataLog.OperationLog(szIpAddress, "Get model [" & szModelNumber & "], MAC [" & szMac & "], firmware version [" & szFirmwareVersion & "], configuration version [" & szCfgVer & "]")

        ' Firmware version is checked before MAC, so a page missing both returns
        ' WebFirmwareVersionNotFound. An empty model, serial number, band or configuration version
        ' is not an error.
        If (szFirmwareVersion = "") Then
            szErrorString = "Error: Cannot find the firmware version in web portal."
            Return modGlobal.ErrorCode.WebFirmwareVersionNotFound
        ElseIf (szMac = "") Then
            szErrorString = "Error: Cannot find the MAC address in web portal."
            Return modGlobal.ErrorCode.WebMacAddressNotFound
        End If
        Return modGlobal.ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Value of the table row whose label cell is "&lt;td&gt;szLabel:&lt;/td&gt;": the next line without
    ''' cell tags; "" when there is no such row.
    ''' </summary>
    Private Function GetLsSeriesTableValue(ByVal szResult() As String, ByVal szLabel As String) As String
        ' Returns the value from the first line containing the exact "<td>Label:</td>" marker. For
        ' example, "Model" matches "<td>Model:</td>" followed by "<td>ABC</td>" and yields "ABC",
        ' but it does not match "<td>Model Name:</td>".
        Dim i As Integer
        ' The loop stops one line before the end so that szResult(i + 1) always exists. A label on
        ' the last line counts as not found.
        For i = 0 To szResult.Length - 2
            If (szResult(i).IndexOf("<td>" & szLabel & ":</td>") > -1) Then
                Return StripLsSeriesTableCell(szResult(i + 1))
            End If
        Next i
        Return ""
    End Function

    ''' <summary>
    ''' Removes only the exact plain tags &lt;tr&gt;, &lt;/tr&gt;, &lt;td&gt; and &lt;/td&gt;, plus
    ''' carriage returns, then trims the ends. Tags with attributes and inner spaces are kept, so
    ''' callers that want spaceless versions strip spaces themselves.
    ''' </summary>
    Private Function StripLsSeriesTableCell(ByVal szLine As String) As String
        Return szLine.Replace(Chr(&HD), "").Replace("<tr>", "").Replace("</tr>", "").Replace("<td>", "").Replace("</td>", "").Trim()
    End Function
#End Region

#Region "Http Read Handset Status LS series"
    ''' <summary>
    ''' Reads the handset status page into the four handset slots (index 0 to 3 = handset 1 to 4): registration
    ''' state, and for a registered handset its IPEI, firmware version, Android version ("-" when the page has
    ''' no Android column) and link state. Row layout as in ReadLsSeriesHsVersionHttpFunc.
    ''' </summary>
    Public Function ReadLsSeriesHsVersionHttpFunc2(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, _
                                                   ByRef aszHsVer() As String, ByRef aeHsRegStatus() As EHandsetRegStatus, ByRef aeHsLinkStatus() As EHandsetLinkStatus, _
                                                   ByRef aszAndroidVer() As String, ByRef aszHsIpei() As String, _
                                                   ByRef szErrorString As String) As modGlobal.ErrorCode
        Dim szResponseString As String = ""
        Dim Err As modGlobal.ErrorCode
        Dim szResult() As String
        Dim szHsStatus As String
        Dim bIsAndroidType As Boolean
        Dim i, iHs As Integer
        ' Same page and query string as ReadLsSeriesHsVersionHttpFunc, with the protocol chosen by
        ' bIsHttps.
        Dim szUrl As String = If(bIsHttps, "https://", "http://") & szIpAddress & "/system_handset_status.kl1?bypass=changepassword"

        ' All five arrays must have at least four elements. Each slot is reset, so a handset whose
        ' row is missing or unreadable comes back as None with empty strings.
        For iHs = 0 To 3
            aszHsVer(iHs) = ""
            aeHsRegStatus(iHs) = EHandsetRegStatus.None
            aeHsLinkStatus(iHs) = EHandsetLinkStatus.None
            aszAndroidVer(iHs) = ""
            aszHsIpei(iHs) = ""
        Next
        szErrorString = ""

        oDataLog.HtmlLog(szIpAddress, "<< GetHsVersion >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, If(bIsHttps, oCookies, Nothing), szResponseString, szErrorString)
        oDataLog.HtmlLog(szIpAddress, szResponseString)
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If

        ' Lowering the response makes the Android column check case-insensitive; without that
        ' column every registered slot gets "-".
        bIsAndroidType = szResponseString.ToLower().Contains("<th>android version")
        szResult = szResponseString.Split(Chr(&HA))
        ' Each handset slot rescans the split page from the top, and the first line carrying its
        ' marker wins.
        For iHs = 0 To 3
            ' Line i holds "<td>N:</td>"; i+2 status, i+3 IPEI, i+4 version, i+5 Android version, i+7 link state.
            For i = 0 To szResult.Length - 8
                ' The marker is built from the slot index; for example iHs = 2 searches for
                ' "<td>3:</td>".
                If szResult(i).IndexOf("<td>" & (iHs + 1) & ":</td>") > -1 Then
                    szHsStatus = StripLsSeriesTableCell(szResult(i + 2))
                    ' "Unregistered" is tested first, and cell text containing neither word leaves
                    ' the slot at None with no IPEI or version. Only registered slots read the
                    ' other columns.
                    If szHsStatus.Contains("Unregistered") Then
                        aeHsRegStatus(iHs) = EHandsetRegStatus.Unregistered
                    ElseIf szHsStatus.Contains("Registered") Then
                        aeHsRegStatus(iHs) = EHandsetRegStatus.Registered
                        aszHsIpei(iHs) = StripLsSeriesTableCell(szResult(i + 3))
                        ' Spaces are removed from the version after tag stripping, matching the
                        ' format returned by ReadLsSeriesHsVersionHttpFunc.
                        aszHsVer(iHs) = StripLsSeriesTableCell(szResult(i + 4)).Replace(" ", "")
                        aszAndroidVer(iHs) = If(bIsAndroidType, StripLsSeriesTableCell(szResult(i + 5)).Replace(" ", ""), "-")
                        ' Link text other than these two exact values leaves the link state at
                        ' None.
                        Select Case StripLsSeriesTableCell(szResult(i + 7))
                            Case "Synchronized"
                                aeHsLinkStatus(iHs) = EHandsetLinkStatus.Synchronized
                            Case "Out Of Range"
                                aeHsLinkStatus(iHs) = EHandsetLinkStatus.OutOfRange
                        End Select
                    End If
                    ' Only slots whose marker was found are logged; slots without a row produce no
                    ' log line.
                    oDataLog.OperationLog(szIpAddress, "Get handset " & (iHs + 1) & " [" & aeHsRegStatus(iHs).ToString & "] IPEI [" & aszHsIpei(iHs) & "] version [" & aszHsVer(iHs) & "] link [" & aeHsLinkStatus(iHs).ToString & "]")
                    ' This leaves only the line loop, so the next slot starts its own scan from
                    ' the first line.
                    Exit For
                End If
            Next i
        Next iHs

        ' Ok is returned even when no handset row was found; the caller tells this apart through
        ' the None states.
        Return modGlobal.ErrorCode.Ok
    End Function
#End Region

#Region "Http System Call Settings"
    ''' <summary>
    ''' Fetches system_call_settings.kl1 and sets bSupportRemoteMOH when the page shows a Remote MOH
    ''' element. The flag is reset to False first, so any request error leaves it False.
    ''' </summary>
    Public Function ReadLsSeriesCallSettingsHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, _
                                                  ByRef bSupportRemoteMOH As Boolean, ByRef szErrorString As String) As modGlobal.ErrorCode
        Dim szResponseString As String = ""
        Dim Err As modGlobal.ErrorCode
        Dim szUrl As String = ""
        Dim szPage As String = "system_call_settings.kl1"

        bSupportRemoteMOH = False

        oDataLog.HtmlLog(szIpAddress, "<< GetCallSettings >>")

        ' Same protocol and cookie rule as the other readers: cookies only on HTTPS.
        If bIsHttps = True Then
            szUrl = "https://" & szIpAddress & "/" & szPage & "?bypass=changepassword"
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)

        Else ' For http
            szUrl = "http://" & szIpAddress & "/" & szPage & "?bypass=changepassword"
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
        End If
        oDataLog.HtmlLog(szIpAddress, szResponseString)

        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If

        ' The text is matched case-insensitively between angle brackets, so it must be the whole
        ' text of an element. For example, "<th>Remote MOH</th>" matches, but "<th>Remote MOH
        ' Server</th>" does not.
        If (szResponseString.ToLower().Contains(">remote moh<") = True) Then
            bSupportRemoteMOH = True
        End If

        ' Err is Ok at this point, because a failed request returned above.
        Return Err
    End Function
#End Region

#Region "Http Read Phone Info LS series"
    Public Function ReadLsSeriesPhoneInfoHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, _
                                                  ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, _
                                                  ByVal oCookies As CookieContainer, _
                                                  ByRef szRoomNumber As String, _
                                                  ByRef szLine1Extension As String, _
                                                  ByRef szLine2Extension As String, _
                                                  ByRef bRegisterStatus As Boolean, _
                                                  ByRef bSyslogEnable As Boolean, _
                                                  ByRef szErrorString As String) As modGlobal.ErrorCode
        Dim szResponseString As String = ""
        Dim Err As modGlobal.ErrorCode
        Dim bTwoLinePhone As Boolean
        Dim bAccount1status As Boolean = False
        Dim bAccount2status As Boolean = False
        Dim szResult() As String, szStrippedField As String, szTemp() As String
        Dim i, j As Integer
        Dim szProtocol As String = ""
        Dim szUrl As String = ""
        Dim bStopSearch As Boolean = False

        ' Every output starts empty or False, so anything not found is returned that way with an
        ' Ok code.
        szRoomNumber = ""
        bTwoLinePhone = False
        szLine1Extension = ""
        szLine2Extension = ""
        szErrorString = ""
        bRegisterStatus = False
        bSyslogEnable = False

        '--- Set protocol
        If (bIsHttps = True) Then
            szProtocol = "https://"
        Else
            szProtocol = "http://"
        End If

        '----------------------------
        '--- Get RoomNumber, User Name, and Registered Status
        '----------------------------
        '--- Set system_status.kl1 URL
        szUrl = szProtocol & szIpAddress & "/system_status.kl1?bypass=changepassword"
        oDataLog.HtmlLog(szIpAddress, "<< General Status >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        '--- Send HTTP Request
        If bIsHttps = True Then
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)
        Else
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
        End If
        oDataLog.HtmlLog(szIpAddress, szResponseString)
        '--- Check for errors
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If
        '--- Remove <CR>
        szResponseString = szResponseString.Replace(Chr(&HD), "")
        '--- Split message into fields
        szResult = szResponseString.Split(Chr(&HA))
        bStopSearch = False
        ' A phone counts as two-line only if the status page has an "<td>Account 2:</td>" cell.
        ' This decides whether the account 2 page is requested later.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("<td>Account 2:</td>") > -1) Then
                bTwoLinePhone = True
                Exit For
            End If
        Next i
        If (bTwoLinePhone = True) Then
            oDataLog.OperationLog(szIpAddress, "The device is two line phone.")
        Else
            oDataLog.OperationLog(szIpAddress, "The device is single line phone.")
        End If

        '--- Get Account 1 Status (To get ACCOUNT 1 Registered Status)
        bStopSearch = False
        ' The status cell is on the line after the first line containing "Account 1:". The test
        ' needs "<td>Registered</td>" exactly, so "<td>Unregistered</td>" leaves the account
        ' unregistered.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("Account 1:") > -1) Then
                szStrippedField = szResult(i + 1)
                If (szStrippedField.IndexOf("<td>Registered</td>") > -1) Then
                    bAccount1status = True
                End If
                oDataLog.OperationLog(szIpAddress, "Get account status [" & szStrippedField.Trim() & "]")
                Exit For
            End If
        Next i

        '--- Get Account 2 Status (To get ACCOUNT 2 Registered Status)
        bStopSearch = False
        ' Account 2 is read the same way. On a single-line page no line matches, and the status
        ' stays False.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("Account 2:") > -1) Then
                szStrippedField = szResult(i + 1)
                If (szStrippedField.IndexOf("<td>Registered</td>") > -1) Then
                    bAccount2status = True
                End If
                oDataLog.OperationLog(szIpAddress, "Get account status [" & szStrippedField.Trim() & "]")
                Exit For
            End If
        Next i

        '--- Get register status
        If (bAccount1status = True) Or (bAccount2status = True) Then
            bRegisterStatus = True
        End If

        '----------------------------
        '--- Get Extension Number
        '----------------------------
        '--- Set system_sip_acocunt.kl1 URL
        szUrl = szProtocol & szIpAddress & "/system_sip_account.kl1?index=1&bypass=changepassword"
        oDataLog.HtmlLog(szIpAddress, "<< Read SYSTEM ACCOUNT 1 MANAGEMENT >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        '--- Send HTTP Request
        If bIsHttps = True Then
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)
        Else
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
        End If
        oDataLog.HtmlLog(szIpAddress, szResponseString)
        '--- Check for errors
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If
        '--- Remove <CR>
        szResponseString = szResponseString.Replace(Chr(&HD), "")
        '--- Split message into fields
        szResult = szResponseString.Split(Chr(&HA))

        'Display Name will be room number.
        'Display Name is under "<td>Account 1:</td>", "<td>Account label</td>"
        'But the display name is refer to the extension number at the first time and when it is updated, the display name will be different with extension number.
        '--- Get Room Number (Account label)
        bStopSearch = False
        ' The room number is the value attribute of the input three lines below the first "Account
        ' label" line. That line is split on spaces and the first token holding value= is used
        ' with its quotes removed. For example, a token value="101" gives 101, and a value
        ' containing a space keeps only its first word.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("Account label") > -1) Then
                szStrippedField = szResult(i + 3)
                szTemp = szStrippedField.Split(Chr(&H20))
                For j = 0 To szTemp.Length - 1
                    If (szTemp(j).IndexOf("value=") > -1) Then
                        szRoomNumber = szTemp(j).Replace("value=", "")
                        szRoomNumber = szRoomNumber.Replace(Chr(&H22), "")
                        bStopSearch = True
                        Exit For
                    End If
                Next j
                oDataLog.OperationLog(szIpAddress, "Get line2 extension [" & szLine2Extension & "]")
                Exit For
            Else
                If (bStopSearch = True) Then
                    Exit For
                End If
            End If
        Next i

        '--- Get line1 extension number (User Identifer) - LINE 1
        bStopSearch = False
        ' The label is matched exactly as spelled here, "User Identifer". The extension is read
        ' with the same three-lines-down value= parsing as the room number.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("User Identifer") > -1) Then
                szStrippedField = szResult(i + 3)
                szTemp = szStrippedField.Split(Chr(&H20))
                For j = 0 To (szTemp.Length - 1)
                    If (szTemp(j).IndexOf("value=") > -1) Then
                        szLine1Extension = szTemp(j).Replace("value=", "")
                        szLine1Extension = szLine1Extension.Replace(Chr(&H22), "")
                        bStopSearch = True
                        Exit For
                    End If
                Next j
                oDataLog.OperationLog(szIpAddress, "Get line1 extension [" & szLine1Extension & "]")
                Exit For
            Else
                If (bStopSearch = True) Then
                    Exit For
                End If
            End If
        Next i

        '--- Get line2 extension number (User Identifer) - LINE 2
        If (bTwoLinePhone = True) Then
            '--- Set system_sip_acocunt.kl1 URL
            szUrl = szProtocol & szIpAddress & "/system_sip_account.kl1?index=2&bypass=changepassword"
            oDataLog.HtmlLog(szIpAddress, "<< Read SYSTEM ACCOUNT 2 MANAGEMENT >>")
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            '--- Send HTTP Request
            If bIsHttps = True Then
                Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)
            Else
                Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
            End If
            oDataLog.HtmlLog(szIpAddress, szResponseString)
            '--- Check for errors
            If (Err <> modGlobal.ErrorCode.Ok) Then
                oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return Err
            End If
            '--- Remove <CR>
            szResponseString = szResponseString.Replace(Chr(&HD), "")
            '--- Split message into fields
            szResult = szResponseString.Split(Chr(&HA))

            ' Account 2's page is parsed the same way as account 1. On a single-line phone
            ' szLine2Extension stays "".
            bStopSearch = False
            For i = 0 To (szResult.Length - 1)
                If (szResult(i).IndexOf("User Identifer") > -1) Then
                    szStrippedField = szResult(i + 3)
                    szTemp = szStrippedField.Split(Chr(&H20))
                    For j = 0 To (szTemp.Length - 1)
                        If (szTemp(j).IndexOf("value=") > -1) Then
                            szLine2Extension = szTemp(j).Replace("value=", "")
                            szLine2Extension = szLine2Extension.Replace(Chr(&H22), "")
                            bStopSearch = True
                            Exit For
                        End If
                    Next j
                    oDataLog.OperationLog(szIpAddress, "Get line2 extension [" & szLine2Extension & "]")
                    Exit For
                Else
                    If (bStopSearch = True) Then
                        Exit For
                    End If
                End If
            Next i
        End If

        '----------------------------
        '--- Get Syslog status
        '----------------------------
        '--- Set servicing_logs.kl1 URL
        szUrl = szProtocol & szIpAddress & "/servicing_logs.kl1?bypass=changepassword"
        oDataLog.HtmlLog(szIpAddress, "<< Syslog Status >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        '--- Send HTTP Request
        If bIsHttps = True Then
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, oCookies, szResponseString, szErrorString)
        Else
            Err = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseString, szErrorString)
        End If
        oDataLog.HtmlLog(szIpAddress, szResponseString)
        '--- Check for errors
        If (Err <> modGlobal.ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return Err
        End If
        '--- Remove <CR>
        szResponseString = szResponseString.Replace(Chr(&HD), "")
        '--- Split message into fields
        szResult = szResponseString.Split(Chr(&HA))

        '--- Get syslog status
        bStopSearch = False
        ' The syslog checkbox input sits two lines above its label. It counts as enabled only when
        ' that line has value="TRUE" followed by one space and checked="checked", in exactly that
        ' case.
        For i = 0 To (szResult.Length - 1)
            If (szResult(i).IndexOf("<label for=" & Chr(&H22) & "Enable Syslog" & Chr(&H22) & ">") > -1) Then
                szStrippedField = szResult(i - 2)
                If (szStrippedField.IndexOf("value=" & Chr(&H22) & "TRUE" & Chr(&H22) & " checked=" & Chr(&H22) & "checked" & Chr(&H22)) > -1) Then
                    bSyslogEnable = True
                End If
                oDataLog.OperationLog(szIpAddress, "Get syslog status [" & szStrippedField.Trim() & "]")
                Exit For
            End If
        Next i

        ' Ok is returned even when the room number, extensions or syslog line were not found;
        ' those outputs then stay at their reset values.
        Return modGlobal.ErrorCode.Ok
    End Function
#End Region

End Class
