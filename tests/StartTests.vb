Public Class StartTests
    <Fact>
    Public Sub MainWindowStartsWithItsTabsAndDeviceGrid()
        Dim oForm As frmMain = AppFixture.Form
        Dim aszTabs As String() = AppFixture.OnUi(Function() oForm.tabProvisioningControl.TabPages.Cast(Of TabPage).Select(Function(p) p.Name).ToArray())
        Assert.Equal({"tabLoadConfigFile", "tabLoadFirmware", "tabMonitor", "tabAdminConfig"}, aszTabs)
        Assert.True(AppFixture.OnUi(Function() oForm.dgvSipPhone.Columns.Count) > ESipPhoneStatus.IPAddress)
        Assert.True(File.Exists(g_szShpToolFilePath))
        Assert.Contains("[IP-Range]", File.ReadAllText(g_szShpToolFilePath))
        Assert.NotNull(g_frmEnterModelsLoginPwd)
        Assert.NotNull(g_oFirmwareThread)
        Assert.True(g_dicAllModel.Count > 0)
        ' The model kept in SHPTool.txt for the admin login is ticked at the start.
        Assert.Equal({"CL-Series"}, AppFixture.TickedAtStart)
    End Sub
End Class
