Imports System.Web

Public Class frmWebBrowser

    Private Delegate Sub UIThreadMsgBoxDelegate(szMsg As String)
    Private Delegate Sub m_delCloseForm()

    Public m_szIP As String = ""
    Public m_eModelSeries As ModelSeries = ModelSeries.None
    Public m_bHttps As Boolean = False
    Private m_StopRequest As Boolean

    Private Sub frmWebBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_StopRequest = True
    End Sub

    Private Sub frmWebBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = m_szIP

        m_StopRequest = False
        Me.Width = CInt(Screen.PrimaryScreen.WorkingArea.Width * 2 / 3)
        Me.Height = CInt(Screen.PrimaryScreen.WorkingArea.Height * 2 / 3)
        Me.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2)
        Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
    End Sub

    Public Sub OpenWebBrowser()
        Dim NavigateProThread As New Threading.Thread(AddressOf NavigatePro)
        NavigateProThread.Start()
    End Sub

    Private Sub NavigatePro()
        Dim szNavigateStr As String = ""
        Dim szProtocols As String = ""
        Dim oLoginInfo As New LoginInfo
        Dim szErrString As String = ""
        Dim bHaveLoadHtmlCgiUrl As Boolean
        Dim CookieJar As System.Net.CookieContainer = Nothing
        Dim szTmpNewPwd As String = ""

        If m_eModelSeries = ModelSeries.CTM_CL_Series Then
            oLoginInfo.szUsername = g_szLoginCtmClSeriesAdminId
            oLoginInfo.szPwd = g_szLoginCtmClSeriesAdminPwd
            oLoginInfo.eModelSeries = ModelSeries.CTM_CL_Series
        Else
            oLoginInfo.szUsername = g_szLoginLsSeriesAdminId
            oLoginInfo.szPwd = g_szLoginLSSeriesAdminPwd
            oLoginInfo.eModelSeries = ModelSeries.LS_Series
        End If

        If LoginWebPortalHttpFunc(m_szIP, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, m_bHttps, bHaveLoadHtmlCgiUrl, CookieJar, szErrString) <> ErrorCode.Ok Then
            If m_StopRequest = False Then
                DoShowMsgBox("IP address " & m_szIP & " accessing web portal fail!" & vbCrLf & szErrString)
            End If
            DoCloseForm()
            Exit Sub
        End If

        If m_bHttps = True Then
            szProtocols = "https://"
        Else
            szProtocols = "http://"
        End If

        Dim lpBuffNow As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(4)
        Runtime.InteropServices.Marshal.WriteInt32(lpBuffNow, 3)
        InternetSetOption(IntPtr.Zero, 81, lpBuffNow, 4)
        Runtime.InteropServices.Marshal.FreeHGlobal(lpBuffNow)

        If oLoginInfo.eModelSeries = ModelSeries.CTM_CL_Series Then
            If m_StopRequest = False Then

                szTmpNewPwd = HttpUtility.UrlEncode(oLoginInfo.szPwd)
                szNavigateStr = szProtocols & oLoginInfo.szUsername & ":" & szTmpNewPwd & "@" & m_szIP & "/"

                PortalWebBrowser.Navigate(szNavigateStr)
            End If
        Else
            If m_bHttps = True Then
                szNavigateStr = szProtocols & m_szIP & "/login.kl1"
                PortalWebBrowser.Navigate(szNavigateStr)
                Exit Sub
            Else
                If m_StopRequest = False Then
                    szTmpNewPwd = HttpUtility.UrlEncode(oLoginInfo.szPwd)
                    szNavigateStr = szProtocols & oLoginInfo.szUsername & ":" & szTmpNewPwd & "@" & m_szIP & "/"

                    PortalWebBrowser.Navigate(szNavigateStr)
                End If
            End If
        End If
    End Sub

    Private Sub PortalWebBrowser_DocumentTitleChanged(sender As Object, e As EventArgs) Handles PortalWebBrowser.DocumentTitleChanged
        PortalWebBrowser.ScriptErrorsSuppressed = True
    End Sub

    Private Sub PortalWebBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles PortalWebBrowser.DocumentCompleted
        Try
            If PortalWebBrowser.Url.AbsoluteUri = "https://" & m_szIP & "/login.kl1" Then
                PortalWebBrowser.Document.GetElementById("username").SetAttribute("value", "admin")
                PortalWebBrowser.Document.GetElementById("password").SetAttribute("value", g_szLoginLSSeriesAdminPwd)
                PortalWebBrowser.Document.All("submit").InvokeMember("click")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function RemoteCertificateValidationCallback(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return True
    End Function

    Public Function LoginWebPortalHttpFunc(szIpAddress As String, szLoginId As String, szLoginPwd As String, eModelSeries As ModelSeries, bIsHttps As Boolean, ByRef bHaveLoadHtmlCgiUrl As Boolean, ByRef oCookies As System.Net.CookieContainer, ByRef szErrorString As String) As ErrorCode
        Dim szCgiResponse As String = ""
        Dim eErr As ErrorCode
        Dim szURL As String = ""
        Dim szTmpString As String = ""

        bHaveLoadHtmlCgiUrl = False
        If eModelSeries = ModelSeries.CTM_CL_Series Then
            'CTM and CL Series communicate by http protocol, CTM and CL Series do not support https.
            szTmpString = ""
            If bIsHttps = True Then
                szURL = "https://" & szIpAddress & "/" & szTmpString
            Else
                szURL = "http://" & szIpAddress & "/" & szTmpString
            End If
        Else
            If bIsHttps = True Then
                szTmpString = "login.kl1?login=1"
                szURL = "https://" & szIpAddress & "/" & szTmpString
            Else
                szTmpString = "system_status.kl1"
                szURL = "http://" & szIpAddress & "/" & szTmpString & "?bypass=changepassword"
            End If
        End If

        'Add post data to login LS Series https Camera.
        If eModelSeries = ModelSeries.LS_Series And bIsHttps = True Then
            eErr = SendLsSeriesHttpsWebRequest(szIpAddress, szURL, szLoginId, szLoginPwd, "username=" & szLoginId & "&password=" & szLoginPwd, oCookies, szCgiResponse, szErrorString)
        Else
            eErr = SendHttpWebRequest(szURL, szLoginId, szLoginPwd, Nothing, szCgiResponse, szErrorString)
        End If

        Return eErr
    End Function

    ''' <summary>
    ''' Send HTTPS post request to https web server.
    ''' </summary>
    ''' <param name="szIpAddress"></param>
    ''' <param name="szURL"></param>
    ''' <param name="szUserName">User name. Use "" if no authentication needed.</param>
    ''' <param name="szPassword">Password. Use "" if no authentication needed.</param>
    ''' <param name="szPostData"></param>
    ''' <param name="oCookies"></param>
    ''' <param name="szReturn">Return string, use StringBuilder for performance</param>
    ''' <param name="szErrorString">Error string if error code is not Ok</param>
    ''' <returns>VT100 error code.</returns>
    ''' <remarks></remarks>
    Public Function SendLsSeriesHttpsWebRequest(szIpAddress As String, szURL As String, szUserName As String, szPassword As String, szPostData As String, ByRef oCookies As System.Net.CookieContainer, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim eRet As ErrorCode
        Dim oWebRequest As System.Net.HttpWebRequest = Nothing
        Dim oWebResponse As System.Net.HttpWebResponse = Nothing
        Dim oCatheter As System.IO.Stream = Nothing
        Dim oStreamReader As System.IO.StreamReader
        Dim szCookieString As String
        Dim oCookieJar As New System.Net.CookieContainer
        Dim oCacheCtrl As System.Net.Cache.HttpRequestCachePolicy
        Dim szPage As String

        Dim oDataStream As Byte() = New System.Text.UTF8Encoding().GetBytes(szPostData)

        Try
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback

            oCacheCtrl = New System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.NoCacheNoStore)

            oWebRequest = System.Net.WebRequest.Create(szURL)
            oWebRequest.CachePolicy = oCacheCtrl
            oWebRequest.Method = "POST"
            oWebRequest.KeepAlive = True
            oWebRequest.AllowAutoRedirect = False
            oWebRequest.CookieContainer = oCookieJar
            oWebRequest.ContentType = "application/x-www-form-urlencoded"
            oWebRequest.Referer = szURL
            oWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64; rv:43.0) Gecko/20100101 Firefox/43.0"
            oWebRequest.Timeout = 48000
            oWebRequest.ReadWriteTimeout = 48000
            oWebRequest.Headers.Add("Upgrade-Insecure-Requests", "1")

            oWebRequest.ContentLength = oDataStream.Length
            oCatheter = oWebRequest.GetRequestStream()
            oCatheter.Write(oDataStream, 0, oDataStream.Length)
            oCatheter.Close()

            oWebResponse = oWebRequest.GetResponse
            oCookieJar.Add(oWebResponse.Cookies)
            szCookieString = oCookieJar.GetCookieHeader(oWebRequest.RequestUri)
            oCookieJar.SetCookies(New Uri("https://" & szIpAddress & "/"), szCookieString)

            oStreamReader = New System.IO.StreamReader(oWebResponse.GetResponseStream)
            szPage = oStreamReader.ReadToEnd()

            If oWebResponse.StatusCode = System.Net.HttpStatusCode.Found Then
                eRet = ErrorCode.Ok
                oCookies = oCookieJar
            ElseIf oWebResponse.StatusCode = System.Net.HttpStatusCode.NotImplemented Then
                eRet = ErrorCode.WebState501NotImplemented
                szErrorString = "Http web status = " & CStr(oWebResponse.StatusCode)
            'support sony ipela camera
            ElseIf oWebResponse.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                eRet = ErrorCode.WebState401Unauthorized
                oCookies = oCookieJar
                'support sony ipela camera END
            Else
                eRet = ErrorCode.WebStateUnInitialized
                If oWebResponse.StatusCode <> System.Net.HttpStatusCode.OK Then
                    szErrorString = "Http web status = " & CStr(oWebResponse.StatusCode)
                End If
            End If

        Catch ex As Exception
            'support sony ipela camera
            If ex.ToString.IndexOf("(401) Unauthorized") > -1 Then
                eRet = ErrorCode.WebState401Unauthorized
            ElseIf ex.ToString.IndexOf("Unable to connect to the remote server") > -1 Then
                'support sony ipela camera END
                eRet = ErrorCode.WebStateUnInitialized
            ElseIf ex.ToString.IndexOf("(501) Not Implemented") > -1 Then
                eRet = ErrorCode.WebState501NotImplemented
            Else
                eRet = ErrorCode.GeneralError
            End If
            szErrorString = ex.ToString()
        End Try

        If Not oCatheter Is Nothing Then
            oCatheter.Close()
            oCatheter.Dispose()
            oCatheter = Nothing
        End If
        If Not oWebResponse Is Nothing Then
            oWebResponse.Close()
            oWebResponse = Nothing
        End If
        If Not oWebRequest Is Nothing Then
            oWebRequest = Nothing
        End If

        Return eRet
    End Function

    ''' <summary>
    ''' Send HTTP get request to http web server.
    ''' </summary>
    ''' <param name="szURL">The URL with parameter.</param>
    ''' <param name="szUserName">User name. Use "" if no authentication needed.</param>
    ''' <param name="szPassword">Password. Use "" if no authentication needed.</param>
    ''' <param name="oCookies">HTTP cookie collection.</param>
    ''' <param name="szReturn">Return string, use StringBuilder for performance</param>
    ''' <param name="szErrorString">Error string if error code is not VT100_OK</param>
    ''' <returns>VT100 error code.</returns>
    ''' <remarks></remarks>
    Public Function SendHttpWebRequest(szURL As String, szUserName As String, szPassword As String, oCookies As System.Net.CookieContainer, ByRef szReturn As String, Optional ByRef szErrorString As String = "") As ErrorCode
        Dim eRet As ErrorCode
        Dim oWebRequest As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(szURL), System.Net.HttpWebRequest)
        Dim oWebResponse As System.Net.HttpWebResponse = Nothing
        Dim oCatheter As System.IO.Stream = Nothing
        Dim oStreamReader As System.IO.StreamReader

        Try
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCallback
            szReturn = ""

            'setup the request
            oWebRequest.Method = "GET"
            If Not oCookies Is Nothing Then
                oWebRequest.CookieContainer = oCookies
            End If
            oWebRequest.KeepAlive = True
            oWebRequest.Timeout = g_iWebPageLoginMillisecondsTimeout

            If szUserName.Length > 0 Then
                oWebRequest.PreAuthenticate = True
                oWebRequest.Credentials = New System.Net.NetworkCredential(szUserName, szPassword)
            End If

            'make the request for the response
            oWebResponse = CType(oWebRequest.GetResponse, System.Net.HttpWebResponse)
            If Not (oWebResponse.StatusCode = System.Net.HttpStatusCode.OK) Then
                eRet = ErrorCode.WebStateUnInitialized
                szErrorString = "Http web status = " & CStr(oWebResponse.StatusCode)
                Exit Try
            End If

            oCatheter = oWebResponse.GetResponseStream

            oStreamReader = New System.IO.StreamReader(oCatheter)
            Dim szXMLStr As String
            szXMLStr = oStreamReader.ReadToEnd()
            szReturn = szXMLStr
            If Not oStreamReader Is Nothing Then
                oStreamReader.Close()
                oStreamReader.Dispose()
            End If

            eRet = ErrorCode.Ok
        Catch ex As Exception
            If InStr(ex.ToString, "(401) Unauthorized") > 0 Then
                eRet = ErrorCode.WebState401Unauthorized
            Else
                eRet = ErrorCode.WebStateUnInitialized
            End If
            szErrorString = ex.ToString()
        End Try

        If Not oCatheter Is Nothing Then
            oCatheter.Close()
            oCatheter.Dispose()
            oCatheter = Nothing
        End If
        If Not oWebResponse Is Nothing Then
            oWebResponse.Close()
            oWebResponse = Nothing
        End If
        If Not oWebRequest Is Nothing Then
            oWebRequest = Nothing
        End If
        Return eRet
    End Function

    Private Function UIThreadMsgBox(szMsg As String) As DialogResult
        Return MessageBox.Show(Me, szMsg, g_szMsgBoxTitle)
    End Function

    Private Sub DoShowMsgBox(szMsg As String)
        Invoke(New UIThreadMsgBoxDelegate(AddressOf UIThreadMsgBox), szMsg)
    End Sub

    Private Sub DoCloseForm()
        If Me.InvokeRequired() Then
            Invoke(New m_delCloseForm(AddressOf DoCloseForm))
            Exit Sub
        End If
        Me.Close()
    End Sub
End Class
