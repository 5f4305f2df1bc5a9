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

        If g_oFirmwareThread.LoginWebPortalHttpFunc(m_szIP, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, m_bHttps, bHaveLoadHtmlCgiUrl, CookieJar, szErrString) <> ErrorCode.Ok Then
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
        ' wininet.dll exists only on Windows; elsewhere the browser control has no such option.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then InternetSetOption(IntPtr.Zero, 81, lpBuffNow, 4)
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
