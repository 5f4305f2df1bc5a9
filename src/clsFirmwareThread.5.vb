Imports System.Threading
Imports System.Threading.Thread
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Net
Imports System.Web
Imports System.Security.Cryptography.X509Certificates

Partial Public Class clsFirmwareThread

#Region "Private Member Variables"
    ''' <summary>
    ''' Form that DoShowMsgBox calls Invoke on to reach the UI thread. It has to refer to a live
    ''' frmMain whose window exists before any message box is requested, or the Invoke call fails.
    ''' </summary>
    Private myForm As frmMain
#End Region

#Region "Public Sub Functions"
    ''' <summary>
    ''' Posts the firmware image to /cgi-bin/admin.cgi as a single multipart/form-data part named
    ''' FirmwareFile, with the login sent as a NetworkCredential. The file is streamed in chunks and
    ''' the reply body comes back through szReturn. Ok only means the server answered 200; the
    ''' caller searches szReturn for portal error text and for the confirm form. Any exception
    ''' becomes a result code, and the full exception text goes into szErrorString.
    ''' </summary>
    Public Function CtmClSeriesHttpWebUploadFile(ByVal szIpAddress As String, ByVal szFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal bHaveFirmwareConfirmPage As Boolean, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szProtocol As String = ""
        If (bIsHttps = True) Then
            szProtocol = "https://"
        Else
            szProtocol = "http://"
        End If

        ' The boundary is 27 dashes plus the current tick count in hex, so it changes from call to
        ' call. It must not occur inside the file bytes, or the server would end the part early.
        Dim szBoundary As String = "---------------------------" & DateTime.Now.Ticks.ToString("x")
        ' The request is created before the Try, so a malformed address throws to the caller
        ' instead of reaching Catch.
        Dim oRequest As HttpWebRequest = HttpWebRequest.Create(szProtocol & szIpAddress & "/cgi-bin/admin.cgi")
        Dim oResponse As HttpWebResponse = Nothing
        Dim oStringBuilder As StringBuilder
        Dim oClosingStringBuilder As StringBuilder
        Dim oDataStream As Stream = Nothing
        Dim oReturnDataStream As Stream = Nothing
        Dim szUrl As String = ""
        Dim oFileStream As FileStream = Nothing
        Dim lStartDataBinary() As Byte = Nothing
        Dim lClosingDataBinary() As Byte = Nothing
        ' VB array bounds are upper indexes, so this buffer holds 1025 bytes and each Read fetches
        ' at most that many.
        Dim lData(1024) As Byte
        oStringBuilder = New StringBuilder
        oClosingStringBuilder = New StringBuilder

        ' szUrl is never the request target. It is only sent as the Referer header and written to
        ' the log; the post always goes to admin.cgi.
        If (bHaveFirmwareConfirmPage = True) Then
            ' Version 4.5.x post url is different from version 4.4.x.
            szUrl = szProtocol & szIpAddress & "/cgi-bin/admin_proceed_fw_upgrade.cgi"
        Else
            ' Version 4.4.x post url.
            szUrl = szProtocol & szIpAddress & "/AdminUpgradePage.html"
        End If
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)

        ' The Try covers every file and network step. Any exception lands in Catch, and Finally
        ' releases the file, the response and the request on both paths.
        Try
            ' Set the Callback to handle all requests to ignore any SSL validation errors.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

            ' Cleared first so the caller never sees an older reply when an exception ends the
            ' call before the body is read. The certificate callback set just above is
            ' process-wide, so it also applies to every other request the program makes.
            szReturn = ""

            oRequest.Method = "POST"
            oRequest.Accept = "application/xaml+xml, */*"
            oRequest.Referer = szUrl
            oRequest.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-us")
            oRequest.ContentType = "multipart/form-data; boundary=" & szBoundary
            oRequest.Headers.Add("UA-CPU", "x86")
            ' Lets the device answer with gzip or deflate compression while the StreamReader below
            ' still reads plain text.
            oRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            oRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; GTB7.3; Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1) ; .NET CLR 1.1.4322; .NET CLR 2.0.50727; .NET CLR 3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
            oRequest.KeepAlive = True
            ' Timeout bounds GetRequestStream and GetResponse. ReadWriteTimeout bounds each single
            ' read or write on the streams, not the whole transfer, so a large image does not need
            ' the whole upload to fit in one timeout.
            oRequest.Timeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            oRequest.ReadWriteTimeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            oRequest.AllowAutoRedirect = True
            ' With this off, the body goes out right after the headers instead of waiting for a
            ' 100 Continue reply. The ServicePoint is shared per host, so the setting also holds
            ' for later requests to the same device.
            oRequest.ServicePoint.Expect100Continue = False
            oRequest.Headers.Add(HttpRequestHeader.Pragma, "no-cache")
            ' With PreAuthenticate, once a challenge has succeeded the credentials are sent up
            ' front on later requests to the same URI. This avoids a rejected round trip on each
            ' post.
            oRequest.PreAuthenticate = True
            oRequest.Credentials = New NetworkCredential(szLoginId, szLoginPwd)

            ' Send data-start
            oStringBuilder.AppendFormat("--" & szBoundary, "")
            ' AppendFormat with no {n} placeholder in the format text appends it unchanged, and
            ' the empty argument is ignored. The part header is the boundary line,
            ' Content-Disposition, Content-Type, then a blank line that ends the part headers.
            oStringBuilder.AppendFormat(vbCrLf, "")
            ' The filename attribute carries szFilePath exactly as given, folder path included.
            ' The LS methods send only the bare file name.
            oStringBuilder.Append("Content-Disposition: form-data; name=""FirmwareFile""; filename=""" & szFilePath & """")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat("Content-Type: application/octet-stream", "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            ' ASCII encoding turns any non-ASCII character, such as one in the path, into '?'.
            lStartDataBinary = Encoding.ASCII.GetBytes(oStringBuilder.ToString)

            ' Send data.
            oFileStream = New FileStream(szFilePath, FileMode.Open, FileAccess.Read)

            ' Send data-end
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            ' The trailer is a CRLF ending the file data, then the closing boundary with a
            ' trailing "--" and a final CRLF. Its length is the boundary length plus 8, e.g. 50
            ' bytes for a 42-character boundary.
            oClosingStringBuilder.AppendFormat("--" & szBoundary & "--", "")
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            lClosingDataBinary = Encoding.ASCII.GetBytes(oClosingStringBuilder.ToString)

            ' The body is sent with a fixed Content-Length, so the total must be known before
            ' GetRequestStream. Example: 180 header bytes, a 1,048,576-byte image and a 50-byte
            ' trailer give 1,048,806. Writing a different number of bytes makes the request fail.
            oRequest.ContentLength = lStartDataBinary.Length + oFileStream.Length + lClosingDataBinary.Length
            ' Opening the request stream connects and sends the headers, so connection and timeout
            ' errors can already surface here and go to Catch.
            oDataStream = oRequest.GetRequestStream()

            ' Send data-start
            oDataStream.Write(lStartDataBinary, 0, lStartDataBinary.Length)

            ' Send data.
            Dim iReadLength As Integer = 0
            ' Read returns 0 only at end of file, e.g. a 3000-byte file is copied as 1025, 1025
            ' and 950 bytes. Write uses iReadLength, so the short last read sends no leftover
            ' buffer bytes.
            Do
                iReadLength = oFileStream.Read(lData, 0, lData.Length)
                If (iReadLength = 0) Then Exit Do
                oDataStream.Write(lData, 0, iReadLength)
            Loop
            ' Closed as soon as its bytes are copied; the Close in Finally then has no further
            ' effect.
            oFileStream.Close()
            oFileStream.Dispose()

            ' Send data-end
            oDataStream.Write(lClosingDataBinary, 0, lClosingDataBinary.Length)

            ' GetResponse completes the upload and waits for the device's answer. For error
            ' statuses such as 401 or 500 it throws WebException instead of returning, so those
            ' cases end in Catch.
            oResponse = oRequest.GetResponse
            oReturnDataStream = oResponse.GetResponseStream
            Dim oStreamReader As New StreamReader(oReturnDataStream)
            Dim szResponseString As String
            ' The whole reply page is kept because callers search it for portal markers such as
            ' error lists and the confirm form.
            szResponseString = oStreamReader.ReadToEnd()
            szReturn = szResponseString
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If

            ' Get the response code.
            If (oResponse.StatusCode = Net.HttpStatusCode.OK) Then
                nResultCode = ErrorCode.Ok
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
                szErrorString = "Http web status = " & oResponse.StatusCode
            End If

            ' Normal-path release. Each reference is set to Nothing after closing, so Finally
            ' skips the response and, with oRequest cleared, does not Abort a completed request.
            oStringBuilder = Nothing
            oClosingStringBuilder = Nothing
            If (Not oDataStream Is Nothing) Then
                oDataStream.Close()
                oDataStream.Dispose()
                oDataStream = Nothing
            End If
            If (Not oReturnDataStream Is Nothing) Then
                oReturnDataStream.Close()
                oReturnDataStream.Dispose()
                oReturnDataStream = Nothing
            End If
            If (Not oResponse Is Nothing) Then
                oResponse.Close()
                oResponse = Nothing
            End If
            oRequest = Nothing
        Catch ex As Exception
            ' ex.ToString holds the message, the inner exceptions and the stack, so a socket reset
            ' wrapped inside a WebException still matches the text below.
            szErrorString = ex.ToString()
            ' InStr is 1-based and returns 0 when the text is absent, so > 0 means it was found.
            If (InStr(szErrorString, "forcibly closed by the remote host") > 0) Then
                nResultCode = ErrorCode.WebPageShowConnectionProblem
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
            End If
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            ' A WebException for an error status carries the server's response. Closing it frees
            ' the underlying connection for later requests to the device.
            If (TypeOf ex Is WebException AndAlso Not CType(ex, WebException).Response Is Nothing) Then CType(ex, WebException).Response.Close()
        Finally
            ' Runs after both paths. On the exception path oResponse and oRequest are still set,
            ' so the response is closed and the request aborted.
            If (Not oFileStream Is Nothing) Then
                oFileStream.Close()
            End If
            If (Not oResponse Is Nothing) Then
                oResponse.Close()
            End If
            If (Not oRequest Is Nothing) Then
                oRequest.Abort()
            End If
        End Try

        Return nResultCode
    End Function

    ''' <summary>
    ''' Same multipart upload as the CTM/CL routine, but the caller supplies the relative target,
    ''' the form field name and the cookies, so one routine serves both the firmware and the MOH
    ''' uploads. Cookies are attached only on https, while credentials are always set. A 200 reply
    ''' gives Ok and leaves any portal error text in szReturn for the caller to judge.
    ''' </summary>
    Public Function LsSeriesHttpWebUploadFile(ByVal szIpAddress As String, ByVal szFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal szUrl As String, ByVal oCookies As CookieContainer, ByVal szContentDispositionName As String, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szProtocol As String = ""
        If (bIsHttps = True) Then
            szProtocol = "https://"
        Else
            szProtocol = "http://"
        End If

        Dim szBoundary As String = "---------------------------" & DateTime.Now.Ticks.ToString("x")
        ' szUrl is a relative path, possibly with a query string, joined after a single "/";
        ' callers pass it without a leading slash.
        Dim oRequest As HttpWebRequest = HttpWebRequest.Create(szProtocol & szIpAddress & "/" & szUrl)
        Dim oResponse As HttpWebResponse = Nothing
        Dim oStringBuilder As StringBuilder
        Dim oClosingStringBuilder As StringBuilder
        Dim oDataStream As Stream = Nothing
        Dim oReturnDataStream As Stream = Nothing
        Dim oFileStream As FileStream = Nothing
        Dim lStartDataBinary() As Byte = Nothing
        Dim lClosingDataBinary() As Byte = Nothing
        Dim lData(1024) As Byte
        oStringBuilder = New StringBuilder
        oClosingStringBuilder = New StringBuilder

        Try
            ' Set the Callback to handle all requests to ignore any SSL validation errors.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

            szReturn = ""

            oRequest.Method = "POST"
            oRequest.Accept = "text/html, */*; q=0.01"
            ' On http a passed cookie container is ignored, and the request relies on the
            ' credentials alone.
            If (bIsHttps = True) Then
                oRequest.CookieContainer = oCookies
            End If
            ' The Referer is the manual firmware page for every caller, including the MOH upload.
            oRequest.Referer = szProtocol & szIpAddress & "/servicing_firmware_manual.kl1"
            oRequest.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-US,en;q=0.9")
            oRequest.ContentType = "multipart/form-data; boundary=" & szBoundary
            oRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            oRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Win64; x64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/66.0.3359.181 Safari/537.36"
            oRequest.KeepAlive = True
            oRequest.Timeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            oRequest.ReadWriteTimeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            oRequest.PreAuthenticate = True
            oRequest.Credentials = New NetworkCredential(szLoginId, szLoginPwd)

            ' Only the file name goes into the part header, so the device never receives the local
            ' folder path.
            Dim szFileName As String = Path.GetFileName(szFilePath)

            ' Send data-start
            oStringBuilder.AppendFormat("--" & szBoundary, "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            ' szContentDispositionName is the form field the device reads the file from, e.g.
            ' "userfile" for firmware or "moh_userfile" for the MOH file.
            oStringBuilder.Append("Content-Disposition: form-data; name=""" & szContentDispositionName & """; filename=""" & szFileName & """")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat("Content-Type: application/octet-stream", "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            lStartDataBinary = Encoding.ASCII.GetBytes(oStringBuilder.ToString)

            ' Send data.
            oFileStream = New FileStream(szFilePath, FileMode.Open, FileAccess.Read)

            ' Send data-end
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            oClosingStringBuilder.AppendFormat("--" & szBoundary & "--", "")
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            lClosingDataBinary = Encoding.ASCII.GetBytes(oClosingStringBuilder.ToString)

            ' Same fixed-length rule as the CTM/CL upload: header, file length and trailer are
            ' summed before the request stream opens, and exactly that many bytes are written.
            oRequest.ContentLength = lStartDataBinary.Length + oFileStream.Length + lClosingDataBinary.Length
            oDataStream = oRequest.GetRequestStream()

            ' Send data-start
            oDataStream.Write(lStartDataBinary, 0, lStartDataBinary.Length)

            ' Send data.
            Dim iReadLength As Integer = 0
            Do
                iReadLength = oFileStream.Read(lData, 0, lData.Length)
                If (iReadLength = 0) Then Exit Do
                oDataStream.Write(lData, 0, iReadLength)
            Loop
            oFileStream.Close()
            oFileStream.Dispose()

            ' Send data-end
            oDataStream.Write(lClosingDataBinary, 0, lClosingDataBinary.Length)

            oResponse = oRequest.GetResponse
            oReturnDataStream = oResponse.GetResponseStream
            Dim oStreamReader As New StreamReader(oReturnDataStream)
            Dim szResponseString As String
            szResponseString = oStreamReader.ReadToEnd()
            szReturn = szResponseString
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If

            ' Get the response code.
            If (oResponse.StatusCode = Net.HttpStatusCode.OK) Then
                nResultCode = ErrorCode.Ok
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
                szErrorString = "Http web status = " & oResponse.StatusCode
            End If

            oStringBuilder = Nothing
            oClosingStringBuilder = Nothing
            If (Not oDataStream Is Nothing) Then
                oDataStream.Close()
                oDataStream.Dispose()
                oDataStream = Nothing
            End If
            If (Not oReturnDataStream Is Nothing) Then
                oReturnDataStream.Close()
                oReturnDataStream.Dispose()
                oReturnDataStream = Nothing
            End If
            If (Not oResponse Is Nothing) Then
                oResponse.Close()
                oResponse = Nothing
            End If
            oRequest = Nothing
        Catch ex As Exception
            ' Same mapping as the CTM/CL upload: a forcibly closed connection gives
            ' WebPageShowConnectionProblem, anything else WebStateUnInitialized.
            szErrorString = ex.ToString()
            If (InStr(szErrorString, "forcibly closed by the remote host") > 0) Then
                nResultCode = ErrorCode.WebPageShowConnectionProblem
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
            End If
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            If (TypeOf ex Is WebException AndAlso Not CType(ex, WebException).Response Is Nothing) Then CType(ex, WebException).Response.Close()
        Finally
            If (Not oFileStream Is Nothing) Then
                oFileStream.Close()
            End If
            If (Not oResponse Is Nothing) Then
                oResponse.Close()
            End If
            If (Not oRequest Is Nothing) Then
                ' Abort runs only on the exception path, because the success path has already set
                ' oRequest to Nothing.
                oRequest.Abort()
            End If
        End Try

        Return nResultCode
    End Function

    ''' <summary>
    ''' Posts a configuration file to the provisioning import URL as the "userfile" part. Success is
    ''' judged from the reply page, not from the status alone. On https a cookie container from an
    ''' earlier login is used; on http, or when no container is given, the login is sent as a
    ''' NetworkCredential instead. Error pages in a 200 reply map to the CannotSaveBaseSettings
    ''' codes.
    ''' </summary>
    Public Function LsSeriesHttpWebPushCfgFile(ByVal szIpAddress As String, ByVal szFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szProtocol As String = ""
        If (bIsHttps = True) Then
            szProtocol = "https://"
        Else
            szProtocol = "http://"
            ' Clearing the cookies on http forces the credential branch below, so the choice
            ' between cookie and credentials follows the protocol.
            oCookies = Nothing
        End If

        Dim szBoundary As String = "---------------------------" & DateTime.Now.Ticks.ToString("x")
        Dim oRequest As HttpWebRequest = HttpWebRequest.Create(szProtocol & szIpAddress & "/servicing_provisioning.kl1?bypass=changepassword&do=import")
        Dim oResponse As HttpWebResponse = Nothing
        Dim oStringBuilder As StringBuilder
        Dim oClosingStringBuilder As StringBuilder
        Dim oDataStream As Stream = Nothing
        Dim oReturnDataStream As Stream = Nothing
        Dim oFileStream As FileStream = Nothing
        Dim lStartDataBinary() As Byte = Nothing
        Dim lClosingDataBinary() As Byte = Nothing
        Dim lData(1024) As Byte
        oStringBuilder = New StringBuilder
        oClosingStringBuilder = New StringBuilder

        Try
            ' Set the Callback to handle all requests to ignore any SSL validation errors.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

            szReturn = ""

            oRequest.Method = "POST"
            oRequest.Accept = "application/json, text/javascript, */*; q=0.01"
            oRequest.Referer = szProtocol & szIpAddress & "/servicing_provisioning.kl1"
            oRequest.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-US,en;q=0.9")
            oRequest.ContentType = "multipart/form-data; boundary=" & szBoundary
            oRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            oRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Win64; x64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/67.0.3396.99 Safari/537.36"
            oRequest.KeepAlive = True
            oRequest.Timeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            oRequest.ReadWriteTimeout = modGlobal.g_iWebFileUploadMillisecondsTimeout
            ' A container here means https, because http cleared it above. https with no container
            ' falls through to credentials as well.
            If (Not oCookies Is Nothing) Then
                ' There is cookie, so base is use https.
                oRequest.CookieContainer = oCookies
            Else
                ' There is no cookie, so base is un use https, and do authentication.
                oRequest.PreAuthenticate = True
                oRequest.Credentials = New NetworkCredential(szLoginId, szLoginPwd)
            End If

            Dim szFileName As String = Path.GetFileName(szFilePath)

            ' Send data-start
            oStringBuilder.AppendFormat("--" & szBoundary, "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            ' The device expects the configuration file under the form field "userfile", with only
            ' the bare file name.
            oStringBuilder.Append("Content-Disposition: form-data; name=""userfile""; filename=""" & szFileName & """")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat("Content-Type: application/octet-stream", "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            oStringBuilder.AppendFormat(vbCrLf, "")
            lStartDataBinary = Encoding.ASCII.GetBytes(oStringBuilder.ToString)

            ' Send data.
            oFileStream = New FileStream(szFilePath, FileMode.Open, FileAccess.Read)

            ' Send data-end
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            oClosingStringBuilder.AppendFormat("--" & szBoundary & "--", "")
            oClosingStringBuilder.AppendFormat(vbCrLf, "")
            lClosingDataBinary = Encoding.ASCII.GetBytes(oClosingStringBuilder.ToString)

            oRequest.ContentLength = lStartDataBinary.Length + oFileStream.Length + lClosingDataBinary.Length
            oDataStream = oRequest.GetRequestStream()

            ' Send data-start
            oDataStream.Write(lStartDataBinary, 0, lStartDataBinary.Length)

            ' Send data.
            Dim iReadLength As Integer = 0
            Do
                iReadLength = oFileStream.Read(lData, 0, lData.Length)
                If (iReadLength = 0) Then Exit Do
                oDataStream.Write(lData, 0, iReadLength)
            Loop
            oFileStream.Close()
            oFileStream.Dispose()

            ' Send data-end
            oDataStream.Write(lClosingDataBinary, 0, lClosingDataBinary.Length)

            oResponse = oRequest.GetResponse
            oReturnDataStream = oResponse.GetResponseStream
            Dim oStreamReader As New StreamReader(oReturnDataStream)
            Dim szResponseString As String
            szResponseString = oStreamReader.ReadToEnd()
            szReturn = szResponseString
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If

            ' Get the response code.
            If (oResponse.StatusCode = Net.HttpStatusCode.OK) Then
                ' A 200 reply can still be an error page. The lowered text is searched for
                ' ">error</h3>", and the <li> items below pick the specific code. Example:
                ' "<h3>Error</h3><ul><li>Active call in progress" gives
                ' CannotSaveBaseSettingsCallInProgress.
                If (szReturn.ToLower.IndexOf(">error</h3>") > 0) Then
                    ' Cannot save base settings.
                    If (szReturn.ToLower.IndexOf("<li>active call in progress") > 0) Then
                        nResultCode = ErrorCode.CannotSaveBaseSettingsCallInProgress
                    ElseIf (szReturn.ToLower.IndexOf("<li>configuration file error") > 0) Then
                        nResultCode = ErrorCode.CannotSaveBaseSettingsConfigFileError
                    Else
                        nResultCode = ErrorCode.CannotSaveBaseSettings
                    End If
                Else
                    ' Success.
                    nResultCode = ErrorCode.Ok
                End If
                ' Exit Try jumps straight to Finally, so on a 200 reply the cleanup block below is
                ' skipped. Finally closes the request stream and the response instead.
                Exit Try
            Else
                ' A non-200 status that did not throw keeps the numeric status in szErrorString
                ' and goes on to the cleanup below.
                nResultCode = ErrorCode.WebStateUnInitialized
                szErrorString = "Http web status = " & oResponse.StatusCode
            End If

            oStringBuilder = Nothing
            oClosingStringBuilder = Nothing
            If (Not oDataStream Is Nothing) Then
                oDataStream.Close()
                oDataStream.Dispose()
                oDataStream = Nothing
            End If
            If (Not oReturnDataStream Is Nothing) Then
                oReturnDataStream.Close()
                oReturnDataStream.Dispose()
                oReturnDataStream = Nothing
            End If
            If (Not oResponse Is Nothing) Then
                oResponse.Close()
                oResponse = Nothing
            End If
            oRequest = Nothing
        Catch ex As Exception
            szErrorString = ex.ToString()
            If (InStr(szErrorString, "forcibly closed by the remote host") > 0) Then
                nResultCode = ErrorCode.WebPageShowConnectionProblem
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
            End If
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
        Finally
            If (Not oFileStream Is Nothing) Then
                oFileStream.Close()
            End If
            If (Not oResponse Is Nothing) Then
                ' oDataStream is assigned before GetResponse, so it is already open whenever
                ' oResponse is set. It is closed first, then the response.
                oDataStream.Close()
                oResponse.Close()
            End If
        End Try

        Return nResultCode
    End Function
#End Region

#Region "Http Firmware Upload And Actions"
    ''' <summary>
    ''' CTM/CL: opens the firmware upgrade page before the upload. The page must offer the FirmwareFile
    ''' form field, else WebGoToUpgradeConfirmPageFail. The image file must exist.
    ''' </summary>
    Public Function ToFirmwarePageHttpFunc(ByVal szIpAddress As String, ByVal szImageFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean,
                                           ByVal bHaveLoadHtmlCgiUrl As Boolean, ByVal bHaveFirmwareConfirmPage As Boolean, ByRef szErrorString As String) As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szReturn As String = ""
        Dim szProtocol As String = If(bIsHttps, "https://", "http://")
        ' With bHaveLoadHtmlCgiUrl the upgrade page is fetched through loadHTML.cgi; otherwise it
        ' is requested as the static AdminUpgradePage.html.
        Dim szUrl As String = szProtocol & szIpAddress & If(bHaveLoadHtmlCgiUrl, "/cgi-bin/loadHTML.cgi?action=AdminUpgradePage", "/AdminUpgradePage.html")

        szErrorString = ""
        ' The image is checked before any request, so a missing file fails at once with
        ' FileNotExisted and never reaches the device.
        If Not File.Exists(szImageFilePath) Then
            szErrorString = "Error: firmware image file not found: " & szImageFilePath
            oDataLog.OperationLog(szIpAddress, szErrorString)
            Return ErrorCode.FileNotExisted
        End If
        oDataLog.HtmlLog(szIpAddress, "<< ToFirmwarePage >>")
        oDataLog.HtmlLog(szIpAddress, "Send URL: " & szUrl)
        ' The device root URL is passed after the credentials, and the reply body comes back in
        ' szReturn for the field check below.
        nResultCode = ClickFirmwareUpgradeHttpWebRequest(szUrl, szLoginId, szLoginPwd, szProtocol & szIpAddress & "/", szReturn, szErrorString)
        oDataLog.HtmlLog(szIpAddress, szReturn)
        ' An Ok reply without the FirmwareFile form field means the upload form was not served, so
        ' the caller should not go on to the upload.
        If (nResultCode = ErrorCode.Ok) And (InStr(szReturn, "FirmwareFile") = 0) Then
            nResultCode = ErrorCode.WebGoToUpgradeConfirmPageFail
            szErrorString = "Error: firmware upgrade page has no FirmwareFile field."
        End If
        ' Errors from the request or from the field check are logged once, here.
        If (nResultCode <> ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
        End If
        Return nResultCode
    End Function

    ''' <summary>
    ''' Uploads the base firmware. CTM/CL: admin.cgi, then the confirm step when the portal has the
    ''' confirm page. LS: servicing_firmware_manual.kl1?do=upload, field userfile. On Ok the device
    ''' reboots into the new firmware.
    ''' </summary>
    Public Function UploadBaseFirmwareHttpFunc(ByVal szIpAddress As String, ByVal szImageFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal eModelSeries As ModelSeries,
                                               ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByVal bHaveLoadHtmlCgiUrl As Boolean, ByVal bHaveFirmwareConfirmPage As Boolean,
                                               ByRef szErrorString As String) As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szReturn As String = ""

        szErrorString = ""
        oDataLog.HtmlLog(szIpAddress, "<< UploadBaseFirmware >>")
        oDataLog.OperationLog(szIpAddress, "Start to upload base firmware ...")
        ' CTM/CL uses the fixed admin.cgi upload. Every other series value takes the LS path, with
        ' the manual firmware URL and the field "userfile".
        If (eModelSeries = ModelSeries.CTM_CL_Series) Then
            nResultCode = CtmClSeriesHttpWebUploadFile(szIpAddress, szImageFilePath, szLoginId, szLoginPwd, bIsHttps, bHaveFirmwareConfirmPage, szReturn, szErrorString)
        Else
            nResultCode = LsSeriesHttpWebUploadFile(szIpAddress, szImageFilePath, szLoginId, szLoginPwd, bIsHttps, "servicing_firmware_manual.kl1?bypass=changepassword&do=upload", oCookies, "userfile", szReturn, szErrorString)
        End If
        oDataLog.HtmlLog(szIpAddress, szReturn)
        If (nResultCode = ErrorCode.Ok) Then
            ' A clean transfer is refined by scanning the reply. An error page listing
            ' "<li>invalid firmware file" maps to WebUpgradeResultFailInvalidBsFirmwareFile; other
            ' error pages follow CheckWebUpgradeResult.
            nResultCode = CheckWebUpgradeResult(szReturn, "<li>invalid firmware file", ErrorCode.WebUpgradeResultFailInvalidBsFirmwareFile, szErrorString)
        End If

        ' The confirm step runs only for CTM/CL portals that have a confirm page, and only after a
        ' clean upload reply. That reply must contain the FWUpgradeConfirm form, or the upgrade is
        ' reported as not reaching the confirm page.
        If (nResultCode = ErrorCode.Ok) And (eModelSeries = ModelSeries.CTM_CL_Series) And bHaveFirmwareConfirmPage Then
            If (InStr(szReturn, "FWUpgradeConfirm") = 0) Then
                nResultCode = ErrorCode.WebGoToUpgradeConfirmPageFail
                szErrorString = "Error: firmware upgrade confirm page not found."
            Else
                oDataLog.HtmlLog(szIpAddress, "<< FirmwareUpgradePressConfirm >>")
                ' szReturn is reused for the confirm reply, so the upload reply is replaced before
                ' the log line below.
                nResultCode = HttpFirmwareUpgradePressConfirm(szIpAddress, szLoginId, szLoginPwd, bIsHttps, szReturn, szErrorString)
                oDataLog.HtmlLog(szIpAddress, szReturn)
                If (nResultCode <> ErrorCode.Ok) Then
                    ' Any confirm failure is reported as WebUpgradeConfirmFail. szErrorString
                    ' keeps the detail set by the confirm call.
                    nResultCode = ErrorCode.WebUpgradeConfirmFail
                End If
            End If
        End If

        ' Only a failure writes an operation log entry; success leaves it to the caller.
        If (nResultCode <> ErrorCode.Ok) Then
            oDataLog.OperationLog(szIpAddress, "Upload base firmware fail." & ControlChars.NewLine & szErrorString)
        End If
        Return nResultCode
    End Function

    ''' <summary>
    ''' LS: uploads the remote music-on-hold file (system_call_settings.kl1?do=moh_upload, field moh_userfile).
    ''' </summary>
    Public Function UploadMohFileStartHttpFunc(ByVal szIpAddress As String, ByVal szMohFilePath As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal eModelSeries As ModelSeries,
                                               ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByVal bHaveLoadHtmlCgiUrl As Boolean, ByVal bHaveFirmwareConfirmPage As Boolean,
                                               ByRef szErrorString As String) As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szReturn As String = ""

        szErrorString = ""
        ' CTM/CL is refused with GeneralError before any request or HTML log entry.
        If (eModelSeries = ModelSeries.CTM_CL_Series) Then
            szErrorString = "Error: remote MOH file upload is supported by LS series only."
            oDataLog.OperationLog(szIpAddress, szErrorString)
            Return ErrorCode.GeneralError
        End If
        oDataLog.HtmlLog(szIpAddress, "<< UploadMohFile >>")
        oDataLog.OperationLog(szIpAddress, "Start to upload MOH file ...")
        ' Same LS upload routine as the firmware, with the MOH upload URL and the "moh_userfile"
        ' field.
        nResultCode = LsSeriesHttpWebUploadFile(szIpAddress, szMohFilePath, szLoginId, szLoginPwd, bIsHttps, "system_call_settings.kl1?bypass=changepassword&do=moh_upload", oCookies, "moh_userfile", szReturn, szErrorString)
        oDataLog.HtmlLog(szIpAddress, szReturn)
        If (nResultCode = ErrorCode.Ok) Then
            ' An error page listing "<li>invalid moh file" maps to
            ' WebUpgradeResultFailInvalidMohFile; other error pages follow CheckWebUpgradeResult's
            ' order.
            nResultCode = CheckWebUpgradeResult(szReturn, "<li>invalid moh file", ErrorCode.WebUpgradeResultFailInvalidMohFile, szErrorString)
        End If
        If (nResultCode <> ErrorCode.Ok) Then
            oDataLog.OperationLog(szIpAddress, "Upload MOH file fail." & ControlChars.NewLine & szErrorString)
        End If
        Return nResultCode
    End Function

    Public Function StartHttpRebootDeviceFunc(ByVal szIpAddress As String, ByVal eModelSeries As ModelSeries, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByRef szErrorString As String) As ErrorCode
        ' Reboot. CTM/CL posts "Admin_Reboot=AdminRebootPage" to admin.cgi and needs "Rebooting"
        ' in the reply; LS posts to servicing_reboot.kl1. A portal-side failure gives
        ' WebRebootResultFail.
        Return StartHttpActionFunc(szIpAddress, eModelSeries, szLoginId, szLoginPwd, bIsHttps, oCookies, "Reboot device",
                                   "/cgi-bin/admin.cgi", "/AdminRebootPage.html", "Admin_Reboot=AdminRebootPage", "Rebooting",
                                   "/servicing_reboot.kl1?bypass=changepassword&do=reboot", "/servicing_reboot.kl1", ErrorCode.WebRebootResultFail, szErrorString)
    End Function

    Public Function StartHttpSearchHsDeviceFunc(ByVal szIpAddress As String, ByVal eModelSeries As ModelSeries, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByRef szErrorString As String) As ErrorCode
        ' Handset search. CTM/CL posts the search action to config.cgi and expects "Applying"; LS
        ' posts the handset status check to servicing_logs.kl1. A portal-side failure gives
        ' WebUpgradeResultFail.
        Return StartHttpActionFunc(szIpAddress, eModelSeries, szLoginId, szLoginPwd, bIsHttps, oCookies, "Search handset",
                                   "/cgi-bin/config.cgi", "/HandsetPage.html", "Handset=HandsetPage&handset_action=search", "Applying",
                                   "/servicing_logs.kl1?do=checkhandsetstatus", "/servicing_logs.kl1", ErrorCode.WebUpgradeResultFail, szErrorString)
    End Function

    Public Function StartHttpDelHsDeviceFunc(ByVal szIpAddress As String, ByVal eModelSeries As ModelSeries, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer, ByRef szErrorString As String) As ErrorCode
        ' Delete all handsets. CTM/CL uses the same form post as the search with
        ' handset_action=delete_all; LS posts to system_handset_status.kl1.
        Return StartHttpActionFunc(szIpAddress, eModelSeries, szLoginId, szLoginPwd, bIsHttps, oCookies, "Delete all handsets",
                                   "/cgi-bin/config.cgi", "/HandsetPage.html", "Handset=HandsetPage&handset_action=delete_all", "Applying",
                                   "/system_handset_status.kl1?bypass=changepassword&do=deleteallhandsets", "/system_handset_status.kl1", ErrorCode.WebUpgradeResultFail, szErrorString)
    End Function
#End Region

#Region "Private Sub Functions"
    ''' <summary>
    ''' Posts a device action. CTM/CL: form post szCtmPostData to szCtmUrl with Basic, Ok needs
    ''' szCtmSuccessText in the reply. LS: empty post to szLsUrl (cookie on https, Basic on http), an
    ''' error page in the reply fails. Failures not reported by the request give eFailCode.
    ''' </summary>
    Private Function StartHttpActionFunc(ByVal szIpAddress As String, ByVal eModelSeries As ModelSeries, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal oCookies As CookieContainer,
                                         ByVal szAction As String, ByVal szCtmUrl As String, ByVal szCtmReferer As String, ByVal szCtmPostData As String, ByVal szCtmSuccessText As String,
                                         ByVal szLsUrl As String, ByVal szLsReferer As String, ByVal eFailCode As ErrorCode, ByRef szErrorString As String) As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szReturn As String = ""
        Dim szProtocol As String = If(bIsHttps, "https://", "http://")

        szErrorString = ""
        oDataLog.HtmlLog(szIpAddress, "<< " & szAction & " >>")
        If (eModelSeries = ModelSeries.CTM_CL_Series) Then
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szProtocol & szIpAddress & szCtmUrl)
            ' szPostMsg is empty, so HttpPostAction sends szCtmPostData as the urlencoded form
            ' body, and no cookies are passed. The referer is given as a path that HttpPostAction
            ' prefixes with protocol and address.
            nResultCode = HttpPostAction(szIpAddress, szLoginId, szLoginPwd, bIsHttps, szProtocol & szIpAddress & szCtmUrl, "", szCtmReferer, "application/x-www-form-urlencoded", Nothing, szCtmPostData, szReturn, szErrorString)
            ' A 200 reply without the success text, e.g. no "Rebooting" after a reboot post,
            ' counts as a failure reported with eFailCode.
            If (nResultCode = ErrorCode.Ok) And (InStr(szReturn, szCtmSuccessText) = 0) Then
                nResultCode = eFailCode
                szErrorString = "Get error message in web portal when " & szAction.ToLower & "."
            End If
        Else
            oDataLog.HtmlLog(szIpAddress, "Send URL: " & szProtocol & szIpAddress & szLsUrl)
            ' Cookies are used only when both https and a container are present. https without a
            ' container falls back to credentials through HttpPostAction.
            If bIsHttps And (Not oCookies Is Nothing) Then
                ' This call gets full URLs for both target and referer, while HttpPostAction below
                ' builds the referer itself from a path.
                nResultCode = SendLsSeriesPostActionHttpsWebRequest(szIpAddress, 11, szProtocol & szIpAddress & szLsUrl, szProtocol & szIpAddress & szLsReferer, "", oCookies, szReturn, szErrorString)
            Else
                nResultCode = HttpPostAction(szIpAddress, szLoginId, szLoginPwd, bIsHttps, szProtocol & szIpAddress & szLsUrl, "", szLsReferer, "application/x-www-form-urlencoded", Nothing, "", szReturn, szErrorString)
            End If
            ' LS replies are tested the other way round: any ">error</" in the lowered reply
            ' fails, and an active call takes precedence over eFailCode. The whole reply is
            ' appended to szErrorString so the operation log shows the device's message.
            If (nResultCode = ErrorCode.Ok) And szReturn.ToLower.Contains(">error</") Then
                nResultCode = If(szReturn.ToLower.Contains("<li>active call in progress"), ErrorCode.WebUpgradeResultFailCallInProgress, eFailCode)
                szErrorString = "Get error message in web portal when " & szAction.ToLower & ". [" & szReturn & "]"
            End If
        End If
        ' The reply is logged whether the action succeeded or not.
        oDataLog.HtmlLog(szIpAddress, szReturn)
        If (nResultCode <> ErrorCode.Ok) Then
            oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
            oDataLog.OperationLog(szIpAddress, szAction & " fail." & ControlChars.NewLine & szErrorString)
        End If
        Return nResultCode
    End Function

    ''' <summary>
    ''' Result of an upgrade/upload reply: an LS-style error page (">error&lt;/") gives call in progress,
    ''' eInvalidFileCode when szInvalidFileText is listed, else WebUpgradeResultFail. No error page is Ok.
    ''' </summary>
    Private Function CheckWebUpgradeResult(ByVal szReturn As String, ByVal szInvalidFileText As String, ByVal eInvalidFileCode As ErrorCode, ByRef szErrorString As String) As ErrorCode
        ' Lowered once. szInvalidFileText is searched in this lowered copy, so it must be passed
        ' in lower case, as both callers do.
        Dim szLower As String = szReturn.ToLower

        ' No error marker at all means success, whatever else the page contains.
        If Not szLower.Contains(">error</") Then
            Return ErrorCode.Ok
        End If
        szErrorString = "Get error message in web portal. [" & szReturn & "]"
        ' Call in progress is tested first, so a page listing both an active call and an invalid
        ' file yields WebUpgradeResultFailCallInProgress. Example: ">Error</h3><li>Invalid
        ' firmware file" with the firmware text gives WebUpgradeResultFailInvalidBsFirmwareFile.
        If szLower.Contains("<li>active call in progress") Then
            Return ErrorCode.WebUpgradeResultFailCallInProgress
        ElseIf szLower.Contains(szInvalidFileText) Then
            Return eInvalidFileCode
        End If
        ' An error page with neither known item gives the generic upgrade failure.
        Return ErrorCode.WebUpgradeResultFail
    End Function

    ''' <summary>
    ''' Sends one POST with a short ASCII body and returns the reply text in szReturn. The body is
    ''' szPostMsg when given, otherwise szHttpAction, and the referer path is joined to the protocol
    ''' and address. Ok needs a 200 reply. Every exception, including error statuses thrown by
    ''' GetResponse, becomes WebStateUnInitialized with the exception text, and nothing is logged
    ''' here.
    ''' </summary>
    Private Function HttpPostAction(ByVal szIpAddress As String, ByVal szLoginId As String, ByVal szLoginPwd As String, ByVal bIsHttps As Boolean, ByVal szUrl As String, ByVal szPostMsg As String, ByVal szReferer As String, ByVal szContentType As String, ByVal oCookies As CookieContainer, ByVal szHttpAction As String, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim nResultCode As ErrorCode
        Dim szProtocol As String = ""
        Dim oRequest As HttpWebRequest
        Dim oResponse As HttpWebResponse = Nothing
        Dim oPostData() As Byte = Nothing
        Dim oStringBuilder As StringBuilder
        Dim oDataStream As Stream = Nothing
        Dim oReturnDataStream As Stream = Nothing

        ' szProtocol is used only to build the Referer; szUrl already carries its own scheme.
        If (bIsHttps = True) Then
            szProtocol = "https://"
        Else
            szProtocol = "http://"
        End If

        oRequest = HttpWebRequest.Create(szUrl)
        oStringBuilder = New StringBuilder

        Try
            ' Set the Callback to handle all requests to ignore any SSL validation errors.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

            szReturn = ""

            oRequest.Method = "POST"
            oRequest.Referer = szProtocol & szIpAddress & szReferer
            oRequest.KeepAlive = True
            ' Only Timeout is set, so stream reads and writes keep the library's default
            ' ReadWriteTimeout rather than a program setting.
            oRequest.Timeout = modGlobal.g_iWebRequestMillisecondsTimeout
            oRequest.AllowAutoRedirect = True
            ' Cookie sessions skip credentials and keep the default Expect100Continue. Credential
            ' posts turn it off and preauthenticate.
            If (Not oCookies Is Nothing) Then
                ' There is cookie, so base is use https. use cookie to set credentials.
                oRequest.CookieContainer = oCookies
            Else
                ' There is no cookie, so base is un use https.
                oRequest.ServicePoint.Expect100Continue = False
                oRequest.PreAuthenticate = True
                oRequest.Credentials = New NetworkCredential(szLoginId, szLoginPwd)
            End If

            If (szPostMsg = "") Then
                oRequest.ContentType = szContentType
                oRequest.Headers.Add(HttpRequestHeader.Pragma, "no-cache")

                ' szHttpAction is parsed as a format string, so a "{" or "}" in it would be read
                ' as a placeholder; the action strings passed here have none. Example:
                ' "Admin_Reboot=AdminRebootPage" becomes a 28-byte body.
                oStringBuilder.AppendFormat(szHttpAction, "")
                oPostData = Encoding.ASCII.GetBytes(oStringBuilder.ToString)
            Else
                oPostData = Encoding.ASCII.GetBytes(szPostMsg)
            End If

            ' An empty action, as the LS posts send, gives ContentLength 0 and an empty body that
            ' is still written.
            oRequest.ContentLength = oPostData.Length
            oDataStream = oRequest.GetRequestStream()
            oDataStream.Write(oPostData, 0, oPostData.Length)
            oResponse = oRequest.GetResponse
            oReturnDataStream = oResponse.GetResponseStream
            Dim oStreamReader As New StreamReader(oReturnDataStream)
            Dim szResponseString As String
            szResponseString = oStreamReader.ReadToEnd()
            szReturn = szResponseString
            If (Not oStreamReader Is Nothing) Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If
            If (oResponse.StatusCode = Net.HttpStatusCode.OK) Then
                nResultCode = ErrorCode.Ok
            Else
                nResultCode = ErrorCode.WebStateUnInitialized
                szErrorString = "Http web status = " & oResponse.StatusCode
            End If
        Catch ex As Exception
            nResultCode = ErrorCode.WebStateUnInitialized
            szErrorString = ex.ToString()
        End Try

        ' The cleanup sits after the Try rather than in Finally, yet it still runs on both the
        ' success and the exception paths.
        oStringBuilder = Nothing
        If (Not oDataStream Is Nothing) Then
            oDataStream.Close()
            oDataStream.Dispose()
            oDataStream = Nothing
        End If
        If (Not oReturnDataStream Is Nothing) Then
            oReturnDataStream.Close()
            oReturnDataStream.Dispose()
            oReturnDataStream = Nothing
        End If
        If (Not oResponse Is Nothing) Then
            oResponse.Close()
            oResponse = Nothing
        End If
        oRequest = Nothing

        Return nResultCode
    End Function

    ''' <summary>
    ''' Shows a message box owned by the main form from a worker thread. Invoke runs the lambda on
    ''' the UI thread and blocks the caller until the box is closed. The argument array order (text,
    ''' buttons, title) must match the lambda's parameters.
    ''' </summary>
    Private Sub DoShowMsgBox(ByVal szMsg As String, Optional ByVal oStyle As MessageBoxButtons = MessageBoxButtons.OK)
        Dim oForm As frmMain = myForm
        Dim iRet As Integer
        ' Invoke returns the MessageBox result as an Object, which CInt converts to its Integer
        ' value.
        iRet = CInt(oForm.Invoke(New UIThreadMsgBoxDelegate(Function(szText As String, oButtons As MessageBoxButtons, szTitle As String) MessageBox.Show(oForm, szText, szTitle, oButtons)), New Object() {szMsg, oStyle, modGlobal.g_szMsgBoxTitle}))
    End Sub
#End Region

End Class
