' Stand-in for a hotel SIP phone (CTM/CL or LS series), used to run and test CynoRel on this machine.
' The pages and actions CynoRel asks for (SPEC.md beside this file, notes/device.md §4-§5).
Public Module Pages
    Const Q As String = """"

    ' HTML template: ' becomes ", {0}.. are the values (never contain ' or ").
    Function Tag(fmt As String, ParamArray v() As Object) As String
        Return String.Format(fmt.Replace("'", Q), v) & vbLf
    End Function
    Function Js(id As String, v As String, Optional prop As String = "value") As String
        Return "document.getElementById(" & Q & id & Q & ")." & prop & "=" & If(prop = "value", Q & v & Q, v) & ";" & vbLf
    End Function
    Function Html(title As String, inner As String) As String
        Return "<html>" & vbLf & "<head><title>" & title & "</title></head>" & vbLf & "<body>" & vbLf & inner & "</body>" & vbLf & "</html>" & vbLf
    End Function
    Function Script(inner As String, Optional fn As String = "init") As String
        Return Html("Phone", "<script>" & vbLf & "function " & fn & "() {" & vbLf & inner & "}" & vbLf & "</script>" & vbLf)
    End Function
    Function Err(msg As String) As String
        Return Html("Error", "<h3>Error</h3><ul><li>" & msg & "</li></ul>" & vbLf)
    End Function
    Function RegText(n As Integer) As String
        Return If(Registered(n), "Registered", "Unregistered")
    End Function
    Function FilePart(r As Req, name As String) As String()
        Dim d = r.Parts()
        Return If(d.ContainsKey(name), d(name), Nothing)
    End Function

    ' "path" or "path?action" (CTM cgi pages). Unknown -> 404 before any auth (keeps the series apart).
    ReadOnly CtmPaths As String() = {"", "index.html", "HomeMenu.html", "HotelInfoPage.html", "ConfBasicPage.html",
        "ConfLineSelectFrame.html", "ConfBasicPageFrameAccount1.html", "ConfAdminPassword.html", "AdminUpgradePage.html",
        "AdminUpgradeConfirmPage.html", "AdminRebootPage.html", "HandsetPage.html", "cgi-bin/config.cgi", "cgi-bin/admin.cgi",
        "cgi-bin/admin_proceed_fw_upgrade.cgi", "cgi-bin/loadHTML.cgi?StatusPage", "cgi-bin/loadHTML.cgi?HomeMenu",
        "cgi-bin/loadHTML.cgi?AdminUpgradePage", "cgi-bin/loadHTML.cgi?confHotelInfoPage",
        "cgi-bin/loadHTML.cgi?confSipAccountPage", "cgi-bin/loadHTML.cgi?confLoggingDebug"}
    ReadOnly LsPaths As String() = {"system_status.kl1", "system_sip_account.kl1", "system_call_settings.kl1",
        "system_handset_status.kl1", "servicing_logs.kl1", "system_admin_password.kl1", "servicing_provisioning.kl1",
        "servicing_firmware_manual.kl1", "servicing_reboot.kl1"}

    ' Fills code/body/extra for one request: 404 for unknown pages, 401 + Basic challenge without valid
    ' Basic credentials or LS session cookie.
    Sub Handle(r As Req, ByRef code As Integer, ByRef body As String, ByRef extra As String)
        Dim p = r.Path.TrimStart("/"c)
        SyncLock L
            If IsLs AndAlso p = "login.kl1" Then
                LsLogin(r, code, body, extra) : Return
            End If
            Dim paths = If(IsLs, LsPaths, CtmPaths)
            If Not paths.Contains(p) AndAlso Not paths.Contains(p & "?" & r.Qs("action")) Then
                code = 404 : body = Html("404 Not Found", "<h1>Not Found</h1>" & vbLf) : Return
            End If
            If Not Authorized(r) Then
                code = 401 : body = Html("401 Unauthorized", "<h1>Unauthorized</h1>" & vbLf)
                extra = "WWW-Authenticate: Basic realm=" & Q & Info("ModelNumber") & Q & vbCrLf
                Return
            End If
            body = If(IsLs, LsPage(r, p), CtmPage(r, p))
        End SyncLock
    End Sub

    Sub LsLogin(r As Req, ByRef code As Integer, ByRef body As String, ByRef extra As String)
        Dim msg = ""
        If r.Method = "POST" Then
            Dim f = r.Form()
            If f.ContainsKey("username") AndAlso f.ContainsKey("password") AndAlso f("username")(1) = User AndAlso f("password")(1) = Pwd Then
                Dim sid = Guid.NewGuid().ToString("N")
                SyncLock Sessions : Sessions.Add(sid) : End SyncLock
                code = 302
                extra = "Location: /system_status.kl1" & vbCrLf & "Set-Cookie: sid=" & sid & "; Path=/; HttpOnly" & vbCrLf
                body = Html("Found", "") : Return
            End If
            msg = "<h3>Error</h3><ul><li>invalid username or password</li></ul>" & vbLf
        End If
        body = Html("Login", msg & Tag("<form method='post' action='/login.kl1?login=1'>") & Tag("<input type='text' id='username' name='username'>") &
                    Tag("<input type='password' id='password' name='password'>") & Tag("<input type='submit' id='submit' name='submit' value='Login'>") & "</form>" & vbLf)
    End Sub

    ' ---- CTM/CL ----
    Function CtmPage(r As Req, p As String) As String
        Dim cgi = O("cgi", "1") = "1", confirm = O("confirm", "1") = "1"
        Dim act = r.Qs("action")
        If p = "cgi-bin/loadHTML.cgi" OrElse (p = "cgi-bin/config.cgi" AndAlso r.Method = "GET") Then
            Select Case act
                Case "StatusPage", "1"
                    Return Script(Js("ModelNumberValue", Info("ModelNumber")) & Js("MacAddressValue", Info("MAC")) & Js("FirmwareVersionValue", Fw()) &
                                  Js("SerialNumberValue", Info("SerialNumber")) & Js("FrequencyBandValue", Info("FrequencyBand")) & Js("FlashSizeValue", Info("FlashSize")))
                Case "HomeMenu" : p = "HomeMenu.html"
                Case "AdminUpgradePage" : p = "AdminUpgradePage.html"
                Case "confHotelInfoPage", "2" : Return Script(Js("RoomNumberValue", Room()))
                Case "confSipAccountPage"
                    Dim s = Js("Account1UserIdValue", Ext(1)) & Js("Account1SipRegStatusValue", RegText(1))
                    If Lines() = 2 Then s &= Js("Account2UserIdValue", Ext(2)) & Js("Account2SipRegStatusValue", RegText(2))
                    Return Script(s)
                Case "7" : Return Script(Js("UserIdValue", Ext(1)) & Js("SipRegStatusValue", RegText(1)), "initSIPAccount1")
                Case "confLoggingDebug" : Return Script(Js("EnablePrintValue", If(Cfg("print_log_settings.cfg", "print_enable") = "1", "true", "false"), "checked"))
                Case Else : Return Script("")
            End Select
        End If
        Select Case p
            Case "", "index.html", "HomeMenu.html"
                Dim links = If(cgi, Tag("<a href='/cgi-bin/loadHTML.cgi?action=confHotelInfoPage'>Hotel Info</a>") &
                                    Tag("<a href='/cgi-bin/loadHTML.cgi?action=confSipAccountPage'>SIP Account</a>") &
                                    Tag("<a href='/cgi-bin/loadHTML.cgi?action=confLoggingDebug'>Logging and Debug</a>"),
                                 Tag("<a href='/HotelInfoPage.html'>Hotel Info</a>") & Tag("<a href='/ConfBasicPage.html'>SIP Account</a>"))
                Return Html(Info("ModelNumber") & " Home", links & Tag("<a href='/AdminUpgradePage.html'>Firmware Upgrade</a>") &
                            If(confirm, Tag("<a href='/AdminUpgradeConfirmPage.html'>AdminUpgradeConfirmPage</a>"), ""))
            Case "AdminUpgradePage.html"
                Return Html("Firmware Upgrade", Tag("<form method='post' action='/cgi-bin/admin.cgi' enctype='multipart/form-data'>") &
                            Tag("<input type='file' name='FirmwareFile'><input type='submit' value='Upload'></form>"))
            Case "cgi-bin/admin.cgi"
                If r.Form().ContainsKey("Admin_Reboot") Then
                    Reboot("web reboot")
                    Return Html("Reboot", "<p>Rebooting, please wait...</p>" & vbLf)
                End If
                Dim file = FilePart(r, "FirmwareFile")
                If file Is Nothing OrElse file(1).Length = 0 OrElse file(0).IndexOf(Info("FlashSize"), StringComparison.OrdinalIgnoreCase) < 0 Then Return Err("invalid firmware file")
                Pending = "SIP_" & ImageVersion(file(0))
                Log("web: firmware image received, " & Pending)
                If confirm Then Return Html("Confirm", Tag("<form method='post' action='/cgi-bin/admin_proceed_fw_upgrade.cgi' enctype='multipart/form-data'>") &
                                           Tag("<input type='hidden' name='FWUpgradeConfirmPage' value='FWUpgradeConfirm'><input type='submit' value='Confirm'></form>"))
                Return Upgrade()
            Case "cgi-bin/admin_proceed_fw_upgrade.cgi"
                Dim c = FilePart(r, "FWUpgradeConfirmPage")
                If Pending = "" OrElse c Is Nothing OrElse c(1) <> "FWUpgradeConfirm" Then Return Err("no firmware image to confirm")
                Return Upgrade()
            Case "cgi-bin/config.cgi"   ' POST
                Dim f = r.Form()
                If f.ContainsKey("admin_password") Then
                    If Not f.ContainsKey("admin_password2") OrElse f("admin_password")(1) <> f("admin_password2")(1) Then Return Err("passwords do not match")
                    Pwd = f("admin_password")(1)
                    Log("web: new admin password set")
                ElseIf f.ContainsKey("handset_action") Then
                    HandsetAction(f("handset_action")(0))
                End If
                Return Html("Applying", "<p>Applying settings, please wait...</p>" & vbLf)
        End Select
        Return Html(p, "<p>" & Info("ModelNumber") & "</p>" & vbLf)
    End Function

    Private Pending As String = ""
    Function Upgrade() As String
        SetFw(Pending) : Pending = ""
        Reboot("firmware upgrade to " & Fw())
        Return Html("Upgrade", "<p>Upgrading firmware, the phone will reboot...</p>" & vbLf)
    End Function

    Sub HandsetAction(a As String)
        If a.ToLower.Contains("delete") Then Handsets.Clear()
        Reboot("handsets: " & a)
    End Sub

    ' ---- LS ----
    Function LsPage(r As Req, p As String) As String
        Dim act = If(r.Method = "POST", r.Qs("do"), "")
        Select Case p & "?" & act
            Case "system_status.kl1?"
                Dim s = "<table>" & vbLf
                Dim rows = {"Model", Info("ModelNumber"), "MAC Address", Info("MAC"), "Firmware Version", Fw(), "Serial Number", Info("SerialNumber"),
                            "Frequency Band", Info("FrequencyBand"), "Configuration Version", O("cfgver", "cfg-1")}
                For i = 0 To rows.Length - 1 Step 2
                    s &= "<tr><td>" & rows(i) & ":</td>" & vbLf & "<td>" & rows(i + 1) & "</td></tr>" & vbLf
                Next
                For n = 1 To Lines()
                    s &= "<tr><td>Account " & n & ":</td>" & vbLf & "<td>" & RegText(n) & "</td></tr>" & vbLf
                Next
                Return Html("System Status", s & "</table>" & vbLf)
            Case "system_sip_account.kl1?"
                Dim n = If(r.Qs("index") = "2", 2, 1)
                Return Html("SIP Account " & n, "<table>" & vbLf & "<tr><td>Account label</td>" & vbLf & "<td>" & vbLf & "</td><td>" & vbLf &
                            Tag("<input type='text' value='{0}' name='account_label'></td></tr>", Room()) & "<tr><td>User Identifer</td>" & vbLf &
                            "<td>" & vbLf & "</td><td>" & vbLf & Tag("<input type='text' value='{0}' name='user_id'></td></tr>", Ext(n)) & "</table>" & vbLf)
            Case "system_call_settings.kl1?"
                Return Html("Call Settings", If(O("moh", "1") = "1", "<label>Remote MOH</label>" & vbLf, "<p>Call settings</p>" & vbLf))
            Case "system_call_settings.kl1?moh_upload"
                Dim file = FilePart(r, "moh_userfile")
                If file Is Nothing OrElse file(1).Length = 0 Then Return Err("invalid moh file")
                Log("web: MOH file " & file(0))
                Return Html("Call Settings", "<p>MOH file saved</p>" & vbLf)
            Case "system_handset_status.kl1?"
                Return Html("Handset Status", HandsetTable())
            Case "system_handset_status.kl1?deleteallhandsets"
                HandsetAction("delete all")
                Return Html("Handset Status", "<p>All handsets deleted</p>" & vbLf)
            Case "servicing_logs.kl1?checkhandsetstatus"
                HandsetAction("check status")
                Return Html("Logs", "<p>Checking handset status</p>" & vbLf)
            Case "servicing_logs.kl1?", "servicing_logs.kl1?save"
                If act = "save" Then
                    Dim f = r.Form()
                    For Each k In {"syslog_enable", "syslog_server", "syslog_port", "syslog_level"}
                        If f.ContainsKey(k) Then SetCfg("ls_syslog.cfg", k, f(k)(1))
                    Next
                    Log("web: syslog " & Cfg("ls_syslog.cfg", "syslog_enable"))
                End If
                Return Html("Logs", "<form>" & vbLf & Tag("<input type='checkbox' id='Enable Syslog' name='syslog_enable' value='TRUE'{0}>",
                                     If(Cfg("ls_syslog.cfg", "syslog_enable").ToUpper = "TRUE", " checked='checked'".Replace("'", Q), "")) &
                            Tag("<input type='hidden' name='syslog_enable' value='FALSE'>") & Tag("<label for='Enable Syslog'>Enable Syslog</label>") &
                            Tag("<input type='text' name='syslog_server' value='{0}'>", Cfg("ls_syslog.cfg", "syslog_server")) &
                            Tag("<input type='text' name='syslog_port' value='{0}'>", Cfg("ls_syslog.cfg", "syslog_port")) &
                            Tag("<input type='text' name='syslog_level' value='{0}'>", Cfg("ls_syslog.cfg", "syslog_level")) & "</form>" & vbLf)
            Case "system_admin_password.kl1?save"
                Dim f = r.Form()
                Dim g = Function(k As String) If(f.ContainsKey(k), f(k)(1), Nothing)
                If g("old_password") <> Pwd OrElse g("new_password") Is Nothing OrElse g("new_password") <> g("confirm_password") Then Return Err("invalid password")
                Pwd = g("new_password")
                Log("web: new admin password set")
                Return Html("Admin Password", "<p>Saved</p>" & vbLf)
            Case "servicing_provisioning.kl1?import"
                Dim file = FilePart(r, "userfile")
                If file Is Nothing OrElse Not file(1).Contains("=") Then Return Err("configuration file error")
                Log("web: configuration imported, " & file(0))
                Return Html("Provisioning", "<p>Configuration imported</p>" & vbLf)
            Case "servicing_firmware_manual.kl1?upload"
                Dim file = FilePart(r, "userfile")
                If file Is Nothing OrElse file(1).Length = 0 Then Return Err("invalid firmware file")
                Pending = "SIP_" & ImageVersion(file(0))
                Return Upgrade()
            Case "servicing_firmware_manual.kl1?hs_upload", "servicing_firmware_manual.kl1?dsk_upload"
                Dim file = FilePart(r, act.Replace("upload", "userfile"))
                If file Is Nothing OrElse file(1).Length = 0 Then Return Err("invalid firmware file")
                Dim v = ImageVersion(file(0))
                If act = "hs_upload" Then
                    For Each h In Handsets : h(2) = v : Next
                End If
                Log("web: " & act & " " & v)
                ' CynoRel looks for a line that occurs in the file name: the version alone.
                Return Html("Firmware", "<p>Firmware updated</p>" & vbLf & v & vbLf)
            Case "servicing_reboot.kl1?reboot"
                Reboot("web reboot")
                Return Html("Reboot", "<p>Rebooting, please wait...</p>" & vbLf)
        End Select
        Return Html(p, "<form></form>" & vbLf)
    End Function

    ' Rows as ReadLsSeriesHsVersionHttpFunc(2) reads them: line i "<td>N:</td>", i+2 status, i+3 IPEI/room,
    ' i+4 HS version, i+5 Android version, i+7 exactly "Synchronized" / "Out Of Range"; LF line ends.
    Function HandsetTable() As String
        Dim s = "<table>" & vbLf & "<tr><th>Handset</th><th>Status</th><th>IPEI</th><th>Version</th><th>Android Version</th><th>Sync</th></tr>" & vbLf
        For Each h In Handsets
            s &= "<tr>" & vbLf & "<td>" & h(0) & ":</td>" & vbLf & "<td>Handset " & h(0) & "</td>" & vbLf & "<td>Registered</td>" & vbLf &
                 "<td>" & h(1) & "</td>" & vbLf & "<td>" & h(2) & "</td>" & vbLf & "<td>" & h(3) & "</td>" & vbLf & "<td>Sync</td>" & vbLf &
                 h(4) & vbLf & "</tr>" & vbLf
        Next
        Return s & "</table>" & vbLf
    End Function
End Module
