''' <summary>
''' Drives the main window against the phone stand-ins (stubs/phone/phones.sh): 198.18.1.2 CTM/CL
''' root/1234 over HTTP, 198.18.2.2 LS admin/admin over HTTPS, 198.18.3.2 CL root/1234 (Telnet
''' and HTTPS); 198.18.9.2 has no phone.
''' </summary>
Public Module DeviceHelpers
    Public Const Ctm As String = "198.18.1.2", Ls As String = "198.18.2.2", Cl As String = "198.18.3.2", NoPhone As String = "198.18.9.2"
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "cynorel-devicetests")

    Public ReadOnly Property F As frmMain
        Get
            Return AppFixture.Form
        End Get
    End Property

    ''' <summary>What the password dialog stores: the models ticked and one admin password per series.</summary>
    Public Sub Passwords(szCtm As String, szLs As String)
        Dim oForm As frmMain = F ' the window first: its Load sets the login method and the passwords
        For Each oModel As clsModel In g_dicAllModel.Values
            oModel.m_bIsSelected = True
        Next
        g_szLoginCtmClSeriesAdminPwd = szCtm
        g_szLoginLSSeriesAdminPwd = szLs
    End Sub

    ''' <summary>Raises the button's Click as a click does, also for buttons on hidden tabs.</summary>
    Public Sub Click(oButton As Button)
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oButton, {EventArgs.Empty})
    End Sub

    ''' <summary>Selects the rows whose column iCol holds one of the values; the first becomes current.</summary>
    Public Sub SelectRows(oGrid As DataGridView, iCol As Integer, aszValues As String())
        Dim aoRows = oGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) aszValues.Contains(CStr(r.Cells(iCol).Value))).ToArray()
        If aoRows.Length > 0 Then oGrid.CurrentCell = aoRows(0).Cells(iCol)
        oGrid.ClearSelection()
        For Each oRow In aoRows
            oRow.Selected = True
        Next
    End Sub

    ''' <summary>Adds the addresses to the IP range table (and so to the monitor table) unless there.</summary>
    Public Sub AddIps(aszIps As String())
        For Each szIp In aszIps
            If Not F.dgvShowIpRange.Rows.Cast(Of DataGridViewRow).Any(Function(r) CStr(r.Cells(0).Value) = szIp) Then
                F.txtAddSingleIp.Text = szIp
                Click(F.cmdAddSingleIp)
            End If
        Next
    End Sub

    ''' <summary>Discovers the addresses (with the Telnet login method if bTelnet) and waits for the end.</summary>
    Public Sub Discover(bTelnet As Boolean, ParamArray aszIps As String())
        Dim bWeb As Boolean = g_bIsWebLogin
        g_bIsWebLogin = Not bTelnet
        Try
            AppFixture.OnUi(Sub()
                                AddIps(aszIps)
                                SelectRows(F.dgvShowIpRange, 0, aszIps)
                                Click(F.cmdRefreshSipStatusGrid)
                            End Sub)
            WaitDiscovery()
        Finally
            g_bIsWebLogin = bWeb
        End Try
    End Sub

    Public Sub WaitDiscovery()
        Assert.True(AppFixture.WaitFor(Function() AppFixture.OnUi(Function() F.cmdRefreshSipStatusGrid.Text) = "Discover", 300), "discovery did not end")
    End Sub

    ''' <summary>Selects the device rows, clicks the job's button and waits for the job to end.</summary>
    Public Sub RunJob(oButton As Button, iSeconds As Integer, ParamArray aszIps As String())
        g_bDeviceConfigThreadEnd = True
        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            SelectRows(F.dgvSipPhone, ESipPhoneStatus.IPAddress, aszIps)
                            Click(oButton)
                        End Sub)
        Assert.True(AppFixture.WaitFor(Function() g_bDeviceConfigThreadEnd, iSeconds), oButton.Name & " did not end")
        Assert.Contains("Operation finished.", AppFixture.Said())
    End Sub

    ''' <summary>The device grid row of the address as texts, or Nothing.</summary>
    Public Function Row(szIp As String) As String()
        Return AppFixture.OnUi(Function() F.dgvSipPhone.Rows.Cast(Of DataGridViewRow).
            Where(Function(r) CStr(r.Cells(ESipPhoneStatus.IPAddress).Value) = szIp).
            Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray()).FirstOrDefault())
    End Function

    Public Function Cell(szIp As String, eCol As ESipPhoneStatus) As String
        Return Row(szIp)(eCol)
    End Function

    Public Function History(szIp As String) As String
        Return Cell(szIp, ESipPhoneStatus.OperationHistory)
    End Function

    ''' <summary>A page of the phone over plain HTTP with Basic credentials.</summary>
    Public Function Page(szIp As String, szPath As String, szUser As String, szPwd As String) As String
        Using oClient As New Net.WebClient()
            oClient.Headers(Net.HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(szUser & ":" & szPwd))
            Return oClient.DownloadString("http://" & szIp & "/" & szPath)
        End Using
    End Function

    ''' <summary>The stand-in's log of phone N (its web actions, uploads and reboots).</summary>
    Public Function PhoneLog(n As Integer) As String
        Using oReader As New StreamReader(New FileStream("/tmp/cynorel-phones/ph" & n & ".log", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return oReader.ReadToEnd()
        End Using
    End Function

    Public Function Count(szText As String, szPattern As String) As Integer
        Return Text.RegularExpressions.Regex.Matches(szText, szPattern).Count
    End Function

    ''' <summary>Restarts stand-in phone N with its start-up state (password, handsets, firmware).</summary>
    Public Sub RestartPhone(n As Integer)
        Dim szScript As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/phone/phones.sh"))
        Dim szCommand As String = "p=$(cat /tmp/cynorel-phones/ph" & n & ".pid); kill $p; while kill -0 $p 2>/dev/null; do sleep 0.2; done; bash " & szScript & " start"
        Using oProcess = Process.Start(New ProcessStartInfo("bash", "-c '" & szCommand & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            oProcess.StandardOutput.ReadToEnd()
            oProcess.WaitForExit()
        End Using
    End Sub

    Public Function WriteFile(szName As String, szText As String) As String
        Dim szPath As String = Path.Combine(Work, szName)
        Directory.CreateDirectory(Path.GetDirectoryName(szPath))
        File.WriteAllText(szPath, szText)
        Return szPath
    End Function
End Module
