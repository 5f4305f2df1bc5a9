#Region " Imports "

Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

#End Region

Partial Public Class clsFirmwareThread

#Region "Member Varaibles"

#End Region

	''' <summary>
	''' Changes the admin password in three steps, stopping at the first failing step and returning
	''' its code: GET ConfAdminPassword.html, GET cgi-bin/config.cgi, then POST the form. Both GETs
	''' use Basic credentials and no cookie container. Their bodies are only logged, never parsed.
	''' szReturn is overwritten by each step, so only the last response reaches the success check.
	''' szErrorString is filled by the helper that failed.
	''' </summary>
	Public Function StartChangePassword(szIpAddress As String, szLoginId As String, szLoginPwd As String, bIsHttps As Boolean, szNewPassword As String, Optional ByRef szErrorString As String = "") As ErrorCode
		Dim iRet2 As ErrorCode
		Dim szReturn As String = ""
		Dim szURL As String = ""
		Dim szHttp As String = ""
		If bIsHttps Then
			szHttp = "https://"
		Else
			szHttp = "http://"
		End If
		szURL = szHttp & szIpAddress & "/ConfAdminPassword.html"
		oDataLog.HtmlLog(szIpAddress, "<< StartChangePassword - ConfAdminPassword.html >>")
		oDataLog.HtmlLog(szIpAddress, "Send URL: " & szURL)
		' Passing Nothing for cookies means each request authenticates on its own through the
		' NetworkCredential set in SendHttpWebRequest.
		iRet2 = SendHttpWebRequest(szURL, szLoginId, szLoginPwd, Nothing, szReturn, szErrorString)
		oDataLog.HtmlLog(szIpAddress, szReturn)
		If iRet2 <> ErrorCode.Ok Then
			oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
			Return iRet2
		End If
		szURL = szHttp & szIpAddress & "/cgi-bin/config.cgi"
		oDataLog.HtmlLog(szIpAddress, "<< StartChangePassword - config.cgi >>")
		oDataLog.HtmlLog(szIpAddress, "Send URL: " & szURL)
		iRet2 = SendHttpWebRequest(szURL, szLoginId, szLoginPwd, Nothing, szReturn, szErrorString)
		oDataLog.HtmlLog(szIpAddress, szReturn)
		If iRet2 <> ErrorCode.Ok Then
			oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
			Return iRet2
		End If
		oDataLog.HtmlLog(szIpAddress, "<< StartChangePassword - Admin_Password >>")
		' The URL logged here is the page path that is also passed to HttpPostAction below; the
		' form itself goes to cgi-bin/config.cgi.
		oDataLog.HtmlLog(szIpAddress, "Send URL: " & szHttp & szIpAddress & "/ConfAdminPassword.html")
		' The same percent-escaped value goes into both admin_password and admin_password2. For
		' example "a b&c" is sent as "a%20b%26c", so an "&" in the password cannot split the form
		' fields.
		iRet2 = HttpPostAction(szIpAddress, szLoginId, szLoginPwd, bIsHttps, szHttp & szIpAddress & "/cgi-bin/config.cgi", "", "/ConfAdminPassword.html", "application/x-www-form-urlencoded", Nothing, "Admin_Password=AdminPasswordPage&admin_password=" & Uri.EscapeDataString(szNewPassword) & "&admin_password2=" & Uri.EscapeDataString(szNewPassword), szReturn, szErrorString)
		oDataLog.HtmlLog(szIpAddress, szReturn)
		If iRet2 = ErrorCode.Ok Then
			' A successful HTTP call is not enough. The response body must contain "Applying"
			' (InStr is 1-based and returns 0 when the text is absent), otherwise
			' UpdatePasswordFail is returned with a fixed message.
			If InStr(szReturn, "Applying") > 0 Then
				iRet2 = ErrorCode.Ok
			Else
				szErrorString = "Get error message in web portal when password update."
				iRet2 = ErrorCode.UpdatePasswordFail
			End If
		Else
			oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
			Return iRet2
		End If
		Return iRet2
	End Function

	''' <summary>
	''' Polls the late-bound oBrowser.ReadyState once per second until it is Complete or the elapsed
	''' sleep reaches iTimeoutMSec. It always sleeps before the first check, so a page that is
	''' already complete still costs one second. With 2500 ms it sleeps at 1000, 2000 and 3000, so
	''' the wait is 3 s. Zero or a negative timeout gives a single sleep.
	''' </summary>
	Private Function WaitForWebState(oBrowser As Object, iTimeoutMSec As Integer) As ErrorCode
		Dim iRet As ErrorCode
		Dim iSleep As Integer = 0
		Dim iState As Object
		Do
			System.Threading.Thread.Sleep(1000)
			iSleep += 1000
		Loop Until (oBrowser.ReadyState = WebState.Complete) Or (iSleep >= iTimeoutMSec)
		' ReadyState is read again after the loop, so the mapping below uses this fresh value. A
		' state other than the five listed leaves iRet at the default ErrorCode value.
		iState = oBrowser.ReadyState
		If (iState = WebState.Complete) Then
			iRet = ErrorCode.Ok
		ElseIf (iState = WebState.Interactive) Then
			iRet = ErrorCode.WebStateInteractive
		ElseIf (iState = WebState.Loaded) Then
			iRet = ErrorCode.WebStateLoaded
		ElseIf (iState = WebState.Loading) Then
			iRet = ErrorCode.WebStateLoading
		ElseIf (iState = WebState.UnInitialized) Then
			iRet = ErrorCode.WebStateUnInitialized
		End If
		Return iRet
	End Function

	''' <summary>
	''' Polls oBrowser.InnerText every second until it contains szSearchStr or the timeout elapses.
	''' Only the page text is lowercased, so szSearchStr must already be lowercase to ever match.
	''' iTimeoutMSec is a String and must hold a number, because it is converted when compared with
	''' iSleep.
	''' </summary>
	Public Function WaitForWebStr(oBrowser As Object, szSearchStr As String, iTimeoutMSec As String) As ErrorCode
		Dim iRet As ErrorCode
		Dim iSleep As Integer
		Dim szText As String
		Do
			System.Threading.Thread.Sleep(1000)
			iSleep += 1000
			szText = oBrowser.InnerText
			szText = szText.ToLower
		Loop Until ((InStr(szText, szSearchStr) > 0) Or (iSleep >= iTimeoutMSec))
		' The search is repeated on the last text read, so a match found in the final poll still
		' returns Ok even if the timeout was reached at the same moment.
		If (InStr(szText, szSearchStr) > 0) Then
			iRet = ErrorCode.Ok
		Else
			iRet = ErrorCode.WebStringNotFound
		End If
		Return iRet
	End Function

	Public Function RemoteCertificateValidationCallback(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
		Return True
	End Function

	''' <summary>
	''' Logs in to the web portal. CTM/CL: GET / with Basic; bHaveLoadHtmlCgiUrl tells whether the portal
	''' links its pages through cgi-bin/loadHTML.cgi. LS https: form POST to login.kl1, oCookies gets the
	''' session cookie that every later LS https request needs. LS http: GET system_status.kl1 with Basic.
	''' </summary>
	Public Function LoginWebPortalHttpFunc(szIpAddress As String, szLoginId As String, szLoginPwd As String, eModelSeries As ModelSeries, bIsHttps As Boolean, ByRef bHaveLoadHtmlCgiUrl As Boolean, ByRef oCookies As CookieContainer, ByRef szErrorString As String) As ErrorCode
		Dim iRet As ErrorCode
		Dim szReturn As String = ""
		Dim szURL As String = ""
		Dim szHttp As String = If(bIsHttps, "https://", "http://")

		' Both outputs are reset first so a failed call never leaves an earlier True flag or
		' message behind.
		bHaveLoadHtmlCgiUrl = False
		szErrorString = ""
		' Only CTM_CL_Series uses the root page. Every other series goes by scheme: https posts to
		' login.kl1, and http GETs system_status.kl1.
		If eModelSeries = ModelSeries.CTM_CL_Series Then
			szURL = szHttp & szIpAddress & "/"
		ElseIf bIsHttps Then
			szURL = szHttp & szIpAddress & "/login.kl1?login=1"
		Else
			szURL = szHttp & szIpAddress & "/system_status.kl1?bypass=changepassword"
		End If
		oDataLog.HtmlLog(szIpAddress, "<< LoginWebPortal >>")
		oDataLog.HtmlLog(szIpAddress, "Send URL: " & szURL)
		' CTM/CL over https still takes the Basic GET branch; only non-CTM models over https use
		' the form login.
		If eModelSeries <> ModelSeries.CTM_CL_Series And bIsHttps Then
			' Credentials are percent-escaped into the form body, so "p@ss" is sent as "p%40ss".
			iRet = LoginLsSeriesHttpsWebRequest(szIpAddress, szURL, szLoginId, szLoginPwd, "username=" & Uri.EscapeDataString(szLoginId) & "&password=" & Uri.EscapeDataString(szLoginPwd), oCookies, szReturn, szErrorString)
		Else
			' This branch never touches oCookies, so the caller's container keeps whatever it held
			' before.
			iRet = LoginCtmSeriesHttpWebRequest(szURL, szLoginId, szLoginPwd, Nothing, szReturn, szErrorString)
			If iRet = ErrorCode.Ok And eModelSeries = ModelSeries.CTM_CL_Series Then
				' The loadHTML.cgi check is a plain substring match on the root page body and only
				' runs after a successful GET.
				bHaveLoadHtmlCgiUrl = szReturn.Contains("loadHTML.cgi")
			End If
		End If
		oDataLog.HtmlLog(szIpAddress, szReturn)
		If iRet <> ErrorCode.Ok Then
			oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
		End If
		Return iRet
	End Function

	''' <summary>
	''' Posts the login form with redirects disabled, so the device's 302 Found stays visible and
	''' counts as success. Only on that 302 is the freshly filled cookie container handed back
	''' through oCookies. On every other outcome oCookies is left unchanged. A 200 is sorted by body
	''' text, and exceptions are sorted by message text.
	''' </summary>
	Public Function LoginLsSeriesHttpsWebRequest(szIpAddress As String, szURL As String, szUserName As String, szPassword As String, szPostData As String, ByRef oCookies As System.Net.CookieContainer, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
		Dim iRet As ErrorCode
		' A new container is used on every call, so no earlier session cookie is sent with the
		' login POST.
		Dim oWebCookies As New System.Net.CookieContainer()
		Dim byteArray As Byte() = (New System.Text.UTF8Encoding).GetBytes(szPostData)
		Dim oWebRequest As HttpWebRequest = Nothing
		Dim dataStream As Stream = Nothing
		Dim oWebResponse As HttpWebResponse = Nothing
		Dim statusDesc As String = ""

		szErrorString = ""
		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback
			oWebRequest = DirectCast(WebRequest.Create(szURL), HttpWebRequest)

			oWebRequest.Method = "POST"
			oWebRequest.KeepAlive = True
			' Following the redirect would replace the 302 that marks success with the next page's
			' 200.
			oWebRequest.AllowAutoRedirect = False
			oWebRequest.CookieContainer = oWebCookies
			oWebRequest.ContentType = "application/x-www-form-urlencoded"
			oWebRequest.Referer = szURL
			oWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64; rv:43.0) Gecko/20100101 Firefox/43.0"
			oWebRequest.Timeout = g_iWebPageLoginMillisecondsTimeout
			oWebRequest.Headers.Add("Upgrade-Insecure-Requests", "1")

			' ContentLength must be the UTF-8 byte count, not the character count: "username=é" is
			' 10 characters but 11 bytes.
			oWebRequest.ContentLength = byteArray.Length
			dataStream = oWebRequest.GetRequestStream()
			' Write the data to the request stream.
			dataStream.Write(byteArray, 0, byteArray.Length)
			' Close the Stream object.
			dataStream.Close()
			oWebResponse = DirectCast(oWebRequest.GetResponse(), HttpWebResponse)

			' Response cookies are gathered, then re-registered under the https root of the
			' device, so later requests to other paths on that host carry them.
			oWebCookies.Add(oWebResponse.Cookies)
			Dim cookiesString As String = oWebCookies.GetCookieHeader(oWebRequest.RequestUri)
			oWebCookies.SetCookies(New Uri("https://" & szIpAddress & "/"), cookiesString)

			Dim sr As New StreamReader(oWebResponse.GetResponseStream())
			szReturn = sr.ReadToEnd()

			If oWebResponse.StatusCode = Net.HttpStatusCode.Found Then
				iRet = ErrorCode.Ok
				oCookies = oWebCookies
			ElseIf oWebResponse.StatusCode = Net.HttpStatusCode.OK Then
				' Both body checks are on lowercased text. The ">error</" test runs before the
				' login-limit text, and each 200 that is not recognised is still a login failure.
				If szReturn.ToLower.Contains(">error</") Then
					iRet = ErrorCode.WebLoginFail
					szErrorString = "Http web status = " & oWebResponse.StatusCode
				ElseIf szReturn.ToLower.Contains("you have reached the limit for login attempts") Then
					iRet = ErrorCode.WebLoginReachLimitOfLoginAttempt
					szErrorString = "Http web status = " & oWebResponse.StatusCode
				Else
					' A 200 without redirect is the login page again: no session cookie was given.
					iRet = ErrorCode.WebLoginFail
					szErrorString = "Http web status = " & oWebResponse.StatusCode
				End If
			ElseIf oWebResponse.StatusCode = Net.HttpStatusCode.NotImplemented Then
				iRet = ErrorCode.WebState501NotImplemented
				szErrorString = "Http web status = " & oWebResponse.StatusCode
			Else
				iRet = ErrorCode.WebStateUnInitialized
				szErrorString = "Http web status = " & oWebResponse.StatusCode
			End If
		Catch ex As Exception
			' The failure is classified by searching the exception text in this order: connection
			' failure, then 401, then 501. Anything else is GeneralError, and the full exception
			' text is returned in szErrorString.
			If (ex.ToString.IndexOf("Unable to connect to the remote server") > -1) Then
				iRet = ErrorCode.WebUnableToConnectToRemoteServer
			ElseIf (ex.ToString.IndexOf("(401) Unauthorized") > -1) Then
				iRet = ErrorCode.WebState401Unauthorized
			ElseIf (ex.ToString.IndexOf("(501) Not Implemented") > -1) Then
				iRet = ErrorCode.WebState501NotImplemented
			Else
				iRet = ErrorCode.GeneralError
			End If
			szErrorString = ex.ToString()
		End Try

		' This cleanup runs after both the success and the failure paths. Closing a stream that
		' was already closed above is allowed.
		If (dataStream IsNot Nothing) Then
			dataStream.Close()
			dataStream.Dispose()
			dataStream = Nothing
		End If
		If (oWebResponse IsNot Nothing) Then
			oWebResponse.Close()
			oWebResponse = Nothing
		End If
		If oWebRequest IsNot Nothing Then
			oWebRequest = Nothing
		End If
		Return iRet
	End Function

	''' <summary>
	''' Posts form data with the caller's session cookies, normally the container obtained from
	''' LoginLsSeriesHttpsWebRequest. Any response that GetResponse does not throw on returns Ok,
	''' and the body is left in szReturn for the caller to judge. iMode 7 adds X-Requested-With,
	''' iMode 9 adds Upgrade-Insecure-Requests, and any other value adds neither.
	''' </summary>
	Public Function SendLsSeriesPostActionHttpsWebRequest(szIpAddress As String, iMode As Integer, szUrl As String, szRefer As String, szPostData As String, oCookies As Net.CookieContainer, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
		Dim _request As HttpWebRequest
		Dim _response As HttpWebResponse = Nothing
		Dim _requestStream As Stream = Nothing
		Dim _responseStream As Stream = Nothing
		Dim byteArray2 As Byte() = (New System.Text.UTF8Encoding).GetBytes(szPostData)
		Dim szErrString As String

		' The request is created before the Try, so a malformed URL raises to the caller instead
		' of returning an ErrorCode.
		_request = DirectCast(WebRequest.Create(szUrl), HttpWebRequest)
		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

			szReturn = ""
			_request.Method = "POST"
			_request.Accept = "text/html, */*; q=0.01"
			' The caller's container is used directly, so cookies set by this response are added
			' to it and carried into later calls.
			_request.CookieContainer = oCookies
			_request.Referer = szRefer
			_request.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-US,en;q=0.9")
			_request.ContentType = "application/x-www-form-urlencoded; charset=UTF-8"
			_request.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
			_request.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Win64; x64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/66.0.3359.181 Safari/537.36"
			_request.KeepAlive = True
			_request.Timeout = g_iWebRequestMillisecondsTimeout
			' The byte count of the UTF-8 body, which differs from szPostData.Length when
			' non-ASCII characters are present.
			_request.ContentLength = byteArray2.Length

			_request.Headers.Add("Pragma", "no-cache")
			_request.Headers.Add("Cache-Control", "no-cache")
			If iMode = 7 Then
				_request.Headers.Add("X-Requested-With", "XMLHttpRequest")
			ElseIf iMode = 9 Then
				_request.Headers.Add("Upgrade-Insecure-Requests", "1")
			End If

			_requestStream = _request.GetRequestStream()
			_requestStream.Write(byteArray2, 0, byteArray2.Length)

			_response = DirectCast(_request.GetResponse(), HttpWebResponse)

			_responseStream = _response.GetResponseStream()

			Dim _responseStreamReader As New StreamReader(_responseStream)
			Dim result As String = _responseStreamReader.ReadToEnd()
			szReturn = result
			If _responseStreamReader IsNot Nothing Then
				_responseStreamReader.Close()
				_responseStreamReader.Dispose()
			End If

			If _requestStream IsNot Nothing Then
				_requestStream.Close()
				_requestStream.Dispose()
				_requestStream = Nothing
			End If
			If _response IsNot Nothing Then
				_response.Close()
				_response = Nothing
			End If
			_request = Nothing

			Return ErrorCode.Ok

		Catch e As Exception
			szErrString = e.ToString()
			szErrorString = szErrString
			oDataLog.HtmlLog(szIpAddress, "ErrorMsg: " & szErrorString)
			' Unlike the other helpers, this one logs the error itself. A reset connection maps to
			' WebPageShowConnectionProblem; everything else maps to WebStateUnInitialized.
			If InStr(szErrString, "forcibly closed by the remote host") > 0 Then
				Return ErrorCode.WebPageShowConnectionProblem
			End If
			Return ErrorCode.WebStateUnInitialized
		End Try
	End Function

	''' <summary>
	''' A GET that sends Basic credentials pre-authenticated whenever szUserName is non-empty, using
	''' the login timeout. Only a 200 reads the body and returns Ok. A Nothing user name raises
	''' inside the Try and ends as WebStateUnInitialized.
	''' </summary>
	Public Function LoginCtmSeriesHttpWebRequest(szURL As String, szUserName As String, szPassword As String, oCookies As System.Net.CookieContainer, ByRef szReturn As String, ByRef szErrorString As String) As ErrorCode
		Dim oWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(szURL), HttpWebRequest)
		Dim oWebResponse As HttpWebResponse = Nothing
		Dim oResponseStream As Stream = Nothing
		Dim iRet As ErrorCode

		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

			szReturn = ""
			oWebRequest.Method = "GET"
			If Not oCookies Is Nothing Then
				oWebRequest.CookieContainer = oCookies
			End If
			oWebRequest.KeepAlive = True
			oWebRequest.Timeout = g_iWebPageLoginMillisecondsTimeout

			If szUserName.Length > 0 Then
				oWebRequest.PreAuthenticate = True
				oWebRequest.Credentials = New NetworkCredential(szUserName, szPassword)
			End If

			oWebResponse = DirectCast(oWebRequest.GetResponse(), HttpWebResponse)

			If oWebResponse.StatusCode <> Net.HttpStatusCode.OK Then
				iRet = ErrorCode.WebStateUnInitialized
				szErrorString = "Http web status = " & oWebResponse.StatusCode
				' Exit Try skips to the cleanup after End Try, so the response is still closed on
				' this path.
				Exit Try
			End If
			oResponseStream = oWebResponse.GetResponseStream()
			Dim sr As New StreamReader(oResponseStream)
			Dim sLine As String = sr.ReadToEnd()
			szReturn = sLine
			If sr IsNot Nothing Then
				sr.Close()
				sr.Dispose()
			End If
			iRet = ErrorCode.Ok
		Catch ex As Exception
			' A 401 raised by GetResponse is told apart by its message text; every other exception
			' becomes WebStateUnInitialized.
			If InStr(ex.ToString, "(401) Unauthorized") > 0 Then
				iRet = ErrorCode.WebState401Unauthorized
			Else
				iRet = ErrorCode.WebStateUnInitialized
			End If
			szErrorString = ex.ToString()
		Finally
		End Try

		If oResponseStream IsNot Nothing Then
			oResponseStream.Close()
			oResponseStream.Dispose()
			oResponseStream = Nothing
		End If
		If oWebResponse IsNot Nothing Then
			oWebResponse.Close()
			oWebResponse = Nothing
		End If
		If oWebRequest IsNot Nothing Then
			oWebRequest = Nothing
		End If
		Return iRet
	End Function

	''' <summary>
	''' Same flow as LoginCtmSeriesHttpWebRequest, except the timeout is
	''' g_iWebRequestMillisecondsTimeout rather than the login timeout.
	''' </summary>
	Public Function SendHttpWebRequest(szURL As String, szUserName As String, szPassword As String, oCookies As System.Net.CookieContainer, ByRef szReturn As String, ByRef szErrorString As String) As ErrorCode
		Dim oWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(szURL), HttpWebRequest)
		Dim oWebResponse As HttpWebResponse = Nothing
		Dim oResponseStream As Stream = Nothing
		Dim iRet As ErrorCode

		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

			szReturn = ""
			oWebRequest.Method = "GET"
			If Not oCookies Is Nothing Then
				oWebRequest.CookieContainer = oCookies
			End If
			oWebRequest.KeepAlive = True
			oWebRequest.Timeout = g_iWebRequestMillisecondsTimeout
			If szUserName.Length > 0 Then
				oWebRequest.PreAuthenticate = True
				oWebRequest.Credentials = New NetworkCredential(szUserName, szPassword)
			End If

			oWebResponse = DirectCast(oWebRequest.GetResponse(), HttpWebResponse)

			If oWebResponse.StatusCode <> Net.HttpStatusCode.OK Then
				iRet = ErrorCode.WebStateUnInitialized
				szErrorString = "Http web status = " & oWebResponse.StatusCode
				' Leaves szReturn empty and jumps to the cleanup below, so the response is still
				' released.
				Exit Try
			End If
			oResponseStream = oWebResponse.GetResponseStream()
			Dim sr As New StreamReader(oResponseStream)
			Dim sLine As String = sr.ReadToEnd()
			szReturn = sLine
			If sr IsNot Nothing Then
				sr.Close()
				sr.Dispose()
			End If
			iRet = ErrorCode.Ok
		Catch ex As Exception
			If InStr(ex.ToString, "(401) Unauthorized") > 0 Then
				iRet = ErrorCode.WebState401Unauthorized
			Else
				iRet = ErrorCode.WebStateUnInitialized
			End If
			szErrorString = ex.ToString()
		Finally
		End Try

		If oResponseStream IsNot Nothing Then
			oResponseStream.Close()
			oResponseStream.Dispose()
			oResponseStream = Nothing
		End If
		If oWebResponse IsNot Nothing Then
			oWebResponse.Close()
			oWebResponse = Nothing
		End If
		If oWebRequest IsNot Nothing Then
			oWebRequest = Nothing
		End If
		Return iRet
	End Function

	''' <summary>
	''' A GET sent with browser-style headers, a fixed If-Modified-Since date and automatic
	''' redirects, so szReturn holds the final page after any redirects. Every path returns from
	''' inside Try or Catch. On a 401 the method returns before setting szErrorString, so the caller
	''' sees whatever value it held before.
	''' </summary>
	Public Function ClickFirmwareUpgradeHttpWebRequest(szURL As String, szUserName As String, szPassword As String, szReferer As String, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
		Dim oWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(szURL), HttpWebRequest)
		Dim oWebResponse As HttpWebResponse = Nothing
		Dim oResponseStream As Stream = Nothing
		Dim szIfModifiedSince As DateTime
		Dim szLMTDate As String

		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

			szIfModifiedSince = New DateTime(1971, 1, 1, 0, 0, 3)
			szReturn = ""
			oWebRequest.Method = "GET"
			oWebRequest.Accept = "application/xaml+xml, */*"
			oWebRequest.Referer = szReferer
			oWebRequest.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-us")
			oWebRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
			oWebRequest.Headers.Add("UA-CPU", "x86")
			oWebRequest.IfModifiedSince = szIfModifiedSince
			oWebRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; GTB7.3; Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1) ; .NET CLR 1.1.4322; .NET CLR 2.0.50727; .NET CLR 3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
			oWebRequest.KeepAlive = True
			oWebRequest.AllowAutoRedirect = True
			oWebRequest.Timeout = g_iWebRequestMillisecondsTimeout

			' Credentials are attached only for a non-empty user name; an empty one sends the
			' request unauthenticated.
			If szUserName.Length > 0 Then
				oWebRequest.PreAuthenticate = True
				oWebRequest.Credentials = New NetworkCredential(szUserName, szPassword)
			End If

			oWebResponse = DirectCast(oWebRequest.GetResponse(), HttpWebResponse)

			' A status other than 200 that GetResponse did not throw on is reported with its
			' numeric code in szErrorString.
			If oWebResponse.StatusCode <> Net.HttpStatusCode.OK Then
				szErrorString = "Http web status = " & oWebResponse.StatusCode
				Return ErrorCode.WebStateUnInitialized
			End If
			oResponseStream = oWebResponse.GetResponseStream()
			Dim sr As New StreamReader(oResponseStream)
			Dim sLine As String = sr.ReadToEnd()
			szReturn = sLine
			If sr IsNot Nothing Then
				sr.Close()
				sr.Dispose()
			End If
			Return ErrorCode.Ok
		Catch ex As Exception
			If InStr(ex.ToString, "(401) Unauthorized") > 0 Then
				Return ErrorCode.WebState401Unauthorized
			End If
			szErrorString = ex.ToString()
			Return ErrorCode.WebStateUnInitialized
		Finally
		End Try

		If oResponseStream IsNot Nothing Then
			oResponseStream.Close()
			oResponseStream.Dispose()
			oResponseStream = Nothing
		End If
		If oWebResponse IsNot Nothing Then
			oWebResponse.Close()
			oWebResponse = Nothing
		End If
		If oWebRequest IsNot Nothing Then
			oWebRequest = Nothing
		End If
	End Function

	''' <summary>
	''' Posts a one-field multipart form, FWUpgradeConfirmPage=FWUpgradeConfirm, to
	''' admin_proceed_fw_upgrade.cgi with Basic credentials. Credentials are always set, even when
	''' the login id is empty. Returns Ok only when the response status is 200.
	''' </summary>
	Public Function HttpFirmwareUpgradePressConfirm(szIpAddress As String, szLoginId As String, szLoginPwd As String, bIsHttps As Boolean, ByRef szReturn As String, ByRef szErrorString As String) As ErrorCode
		Dim szHttp As String = ""
		If bIsHttps Then
			szHttp = "https://"
		Else
			szHttp = "http://"
		End If
		' The boundary is 27 dashes followed by the current tick count in hex; if Ticks were 4096
		' the suffix would be "1000". It contains only dashes and hex digits.
		Dim szBoundary As String = "---------------------------" & DateTime.Now.Ticks.ToString("x")
		Dim szURL As String = szHttp & szIpAddress & "/cgi-bin/admin_proceed_fw_upgrade.cgi"
		Dim oWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(szURL), HttpWebRequest)
		Dim oWebResponse As HttpWebResponse = Nothing
		Dim byteArray As Byte() = Nothing
		Dim oData As StringBuilder
		Dim oUploadStream As Stream = Nothing
		Dim responseStream As Stream = Nothing
		Dim szReferer As String = ""

		oData = New StringBuilder
		szReferer = szHttp & szIpAddress & "/AdminUpgradeConfirmPage.html"

		Try
			ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

			szReturn = ""
			oWebRequest.Method = "POST"
			oWebRequest.Accept = "application/xaml+xml, */*"
			oWebRequest.Referer = szReferer
			oWebRequest.Headers.Add(HttpRequestHeader.AcceptLanguage, "en-us")
			oWebRequest.ContentType = "multipart/form-data; boundary=" & szBoundary
			oWebRequest.Headers.Add("UA-CPU", "x86")
			oWebRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
			oWebRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; GTB7.3; Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1) ; .NET CLR 1.1.4322; .NET CLR 2.0.50727; .NET CLR 3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
			oWebRequest.KeepAlive = True
			oWebRequest.Timeout = g_iWebRequestMillisecondsTimeout
			oWebRequest.AllowAutoRedirect = True
			' Setting this on the ServicePoint sends the body with the headers without waiting for
			' a 100 Continue. The ServicePoint is shared by requests to the same host.
			oWebRequest.ServicePoint.Expect100Continue = False
			oWebRequest.Headers.Add(HttpRequestHeader.Pragma, "no-cache")
			oWebRequest.PreAuthenticate = True
			oWebRequest.Credentials = New NetworkCredential(szLoginId, szLoginPwd)

			' AppendFormat treats its text as a format string. These parts hold no braces, so it
			' acts like Append, but text containing "{" or "}" would raise a FormatException.
			oData.AppendFormat("--" & szBoundary)
			oData.AppendFormat(vbCrLf)

			oData.AppendFormat("Content-Disposition: form-data; name=""FWUpgradeConfirmPage""")
			oData.AppendFormat(vbCrLf)
			oData.AppendFormat(vbCrLf)
			oData.AppendFormat("FWUpgradeConfirm")
			oData.AppendFormat(vbCrLf)

			' The closing delimiter is the boundary wrapped in "--" on both sides, with no
			' trailing CRLF. The body therefore reads --B, CRLF, the disposition line, a blank
			' line, FWUpgradeConfirm, CRLF, --B--.
			oData.AppendFormat("--" & szBoundary & "--")

			' ASCII is enough because every part of the body is ASCII, and ContentLength must
			' match this byte count exactly.
			byteArray = System.Text.Encoding.ASCII.GetBytes(oData.ToString())
			Dim iDataLen As Integer
			iDataLen = byteArray.Length

			oWebRequest.ContentLength = byteArray.Length
			oUploadStream = oWebRequest.GetRequestStream()
			oUploadStream.Write(byteArray, 0, byteArray.Length)

			oWebResponse = DirectCast(oWebRequest.GetResponse(), HttpWebResponse)
			responseStream = oWebResponse.GetResponseStream()

			Dim sr As New StreamReader(responseStream)
			' Read Stream In A Single Result
			Dim sLine As String = sr.ReadToEnd()
			szReturn = sLine
			If sr IsNot Nothing Then
				sr.Close()
				sr.Dispose()
			End If

			' The status is checked after the body is read, so szReturn holds the body even when
			' the result is WebStateUnInitialized.
			If oWebResponse.StatusCode <> Net.HttpStatusCode.OK Then
				szErrorString = "Http web status = " & oWebResponse.StatusCode
				Return ErrorCode.WebStateUnInitialized
			Else
				Return ErrorCode.Ok
			End If

		Catch ex As Exception
			szErrorString = ex.ToString()
			Return ErrorCode.WebStateUnInitialized
		End Try

		oData = Nothing
		If oUploadStream IsNot Nothing Then
			oUploadStream.Close()
			oUploadStream.Dispose()
			oUploadStream = Nothing
		End If
		If responseStream IsNot Nothing Then
			responseStream.Close()
			responseStream.Dispose()
			responseStream = Nothing
		End If
		If oWebResponse IsNot Nothing Then
			oWebResponse.Close()
			oWebResponse = Nothing
		End If
		oWebRequest = Nothing
	End Function

End Class
