''' <summary>The models-and-passwords dialog (frmEnterModelsLoginPwd).</summary>
Public Class LoginPasswordTests
    ''' <summary>Opens the dialog from the Login admin button; Finish(oOpen) waits for it to close.</summary>
    Private Shared Function OpenDialog(ByRef oOpen As IAsyncResult) As frmEnterModelsLoginPwd
        oOpen = AppFixture.Begin(Sub() AppFixture.Form.cmdChangeAdminPwd.PerformClick())
        Return AppFixture.Dialog(Of frmEnterModelsLoginPwd)()
    End Function

    Private Shared Function ApplyEnabledAfterTick(oDialog As frmEnterModelsLoginPwd) As Boolean
        Thread.Sleep(600)
        Return AppFixture.OnUi(Function() oDialog.cmdPhoneLoginPwdApply.Enabled)
    End Function

    <Fact>
    Public Sub TickedModelAndPasswordSetTheSeriesPassword()
        Dim oOpen As IAsyncResult = Nothing
        Dim oDialog As frmEnterModelsLoginPwd = OpenDialog(oOpen)
        AppFixture.OnUi(Sub()
                            AppFixture.Tick(oDialog.chklstAllModels, "LS-Series")
                            oDialog.txtPhoneLoginLsSeriesPwd.Text = "secret"
                        End Sub)
        Assert.True(ApplyEnabledAfterTick(oDialog))
        AppFixture.OnUi(Sub() oDialog.cmdPhoneLoginPwdApply.PerformClick())
        AppFixture.Finish(oOpen)
        Assert.Equal({"", "secret"}, {g_szLoginCtmClSeriesAdminPwd, g_szLoginLSSeriesAdminPwd})
        Assert.True(g_dicAllModel("LS-Series").m_bIsSelected)
        Assert.Contains("ModelsForAdminLogin=LS-Series", File.ReadAllLines(g_szShpToolFilePath))
        ' Opened again, the dialog shows the model chosen before, ticked and in its series list.
        oDialog = OpenDialog(oOpen)
        Assert.Equal({"LS-Series", "LS-Series", ""}, AppFixture.OnUi(Function() {String.Join(",", oDialog.chklstAllModels.CheckedItems.Cast(Of String)), String.Join(",", oDialog.lstPhoneLoginLsSeries.Items.Cast(Of String)), AppFixture.Said()}))
        AppFixture.OnUi(Sub() oDialog.Close())
        AppFixture.Finish(oOpen)
    End Sub

    <Fact>
    Public Sub ApplyStaysDisabledWithoutAModelAndItsPassword()
        Dim oOpen As IAsyncResult = Nothing
        Dim oDialog As frmEnterModelsLoginPwd = OpenDialog(oOpen)
        AppFixture.OnUi(Sub()
                            oDialog.txtPhoneLoginCtmClSeriesPwd.Text = "pw"
                            oDialog.txtPhoneLoginLsSeriesPwd.Text = "pw"
                        End Sub)
        Assert.False(ApplyEnabledAfterTick(oDialog))
        ' A ticked model whose series has no password is not enough either.
        AppFixture.OnUi(Sub()
                            AppFixture.Tick(oDialog.chklstAllModels, "CTM-Series")
                            oDialog.txtPhoneLoginCtmClSeriesPwd.Text = ""
                        End Sub)
        Assert.False(ApplyEnabledAfterTick(oDialog))
        AppFixture.OnUi(Sub() oDialog.cmdCancel.PerformClick())
        AppFixture.Finish(oOpen)
        Assert.False(g_dicAllModel("CTM-Series").m_bIsSelected)
        Assert.Equal("", g_szLoginCtmClSeriesAdminPwd)
    End Sub
End Class
