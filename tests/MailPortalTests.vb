Public Class MailPortalTests
    Private Const MAIL_DIR As String = "/tmp/cynorel-mail/new"

    Private Shared Function NewMail(aszBefore As String()) As String
        Dim szFile As String = Nothing
        Assert.True(AppFixture.WaitFor(Function()
                                           szFile = Directory.GetFiles(MAIL_DIR).Except(aszBefore).FirstOrDefault()
                                           Return szFile IsNot Nothing
                                       End Function, 30), "no mail arrived")
        Return File.ReadAllText(szFile)
    End Function

    <Fact>
    Public Sub TestMailGoesToTheServerTypedOnTheMonitorTab()
        Dim oForm As frmMain = AppFixture.Form
        Dim aszBefore As String() = Directory.GetFiles(MAIL_DIR)
        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            oForm.chkEnableEmailAlert.Checked = True
                            oForm.txtEmailSmptServer.Text = "localhost"
                            oForm.txtEmailSmtpPort.Text = "2525"
                            oForm.txtEmailUserName.Text = "Front Desk"
                            oForm.txtEmailUserMailAddress.Text = "desk@hotel.test"
                            oForm.txtEmailPwd.Text = "secret"
                            oForm.txtEmailRecipientMailAddress.Text = "it@hotel.test" & vbLf & "manager@hotel.test"
                            oForm.chkRequireSsl.Checked = False
                            AppFixture.Handler(oForm, "cmdScheduleSendTestMail_Click")()
                        End Sub)
        Assert.Contains("The format of SMTP server address is invalid.", AppFixture.Said())

        AppFixture.OnUi(Sub()
                            oForm.txtEmailSmptServer.Text = "127.0.0.1"
                            AppFixture.Handler(oForm, "cmdScheduleSendTestMail_Click")()
                        End Sub)
        Dim szMail As String = NewMail(aszBefore)
        Assert.Contains("Subject: CynoRel Test Mail", szMail)
        Assert.Matches("To: .*it@hotel\.test.*manager@hotel\.test", szMail)
        Assert.Contains("Test Mail Contents", szMail)
        Assert.True(AppFixture.WaitFor(Function() AppFixture.Said().Contains("Test mail is sent successfully."), 10))
        ' The end of the send gives the push tab's path boxes back.
        Assert.True(AppFixture.WaitFor(Function() AppFixture.OnUi(Function() Not oForm.txtLoadCfgFolderPath.ReadOnly AndAlso Not oForm.txtLoadSingleCfgFilePath.ReadOnly), 10))
    End Sub

    <Fact>
    Public Sub ReportMailCarriesTheMonitoringReport()
        Assert.NotNull(AppFixture.Form)
        Dim aszBefore As String() = Directory.GetFiles(MAIL_DIR)
        Directory.CreateDirectory(g_szDataPath & "\Monitoring_Report")
        File.WriteAllText(g_szDataPath & "\Monitoring_Report\report_test.txt", "Online: 1")
        Dim szError As String = ""
        Assert.Equal(ErrorCode.Ok, g_oEmailAlert.SendEmail("127.0.0.1", 2525, "Front Desk", "desk@hotel.test", "secret", "it@hotel.test", False,
                                                           "CynoRel Phone Scheduled Scan Summary", "Online: 1", "report_test.txt", szError))
        Dim szMail As String = NewMail(aszBefore)
        Assert.Contains("Subject: CynoRel Phone Scheduled Scan Summary", szMail)
        Assert.Contains("report_test.txt", szMail)
        Assert.Equal(ErrorCode.SendEmailAlertFail, g_oEmailAlert.SendEmail("127.0.0.1", 2525, "Front Desk", "desk@hotel.test", "secret", "it@hotel.test", False,
                                                                          "CynoRel Phone Scheduled Scan Summary", "", "missing.txt", szError))
    End Sub

    <Fact>
    Public Sub OpenWebPortalNeedsASelectedDeviceAndThenLogsIn()
        Dim oForm As frmMain = AppFixture.Form
        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            oForm.dgvSipPhone.ClearSelection()
                            AppFixture.Handler(oForm, "cmdDeviceOpenWebPortal_Click")()
                        End Sub)
        Assert.Contains(ERR_MSG_SELECT_TARGET_DEVICES, AppFixture.Said())

        g_szLoginCtmClSeriesAdminPwd = "1234"
        g_dictSipPhone("198.18.1.2") = New clsSipPhone With {.m_szIp = "198.18.1.2", .m_eModelSeries = ModelSeries.CTM_CL_Series}
        Dim iRow As Integer
        AppFixture.OnUi(Sub()
                            iRow = oForm.dgvSipPhone.Rows.Add()
                            oForm.dgvSipPhone.Rows(iRow).Cells(ESipPhoneStatus.IPAddress).Value = "198.18.1.2"
                            oForm.dgvSipPhone.ClearSelection()
                            oForm.dgvSipPhone.Rows(iRow).Selected = True
                            AppFixture.Handler(oForm, "cmdDeviceOpenWebPortal_Click")()
                        End Sub)
        Dim oBrowser As frmWebBrowser = Nothing
        Assert.True(AppFixture.WaitFor(Function()
                                           oBrowser = AppFixture.OnUi(Function() Application.OpenForms.OfType(Of frmWebBrowser)().FirstOrDefault())
                                           Return oBrowser IsNot Nothing
                                       End Function, 10))
        Thread.Sleep(5000)
        Assert.DoesNotContain("accessing web portal fail", AppFixture.Said())
        Assert.True(AppFixture.OnUi(Function() Not oBrowser.IsDisposed AndAlso oBrowser.Visible))
        AppFixture.OnUi(Sub()
                            oBrowser.Close()
                            oForm.dgvSipPhone.Rows.RemoveAt(iRow)
                        End Sub)
        g_dictSipPhone.Remove("198.18.1.2")
    End Sub
End Class
