' Stand-in for a hotel SIP phone (CTM/CL or LS series), used to run and test CynoRel on this machine.
' It plays one phone: Telnet on 23 (CTM/CL), HTTP on 80, HTTPS on 443. Command line: see phones.sh.
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions

Public Module Program
    Public ReadOnly L As New Object              ' guards all phone state below
    Public Opt As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Ip As IPAddress
    Public IsLs As Boolean
    Public User As String, Pwd As String
    Public Fs As New SortedDictionary(Of String, String)(StringComparer.Ordinal) ' path -> text
    Public Dirs As New HashSet(Of String) From {"/"}
    Public Handsets As New List(Of String())      ' {index, ipei/room, version, android, sync}
    Public Cert As X509Certificate2
    Public Conns As New List(Of TcpClient)
    Public Const CfgDir As String = "/mnt/flash/ApplicationData/storage/sc14450_fs/configfile"
    Public Const WwwDir As String = "/mnt/flash/ApplicationData/boa/www"

    Function O(k As String, Optional d As String = "") As String
        Return If(Opt.ContainsKey(k), Opt(k), d)
    End Function

    Sub Main(args As String())
        For i = 0 To args.Length - 2 Step 2
            Opt(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        If O("ip") = "" Then
            Console.Error.WriteLine("usage: mono Phone.exe --ip A.B.C.D [--series ctm|ls] [--name value]... (see phones.sh)")
            Environment.Exit(2)
        End If
        Ip = IPAddress.Parse(O("ip"))
        IsLs = O("series", "ctm").ToLower = "ls"
        User = O("user", If(IsLs, "admin", "root"))
        Pwd = O("pwd")
        InitFiles()
        For i = 1 To CInt(O("handsets", If(IsLs, "2", "0")))
            Handsets.Add({CStr(i), O("room", "101") & "-" & i, O("hsfw", "1.0.5"), O("android", "9"), "Synchronized"})
        Next
        If O("cert") <> "" Then Cert = New X509Certificate2(O("cert"), O("certpwd"), X509KeyStorageFlags.Exportable)
        If O("telnet", If(IsLs, "0", "1")) = "1" Then Listen(23, Sub(c) Telnet.Serve(c))
        If O("http", "1") = "1" Then Listen(80, Sub(c) Web.Serve(c, False))
        If O("https", If(IsLs, "1", "0")) = "1" Then
            If Cert Is Nothing Then Console.Error.WriteLine("--https 1 needs --cert F.p12 [--certpwd P]") : Environment.Exit(2)
            Listen(443, Sub(c) Web.Serve(c, True))
        End If
        Console.WriteLine("phone {0} {1} up: MAC {2} FW {3} user {4}", Ip, If(IsLs, "LS", "CTM/CL"), Info("MAC"), Fw(), User)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' One thread accepts; one thread per connection.
    Sub Listen(port As Integer, handler As Action(Of TcpClient))
        Dim lis As New TcpListener(Ip, port)
        lis.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        lis.Start(64)
        Dim t As New Thread(Sub()
                                Do
                                    Dim c As TcpClient
                                    Try
                                        c = lis.AcceptTcpClient()
                                    Catch ex As Exception
                                        Thread.Sleep(200) : Continue Do
                                    End Try
                                    SyncLock Conns : Conns.Add(c) : End SyncLock
                                    Dim w As New Thread(Sub()
                                                            Try
                                                                handler(c)
                                                            Catch ex As Exception
                                                                If O("debug") = "1" Then Console.Error.WriteLine(ex)
                                                            Finally
                                                                c.Close()
                                                                SyncLock Conns : Conns.Remove(c) : End SyncLock
                                                            End Try
                                                        End Sub) With {.IsBackground = True}
                                    w.Start()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub Log(s As String)
        Console.WriteLine(DateTime.Now.ToString("HH:mm:ss ") & O("ip") & " " & s)
    End Sub

    ' ---- reboot: drop every session and stop answering ping for --dark seconds ----
    Private Rebooting As Integer
    Sub Reboot(why As String)
        If Interlocked.Exchange(Rebooting, 1) = 1 Then Return
        Log("reboot (" & why & ")")
        Dim t As New Thread(Sub()
                                Thread.Sleep(500)   ' let the answer that asked for it leave first
                                Dim ifc = O("iface")
                                If ifc <> "" Then Run("ip", "link set " & ifc & " down")
                                SyncLock Conns
                                    For Each c In Conns.ToArray() : c.Close() : Next
                                End SyncLock
                                SyncLock Web.Sessions : Web.Sessions.Clear() : End SyncLock
                                Thread.Sleep(CInt(CDbl(O("dark", "8")) * 1000))
                                SyncLock L : WriteRegStatus() : End SyncLock
                                If ifc <> "" Then Run("ip", "link set " & ifc & " up")
                                Log("back up, FW " & Fw())
                                Rebooting = 0
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Sub Run(exe As String, args As String)
        Try
            Dim p = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False})
            p.WaitForExit()
        Catch ex As Exception
            Log("cannot run " & exe & ": " & ex.Message)
        End Try
    End Sub

    ' ---- files: the phone's state lives in k=v text files, shared by Telnet and the web pages ----
    Function Norm(cwd As String, p As String) As String
        Dim parts As New List(Of String)
        For Each s In (If(p.StartsWith("/"), "", cwd & "/") & p).Split("/"c)
            If s = "" OrElse s = "." Then Continue For
            If s = ".." Then
                If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
            Else
                parts.Add(s)
            End If
        Next
        Return "/" & String.Join("/", parts)
    End Function

    Sub PutFile(path As String, text As String)
        Fs(path) = text
        Dim d = path
        Do
            d = d.Substring(0, Math.Max(d.LastIndexOf("/"c), 1))
            Dirs.Add(d)
        Loop While d <> "/"
    End Sub

    Function Cfg(file As String, key As String) As String
        Dim text As String = Nothing
        If Not Fs.TryGetValue(CfgDir & "/" & file, text) Then Return ""
        For Each ln In text.Split(ChrW(10))
            Dim i = ln.IndexOf("="c)
            If i > 0 AndAlso ln.Substring(0, i).Trim = key Then Return ln.Substring(i + 1).Trim.Trim(""""c)
        Next
        Return ""
    End Function

    ' Sets key in a config file, keeping quotes if the old value had them.
    Sub SetCfg(file As String, key As String, value As String)
        Dim path = CfgDir & "/" & file
        Dim text As String = Nothing
        If Not Fs.TryGetValue(path, text) Then text = ""
        Dim lines = text.TrimEnd(ChrW(10)).Split(ChrW(10)).Where(Function(x) x <> "").ToList()
        Dim i = lines.FindIndex(Function(x) x.Split("="c)(0).Trim = key)
        If i >= 0 Then
            lines(i) = key & "=" & If(lines(i).Contains(""""), """" & value & """", value)
        Else
            lines.Add(key & "=""" & value & """")
        End If
        PutFile(path, String.Join(vbLf, lines) & vbLf)
    End Sub

    Function Info(key As String) As String
        Return Cfg("appl_version_log.cfg", key)
    End Function
    Function Fw() As String
        Return Info("FirmwareVersion")
    End Function
    Function Ext(n As Integer) As String
        Return Cfg("SIP_account_" & n & ".cfg", "user_name")
    End Function
    Function Room() As String
        Return Cfg("hotel_user_setting.cfg", "RoomNumber")
    End Function
    Function Lines() As Integer
        Return If(Fs.ContainsKey(CfgDir & "/SIP_account_2.cfg"), 2, 1)
    End Function
    Function Registered(n As Integer) As Boolean
        Return O("reg", "1") = "1" AndAlso Ext(n) <> ""
    End Function

    ' Image file name -> version, as TrimFirmwareImageName does (SPEC.md): first d+(.d+)+ in the base name.
    Function ImageVersion(file As String) As String
        Dim name = file.Substring(Math.Max(file.LastIndexOf("\"c), file.LastIndexOf("/"c)) + 1)
        Dim m = Regex.Match(name, "\d+(\.\d+)+")
        Return If(m.Success, m.Value, IO.Path.GetFileNameWithoutExtension(name))
    End Function

    Sub SetFw(v As String)
        SetCfg("appl_version_log.cfg", "FirmwareVersion", v)
        WriteRegStatus()
    End Sub

    Sub WriteRegStatus()
        PutFile("/mnt/flash/sip_account_reg_status", "MAC_Id=" & Info("MAC") & vbLf & "FW_Version=" & Fw() & vbLf &
                "Account_1=" & Ext(1) & vbLf & "Account_2=" & Ext(2) & vbLf &
                "Account_1_Status=" & If(Registered(1), 1, 0) & vbLf & "Account_2_Status=" & If(Lines() = 2 AndAlso Registered(2), 1, 0) & vbLf)
    End Sub

    Sub InitFiles()
        Dim q = """"
        Dim ext = O("ext", "101").Split(","c)
        PutFile(CfgDir & "/hotel_user_setting.cfg", "RoomNumber=" & q & O("room", "101") & q & vbLf)
        PutFile(CfgDir & "/appl_version_log.cfg", "ModelNumber=" & q & O("model", If(IsLs, "LS-100", "CTM-100")) & q & vbLf &
                "MAC=" & q & O("mac", "00:11:22:33:44:55") & q & vbLf & "FirmwareVersion=" & q & O("fw", "SIP_1.0.0") & q & vbLf &
                "SerialNumber=" & q & O("serial", "SN" & O("mac", "00:11:22:33:44:55").Replace(":", "")) & q & vbLf & "FrequencyBand=" & q & O("band", "US") & q & vbLf &
                "featureMask=" & q & O("mask", "0x8") & q & vbLf & "FlashSize=" & q & O("flash", ".large") & q & vbLf)
        For n = 1 To ext.Length
            PutFile(CfgDir & "/SIP_account_" & n & ".cfg", "user_name=" & q & ext(n - 1) & q & vbLf & "display_name=" & q & ext(n - 1) & q & vbLf)
        Next
        PutFile(CfgDir & "/print_log_settings.cfg", "print_enable=" & q & O("syslog", "0") & q & vbLf & "print_level=" & q & "2" & q & vbLf &
                "print_to=" & q & "0" & q & vbLf & "print_mask=" & q & "0x0000" & q & vbLf & "syslog_server_ip=" & q & q & vbLf)
        PutFile(CfgDir & "/phone_settings.cfg", "ConfigPath=" & q & q & vbLf & "FactoryDefaultModeEnable=" & q & "1" & q & vbLf)
        If IsLs Then PutFile(CfgDir & "/ls_syslog.cfg", "syslog_enable=FALSE" & vbLf & "syslog_server=" & vbLf & "syslog_port=514" & vbLf & "syslog_level=WARN" & vbLf)
        PutFile(WwwDir & "/ConfLoggingDebugPage.html", "<HTML>" & vbLf & "<HEAD><TITLE>Logging and Debug Configuration</TITLE></HEAD>" & vbLf &
                "<BODY>" & vbLf & "<H2>Print Log Settings</H2>" & vbLf & "</BODY>" & vbLf & "</HTML>" & vbLf)
        PutFile(WwwDir & "/index.html", "<HTML></HTML>" & vbLf)
        PutFile("/tmp/watchdog_pid", "123" & vbLf)
        WriteRegStatus()
    End Sub
End Module
