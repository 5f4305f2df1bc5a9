''' <summary>
''' Device jobs started from their buttons against the phone stand-ins, checked in the
''' device grid and on the phones. Each test finds its phones first and leaves them usable, so the
''' order of the tests does not matter.
''' </summary>
Public Class DeviceTests
    ''' <summary>Each test chooses every model and the phones' passwords; AppFixture.Reset puts back the start's choice after it.</summary>
    Public Sub New()
        Passwords("1234", "admin")
    End Sub

    <Fact>
    Public Sub DiscoverFindsBothSeriesOverWebAndTelnetThenRefreshes()
        ' Web: CTM over HTTP, LS and CL over HTTPS, one address no phone.
        AppFixture.OnUi(Sub() F.dgvSipPhone.Rows.Clear())
        g_dictSipPhone.Clear()
        Discover(False, Ctm, Ls, Cl, NoPhone)
        Dim aszCtm = Row(Ctm), aszLs = Row(Ls), aszCl = Row(Cl)
        Assert.Equal({"001A2B3C0001", "Registered", "Discover device success", "CTM_CL_Series", "HTTP"},
                     {aszCtm(ESipPhoneStatus.MacAddress), aszCtm(ESipPhoneStatus.Status), aszCtm(ESipPhoneStatus.OperationHistory), aszCtm(ESipPhoneStatus.ModelSeries), aszCtm(ESipPhoneStatus.HttpHttps)})
        Assert.Contains("""" & aszCtm(ESipPhoneStatus.CurrentFirmware) & """", Page(Ctm, "cgi-bin/config.cgi?action=1", "root", "1234"))
        Assert.Equal({"001A2B3C0002", "Discover device success", "LS_Series", "HTTPS", "201", "202"},
                     {aszLs(ESipPhoneStatus.MacAddress), aszLs(ESipPhoneStatus.OperationHistory), aszLs(ESipPhoneStatus.ModelSeries), aszLs(ESipPhoneStatus.HttpHttps), aszLs(ESipPhoneStatus.Line1Extension), aszLs(ESipPhoneStatus.Line2Extension)})
        Assert.Contains("<td>" & aszLs(ESipPhoneStatus.CurrentFirmware) & "</td>", Page(Ls, "system_status.kl1", "admin", "admin"))
        Assert.NotEqual("", aszLs(ESipPhoneStatus.Hs1Ver))
        ' One CTM/CL password reaches the CL phone too.
        Assert.Equal({"001A2B3C0003", "Discover device success", "HTTPS"}, {aszCl(ESipPhoneStatus.MacAddress), aszCl(ESipPhoneStatus.OperationHistory), aszCl(ESipPhoneStatus.HttpHttps)})
        Assert.Null(Row(NoPhone))

        ' Telnet login method: both lines of the CL phone.
        Discover(True, Cl)
        Assert.Equal({"001A2B3C0003", "301", "302", "Discover device success"},
                     {Cell(Cl, ESipPhoneStatus.MacAddress), Cell(Cl, ESipPhoneStatus.Line1Extension), Cell(Cl, ESipPhoneStatus.Line2Extension), History(Cl)})

        ' Refresh selected: re-reads the chosen rows only.
        AppFixture.OnUi(Sub()
                            SelectRows(F.dgvSipPhone, ESipPhoneStatus.IPAddress, {Ctm, Ls})
                            Click(F.cmdRefreshSelected)
                        End Sub)
        WaitDiscovery()
        Assert.Equal({"Refresh device success", "Refresh device success", "Discover device success"}, {History(Ctm), History(Ls), History(Cl)})
    End Sub

    <Fact>
    Public Sub ManualScanShowsPhonesAndWritesReport()
        Dim szReports As String = Path.Combine(g_szDataPath, "Monitoring_Report")
        Dim iBefore As Integer = If(Directory.Exists(szReports), Directory.GetFiles(szReports, "VT_Monitor_*.txt").Length, 0)
        ' Twice, on the Monitor tab as a user does: the second scan shows its end time too.
        For i = 1 To 2
            AppFixture.OnUi(Sub()
                                F.tabProvisioningControl.SelectedTab = F.tabMonitor
                                AddIps({Ctm, Ls, NoPhone})
                                F.chkMonitorHsDetection.Checked = False
                                F.chkScanMasterConfigFileNeed.Checked = False
                                SelectRows(F.dgvMonitorIpRange, 0, {Ctm, Ls, NoPhone})
                                Click(F.cmdManualScanNow)
                            End Sub)
            Assert.True(AppFixture.WaitFor(Function() g_iToolRunTimeStatus = RunTimeMode.Idle, 300), "scan did not end")
            Assert.Equal("Last scan end time: " & g_szReportEndTime.Substring(11, 5), AppFixture.OnUi(Function() F.lblScheduleScanTimestand.Text))
        Next
        Assert.Equal({"Manual scan device success", "Manual scan device success"}, {History(Ctm), History(Ls)})
        Dim aszFiles = Directory.GetFiles(szReports, "VT_Monitor_*.txt").OrderBy(Function(f) File.GetLastWriteTime(f)).ToArray()
        ' Scans that start in the same minute write the same report.
        Assert.InRange(aszFiles.Length, iBefore + 1, iBefore + 2)
        Dim szReport As String = File.ReadAllText(aszFiles.Last())
        Assert.Matches("198\.18\.1\.2 +001A2B3C0001 +Y +SIP_", szReport)
        Assert.Matches("198\.18\.2\.2 +001A2B3C0002 +Y +SIP_", szReport)
    End Sub

    <Fact>
    Public Sub PushConfigFromMasterWorkbookCtmOverTelnetLsOverWeb()
        Discover(False, Ctm, Ls)
        ' The CTM golden cfg folder and the LS golden cfg; the workbook rows are found by MAC.
        Dim szGolden As String = Path.GetDirectoryName(WriteFile("golden/hotel_user_setting.cfg", "RoomNumber=""101""" & vbLf))
        WriteFile("golden/SIP_account_1.cfg", "user_name=""101""" & vbLf & "display_name=""101""" & vbLf)
        WriteFile("golden/audio_settings_1.cfg", "ptime=20" & vbLf)
        Dim iAudioBefore As Integer = Count(PhoneLog(1), "telnet wrote \S*/audio_settings_1\.cfg")
        Dim szLsGolden As String = WriteFile("ls_golden.cfg", "sip_account.1.user_id=201" & vbLf & "sip_account.1.display_name=201" & vbLf)
        Dim szMaster As String = Path.Combine(Work, "master.xlsx")
        Dim oBook As New SpreadsheetLight.SLDocument()
        For Each aszSheet In {({"CTM_CL_Series", "MacAddress", "SIP_account_1/user_name", "hotel_user_setting/RoomNumber", "001A2B3C0001", "101", "1101"}),
                              ({"LS_Series", "MacAddress", "sip_account.1.user_id", "sip_account.1.display_name", "001A2B3C0002", "201", "Room201"})}
            If aszSheet(0) = "LS_Series" Then oBook.AddWorksheet(aszSheet(0)) Else oBook.RenameWorksheet(SpreadsheetLight.SLDocument.DefaultFirstSheetName, aszSheet(0))
            For i = 0 To 5
                oBook.SetCellValue(i \ 3 + 1, i Mod 3 + 1, aszSheet(i + 1))
            Next
        Next
        oBook.SaveAs(szMaster)
        AppFixture.OnUi(Sub()
                            F.txtLoadCfgFilePath.Text = szMaster
                            F.chkEnableCtmClPushConfig.Checked = True
                            F.chkEnableLsPushConfig.Checked = True
                            F.chkNeedPhoneCfgFile.Checked = True
                            F.optPushConfigFileSetSelect.Checked = True
                            F.txtLoadCfgFolderPath.Text = szGolden
                            F.txtLoadLsSeriesSingleCfgFilePath.Text = szLsGolden
                            F.chkPushCfgByMac.Checked = True
                            F.chkEnableHsMenuConfig.Checked = False
                        End Sub)
        RunJob(F.cmdWriteCfg, 400, Ctm, Ls)
        Assert.Equal({"Push config success", "Push config success"}, {History(Ctm), History(Ls)})
        Assert.Contains("""1101""", Page(Ctm, "cgi-bin/loadHTML.cgi?action=confHotelInfoPage", "root", "1234"))
        Assert.Contains("configuration imported, 001A2B3C0002.cfg", PhoneLog(2))
        ' A golden file that no workbook column names is pushed too.
        Assert.Equal(iAudioBefore + 1, Count(PhoneLog(1), "telnet wrote \S*/audio_settings_1\.cfg"))
    End Sub

    <Fact>
    Public Sub WritesAfterThePhoneEndedTheTelnetSessionComeBack()
        ' As when a phone reboots during a push: it closes the session, and the writes that follow fail quietly.
        Dim oSocket As New clsSIPSocket()
        Assert.Equal(ErrorCode.Ok, oSocket.TcpConnect(Ctm, "root", "1234"))
        oSocket.TcpWriteString(Ctm, "exit")
        Dim tCpu As TimeSpan = Process.GetCurrentProcess().TotalProcessorTime
        For i = 1 To 3
            Thread.Sleep(1000)
            Dim oWrite = Tasks.Task.Run(Function() oSocket.TcpCatWriteString(Ctm, "x=1"))
            Assert.True(oWrite.Wait(10000), "a write after the session ended did not come back")
        Next
        ' Nor is the ended session read on and on.
        Assert.True((Process.GetCurrentProcess().TotalProcessorTime - tCpu).TotalSeconds < 1.5, "the ended session was read in a loop")
        oSocket.TcpClose()
    End Sub

    <Fact>
    Public Sub ImportLsConfigFileGoesToLsPhonesOnly()
        Discover(False, Ctm, Ls)
        Dim szFile As String = WriteFile("import_" & Now.Ticks & ".cfg", "sip_account.1.display_name=Lobby" & vbLf)
        AppFixture.OnUi(Sub() F.txtImportLsSeriesSingleCfgFilePath.Text = szFile)
        Dim szCtmExtension As String = Cell(Ctm, ESipPhoneStatus.Line1Extension)
        RunJob(F.cmdImportLsSeriesSingleCfg, 200, Ctm, Ls)
        Assert.Equal({"Done", "Push config file success"}, {History(Ctm), History(Ls)})
        ' The CTM row that took no file keeps what discovery read.
        Assert.Equal(szCtmExtension, Cell(Ctm, ESipPhoneStatus.Line1Extension))
        Assert.Contains("configuration imported, " & Path.GetFileName(szFile), PhoneLog(2))
    End Sub

    ''' <summary>"SIP_1.0.7" gives "1.0.8": each run uploads a newer image than the phone has.</summary>
    Private Shared Function Bump(szVersion As String) As String
        Dim asz = szVersion.Replace("SIP_", "").Split("."c)
        asz(asz.Length - 1) = CStr(CInt(asz(asz.Length - 1)) + 1)
        Return String.Join(".", asz)
    End Function

    <Fact>
    Public Sub FirmwareUploadUpdatesCtmBaseAndLsBaseHandsetDesksetAndMoh()
        Discover(False, Ctm, Ls)
        Dim szCtm = Bump(Cell(Ctm, ESipPhoneStatus.CurrentFirmware)), szLs = Bump(Cell(Ls, ESipPhoneStatus.CurrentFirmware)), szHs = Bump(Cell(Ls, ESipPhoneStatus.Hs1Ver))
        Dim aszFiles = {WriteFile("SIP_" & szCtm & ".large.bin", "ctm image"), WriteFile("LS_" & szLs & ".img", "ls image"),
                        WriteFile("HS_" & szHs & ".bin", "hs image"), WriteFile("DSK_2.0.1.bin", "dsk image"), WriteFile("moh.wav", "RIFF")}
        AppFixture.OnUi(Sub()
                            Dim aoChecks = {F.chkEnableCtmClSeriesFirmwareUpdate, F.chkEnableLsSeriesFirmwareUpdate, F.chkEnableLsSeriesHsFirmwareUpdate, F.chkEnableLsSeriesDskFirmwareUpdate, F.chkEnableLsSeriesRemoteMOH}
                            Dim aoPaths = {F.txtLoadCtmClSeriesFirmwareFilePath, F.txtLoadLsSeriesFirmwareFilePath, F.txtLoadLsSeriesHsFirmwareFilePath, F.txtLoadLsSeriesDskFirmwareFilePath, F.txtLoadLsSeriesRemoteMOH}
                            For i = 0 To 4
                                aoChecks(i).Checked = True
                                aoPaths(i).Text = aszFiles(i)
                            Next
                        End Sub)
        RunJob(F.cmdLoadFirmware, 900, Ctm, Ls)
        Assert.Equal({"Upload success", "SIP_" & szCtm, "Upload success", "SIP_" & szLs},
                     {History(Ctm), Cell(Ctm, ESipPhoneStatus.CurrentFirmware), History(Ls), Cell(Ls, ESipPhoneStatus.CurrentFirmware)})
        Assert.Contains("""SIP_" & szCtm & """", Page(Ctm, "cgi-bin/config.cgi?action=1", "root", "1234"))
        Assert.Contains("<td>SIP_" & szLs & "</td>", Page(Ls, "system_status.kl1", "admin", "admin"))
        Assert.Contains("<td>" & szHs & "</td>", Page(Ls, "system_handset_status.kl1", "admin", "admin"))
        Assert.Contains("dsk_upload 2.0.1", PhoneLog(2))
        Assert.Contains("MOH file moh.wav", PhoneLog(2))
    End Sub

    ''' <summary>Runs a job that restarts both phones, and counts the restarts they logged.</summary>
    Private Shared Sub RunRestartingJob(oButton As Button, szReason As String, szResult As String)
        Discover(False, Ctm, Ls)
        Dim aiBefore = {Count(PhoneLog(1), szReason), Count(PhoneLog(2), szReason)}
        RunJob(oButton, 400, Ctm, Ls)
        Assert.Equal({szResult, szResult}, {History(Ctm), History(Ls)})
        Assert.Equal({aiBefore(0) + 1, aiBefore(1) + 1}, {Count(PhoneLog(1), szReason), Count(PhoneLog(2), szReason)})
    End Sub

    <Fact>
    Public Sub RebootRestartsBothSeries()
        RunRestartingJob(F.cmdDeviceReboot, "reboot \(web reboot\)", "Device reboot success")
    End Sub

    <Fact>
    Public Sub HandsetStatusMakesPhonesSearchTheirHandsets()
        RunRestartingJob(F.cmdHandsetStatus, "reboot \(handsets: (search|check status)\)", "Check the handset status of devices(s) success")
        ' With the Telnet login method the CTM phone is restarted from its shell.
        Discover(True, Ctm)
        Dim iBefore As Integer = Count(PhoneLog(1), "reboot \(telnet\)")
        Dim bWeb As Boolean = g_bIsWebLogin
        g_bIsWebLogin = False
        Try
            RunJob(F.cmdHandsetStatus, 400, Ctm)
        Finally
            g_bIsWebLogin = bWeb
        End Try
        Assert.Equal("Check the handset status of devices(s) success", History(Ctm))
        Assert.Equal(iBefore + 1, Count(PhoneLog(1), "reboot \(telnet\)"))
    End Sub

    <Fact>
    Public Sub DeleteAllHandsetsEmptiesTheLsHandsetList()
        Try
            RunRestartingJob(F.cmdDeviceDeleteAllHs, "reboot \(handsets: delete", "Device reboot success")
            Assert.DoesNotContain("<td>1:</td>", Page(Ls, "system_handset_status.kl1", "admin", "admin"))
        Finally
            RestartPhone(2)
        End Try
    End Sub

    Private Shared Sub SetPasswordFields(bCtm As Boolean, szCtmNew As String, bLs As Boolean, szLsOld As String, szLsNew As String)
        AppFixture.OnUi(Sub()
                            F.chkEnableCtmClPwdChange.Checked = bCtm
                            F.txtFirstPwd.Text = szCtmNew
                            F.txtSecondPwd.Text = szCtmNew
                            F.chkEnableLsSeriesPwdChange.Checked = bLs
                            F.txtLsSeriesOldPwd.Text = szLsOld
                            F.txtLsSeriesNewPwd.Text = szLsNew
                            F.txtLsSeriesConfirmPwd.Text = szLsNew
                        End Sub)
    End Sub

    <Fact>
    Public Sub ChangeAdminPasswordsOfBothSeries()
        Discover(False, Ctm, Ls)
        Try
            ' A wrong old LS password: the phone refuses and keeps its password.
            SetPasswordFields(False, "", True, "wrong", "admin2")
            RunJob(F.cmdStartChangeAllPwd, 120, Ls)
            Assert.Equal("Update password fail", History(Ls))
            Assert.Contains("Account 1:", Page(Ls, "system_status.kl1", "admin", "admin"))

            Passwords("1234", "admin")
            ' Passwords with "&" reach the phones whole, and the LS phone's login takes the new one.
            SetPasswordFields(True, "56&78", True, "admin", "ad&min2")
            RunJob(F.cmdStartChangeAllPwd, 120, Ctm, Ls)
            Assert.Equal({"Update password success", "Update password success"}, {History(Ctm), History(Ls)})
            Assert.Contains("FirmwareVersionValue", Page(Ctm, "cgi-bin/config.cgi?action=1", "root", "56&78"))
            Assert.Contains("Account 1:", Page(Ls, "system_status.kl1", "admin", "ad&min2"))
        Finally
            RestartPhone(1)
            RestartPhone(2)
        End Try
    End Sub

    ''' <summary>The range Apply of the password page: the phone in the range gets the password, an empty address no row.</summary>
    <Fact>
    Public Sub PasswordChangeByIpRangeAddsOnlyThePhonesItReached()
        Dim bWeb As Boolean = g_bIsWebLogin
        Try
            AppFixture.OnUi(Sub()
                                AddIps({Ctm, NoPhone})
                                SelectRows(F.dgvShowIpRange, 0, {Ctm, NoPhone})
                                F.txtFirstPwd.Text = "5678"
                                F.txtSecondPwd.Text = "5678"
                                Click(F.cmdStartChangeAllPwd_temp)
                            End Sub)
            Assert.Contains("Operation finished.", AppFixture.WaitForMessage("Operation finished.", 120))
            Assert.Null(Row(NoPhone))
            Assert.NotNull(Row(Ctm))
            Assert.Contains("FirmwareVersionValue", Page(Ctm, "cgi-bin/config.cgi?action=1", "root", "5678"))
            ' The same over Telnet, logging in with the CTM/CL password (the end of the run cleared it).
            Assert.True(AppFixture.WaitFor(Function() g_iToolRunTimeStatus = RunTimeMode.Idle, 30))
            RestartPhone(1)
            Passwords("1234", "admin")
            g_bIsWebLogin = False
            AppFixture.OnUi(Sub()
                                SelectRows(F.dgvShowIpRange, 0, {Ctm})
                                Click(F.cmdStartChangeAllPwd_temp)
                            End Sub)
            Assert.Contains("Operation finished.", AppFixture.WaitForMessage("Operation finished.", 120))
            Assert.Contains("FirmwareVersionValue", Page(Ctm, "cgi-bin/config.cgi?action=1", "root", "5678"))
        Finally
            g_bIsWebLogin = bWeb
            RestartPhone(1)
        End Try
    End Sub

    <Fact>
    Public Sub TelnetServerThatSendsNoWelcomeIsNoLogin()
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 23)
        oListener.Start()
        Try
            Assert.Equal(ErrorCode.TcpLoginMsgNotFound, New clsSIPSocket().TcpConnect("127.0.0.1", "root", "1234"))
        Finally
            oListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub PrintLogSettingsCtmOverTelnetLsOverWeb()
        ' CTM/CL: print_log_settings.cfg over Telnet, as root (the CL phone); a value holding "=" stays whole.
        Dim szCfg As String = "/mnt/flash/ApplicationData/storage/sc14450_fs/configfile/print_log_settings.cfg"
        Dim szContent As String = ""
        Dim oSocket As New clsSIPSocket()
        Assert.Equal(ErrorCode.Ok, oSocket.TcpConnect(Cl, "root", "1234"))
        oSocket.CatWriteInLinux(Cl, szCfg, "print_enable=""0""" & vbLf & "print_level=""2""" & vbLf & "print_mask=""0x0000""" & vbLf & "print_tag=""id=1""" & vbLf, "")
        oSocket.TcpClose()
        Discover(True, Cl)
        Dim szDebugPage As String = "cgi-bin/loadHTML.cgi?action=confLoggingDebug"
        Dim bCtmOn As Boolean = Not Page(Cl, szDebugPage, "root", "1234").Contains(".checked=true")
        AppFixture.OnUi(Sub()
                            F.chkPrintLogEnable.Checked = bCtmOn
                            F.cboPrintLevel.SelectedIndex = 1
                            F.txtPrintModulesMask.Text = "00FF"
                            F.txtSyslogServerIP.Text = NoPhone
                        End Sub)
        RunJob(F.cmdPrintLogUpdate, 120, Cl)
        Assert.Equal("Write config Success", History(Cl))
        oSocket = New clsSIPSocket()
        Assert.Equal(ErrorCode.Ok, oSocket.TcpConnect(Cl, "root", "1234"))
        oSocket.CatFileContentFunc(Cl, szCfg, szContent)
        oSocket.TcpClose()
        Assert.Contains("print_tag=""id=1""", szContent)
        Assert.Contains(".checked=" & bCtmOn.ToString.ToLower & ";", Page(Cl, szDebugPage, "root", "1234"))

        ' LS: the syslog form over the web; the CTM row is left alone.
        Discover(False, Ctm, Ls)
        Dim bLsOn As Boolean = Not Page(Ls, "servicing_logs.kl1", "admin", "admin").Contains("checked=""checked""")
        AppFixture.OnUi(Sub()
                            F.chkLsSeriesSyslogEnable.Checked = bLsOn
                            F.txtLsSeriesSyslogServerIP.Text = NoPhone
                            F.txtLsSeriesSyslogServerPort.Text = "514"
                            F.cboLsSeriesLogLevel.SelectedIndex = 3
                        End Sub)
        RunJob(F.cmdPrintLogDebugUpdate, 120, Ctm, Ls)
        Assert.Equal({"No need to configure...", "Write config Success", If(bLsOn, "Enabled", "Disabled")},
                     {History(Ctm), History(Ls), Cell(Ls, ESipPhoneStatus.SyslogStatus)})
        Assert.Equal(bLsOn, Page(Ls, "servicing_logs.kl1", "admin", "admin").Contains("checked=""checked"""))

        ' The Telnet job on the LS phone, which takes no Telnet, fails and leaves its row as it was.
        Dim szLsModel As String = Cell(Ls, ESipPhoneStatus.ModelNumber)
        RunJob(F.cmdPrintLogUpdate, 120, Ls)
        Assert.Equal("Write config fail", History(Ls))
        Assert.Equal(szLsModel, Cell(Ls, ESipPhoneStatus.ModelNumber))
    End Sub
End Class
