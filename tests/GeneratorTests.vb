''' <summary>The file generators on the Tools menu, each fed a small workbook or cfg.</summary>
Public Class GeneratorTests
    ''' <summary>Opens the dialog from its menu item, runs the steps on it, then closes it.</summary>
    Private Shared Sub WithDialog(Of T As Form)(oItem As ToolStripMenuItem, oSteps As Action(Of T))
        Dim oOpen As IAsyncResult = AppFixture.Begin(Sub() oItem.PerformClick())
        Dim oDialog As T = AppFixture.Dialog(Of T)()
        Try
            AppFixture.Said()
            oSteps(oDialog)
        Finally
            AppFixture.OnUi(Sub() oDialog.Close())
            AppFixture.Finish(oOpen)
        End Try
    End Sub

    Private Shared Function DataFile(ParamArray aszParts As String()) As String
        Return Path.Combine({g_szDataPath}.Concat(aszParts).ToArray())
    End Function

    <Fact>
    Public Sub NewMasterFileTakesTheDefaultsOfTheSource()
        Dim szSource As String = Xlsx.Temp("defaults.xlsx"), szTarget As String = Xlsx.Temp("new-master.xlsx")
        Xlsx.Write(szSource, "CTM_CL_Series", "||||SIP_account_1/user_name,""""|phone_settings/ring_tone,1")
        File.Delete(szTarget)
        WithDialog(Of frmMasterFileGenerate)(AppFixture.Form.NewMasterFileToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    oDialog.txtSourceExcelFilePath.Text = szSource
                                    oDialog.txtGenMasterFileTo.Text = szTarget
                                    oDialog.cmdGenMasterGenerate.PerformClick()
                                End Sub)
                Assert.True(AppFixture.WaitFor(Function() AppFixture.OnUi(Function() oDialog.cmdGenMasterGenerate.Enabled), 60))
                Assert.Equal("", AppFixture.Said())
            End Sub)
        ' The shipped template with a DefaultValues sheet added.
        Assert.Equal({"CTM_CL_Series", "LS_Series", "DefaultValues"}, Xlsx.Sheets(szTarget))
        Assert.StartsWith("MacAddress,hotel_user_setting/RoomNumber,SIP_account_1/user_name", Xlsx.Read(szTarget, "CTM_CL_Series"))
        Assert.EndsWith("|SIP_account_1/user_name,""""|phone_settings/ring_tone,1", Xlsx.Read(szTarget, "DefaultValues"))
    End Sub

    <Fact>
    Public Sub Option66FilesAreWrittenPerExtension()
        Dim szMaster As String = Xlsx.Temp("opt66.xlsx")
        Xlsx.Write(szMaster, "CTM_CL_Series", "SIP_account_1/user_name,SIP_account_1/display_name,phone_settings/ring_tone_C46_1|201,Room 201,3|202,Room 202,4",
                   "DefaultValues", "||||SIP_account_1/user_name,|SIP_account_1/display_name,""x""|phone_settings/ring_tone_C46_1,1")
        WithDialog(Of frmConfigGenerate)(AppFixture.Form.ConfigFileGeneratorOption66ToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    oDialog.txtCfgGenMasterFilePath.Text = szMaster
                                    oDialog.cmdCfgGenConfigFileGenerate.PerformClick()
                                End Sub)
                Assert.Contains("Operation Finished.", AppFixture.WaitForMessage("Operation", 60))
            End Sub)
        Assert.Equal({"201", "202"}, Directory.GetDirectories(DataFile("Opt66_Output")).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(d) d))
        ' Values whose default is quoted are written quoted; "_C46_" in a field name is a dot.
        Assert.Equal("user_name=201" & vbLf & "display_name=""Room 201""" & vbLf, File.ReadAllText(DataFile("Opt66_Output", "201", "SIP_account_1.cfg")))
        Assert.Equal("ring_tone.1=4" & vbLf, File.ReadAllText(DataFile("Opt66_Output", "202", "phone_settings.cfg")))
        Assert.Equal("", File.ReadAllText(DataFile("Opt66_Output", "202", "tr69_setting.cfg")))
    End Sub

    <Fact>
    Public Sub PhoneSettingsWorkbookHasTheChosenColumns()
        WithDialog(Of frmUserSettingGenerator)(AppFixture.Form.UserSettingsExcelGeneratorToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    AppFixture.Tick(oDialog.chklstAllModels, "CTM-Series")
                                    ' A removed default column is offered once again after a series switch.
                                    oDialog.lstNewHeaderList.SelectedItem = "room_number"
                                    oDialog.cmdRemoveHeader.PerformClick()
                                    oDialog.optAllUserSettings.Checked = True
                                    oDialog.optCtmClUserSettings.Checked = True
                                End Sub)
                Assert.DoesNotContain("room_number", AppFixture.OnUi(Function() oDialog.lstOriginalHeaderList.Items.Cast(Of String)().ToArray()))
                Assert.Single(AppFixture.OnUi(Function() oDialog.lstNewHeaderList.Items.Cast(Of String)().Where(Function(h) h = "room_number").ToArray()))
                ' A general column goes back to the general list.
                AppFixture.OnUi(Sub()
                                    oDialog.lstOriginalHeaderList.ClearSelected()
                                    oDialog.lstOriginalHeaderList.SelectedItem = "MacAddress"
                                    oDialog.cmdLoadHeader.PerformClick()
                                    oDialog.lstNewHeaderList.SelectedItem = "MacAddress"
                                    oDialog.cmdRemoveHeader.PerformClick()
                                End Sub)
                Assert.Equal({True, False}, AppFixture.OnUi(Function() {oDialog.lstOriginalHeaderList.Items.Contains("MacAddress"), oDialog.lstCtmClHeaderList.Items.Contains("MacAddress")}))
                AppFixture.OnUi(Sub()
                                    oDialog.lstOriginalHeaderList.ClearSelected()
                                    oDialog.lstOriginalHeaderList.SelectedItem = "MacAddress"
                                    oDialog.cmdLoadHeader.PerformClick()
                                    ' Up moves the chosen column one place left.
                                    oDialog.lstNewHeaderList.SelectedItem = "MacAddress"
                                    oDialog.cmdMoveUp.PerformClick()
                                    oDialog.cmdGenerate.PerformClick()
                                End Sub)
                Assert.Contains("Operation Finished.", AppFixture.WaitForMessage("Operation", 60))
                ' The output folder opens in a file manager window, and the program stays up.
                Assert.True(AppFixture.WaitFor(Function() AppFixture.OnUi(Function() oDialog.cmdViewUserSettingOutputFolder.Enabled), 10))
                AppFixture.OnUi(Sub() oDialog.cmdViewUserSettingOutputFolder.PerformClick())
                Assert.True(AppFixture.WaitFor(Function() Process.GetProcessesByName("pcmanfm").Any(), 30), "no folder window")
                For Each oProcess In Process.GetProcessesByName("pcmanfm")
                    oProcess.Kill()
                Next
                Assert.Equal("", AppFixture.Said())
            End Sub)
        Dim szOut As String = DataFile("Phone_Setting_Excel_Output", "Phone_Settings_Config.xlsx")
        ' One sheet per series; the series without a ticked model stays blank.
        Assert.Equal({"CTM_CL_Series", "LS_Series"}, Xlsx.Sheets(szOut))
        Assert.Equal("hotel_user_setting/RoomNumber,SIP_account_1/user_id,SIP_account_1/user_name,SIP_account_1/user_password," &
                     "SIP_account_2/user_id,SIP_account_2/user_name,MacAddress,SIP_account_2/user_password", Xlsx.Read(szOut, "CTM_CL_Series"))
        Assert.Equal("", Xlsx.Read(szOut, "LS_Series"))
    End Sub

    ''' <summary>A golden cfg folder and a phone-specific settings workbook for one CTM phone.</summary>
    Private Shared Function BaseInputs(szExtension As String, ByRef szUser As String) As String
        Dim szGolden As String = Xlsx.Temp("golden")
        If Directory.Exists(szGolden) Then Directory.Delete(szGolden, True)
        Directory.CreateDirectory(szGolden)
        File.WriteAllText(Path.Combine(szGolden, "phone_settings.cfg"), "ring_tone=1" & vbLf & "ConfigVersion=0" & vbLf & "ConfigPath=none" & vbLf & "FactoryDefaultModeEnable=1" & vbLf)
        File.WriteAllText(Path.Combine(szGolden, "SIP_account_1.cfg"), "user_name=100" & vbLf & "display_name=""Guest""" & vbLf & "voicemail=*97" & vbLf & "url=http://h/?x=1" & vbLf)
        File.WriteAllText(Path.Combine(szGolden, "audio_settings_1.cfg"), "ptime=20" & vbLf)
        szUser = Xlsx.Temp("phone-settings.xlsx")
        Xlsx.Write(szUser, "CTM_CL_Series", "MacAddress,SIP_account_1/user_name,SIP_account_1/display_name,phone_settings/ring_tone,SIP_account_1/url|00AABBCCDD01," & szExtension & ",Room 201,3,http://h/?a=b")
        Return szGolden
    End Function

    <Fact>
    Public Sub BaseConfigurationMakesTheLookupTableAndPerDeviceFiles()
        Dim szUser As String = Nothing, szVersion As String = Nothing
        Dim szGolden As String = BaseInputs("201", szUser)
        ' A model chosen before (here for the admin login) is ticked when the dialog opens.
        g_dicAllModel("CTM-Series").m_bIsSelected = True
        WithDialog(Of frmConfigExportAndGenerate)(AppFixture.Form.ConfigFileGeneratorToolStripMenuItem,
            Sub(oDialog)
                szVersion = AppFixture.OnUi(Function() oDialog.txtVersionNum.Text)
                Assert.Equal("CTM-Series", AppFixture.OnUi(Function() String.Join(",", oDialog.chklstAllModels.CheckedItems.Cast(Of String))))
                AppFixture.OnUi(Sub()
                                    oDialog.txtPhoneConfigFileDirPath.Text = szGolden
                                    oDialog.txtUserSettingExcelPath.Text = szUser
                                End Sub)
                ' The designer hides this button's group box (GroupBox4), so its handler is called.
                AppFixture.OnUi(AppFixture.Handler(oDialog, "cmdMasterConfigFileGenerate_Click"))
                Assert.Contains("Operation Finished.", AppFixture.WaitForMessage("Operation", 60))
                ' The worker gives the buttons back just after the message.
                Assert.True(AppFixture.WaitFor(Function() AppFixture.OnUi(Function() oDialog.cmdGenerateCfgFile.Enabled), 10))
                AppFixture.OnUi(Sub() oDialog.cmdGenerateCfgFile.PerformClick())
                Assert.Contains("Operation Finished.", AppFixture.WaitForMessage("Operation", 60))
            End Sub)

        ' The lookup table: the phone's row over the golden values; core fields go to their own sheet.
        Dim szTable As String = DataFile("Master_Excel_Output", "CFG_Master_File.xlsx")
        Assert.Equal({"CTM_CL_Series", "DefaultValues", "CoreCfgParams"}, Xlsx.Sheets(szTable))
        Dim oRow As Dictionary(Of String, String) = Xlsx.Row(szTable, "CTM_CL_Series", 2)
        ' A value may hold "=".
        Assert.Equal({"00AABBCCDD01", "201", "Room 201", "3", "*97", "http://h/?a=b"},
                     {oRow("MacAddress"), oRow("SIP_account_1/user_name"), oRow("SIP_account_1/display_name"), oRow("phone_settings/ring_tone"), oRow("SIP_account_1/voicemail"), oRow("SIP_account_1/url")})
        Assert.DoesNotContain("phone_settings/ConfigVersion", oRow.Keys)
        Assert.Contains("|audio_settings_1/ptime,20|", Xlsx.Read(szTable, "CoreCfgParams") & "|")
        Assert.Contains("|phone_settings/ring_tone,1|", Xlsx.Read(szTable, "DefaultValues") & "|")

        ' The cfg files, under the extension and under the MAC address, stamped with the version.
        Dim szRun As String = DataFile("Opt66_Output", Now.ToString("yyyy/MM/dd").Replace("/", "") & "_" & szVersion)
        Assert.Equal({"ConfigPath=201", "ConfigVersion=" & szVersion, "FactoryDefaultModeEnable=0", "ring_tone=3"},
                     File.ReadAllLines(Path.Combine(szRun, "EXT", "201", "phone_settings.cfg")).OrderBy(Function(l) l))
        Assert.Equal({"display_name=""Room 201""", "url=http://h/?a=b", "user_name=201", "voicemail=*97"}, File.ReadAllLines(Path.Combine(szRun, "EXT", "201", "SIP_account_1.cfg")).OrderBy(Function(l) l))
        Assert.Equal("ptime=20" & vbLf, File.ReadAllText(Path.Combine(szRun, "EXT", "201", "audio_settings_1.cfg")))
        Assert.Contains("ConfigPath=00AABBCCDD01", File.ReadAllLines(Path.Combine(szRun, "MAC", "00AABBCCDD01", "phone_settings.cfg")))
        Assert.Contains("url=http://h/?a=b", File.ReadAllLines(Path.Combine(szRun, "MAC", "00AABBCCDD01", "SIP_account_1.cfg")))
        Assert.Contains("CfgVerNum=" & (CInt(szVersion) + 1), File.ReadAllLines(g_szShpToolFilePath))
    End Sub

    <Fact>
    Public Sub MissingSourceAndRepeatedExtensionsStopTheMasterAndOption66Generators()
        WithDialog(Of frmMasterFileGenerate)(AppFixture.Form.NewMasterFileToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    oDialog.txtSourceExcelFilePath.Text = Xlsx.Temp("none.xlsx")
                                    oDialog.txtGenMasterFileTo.Text = Xlsx.Temp("never.xlsx")
                                    oDialog.cmdGenMasterGenerate.PerformClick()
                                End Sub)
                Assert.Contains("The source excel dose not exist.", AppFixture.WaitForMessage("exist", 30))
            End Sub)
        Assert.False(File.Exists(Xlsx.Temp("never.xlsx")))

        Dim szMaster As String = Xlsx.Temp("opt66-twice.xlsx")
        Xlsx.Write(szMaster, "CTM_CL_Series", "SIP_account_1/user_name|201|201", "DefaultValues", "||||SIP_account_1/user_name,")
        WithDialog(Of frmConfigGenerate)(AppFixture.Form.ConfigFileGeneratorOption66ToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    oDialog.txtCfgGenMasterFilePath.Text = szMaster
                                    oDialog.cmdCfgGenConfigFileGenerate.PerformClick()
                                End Sub)
                Assert.Contains("Error: Extension number (201) in the master Excel file is duplicated.", AppFixture.WaitForMessage("Operation Stopped.", 60))
            End Sub)
        Assert.False(Directory.Exists(DataFile("Opt66_Output")))
    End Sub

    <Fact>
    Public Sub NoModelOrAFileNameUnsafeExtensionStopsTheSettingsGenerators()
        WithDialog(Of frmUserSettingGenerator)(AppFixture.Form.UserSettingsExcelGeneratorToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub() oDialog.cmdGenerate.PerformClick())
                Assert.Equal("Please select target model(s)", AppFixture.Said())
            End Sub)
        Dim szUser As String = Nothing
        Dim szGolden As String = BaseInputs("20/1", szUser)
        WithDialog(Of frmConfigExportAndGenerate)(AppFixture.Form.ConfigFileGeneratorToolStripMenuItem,
            Sub(oDialog)
                AppFixture.OnUi(Sub()
                                    AppFixture.Tick(oDialog.chklstAllModels, "CTM-Series")
                                    ' The dialog keeps the paths of its last use.
                                    oDialog.txtPhoneConfigFileDirPath.Text = ""
                                    oDialog.txtUserSettingExcelPath.Text = ""
                                    oDialog.cmdGenerateCfgFile.PerformClick()
                                End Sub)
                Assert.Equal("Please input the golden configuration folder for CTM and CL series." & vbLf & "Phone cfg generation is terminated.", AppFixture.Said())
                Dim szVersion As String = AppFixture.OnUi(Function() oDialog.txtVersionNum.Text)
                AppFixture.OnUi(Sub()
                                    oDialog.txtVersionNum.Text = ""
                                    oDialog.cmdGenerateCfgFile.PerformClick()
                                    oDialog.txtVersionNum.Text = szVersion
                                End Sub)
                Assert.Equal("Error: The version number is invalid.", AppFixture.Said())
                AppFixture.OnUi(Sub()
                                    oDialog.txtPhoneConfigFileDirPath.Text = szGolden
                                    oDialog.txtUserSettingExcelPath.Text = szUser
                                    oDialog.cmdGenerateCfgFile.PerformClick()
                                End Sub)
                Assert.Contains("The extension ( 20/1 ) will be a file name but it contains special characters.", AppFixture.WaitForMessage("terminated", 60))
            End Sub)
    End Sub
End Class
