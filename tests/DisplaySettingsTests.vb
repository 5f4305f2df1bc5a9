''' <summary>Device discovering settings (frmSettings) and display settings (frmDisplaySetting).</summary>
Public Class DisplaySettingsTests
    Private Shared Sub ChooseScanApproach(iOption As Integer)
        Dim oForm As frmMain = AppFixture.Form
        Dim oOpen As IAsyncResult = AppFixture.Begin(Sub() oForm.SettingsToolStripMenuItem.PerformClick())
        Dim oDialog As frmSettings = AppFixture.Dialog(Of frmSettings)()
        AppFixture.OnUi(Sub()
                            CType(oDialog.Controls.Find("optDeviceScanApproach" & iOption, True)(0), RadioButton).Checked = True
                            oDialog.cmdApply.PerformClick()
                        End Sub)
        ' With devices in the list, a changed choice asks for the login passwords again.
        If Not AppFixture.WaitFor(Function() oOpen.IsCompleted, 3) Then
            Dim oLogin As frmEnterModelsLoginPwd = AppFixture.Dialog(Of frmEnterModelsLoginPwd)()
            AppFixture.OnUi(Sub() oLogin.cmdCancel.PerformClick())
        End If
        AppFixture.Finish(oOpen)
    End Sub

    <Fact>
    Public Sub DiscoveringChoiceIsSavedAndApplied()
        Dim oForm As frmMain = AppFixture.Form
        Try
            ChooseScanApproach(2)
            Assert.Equal(EWebScanDeviceApproach.Gen1, g_eWebScanDeviceApproach)
            Assert.Contains("WebScanDeviceApproach=2", File.ReadAllLines(g_szShpToolFilePath))
            ' Only the first-generation controls stay usable.
            Assert.Equal({True, False, True, False}, AppFixture.OnUi(Function() {oForm.gpAdminGen1.Enabled, oForm.gpAdminGen2.Enabled,
                                                                               oForm.chkEnableCtmClPushConfig.Enabled, oForm.chkEnableLsPushConfig.Enabled}))
        Finally
            ChooseScanApproach(0)
        End Try
        Assert.Contains("WebScanDeviceApproach=0", File.ReadAllLines(g_szShpToolFilePath))
    End Sub

    <Fact>
    Public Sub UntickedColumnIsHiddenInTheDeviceList()
        Dim oForm As frmMain = AppFixture.Form
        Dim oOpen As IAsyncResult = AppFixture.Begin(Sub() oForm.CmdDisplay.PerformClick())
        Dim oDialog As frmDisplaySetting = AppFixture.Dialog(Of frmDisplaySetting)()
        Try
            Assert.True(AppFixture.OnUi(Function() oDialog.ChkBoxMacAddress.Checked AndAlso oDialog.ChkBoxMacAddress.Text = oForm.colSipMac.HeaderText))
            AppFixture.OnUi(Sub() oDialog.ChkBoxMacAddress.Checked = False)
            Assert.False(AppFixture.OnUi(Function() oForm.colSipMac.Visible))
            AppFixture.OnUi(Sub() oDialog.ChkBoxMacAddress.Checked = True)
            Assert.True(AppFixture.OnUi(Function() oForm.colSipMac.Visible))
        Finally
            AppFixture.OnUi(Sub() oDialog.Close())
            AppFixture.Finish(oOpen)
        End Try
    End Sub
End Class
