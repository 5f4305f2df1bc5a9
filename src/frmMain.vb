' Main window of a SIP phone administration tool. On load it keeps a single instance running, sets
' up the data paths and the shared worker objects, and hands IP address lists to the configuration
' worker for discovery, scans and root password updates. A second instance finds the first, sends
' it a ShowMainWindow event and exits. The first instance receives that event as WM_COPYDATA in
' DefWndProc and restores itself from a background thread that marshals back to the UI thread.
' Minimizing hides the form behind the tray icon, and g_oFormState records whether a restore
' returns to Normal or Maximized. The IP range grid is saved to file after each edit, and closing
' is refused while configuration or email work is still running.
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms.VisualStyles
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports SpreadsheetLight
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Signature used to re-enter DoGuiShowMainWindow on the UI thread through Invoke.
    ''' </summary>
    Delegate Sub m_delGuiShowMainWindow()

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' WM_COPYDATA messages are handled here and never passed on to the base class; every other
    ''' message goes to MyBase.DefWndProc unchanged.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        Dim oCopyDataType As System.Type = oCopyStruct.GetType()
        Dim iEventMsg As Int32

        Select Case m.Msg
            Case WM_COPYDATA
                ' If reading the struct fails, the error is swallowed and iEventMsg stays 0, so
                ' no window action is taken.
                Try
                    ' Copies the COPYDATASTRUCT that the sender's LParam points to; dwData carries
                    ' the event code and lpData/cbData carry an optional payload.
                    oCopyStruct = m.GetLParam(oCopyDataType)
                    iEventMsg = oCopyStruct.dwData

                    ' Sized from cbData, so a zero-length payload gives an empty array and copies
                    ' nothing.
                    Dim arrByte(oCopyStruct.cbData - 1) As Byte
                    Dim ptr As IntPtr = oCopyStruct.lpData
                    If (ptr <> IntPtr.Zero) Then
                        Marshal.Copy(ptr, arrByte, 0, oCopyStruct.cbData)
                        Dim szData = System.Text.Encoding.UTF8.GetString(arrByte)
                    End If
                Catch ex As Exception

                End Try

                ' Event codes other than ShowMainWindow are ignored.
                Select Case iEventMsg
                    Case EVENT_MSG.ShowMainWindow
                        ' The window is not shown inside the message handler; a background thread
                        ' does the work, so the handler returns at once.
                        Dim newThread As New System.Threading.Thread(AddressOf _ThreadShowWindow)
                        newThread.IsBackground = True
                        newThread.Start()
                End Select

            Case Else
                MyBase.DefWndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Waits 100 ms, then shows the window; the call marshals itself onto the UI thread.
    ''' </summary>
    Private Sub _ThreadShowWindow()
        Threading.Thread.Sleep(100)
        DoGuiShowMainWindow()
    End Sub

    Private Sub DoGuiShowMainWindow()
        ' When called from the background thread, re-runs this same method on the UI thread
        ' through Invoke and returns, so the window changes below only ever run on the UI thread.
        If InvokeRequired Then
            Me.Invoke(New m_delGuiShowMainWindow(AddressOf DoGuiShowMainWindow))
            Exit Sub
        Else
            ' A minimized form is hidden behind the tray icon (see frmMain_Resize), so restoring
            ' it also makes it visible again and takes the icon away.
            If WindowState = FormWindowState.Minimized Then
                ' Restore the form from minimized state.
                WindowState = g_oFormState
                Me.Visible = True
                objNotifyIcon.Visible = False
            Else
                Me.Visible = True
            End If

            ' Setting TopMost briefly and pumping messages raises the window above other
            ' applications; clearing it afterwards keeps the window from staying always on top.
            TopMost = True
            Application.DoEvents()
            TopMost = False

        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        ' Reading Handle forces the window handle to be created, so the handle can be stored
        ' before any other instance looks for it.
        g_iMainWindowHandle = Me.Handle

        g_frmMain = Me

        Dim iOtherHWND As Integer
        ' Another running process with this assembly's name means an instance is already open;
        ' this one passes control to it and terminates.
        Dim oProcess = GetRunningInstance(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        If oProcess IsNot Nothing Then
            Dim _iProcessId As Integer = oProcess.Id
            Me.Visible = False

            ' MainWindowHandle is zero when the other process has no visible main window, for
            ' example while it sits hidden in the tray, so the handle is then looked up from the
            ' process id.
            If oProcess.MainWindowHandle.ToInt32 > 0 Then
                iOtherHWND = oProcess.MainWindowHandle.ToInt32
            Else
                iOtherHWND = InstanceToAppHWnd(_iProcessId)
            End If

            ' Asks the running instance to show its window; that instance handles it in
            ' DefWndProc.
            SendEvtMsg(EVENT_MSG.ShowMainWindow, "", iOtherHWND, False)
            Application.DoEvents()
            ' Pumps messages and pauses briefly before End ends this process outright, skipping
            ' the rest of Load and the FormClosing prompts.
            Threading.Thread.Sleep(100)

            End
        End If

        If System.Diagnostics.Debugger.IsAttached Then
            g_szDataPath = System.Windows.Forms.Application.StartupPath
        Else
            ' AllUsersApplicationData points to, and creates, a company\product\version folder, so
            ' its parent is the per-product folder that is shared across versions.
            g_szDataPath = Directory.GetParent(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData).FullName

            Try
                ' Removes the version folder that the property above just created.
                ' Directory.Delete is not recursive, so it fails on a non-empty folder, and that
                ' failure is swallowed.
                Directory.Delete(g_szDataPath & "\" & Application.ProductVersion)
            Catch ex As Exception

            End Try
        End If

        ' Must be set before CreateSHPToolFile, which writes to this path.
        g_szShpToolFilePath = g_szDataPath & "\SHPTool.txt"

        g_szHsMenuLinkupTableFilePath = g_szDataPath & "\HsCustom\linkuptable.txt"
        g_szHsCustomMenuForPushConfigFilePath = g_szDataPath & "\HsCustom\HsCustomPush.txt"
        g_szHsCustomMenuForOption66ConfigFilePath = g_szDataPath & "\HsCustom\HsCustomOption66.txt"
        g_szHsCustomMenuConfigFolderPath = g_szDataPath & "\HsCustom"

        g_szSystemLogFolderPath = g_szDataPath & "\SystemLog"

        ' The settings file is created from the embedded default only when it is missing, so
        ' existing settings are never overwritten.
        If Not File.Exists(g_szShpToolFilePath) Then
            CreateSHPToolFile()
        End If

        ' The configuration worker is built first because the firmware and email alert objects
        ' take it as a dependency.
        g_oCfgThread = New clsCfgThread(Me)
        g_oFirmwareThread = New clsFirmwareThread(Me, g_oCfgThread)

        g_SL = New clsSpreadSheetLight(Me)

        g_oEmailAlert = New clsEmailAlert(Me, g_oCfgThread)

        GetButtonStartupPosition()

        ' FormInit reads ModelsForAdminLogin, which LoadAllModelListFile uses to tick the models.
        FormInit()

        LoadAllModelListFile()
        BuildQuickModelListText()

        ' A file version of "0.0.0" adds a TEST VERSION suffix to the title; otherwise the title
        ' ends with the file version.
        If FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly.Location).FileVersion = "0.0.0" Then
            Me.Text = "Hotel SIP Phone Administration Tool v" & FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly.Location).FileVersion & " TEST VERSION"
        Else
            Me.Text = "Hotel SIP Phone Administration Tool v" & FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly.Location).FileVersion
        End If

        ' Caps both worker and I/O pool threads at the configured count; SetMaxThreads leaves the
        ' limits unchanged if the value is below the processor count. Config, reboot, delete and
        ' search share this limit, while downloads use the separate upload limit.
        ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
        g_iMaxOfCfgThread = g_iConcurrentThread
        g_iMaxOfRebootThread = g_iConcurrentThread
        g_iMaxOfDelHsThread = g_iConcurrentThread
        g_iMaxOfSearchHsThread = g_iConcurrentThread
        g_iMaxOfDlThread = g_iConcurrentThreadForUpload

        ' The CtmClSeries admin credentials are the initial current login pair.
        g_szCurrentLoginId = g_szLoginCtmClSeriesAdminId
        g_szCurrentLoginPwd = g_szLoginCtmClSeriesAdminPwd

        ' Both file dialogs start at the root of the drive that holds the data folder, e.g. "C:\".
        g_szOpenFileDialogPath = Directory.GetDirectoryRoot(g_szDataPath)
        g_szOpenSingleConfigFileDialogPath = Directory.GetDirectoryRoot(g_szDataPath)

        MmiLockfunction()

        ' The syslog server menu item is enabled only when its executable sits beside this
        ' application.
        If File.Exists(Application.StartupPath & "\CynorelSyslogServer.exe") Then
            SyslogServerToolStripMenuItem.Enabled = True
        Else
            SyslogServerToolStripMenuItem.Enabled = False
        End If

        g_frmEnterModelsLoginPwd = New frmEnterModelsLoginPwd

    End Sub

    ''' <summary>
    ''' Writes the embedded default SHPTool.txt to g_szShpToolFilePath. Any exception becomes
    ''' ErrorCode.WriteFileFail instead of propagating.
    ''' </summary>
    Private Function CreateSHPToolFile() As ErrorCode
        Try
            Dim szEmbeddedText As String = ""
            GetEmbeddedText("CynoRel", "SHPTool.txt", szEmbeddedText)
            File.WriteAllText(g_szShpToolFilePath, szEmbeddedText)
            Return ErrorCode.Ok
        Catch ex As Exception
            Return ErrorCode.WriteFileFail
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the tab strip with exactly these four pages in this order, dropping any other page
    ''' that was placed on the control.
    ''' </summary>
    Private Sub MmiLockfunction()
        tabProvisioningControl.TabPages.Clear()
        tabProvisioningControl.TabPages.Add(tabLoadConfigFile)
        tabProvisioningControl.TabPages.Add(tabLoadFirmware)
        tabProvisioningControl.TabPages.Add(tabMonitor)
        tabProvisioningControl.TabPages.Add(tabAdminConfig)
        tabProvisioningControl.Refresh()
    End Sub

    Private Function CheckPrevInstance() As Boolean
        ' GetProcessesByName includes the current process, so an upper bound above 0 means at
        ' least one other process has the same name.
        Dim bOpening As Boolean = UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0
        If bOpening Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim iAns As MsgBoxResult

        ' Only a close started by the user is prompted or blocked; other close reasons, such as a
        ' Windows shutdown, pass straight through.
        If e.CloseReason = CloseReason.UserClosing Then
            ' Exit is offered only when both the device configuration work and the email work have
            ' ended; otherwise the close is cancelled with a message that names the first one
            ' still running.
            If g_bDeviceConfigThreadEnd And g_bSendEmailThreadEnd Then
                If g_bScheduleScanMode Then
                    iAns = MsgBox("WARNING: A scheduled scan task is set. Confirm to exit?" + vbCrLf + vbCrLf +
                                  "- Click Yes to quit the tool and stop the scheduled scan task." + vbCrLf +
                                  "- Click No to minimize the tool to system tray and keep the" + vbCrLf +
                                  "   scheduled scan task.", MsgBoxStyle.YesNoCancel, g_szMsgBoxTitle)

                    ' Yes clears the persisted schedule settings and the autorun entry, so the
                    ' scan does not resume at the next start. No hides to the tray and keeps the
                    ' schedule running. Cancel leaves the window as it is.
                    If iAns = MsgBoxResult.Yes Then
                        ' Tells running background work to stop before the form closes.
                        g_bStopRequest = True

                        SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "0")
                        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", "")
                        RemoveAutoRunAtStartup()
                    ElseIf iAns = MsgBoxResult.No Then
                        e.Cancel = True
                        Me.WindowState = FormWindowState.Minimized
                        Me.Visible = False
                    ElseIf iAns = MsgBoxResult.Cancel Then
                        e.Cancel = True
                    End If
                Else
                    iAns = MsgBox("Exit application?", MsgBoxStyle.YesNo, g_szMsgBoxTitle)
                    If iAns = vbYes Then
                        g_bStopRequest = True
                    Else
                        e.Cancel = True
                    End If
                End If
            Else
                If Not g_bDeviceConfigThreadEnd Then
                    MsgBox("Device configuration is processing.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                ElseIf Not g_bSendEmailThreadEnd Then
                    MsgBox("Email is sending.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                End If
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Records the last non-minimized state so that a restore from the tray or from another
        ' instance returns to Normal or Maximized.
        If WindowState = FormWindowState.Maximized Then
            g_oFormState = FormWindowState.Maximized
        ElseIf WindowState = FormWindowState.Normal Then
            g_oFormState = FormWindowState.Normal
        End If

        ' Minimizing hides the form from the taskbar and leaves only the tray icon to bring it
        ' back.
        If WindowState = FormWindowState.Minimized Then
            objNotifyIcon.Visible = True
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Restores to the remembered state; the icon is hidden whether or not the window was
    ''' minimized.
    ''' </summary>
    Private Sub objNotifyIcon_Click(sender As Object, e As EventArgs) Handles objNotifyIcon.Click
        Me.Visible = True

        If WindowState = FormWindowState.Minimized Then
            WindowState = g_oFormState
            Me.Activate()
            Me.Focus()
        End If

        objNotifyIcon.Visible = False
    End Sub

    Private Sub cmdShowDataGridDetail_Click(sender As Object, e As EventArgs) Handles cmdShowDataGridDetail.Click
        ' The button text holds the toggle state: ">" means the tab panel is shown and "<" means
        ' the grid is expanded over the panel's space.
        If cmdShowDataGridDetail.Text = ">" Then
            cmdShowDataGridDetail.Text = "<"

            tabProvisioningControl.Visible = False

            ' Each control moves by the panel width, and the grid widens by the same amount. The
            ' collapse branch subtracts the same width, so a round trip restores the layout as
            ' long as the panel width is unchanged in between.
            cmdShowDataGridDetail.Location = New Point(cmdShowDataGridDetail.Location.X + tabProvisioningControl.Width, cmdShowDataGridDetail.Location.Y)
            cmdDeviceDeleteAllHs.Location = New Point(cmdDeviceDeleteAllHs.Location.X + tabProvisioningControl.Width, cmdDeviceDeleteAllHs.Location.Y)
            cmdDeviceReboot.Location = New Point(cmdDeviceReboot.Location.X + tabProvisioningControl.Width, cmdDeviceReboot.Location.Y)
            cmdRefreshSelected.Location = New Point(cmdRefreshSelected.Location.X + tabProvisioningControl.Width, cmdRefreshSelected.Location.Y)
            cmdRemoveSelected.Location = New Point(cmdRemoveSelected.Location.X + tabProvisioningControl.Width, cmdRemoveSelected.Location.Y)

            dgvSipPhone.Width += tabProvisioningControl.Width
        Else
            cmdShowDataGridDetail.Text = ">"

            tabProvisioningControl.Visible = True

            cmdShowDataGridDetail.Location = New Point(cmdShowDataGridDetail.Location.X - tabProvisioningControl.Width, cmdShowDataGridDetail.Location.Y)
            cmdDeviceReboot.Location = New Point(cmdDeviceReboot.Location.X - tabProvisioningControl.Width, cmdDeviceReboot.Location.Y)
            cmdDeviceDeleteAllHs.Location = New Point(cmdDeviceDeleteAllHs.Location.X - tabProvisioningControl.Width, cmdDeviceDeleteAllHs.Location.Y)
            cmdRefreshSelected.Location = New Point(cmdRefreshSelected.Location.X - tabProvisioningControl.Width, cmdRefreshSelected.Location.Y)
            cmdRemoveSelected.Location = New Point(cmdRemoveSelected.Location.X - tabProvisioningControl.Width, cmdRemoveSelected.Location.Y)

            dgvSipPhone.Width -= tabProvisioningControl.Width
        End If
    End Sub

    Private Sub cmdRefreshSipStatusGrid_Click(sender As Object, e As EventArgs) Handles cmdRefreshSipStatusGrid.Click
        ' The button text selects the action: "Discover" starts discovery and "Stop" requests a
        ' stop.
        If cmdRefreshSipStatusGrid.Text = "Discover" Then
            ' The password dialog appears only when neither admin password is set; cancelling it
            ' aborts discovery.
            If g_szLoginCtmClSeriesAdminPwd = "" And g_szLoginLSSeriesAdminPwd = "" Then
                If g_frmEnterModelsLoginPwd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If

            g_iToolRunTimeStatus = RunTimeMode.IpRefresh

            ' Discovery needs at least one row in the IP range table, and at least one of them
            ' selected.
            If dgvShowIpRange.Rows.Count > 0 Then
                If dgvShowIpRange.SelectedRows.Count > 0 Then
                    ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
                    PrepareIpElementScan(RunTimeMode.IpRefresh)
                Else
                    MsgBox("Please select row(s) in IP range table.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please add an IP address or IP range into the table.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        ElseIf cmdRefreshSipStatusGrid.Text = "Stop" Then
            objStripStatusLabel.Text = "Stop request ... please wait"
            g_bStopRequest = True
            ' Disabled so that repeated Stop clicks cannot happen while the stop request is being
            ' honoured.
            cmdRefreshSipStatusGrid.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' ManualScan and ScheduleScan read the monitor grid, while every other mode reads the IP range
    ''' grid. IpRefresh runs discovery, UpdateRootPwd updates the root password, and the rest run
    ''' scans.
    ''' </summary>
    Private Sub PrepareIpElementScan(eOperationMode As RunTimeMode)
        Dim szIp As String
        Dim szEndIp As String
        Dim szIpElmnt() As String = Nothing, szScanIpElmnt() As String = Nothing
        Dim iTotalSize As Integer = 0
        Dim j As Integer
        Dim k As Integer
        Dim rowScan As DataGridView = Nothing
        Dim myList As List(Of Integer)
        Dim sortedDict As New Dictionary(Of Long, String)

        Dim sDict_Keys As Object

        ' Discovery (IpRefresh) does not reset the report start time.
        If eOperationMode <> RunTimeMode.IpRefresh Then
            ' Written as text such as "2024/01/31 14:05:09"; the yyyy/MM/dd order keeps the text
            ' ordered by time.
            g_szReportStartTime = Now().ToString("yyyy/MM/dd HH:mm:ss")
        End If

        If eOperationMode = RunTimeMode.ManualScan Or eOperationMode = RunTimeMode.ScheduleScan Then
            rowScan = dgvMonitorIpRange
        Else
            rowScan = dgvShowIpRange
        End If

        myList = New List(Of Integer)
        ' Row indexes are collected and sorted, so rows are read top to bottom whatever order the
        ' user selected them in.
        For Each row As DataGridViewRow In rowScan.SelectedRows
            myList.Add(row.Index)
        Next
        myList.Sort()

        For Each j In myList
            ' An empty end-IP cell marks a single-address row; otherwise ReturnIpElement expands
            ' the start-end pair into szIpElmnt.
            If rowScan(1, j).Value = "" Then
                szIp = rowScan(0, j).Value
                If sortedDict.ContainsKey(ConvertIpToLong(szIp)) = False Then
                    sortedDict.Add(ConvertIpToLong(szIp), szIp)
                End If
            Else
                szIp = rowScan(0, j).Value
                szEndIp = rowScan(1, j).Value

                ReturnIpElement(szIp, szEndIp, szIpElmnt)
                For k = 0 To szIpElmnt.Length - 1
                    If sortedDict.ContainsKey(ConvertIpToLong(szIpElmnt(k))) = False Then
                        sortedDict.Add(ConvertIpToLong(szIpElmnt(k)), szIpElmnt(k))
                    End If
                Next
            End If
        Next

        sDict_Keys = sortedDict.Keys
        For Each item As Object In sDict_Keys
            ' The array grows by one for each address. If no row is selected it stays Nothing, and
            ' Nothing is what gets passed to the worker.
            ReDim Preserve szScanIpElmnt(iTotalSize)
            szScanIpElmnt(iTotalSize) = sortedDict(item)
            iTotalSize += 1
        Next

        g_bNeedRefreshIpTable = False
        If eOperationMode = RunTimeMode.IpRefresh Then
            InitRefreshGUI()

            g_oCfgThread.SipPhoneDiscovery(szScanIpElmnt)
        Else      'eOperationMode = UpdateRootPwd then UpdateDeviceRootPwd
            If eOperationMode = RunTimeMode.UpdateRootPwd Then
                objStripStatusLabel.Text = "Finding devices and updating password ... please wait"
                g_oCfgThread.UpdateDeviceRootPwd(szScanIpElmnt)
            Else
                objStripStatusLabel.Text = "Scanning devices ... please wait"

                If Me.WindowState = FormWindowState.Minimized Then
                    objNotifyIcon.ShowBalloonTip(1000, g_szMsgBoxTitle, "Scan Start.", ToolTipIcon.None)
                End If

                ' g_bScanMasterConfigFileNeed decides whether a scan compares devices with the
                ' master Excel file or runs a plain manual scan.
                If g_bScanMasterConfigFileNeed Then
                    g_oCfgThread.ScanAndCompareWithMasterExcelFile(szScanIpElmnt)
                Else
                    g_oCfgThread.ManualScanFunc(szScanIpElmnt)
                End If
            End If
        End If

    End Sub

#Region "Admin Config"

    Private Sub cmdAddSingleIp_Click(sender As Object, e As EventArgs) Handles cmdAddSingleIp.Click
        Dim szIp As String = Trim(txtAddSingleIp.Text)

        szIp = szIp.Replace(" ", "")
        If szIp <> "" Then
            If IpFormatCheck(szIp) Then
                AddIpToDataGrid(szIp, "", False)
                txtAddSingleIp.Text = ""
                ' The IP range table is saved to file after every successful add or removal.
                WriteIPRangeToFile()
            Else
                MsgBox("Please enter a valid IP address.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        End If
    End Sub

    Private Sub cmdAddRangeIp_Click(sender As Object, e As EventArgs) Handles cmdAddRangeIp.Click
        Dim szStartIP As String = Trim(txtAddStartIp.Text), szEndIP As String = Trim(txtAddEndIp.Text)

        szStartIP = szStartIP.Replace(" ", "")
        szEndIP = szEndIP.Replace(" ", "")
        ' Nothing happens silently when either box is empty.
        If szStartIP = "" Or szEndIP = "" Then
            Exit Sub
        Else
            If Not IpFormatCheck(szStartIP) Then
                MsgBox("Please enter a valid start IP address.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If

            If Not IpFormatCheck(szEndIP) Then
                MsgBox("Please enter a valid end IP address.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If

            If ConvertIpToLong(szStartIP) > ConvertIpToLong(szEndIP) Then
                txtAddStartIp.Text = szEndIP
                txtAddEndIp.Text = szStartIP
            Else
                txtAddStartIp.Text = szStartIP
                txtAddEndIp.Text = szEndIP
            End If

            szStartIP = txtAddStartIp.Text
            szEndIP = txtAddEndIp.Text

            AddIpToDataGrid(szStartIP, szEndIP, False)

            txtAddStartIp.Text = ""
            txtAddEndIp.Text = ""

            WriteIPRangeToFile()
        End If
    End Sub

    Private Sub cmdClearIpRange_Click(sender As Object, e As EventArgs) Handles cmdClearIpRange.Click
        If dgvShowIpRange.Rows.Count > 0 Then
            If dgvShowIpRange.SelectedRows.Count > 0 Then
                If MsgBox("Remove selected IP(s)?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                    Dim szStartIP As String
                    Dim szEndIP As String

                    ' The selected rows are taken first, because a removal can change SelectedRows
                    ' (under Mono it may select the next row).
                    Dim aoSelectedRows As DataGridViewRow() = dgvShowIpRange.SelectedRows.Cast(Of DataGridViewRow)().ToArray()
                    ' Rows are removed last to first from the copied array.
                    For i As Integer = aoSelectedRows.Length - 1 To 0 Step -1
                        szStartIP = aoSelectedRows(i).Cells(0).Value
                        szEndIP = aoSelectedRows(i).Cells(1).Value

                        dgvShowIpRange.Rows.Remove(aoSelectedRows(i))

                        ' The monitor grid row with the same start and end is removed too; only
                        ' the first match goes.
                        For Each row As DataGridViewRow In dgvMonitorIpRange.Rows
                            If row.Cells(0).Value = szStartIP And row.Cells(1).Value = szEndIP Then
                                dgvMonitorIpRange.Rows.Remove(row)
                                Exit For
                            End If
                        Next
                    Next

                    If dgvShowIpRange.Rows.Count > 0 Then
                        ' Clears the selection that the grid leaves on its last row after
                        ' removals.
                        dgvShowIpRange.Rows(dgvShowIpRange.Rows.Count - 1).Selected = False
                    End If

                    WriteIPRangeToFile()
                End If
            Else
                MsgBox("Please select an IP address to remove.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        End If
    End Sub

#End Region

    Public Function ConvertIpToLong(szIp As String) As Long
        Dim TempArray() As String = szIp.Split(CChar("."))

        ConvertIpToLong = CLng(TempArray(0)) * 256 * 256 * 256 + CLng(TempArray(1)) * 256 * 256 + CLng(TempArray(2)) * 256 + CLng(TempArray(3))

    End Function

    Public Function ConvertLongToIp(lIpValue As Long) As String
        Dim iFirstValue As Long = lIpValue \ (256 * 256 * 256)
        Dim iSecondValue As Long = (lIpValue - iFirstValue * 256 * 256 * 256) \ (256 * 256)
        Dim iThirdValue As Long = (lIpValue - iFirstValue * 256 * 256 * 256 - iSecondValue * 256 * 256) \ 256
        Dim iFourthValue As Long = lIpValue - iFirstValue * 256 * 256 * 256 - iSecondValue * 256 * 256 - iThirdValue * 256

        ConvertLongToIp = iFirstValue.ToString & "." & iSecondValue.ToString & "." & iThirdValue.ToString & "." & iFourthValue.ToString
    End Function

End Class
