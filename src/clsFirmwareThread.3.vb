' Reads device details from a phone's web portal over HTTP or HTTPS and uploads handset firmware
' to it. ReadWebPortalHomeMenuHttpFunc produces flags about which page set the portal serves, and
' ReadPhoneInfoHttpFunc takes those same flags as inputs to choose its URLs; bHaveLoadHtmlCgiUrl
' picks the status and home-menu URLs the same way. Pages are parsed as script text: the body is
' split on semicolons, the statement that assigns a document.getElementById value for a given key
' is found, and that statement is cut at '='. Each request URL and raw response goes to
' oDataLog.HtmlLog, and extracted values go to OperationLog. Both upload entry points share one
' retry loop governed by g_iWebRequestReTry and g_bStopRequest.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web


Partial Public Class clsFirmwareThread

    ''' <summary>
    ''' Reads MAC, model, firmware version, serial number, frequency band and flash size from the CTM/CL
    ''' status page (cgi-bin/loadHTML.cgi?action=StatusPage when the portal uses loadHTML.cgi pages, else
    ''' cgi-bin/config.cgi?action=1). A page without firmware version or MAC is an error.
    ''' </summary>
    Public Function ReadFirmwareVersionHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                                ByVal bIsHttps As Boolean, ByVal bHaveLoadHtmlCgiUrl As Boolean,
                                                ByRef szMac As String, ByRef szModelNumber As String, ByRef szFirmwareVersion As String,
                                                ByRef szSerialNumber As String, ByRef szFrequencyBand As String, ByRef szFlashSize As String,
                                                ByRef szErrorString As String) As ErrorCode
        Dim ReturnCode As ErrorCode
        Dim szResponseResult As String = ""
        Dim szUrl As String = If(bIsHttps, "https://", "http://") & szIpAddress & If(bHaveLoadHtmlCgiUrl, "/cgi-bin/loadHTML.cgi?action=StatusPage", "/cgi-bin/config.cgi?action=1")

        ' All ByRef outputs are cleared before any request. After an early return the caller
        ' therefore sees empty strings, not values left over in its variables from an earlier
        ' call.
        szMac = ""
        szModelNumber = ""
        szFirmwareVersion = ""
        szSerialNumber = ""
        szFrequencyBand = ""
        szFlashSize = ""
        szErrorString = ""
        Call oDataLog.HtmlLog(szIpAddress, "<< ReadFirmwareVersion >>")
        Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        ' The login id and password are handed to SendHttpWebRequest with no cookie container. The
        ' response text is logged before the result code is tested, so even a failed request
        ' leaves whatever text came back in the HTML log.
        ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
        Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
        ' On failure the error text filled in by SendHttpWebRequest is logged, and that request's
        ' code is returned unchanged with every output still empty.
        If ReturnCode <> ErrorCode.Ok Then
            Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return ReturnCode
        End If

        ' Each field is looked up independently by GetJsElementValue. A key the page lacks yields
        ' "" rather than an error, so model, serial number, band and flash size may come back
        ' empty on an otherwise successful read.
        szMac = GetJsElementValue(szResponseResult, "MacAddressValue")
        szModelNumber = GetJsElementValue(szResponseResult, "ModelNumberValue")
        szFirmwareVersion = GetJsElementValue(szResponseResult, "FirmwareVersionValue")
        szSerialNumber = GetJsElementValue(szResponseResult, "SerialNumberValue")
        szFrequencyBand = GetJsElementValue(szResponseResult, "FrequencyBandValue")
        szFlashSize = GetJsElementValue(szResponseResult, "FlashSizeValue")
        ' This is logged before validation, so a page that lacks the version or MAC still leaves a
        ' record of what was found.
        Call oDataLog.OperationLog(szIpAddress, "Get model [" & szModelNumber & "], MAC [" & szMac & "], firmware version [" & szFirmwareVersion & "], flash size [" & szFlashSize & "]")

        ' Only the firmware version and the MAC are mandatory. The version is tested first, so a
        ' page missing both reports WebFirmwareVersionNotFound. The fields that were found are
        ' still returned through the ByRef parameters with either error.
        If szFirmwareVersion = "" Then
            szErrorString = "Error: Cannot find the firmware version in web portal."
            Return ErrorCode.WebFirmwareVersionNotFound
        ElseIf szMac = "" Then
            szErrorString = "Error: Cannot find the MAC address in web portal."
            Return ErrorCode.WebMacAddressNotFound
        End If
        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Reads the CTM/CL home menu (cgi-bin/loadHTML.cgi?action=HomeMenu or HomeMenu.html) and tells from its
    ''' links which page set the portal has: the flags feed ReadPhoneInfoHttpFunc (hotel page, merged SIP
    ''' account page, logging page) and the firmware upload (confirm page).
    ''' </summary>
    Public Function ReadWebPortalHomeMenuHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                                  ByVal bIsHttps As Boolean, ByVal bHaveLoadHtmlCgiUrl As Boolean,
                                                  ByRef bIsCgiHotelInfoPage As Boolean, ByRef bMergeLine1Line2SipAccountPage As Boolean,
                                                  ByRef bHaveFirmwareConfirmPage As Boolean, ByRef bHaveSyslogDebugFeature As Boolean,
                                                  ByRef szErrorString As String) As ErrorCode
        Dim ReturnCode As ErrorCode
        Dim szResponseResult As String = ""
        Dim szUrl As String = If(bIsHttps, "https://", "http://") & szIpAddress & If(bHaveLoadHtmlCgiUrl, "/cgi-bin/loadHTML.cgi?action=HomeMenu", "/HomeMenu.html")

        ' The flags are cleared first, so a failed request leaves all four False.
        bIsCgiHotelInfoPage = False
        bMergeLine1Line2SipAccountPage = False
        bHaveFirmwareConfirmPage = False
        bHaveSyslogDebugFeature = False
        szErrorString = ""
        Call oDataLog.HtmlLog(szIpAddress, "<< ReadWebPortalHomeMenu >>")
        Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
        Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
        If ReturnCode <> ErrorCode.Ok Then
            Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return ReturnCode
        End If

        ' Each flag is a plain String.Contains test for a link target anywhere in the menu page.
        ' The test is ordinal and case-sensitive, and a match in any part of the text sets the
        ' flag.
        bIsCgiHotelInfoPage = szResponseResult.Contains("loadHTML.cgi?action=confHotelInfoPage")
        bMergeLine1Line2SipAccountPage = szResponseResult.Contains("loadHTML.cgi?action=confSipAccountPage")
        bHaveFirmwareConfirmPage = szResponseResult.Contains("AdminUpgradeConfirmPage")
        bHaveSyslogDebugFeature = szResponseResult.Contains("loadHTML.cgi?action=confLoggingDebug")
        Call oDataLog.OperationLog(szIpAddress, "Get home menu: hotel info cgi page [" & bIsCgiHotelInfoPage & "], merged sip account page [" & bMergeLine1Line2SipAccountPage & "], firmware confirm page [" & bHaveFirmwareConfirmPage & "], logging debug page [" & bHaveSyslogDebugFeature & "]")
        ' The code reaching this line is always Ok, because a failed request has already returned.
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Value of the statement document.getElementById("szKey").value="..."; in a CTM/CL page, without
    ''' quotes; "" when the page has no such statement.
    ''' </summary>
    Private Function GetJsElementValue(ByVal szResponseResult As String, ByVal szKey As String) As String
        Dim szStatement As String
        Dim index As Integer

        ' The page is split on semicolons (Chr(59)) so that each piece is roughly one script
        ' statement. A value that itself contains a semicolon is therefore cut off at that
        ' semicolon.
        For Each szStatement In szResponseResult.Split(Chr(59))
            index = szStatement.IndexOf(".value")
            ' A piece matches only if it mentions document.getElementById, contains the key
            ' wrapped in double quotes (Chr(34)) and has .value. The surrounding quotes stop
            ' "MacAddressValue" from matching inside a longer id such as "OldMacAddressValue". The
            ' first matching piece in page order is used.
            If InStr(szStatement, "document.getElementById") > 0 And InStr(szStatement, Chr(34) & szKey & Chr(34)) > 0 And index > -1 Then
                ' The search for '=' starts at .value, so any '=' before it in the statement is
                ' skipped. For example, document.getElementById("ModelNumberValue").value = "X100"
                ' leaves ' "X100"', and removing the quotes and trimming gives X100.
                index = szStatement.IndexOf("=", index)
                ' A piece with .value but no '=' after it, which is a read rather than an
                ' assignment, is passed over and the scan continues.
                If index > -1 Then
                    Return szStatement.Substring(index + 1).Replace(Chr(34), "").Trim
                End If
            End If
        Next
        ' "" is returned when no piece matches, which includes an empty page.
        Return ""
    End Function

    Public Function ReadPhoneInfoHttpFunc(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                          ByVal bIsHttps As Boolean, ByVal bIsCgiHotelInfoPage As Boolean, ByVal bMergeLine1Line2SipAccountPage As Boolean, ByVal bHaveSyslogDebugFeature As Boolean,
                                          ByRef szRoomNumber As String, ByRef szLine1Extension As String, ByRef szLine2Extension As String,
                                          ByRef bHaveRegisterFile As Boolean, ByRef bRegisterStatus As Boolean, ByRef bIsSyslogSupport As Boolean, ByRef bSyslogEnable As Boolean,
                                          ByRef szErrorString As String) As ErrorCode

        Dim ReturnCode As ErrorCode
        Dim szResponseResult As String = ""
        ' Account states are compared later with the literal "Registered". Only double quotes are
        ' stripped from them, so surrounding spaces make a state count as not registered.
        Dim szAccount1State As String = ""
        Dim szAccount2State As String = ""
        Dim szResponseResultArray() As String
        Dim szRegisterInfo As String
        Dim szTempArray() As String
        Dim szTempArray2() As String
        Dim szTempArray3() As String
        Dim index As Integer
        Dim szHttpsHeader As String = ""
        Dim szUrl As String = ""

        ' Every output is cleared up front, so each return path leaves the fields it never reached
        ' empty or False.
        szRoomNumber = ""
        szLine1Extension = ""
        szLine2Extension = ""
        szErrorString = ""
        bHaveRegisterFile = False
        bRegisterStatus = False
        bIsSyslogSupport = False
        bSyslogEnable = False

        If bIsHttps Then
            szHttpsHeader = "https://"
        Else
            szHttpsHeader = "http://"
        End If

        ' Hotel stage: with the cgi page, a single request supplies the text that is parsed for
        ' the room number.
        If bIsCgiHotelInfoPage Then
            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/loadHTML.cgi?action=confHotelInfoPage"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - cgi-bin/loadHTML.cgi?action=confHotelInfoPage >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If
        Else
            ' Without the cgi page, HotelInfoPage.html is requested first and must succeed. Its
            ' body is then replaced by the config.cgi?action=2 response, and only that response is
            ' parsed.
            szUrl = szHttpsHeader & szIpAddress & "/HotelInfoPage.html"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - HotelInfoPage.html >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/config.cgi?action=2"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - config.cgi?action=2 >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ' The result of this request is not tested here. A failure reaches the Else of the
            ' check below, which logs the error and returns its code.
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
        End If
        ' On the cgi path a failed request has already returned, so this is only false after a
        ' failed config.cgi?action=2 request.
        If ReturnCode = ErrorCode.Ok Then
            szResponseResultArray = szResponseResult.Split(Chr(59))
            For index = 0 To szResponseResultArray.Length - 1
                If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                    InStr(szResponseResultArray(index), "RoomNumberValue") > 0 And
                    InStr(szResponseResultArray(index), ".value") > 0) Then
                    ' The statement is split on '=' and element 1 is taken, with quotes removed
                    ' but no trim. For example, .value="305" gives 305, while .value = "305" keeps
                    ' a leading space. Only the first matching statement is used, and no match
                    ' leaves szRoomNumber empty without an error.
                    szTempArray = szResponseResultArray(index).Split(Chr(61))
                    szRoomNumber = szTempArray(1).Replace(Chr(34), "")
                    Call oDataLog.OperationLog(szIpAddress, "Get room number [" & szRoomNumber & "]")
                    Exit For
                End If
            Next
        Else
            Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return ReturnCode
        End If

        If bMergeLine1Line2SipAccountPage Then
            '// Get Line1 account
            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/loadHTML.cgi?action=confSipAccountPage"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - loadHTML.cgi?action=confSipAccountPage >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            If ReturnCode = ErrorCode.Ok Then
                ' An Account2UserIdValue assignment anywhere in the page marks the two-account
                ' form. Otherwise the account-1-only form is tried, and a page with neither
                ' returns WebStringNotFound even though the room number has already been set.
                If (InStr(szResponseResult, "document.getElementById") > 0 And
                    InStr(szResponseResult, "Account2UserIdValue") > 0 And
                    InStr(szResponseResult, ".value") > 0) Then
                    szResponseResultArray = szResponseResult.Split(Chr(59))
                    For index = 0 To szResponseResultArray.Length - 1
                        If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                            InStr(szResponseResultArray(index), "Account1UserIdValue") > 0 And
                            InStr(szResponseResultArray(index), ".value") > 0) Then
                            szTempArray = szResponseResultArray(index).Split(Chr(61))
                            ' On this page the last '=' piece is taken rather than element 1, so
                            ' an earlier '=' in the statement does not shift the value. For
                            ' example, a statement ending .value="201" gives 201.
                            szLine1Extension = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                            Call oDataLog.OperationLog(szIpAddress, "Get line1 extension [" & szLine1Extension & "]")
                            Exit For
                        End If
                    Next

                    ' bHaveRegisterFile tells the caller whether the page carries registration
                    ' status at all. It depends only on the account 1 status key, so account 2's
                    ' status is read only when that key exists.
                    If (InStr(szResponseResult, "document.getElementById") > 0 And
                        InStr(szResponseResult, "Account1SipRegStatusValue") > 0 And
                        InStr(szResponseResult, ".value") > 0) Then
                        bHaveRegisterFile = True
                        For index = 0 To szResponseResultArray.Length - 1
                            If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                                InStr(szResponseResultArray(index), "Account1SipRegStatusValue") > 0 And
                                InStr(szResponseResultArray(index), ".value") > 0) Then
                                szTempArray = szResponseResultArray(index).Split(Chr(61))
                                szAccount1State = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                                Call oDataLog.OperationLog(szIpAddress, "Get szAccount1State [" & szAccount1State & "]")
                                Exit For
                            End If
                        Next

                        ' The page is split again into szTempArray2, and the account 2 user-id
                        ' search below reuses that array.
                        szTempArray2 = szResponseResult.Split(Chr(59))
                        For index = 0 To szTempArray2.Length - 1
                            If (InStr(szTempArray2(index), "document.getElementById") > 0 And
                                InStr(szTempArray2(index), "Account2SipRegStatusValue") > 0 And
                                InStr(szTempArray2(index), ".value") > 0) Then
                                szTempArray = szTempArray2(index).Split(Chr(61))
                                szAccount2State = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                                Call oDataLog.OperationLog(szIpAddress, "Get szAccount2State [" & szAccount2State & "]")
                                Exit For
                            End If
                        Next

                        ' Registration counts as true if either account reports "Registered".
                        If szAccount1State = "Registered" Or szAccount2State = "Registered" Then
                            bRegisterStatus = True
                        End If

                        If szAccount2State = "Registered" Then
                            '// Get Line2 account
                            For index = 0 To szTempArray2.Length - 1
                                If (InStr(szTempArray2(index), "document.getElementById") > 0 And
                                    InStr(szTempArray2(index), "Account2UserIdValue") > 0 And
                                    InStr(szTempArray2(index), ".value") > 0) Then
                                    szTempArray = szTempArray2(index).Split(Chr(61))
                                    szLine2Extension = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                                    Call oDataLog.OperationLog(szIpAddress, "Get line2 extension [" & szLine2Extension & "]")
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        bHaveRegisterFile = False
                    End If
                ElseIf (InStr(szResponseResult, "document.getElementById") > 0 And
                        InStr(szResponseResult, "Account1UserIdValue") > 0 And
                        InStr(szResponseResult, ".value") > 0) Then
                    szResponseResultArray = szResponseResult.Split(Chr(59))
                    For index = 0 To szResponseResultArray.Length - 1
                        If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                            InStr(szResponseResultArray(index), "Account1UserIdValue") > 0 And
                            InStr(szResponseResultArray(index), ".value") > 0) Then
                            szTempArray = szResponseResultArray(index).Split(Chr(61))
                            szLine1Extension = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                            Exit For
                        End If
                    Next

                    If (InStr(szResponseResult, "document.getElementById") > 0 And
                        InStr(szResponseResult, "Account1SipRegStatusValue") > 0 And
                        InStr(szResponseResult, ".value") > 0) Then
                        bHaveRegisterFile = True

                        For index = 0 To szResponseResultArray.Length - 1
                            If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                                InStr(szResponseResultArray(index), "Account1SipRegStatusValue") > 0 And
                                InStr(szResponseResultArray(index), ".value") > 0) Then
                                szTempArray = szResponseResultArray(index).Split(Chr(61))
                                szAccount1State = szTempArray(szTempArray.Length - 1).Replace(Chr(34), "")
                                Call oDataLog.OperationLog(szIpAddress, "Get szAccount1State [" & szAccount1State & "]")
                                Exit For
                            End If
                        Next

                        ' Only account 1 decides bRegisterStatus here, and szLine2Extension stays
                        ' empty.
                        If szAccount1State = "Registered" Then
                            bRegisterStatus = True
                        End If
                    Else
                        bHaveRegisterFile = False
                    End If
                Else
                    Return ErrorCode.WebStringNotFound
                End If
            Else
                Return ReturnCode
            End If
        Else
            ' Without the merged page, four pages are fetched in turn and each one must succeed.
            ' Their bodies are only logged, because each response is overwritten by the next one
            ' and only the config.cgi?action=7 response below is parsed.
            szUrl = szHttpsHeader & szIpAddress & "/ConfBasicPage.html"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - ConfBasicPage.html >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            szUrl = szHttpsHeader & szIpAddress & "/ConfLineSelectFrame.html"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - ConfLineSelectFrame.html >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/config.cgi?action=6"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - config.cgi?action=6 >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            szUrl = szHttpsHeader & szIpAddress & "/ConfBasicPageFrameAccount1.html"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - ConfBasicPageFrameAccount1.html >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If

            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/config.cgi?action=7"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - config.cgi?action=7 >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode = ErrorCode.Ok Then
                ' When the action=7 script defines initSIPAccount2, the text before that function
                ' is treated as account 1's section. InStr is 1-based, so Substring(0, pos - 1)
                ' takes exactly the characters before the marker; for example, a marker at
                ' position 101 keeps indices 0 to 99.
                If (InStr(szResponseResult, "function initSIPAccount2()") > 0) Then
                    szRegisterInfo = szResponseResult.Substring(0, InStr(szResponseResult, "function initSIPAccount2()") - 1)
                    szResponseResultArray = szRegisterInfo.Split(Chr(59))
                    For index = 0 To szResponseResultArray.Length - 1
                        If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                            InStr(szResponseResultArray(index), "UserIdValue") > 0 And
                            InStr(szResponseResultArray(index), ".value") > 0) Then
                            szTempArray = szResponseResultArray(index).Split(Chr(61))
                            szLine1Extension = szTempArray(1).Replace(Chr(34), "")
                            Call oDataLog.OperationLog(szIpAddress, "Get line1 extension [" & szLine1Extension & "]")
                            Exit For
                        End If
                    Next

                    ' Account 2's section runs from the marker to just before
                    ' CheckSIPAccount2Eraseable, mixing 1-based InStr positions with 0-based
                    ' Substring. For example, a marker at 101 and the end function at 501 give
                    ' iAccount2End 500 and Substring(101, 399), which is indices 101 to 499. The
                    ' section drops the marker's first character and stops right before the end
                    ' function.
                    Dim iAccount2Start As Integer = InStr(szResponseResult, "function initSIPAccount2()")
                    Dim iAccount2End As Integer = InStr(szResponseResult, "function CheckSIPAccount2Eraseable()") - 1
                    ' If the end function is absent, InStr gives 0 and iAccount2End becomes -1,
                    ' which is below the start. The section then runs to the end of the page
                    ' instead of producing a negative length.
                    If iAccount2End < iAccount2Start Then iAccount2End = szResponseResult.Length
                    szRegisterInfo = szResponseResult.Substring(iAccount2Start, iAccount2End - iAccount2Start)
                    szTempArray2 = szRegisterInfo.Split(Chr(59))
                    For index = 0 To szTempArray2.Length - 1
                        If (InStr(szTempArray2(index), "document.getElementById") > 0 And
                            InStr(szTempArray2(index), "UserIdValue") > 0 And
                            InStr(szTempArray2(index), ".value") > 0) Then
                            szTempArray = szTempArray2(index).Split(Chr(61))
                            szLine2Extension = szTempArray(1).Replace(Chr(34), "")
                            Call oDataLog.OperationLog(szIpAddress, "Get line2 extension [" & szLine2Extension & "]")
                            Exit For
                        End If
                    Next

                    ' Whether status is present is judged only from account 2's section, because
                    ' szRegisterInfo still holds that section here. Account 1's state is then
                    ' taken from the pieces before the marker.
                    If InStr(szRegisterInfo, "document.getElementById") > 0 And
                       InStr(szRegisterInfo, "SipRegStatusValue") > 0 And
                       InStr(szRegisterInfo, ".value") > 0 Then
                        bHaveRegisterFile = True

                        '// GetAccount1Status
                        For index = 0 To szResponseResultArray.Length - 1
                            If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                                InStr(szResponseResultArray(index), "SipRegStatusValue") > 0 And
                                InStr(szResponseResultArray(index), ".value") > 0) Then
                                szTempArray = szResponseResultArray(index).Split(Chr(61))
                                szAccount1State = szTempArray(1).Replace(Chr(34), "")
                                Call oDataLog.OperationLog(szIpAddress, "Get szAccount1State [" & szAccount1State & "]")
                                Exit For
                            End If
                        Next

                        '// GetAccount2Status
                        szRegisterInfo = szResponseResult.Substring(InStr(szResponseResult, "function initSIPAccount2()"), szResponseResult.Length - InStr(szResponseResult, "function initSIPAccount2()"))
                        ' szRegisterInfo was just re-cut from the marker to the end of the page
                        ' with no end bound. The first SipRegStatusValue assignment at or after
                        ' initSIPAccount2 is therefore taken as account 2's state.
                        szTempArray2 = szRegisterInfo.Split(Chr(59))
                        For index = 0 To szTempArray2.Length - 1
                            If (InStr(szTempArray2(index), "document.getElementById") > 0 And
                                InStr(szTempArray2(index), "SipRegStatusValue") > 0 And
                                InStr(szTempArray2(index), ".value") > 0) Then
                                szTempArray = szTempArray2(index).Split(Chr(61))
                                szAccount2State = szTempArray(1).Replace(Chr(34), "")
                                Call oDataLog.OperationLog(szIpAddress, "Get szAccount2State [" & szAccount2State & "]")
                                Exit For
                            End If
                        Next

                        ' Either account being "Registered" sets bRegisterStatus.
                        If szAccount1State = "Registered" Or szAccount2State = "Registered" Then
                            bRegisterStatus = True
                        End If
                    Else
                        bHaveRegisterFile = False
                    End If
                ElseIf (InStr(szResponseResult, "function initSIPAccount1()") > 0) Then
                    szResponseResultArray = szResponseResult.Split(Chr(59))
                    For index = 0 To szResponseResultArray.Length - 1
                        If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                            InStr(szResponseResultArray(index), "UserIdValue") > 0 And
                            InStr(szResponseResultArray(index), ".value") > 0) Then
                            szTempArray = szResponseResultArray(index).Split(Chr(61))
                            szLine1Extension = szTempArray(1).Replace(Chr(34), "")
                            Exit For
                        End If
                    Next

                    If (InStr(szResponseResult, "document.getElementById") > 0 And
                        InStr(szResponseResult, "SipRegStatusValue") > 0 And
                        InStr(szResponseResult, ".value") > 0) Then
                        bHaveRegisterFile = True

                        For index = 0 To szResponseResultArray.Length - 1
                            If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                                InStr(szResponseResultArray(index), "SipRegStatusValue") > 0 And
                                InStr(szResponseResultArray(index), ".value") > 0) Then
                                szTempArray = szResponseResultArray(index).Split(Chr(61))
                                szAccount1State = szTempArray(1).Replace(Chr(34), "")
                                Exit For
                            End If
                        Next

                        If szAccount1State = "Registered" Then
                            bRegisterStatus = True
                        End If
                    Else
                        bHaveRegisterFile = False
                    End If
                Else
                    ' A page with neither initSIPAccount function returns WebStringNotFound, after
                    ' the room number has already been set.
                    Return ErrorCode.WebStringNotFound
                End If
            Else
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If
        End If

        ' bIsSyslogSupport simply mirrors the home-menu flag, and the logging page is fetched only
        ' when that flag is set.
        If bHaveSyslogDebugFeature Then
            bIsSyslogSupport = True

            szUrl = szHttpsHeader & szIpAddress & "/cgi-bin/loadHTML.cgi?action=confLoggingDebug"
            Call oDataLog.HtmlLog(szIpAddress, "<< ReadPhoneInfo - cgi-bin/loadHTML.cgi?action=confLoggingDebug >>")
            Call oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
            ReturnCode = SendHttpWebRequest(szUrl, szLoginId, szLoginPwd, Nothing, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)
            If ReturnCode <> ErrorCode.Ok Then
                Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
                Return ReturnCode
            End If
        Else
            bIsSyslogSupport = False
        End If

        ' When the logging page was not fetched, szResponseResult still holds the last account
        ' page and the same scan runs over that text. bSyslogEnable changes only if an
        ' EnablePrintValue .checked assignment is found.
        If ReturnCode = ErrorCode.Ok Then
            szResponseResultArray = szResponseResult.Split(Chr(59))
            For index = 0 To szResponseResultArray.Length - 1
                If (InStr(szResponseResultArray(index), "document.getElementById") > 0 And
                    InStr(szResponseResultArray(index), "EnablePrintValue") > 0 And
                    InStr(szResponseResultArray(index), ".checked") > 0) Then
                    ' Element 1 of the '=' split is lower-cased and compared with "true" or
                    ' "false"; for example, .checked=true sets True. Any other text, including a
                    ' value with a leading space, leaves bSyslogEnable at its cleared False.
                    szTempArray = szResponseResultArray(index).Split(Chr(61))
                    If szTempArray(1).ToLower = "true" Then
                        bSyslogEnable = True
                    ElseIf szTempArray(1).ToLower = "false" Then
                        bSyslogEnable = False
                    End If

                    Call oDataLog.OperationLog(szIpAddress, "Get syslog feature is " & bSyslogEnable)
                    ReturnCode = ErrorCode.Ok
                    Exit For
                End If
            Next
        Else
            Call oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            Return ReturnCode
        End If

        ' Every failing path has already returned, so this returns the Ok from the last request.
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Uploads the handset firmware (servicing_firmware_manual.kl1, field hs_userfile).
    ''' </summary>
    Private Function UploadHsFirmware(ByVal szIpAddress As String, ByVal szFirmwareFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                      ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer,
                                      ByRef szErrorString As String) As ErrorCode
        ' "Hs" only labels log lines and error text. "hs_upload" selects the upload action and
        ' "hs_userfile" names the form field that carries the file.
        Return UploadLsSeriesHandsetFirmware(szIpAddress, szFirmwareFilePath, szLoginId, szLoginPwd, bIsHttps, oCookies, "hs_upload", "hs_userfile", "Hs", szErrorString)
    End Function

    ''' <summary>
    ''' Uploads the deskset/color handset firmware (servicing_firmware_manual.kl1, field dsk_userfile), checked
    ''' like the handset firmware.
    ''' </summary>
    Public Function UploadDskFirmware(ByVal szIpAddress As String, ByVal szFirmwareFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                      ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer,
                                      ByRef szErrorString As String) As ErrorCode
        ' This uses the same loop as the handset upload, with "dsk_upload" as the action,
        ' "dsk_userfile" as the form field and "Dsk" as the log label.
        Return UploadLsSeriesHandsetFirmware(szIpAddress, szFirmwareFilePath, szLoginId, szLoginPwd, bIsHttps, oCookies, "dsk_upload", "dsk_userfile", "Dsk", szErrorString)
    End Function

    ''' <summary>
    ''' Uploads a handset firmware file to servicing_firmware_manual.kl1?do=szDoAction, then confirms the
    ''' version from the response. Only a version match ends the loop early. Every other outcome,
    ''' including call in progress and invalid file, is retried. The code from the last attempt is returned.
    ''' </summary>
    Private Function UploadLsSeriesHandsetFirmware(ByVal szIpAddress As String, ByVal szFirmwareFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String,
                                                   ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByVal szDoAction As String, ByVal szFieldName As String,
                                                   ByVal szKind As String, ByRef szErrorString As String) As ErrorCode

        Dim ReturnCode As ErrorCode
        Dim szResponseResult As String = ""
        Dim szHsFirmwareVersion As String = ""
        Dim szHsFirmwareVersionArray() As String
        ' The flag is not reset between attempts, but it only becomes True just before the loop
        ' exits, so a stale True is never seen.
        Dim bIsHsFirmwareVersionMatched As Boolean = False
        Dim index As Integer
        Dim j As Integer

        szErrorString = ""

        Call oDataLog.HtmlLog(szIpAddress, "<< Upgrade" & szKind & "Firmware >>")
        Call oDataLog.OperationLog(szIpAddress, "Start to upload " & szKind.ToLower & " firmware ...")
        ' The loop makes g_iWebRequestReTry + 1 attempts because j starts at 0. g_bStopRequest is
        ' checked at the start of each attempt, so a stop takes effect between attempts, not
        ' during an upload or the sleep.
        For j = 0 To g_iWebRequestReTry
            If g_bStopRequest Then
                Return ErrorCode.StopRequest
            End If
            If j > 0 Then
                Call oDataLog.OperationLog(szIpAddress, "Upgrade" & szKind & "Firmware retry ... #" & j)
            End If
            If j > 0 Then
                Call oDataLog.HtmlLog(szIpAddress, "Upgrade" & szKind & "Firmware retry ... #" & j)
            End If

            ' The response and error text are cleared on every attempt so that text from a failed
            ' attempt cannot feed the checks of the next one.
            szResponseResult = ""
            szErrorString = ""
            ' The action is appended to a fixed servicing_firmware_manual.kl1 query that includes
            ' bypass=changepassword. The caller's oCookies is passed to every attempt.
            ReturnCode = LsSeriesHttpWebUploadFile(szIpAddress, szFirmwareFilePath, szLoginId, szLoginPwd, bIsHttps,
                                                   "servicing_firmware_manual.kl1?bypass=changepassword&do=" & szDoAction, oCookies, szFieldName, szResponseResult, szErrorString)
            Call oDataLog.HtmlLog(szIpAddress, szResponseResult)

            If ReturnCode = ErrorCode.Ok Then
                ' Only a successful upload is checked further. CheckWebUpgradeResult receives the
                ' invalid-file text and the code to report for it, and its result replaces
                ' ReturnCode.
                ReturnCode = CheckWebUpgradeResult(szResponseResult, "<li>invalid firmware file", ErrorCode.WebUpgradeResultFailInvalidHsFirmwareFile, szErrorString)
            End If
            If ReturnCode = ErrorCode.Ok Then
                '// Check HS firmware revision
                szHsFirmwareVersion = System.IO.Path.GetFileName(szFirmwareFilePath)
                szHsFirmwareVersionArray = szResponseResult.Split(ControlChars.Lf)
                For index = 0 To szHsFirmwareVersionArray.Length - 1
                    ' A line that equals the start of the file name gives 0 and does not count. A
                    ' blank line also gives 0, so blank lines never count as a match.
                    If szHsFirmwareVersion.IndexOf(szHsFirmwareVersionArray(index).Trim) > 0 Then
                        bIsHsFirmwareVersionMatched = True
                        Exit For
                    End If
                Next

                ' A match leaves the loop before the sleep, so a successful upload returns Ok
                ' without the five-second wait.
                If bIsHsFirmwareVersionMatched Then
                    Exit For
                Else
                    szErrorString = "Error: Cannot match " & szKind.ToLower & " firmware between file and web portal. [" & szResponseResult & "]"
                    Call oDataLog.OperationLog(szIpAddress, szErrorString)
                    ' A mismatch is not final: the loop uploads the whole file again on the next
                    ' attempt and keeps this code only if no later attempt matches.
                    ReturnCode = ErrorCode.HsFirmwareVersionNotMatched
                End If
            Else
                ' A page reporting a connection problem gets its own short log line. Every other
                ' failure logs the error text returned for that attempt.
                If Not ReturnCode = ErrorCode.WebPageShowConnectionProblem Then
                    Call oDataLog.OperationLog(szIpAddress, "Upload " & szKind.ToUpper & " firmware fail." & ControlChars.NewLine & szErrorString)
                Else
                    Call oDataLog.OperationLog(szIpAddress, "Error: Web portal cannot display the webpage ...")
                End If
            End If
            ' Each attempt that does not end in a match waits 5 seconds, including the last one. A
            ' run with no match therefore takes at least (g_iWebRequestReTry + 1) × 5 seconds
            ' beyond the uploads themselves.
            Thread.Sleep(5000)
        Next

        ' The code from the last attempt is returned: Ok only after a version match, otherwise
        ' that attempt's upload failure, CheckWebUpgradeResult's code or
        ' HsFirmwareVersionNotMatched.
        Return ReturnCode
    End Function

End Class
