' Drives the device grid of the main window: removing, refreshing, sorting and acting on selected
' rows whose column 4 holds an IP address, plus the settings and monitor-tab handlers. Grid
' removals are mirrored into g_dictSipPhone under g_oSipPhoneDictionaryLock. The refresh,
' delete-handset and handset-status actions each collect the selected IPs into an exactly sized
' array and pass it to g_oCfgThread. The global admin passwords are checked before that hand-off,
' and the password form is shown when one is empty. Applying settings clears those passwords and
' rebuilds the password form, so the next action prompts again. The action buttons' Text doubles
' as their state, switching between starting work and requesting a stop through g_bStopRequest.
Imports System.ComponentModel
Imports System.Web
Imports System.Threading
Imports System.Runtime.Remoting.Messaging
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Threading.Thread

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These check boxes are enabled or disabled together with their group boxes by
    ''' GuiUpdateByWebScanApproach, according to the chosen web scan approach.
    ''' </summary>
    Public WithEvents chkEnableLsPushConfig As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableLsSeriesPwdChange As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableCtmClPwdChange As System.Windows.Forms.CheckBox

    Private Sub cmdRemoveSelected_Click(sender As Object, e As EventArgs) Handles cmdRemoveSelected.Click
        If dgvSipPhone.Rows.Count > 0 Then
            If MsgBox("Remove selected device(s)?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                ' Selected rows are copied out first, because removing rows while enumerating
                ' SelectedRows would change the collection being walked.
                Dim arrIndex As New ArrayList()
                For Each oSelectedRows As DataGridViewRow In dgvSipPhone.SelectedRows
                    arrIndex.Add(oSelectedRows)
                Next
                ' The dictionary entry and the grid row are removed together under the shared
                ' lock, so code holding the same lock never sees one without the other. The
                ' dictionary key is the IP text from column 4.
                SyncLock (g_oSipPhoneDictionaryLock)
                    For Each iRemoveIndex As DataGridViewRow In arrIndex
                        g_dictSipPhone.Remove(CStr(iRemoveIndex.Cells(4).Value))
                        dgvSipPhone.Rows.Remove(iRemoveIndex)
                    Next
                End SyncLock
                ' The label shows the rows left after removal, e.g. 10 rows with 3 removed gives
                ' "7 unit(s)".
                lblScannedDeviceCount.Text = CStr(dgvSipPhone.Rows.Count) & " unit(s)"
            End If
        End If
    End Sub

    Private Sub cmdRefreshSelected_Click(sender As Object, e As EventArgs) Handles cmdRefreshSelected.Click
        If (dgvSipPhone.SelectedRows.Count = 0) Then Return
        Dim iCountProperModelIp As Integer = 0
        For Each r As DataGridViewRow In dgvSipPhone.SelectedRows
            If r.Cells(4).Value.ToString <> "" Then iCountProperModelIp += 1
        Next

        If (iCountProperModelIp = 0) Then Return

        ' The array is sized to the selected rows with a non-empty IP. For example, 5 selected
        ' rows with 2 blank IPs give indices 0 to 2; the separate counter i1 below keeps blanks
        ' from leaving gaps.
        Dim szIpList(iCountProperModelIp - 1) As String
        ' The password form appears only when both admin passwords are empty; cancelling returns
        ' before any GUI state is changed.
        If g_szLoginCtmClSeriesAdminPwd = "" And g_szLoginLSSeriesAdminPwd = "" Then
            If g_frmEnterModelsLoginPwd.ShowDialog() = DialogResult.Cancel Then Return
        End If
        Dim i1 As Integer = 0
        For i As Integer = 0 To dgvSipPhone.SelectedRows.Count - 1
            Try
                Dim sIP As String = dgvSipPhone.SelectedRows(i).Cells(4).Value.ToString
                If sIP <> "" Then
                    szIpList(i1) = sIP
                    i1 += 1
                End If
            Catch ex As Exception
            End Try
        Next
        ' SetMaxThreads is process-wide, so this cap applies to every thread-pool work item, not
        ' only this refresh.
        ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
        Call InitRefreshGUI()
        ' Shows selected over total rows, e.g. "3/12 unit(s)".
        lblScannedDeviceCount.Text = CStr(dgvSipPhone.SelectedRows.Count) & "/" & dgvSipPhone.Rows.Count.ToString & " unit(s)"
        ' The IP range grid is disabled only after the IP list has been built and the GUI
        ' prepared, just before the refresh is handed off.
        dgvShowIpRange.Enabled = False
        g_oCfgThread.SipPhoneRefresh(szIpList)
    End Sub

    Private Sub dgvSipPhone_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSipPhone.CellContentClick

    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        ' Passes Nothing for sender and arguments, so the menu handler must not depend on either.
        Call mnuSearch_Click(Nothing, Nothing)
    End Sub

    Private Sub dgvSipPhone_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) _
                    Handles dgvSipPhone.SortCompare
        If e.Column.Index = 4 Then
            Try
                Dim szIP1 As String = e.CellValue1.ToString.Trim
                Dim szIP2 As String = e.CellValue2.ToString.Trim
                If szIP1 <> "" And szIP2 <> "" Then
                    Dim IP1() As String = szIP1.Split("."c)
                    Dim IP2() As String = szIP2.Split("."c)
                    Dim iVal1(3) As Byte
                    Dim iVal2(3) As Byte
                    If (IP1.Length = 4) And (IP2.Length = 4) Then
                        iVal1(0) = Convert.ToByte(IP1(0))
                        iVal1(1) = Convert.ToByte(IP1(1))
                        iVal1(2) = Convert.ToByte(IP1(2))
                        iVal1(3) = Convert.ToByte(IP1(3))

                        iVal2(0) = Convert.ToByte(IP2(0))
                        iVal2(1) = Convert.ToByte(IP2(1))
                        iVal2(2) = Convert.ToByte(IP2(2))
                        iVal2(3) = Convert.ToByte(IP2(3))
                        For i As Integer = 0 To 3
                            If iVal1(i) > iVal2(i) Then
                                e.SortResult = 1
                                e.Handled = True
                                Exit Sub
                            ElseIf (iVal1(i) < iVal2(i)) Then
                                e.SortResult = -1
                                e.Handled = True
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Gen2Gen1 and Gen1Gen2 enable both control sets. The Gen1 variants enable only the CtmCl and
    ''' Gen1 controls, and the Gen2 variants only the LS and Gen2 controls. Any other value leaves
    ''' every control as it was.
    ''' </summary>
    Private Sub GuiUpdateByWebScanApproach()
        Select Case g_eWebScanDeviceApproach
            Case EWebScanDeviceApproach.Gen2Gen1, EWebScanDeviceApproach.Gen1Gen2
                chkEnableCtmClPushConfig.Enabled = True
                gpEnableCtmClPushConfig.Enabled = True

                chkEnableLsPushConfig.Enabled = True
                gpEnableLsPushConfig.Enabled = True
                gpEnableLsPushConfig2.Enabled = True

                gpUploadGen1.Enabled = True
                gpUploadGen2.Enabled = True

                chkEnableCtmClPwdChange.Enabled = True
                chkEnableLsSeriesPwdChange.Enabled = True

                gpAdminGen1.Enabled = True
                gpAdminGen2.Enabled = True
            Case EWebScanDeviceApproach.Gen1, EWebScanDeviceApproach.Gen1Http, EWebScanDeviceApproach.Gen1Https
                chkEnableCtmClPushConfig.Enabled = True
                gpEnableCtmClPushConfig.Enabled = True

                chkEnableLsPushConfig.Enabled = False
                gpEnableLsPushConfig.Enabled = False
                gpEnableLsPushConfig2.Enabled = False

                gpUploadGen1.Enabled = True
                gpUploadGen2.Enabled = False

                chkEnableCtmClPwdChange.Enabled = True
                chkEnableLsSeriesPwdChange.Enabled = False

                gpAdminGen1.Enabled = True
                gpAdminGen2.Enabled = False
            Case EWebScanDeviceApproach.Gen2, EWebScanDeviceApproach.Gen2Http, EWebScanDeviceApproach.Gen2Https
                chkEnableCtmClPushConfig.Enabled = False
                gpEnableCtmClPushConfig.Enabled = False

                chkEnableLsPushConfig.Enabled = True
                gpEnableLsPushConfig.Enabled = True
                gpEnableLsPushConfig2.Enabled = True

                gpUploadGen1.Enabled = False
                gpUploadGen2.Enabled = True

                chkEnableCtmClPwdChange.Enabled = False
                chkEnableLsSeriesPwdChange.Enabled = True

                gpAdminGen1.Enabled = False
                gpAdminGen2.Enabled = True
            Case Else
                ' NOP
        End Select
    End Sub

    ''' <summary>
    ''' Work runs only when the settings dialog reports Apply. It clears the admin-login model
    ''' selection, persists it together with the scan approach, refreshes the enabled controls and
    ''' discards the cached passwords. The settings form is disposed whether or not Apply was
    ''' clicked.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        ' Display Settings Form
        Dim sfPref As New frmSettings(Me)
        sfPref.ShowDialog()
        If sfPref.m_bIsApplyClicked = True Then
            g_szModelsForAdminLogin = ""
            For Each oModel As Generic.KeyValuePair(Of String, clsModel) In g_dicAllModel
                oModel.Value.m_bIsSelected = False
            Next
            SaveFileSetting(g_szShpToolFilePath, "ModelsForAdminLogin", g_szModelsForAdminLogin)
            ' The approach enum is stored as the text of its integer value, e.g. an enum value of
            ' 3 is saved as "3".
            SaveFileSetting(g_szShpToolFilePath, "WebScanDeviceApproach", Convert.ToInt16(CInt(g_eWebScanDeviceApproach)).ToString())
            GuiUpdateByWebScanApproach()

            ' Show Model Login Password Dialog
            g_szLoginCtmClSeriesAdminPwd = ""
            ' Emptying both passwords makes the empty-password checks in the refresh, delete and
            ' status handlers prompt the user again.
            g_szLoginLSSeriesAdminPwd = ""
            If g_frmEnterModelsLoginPwd IsNot Nothing Then
                g_frmEnterModelsLoginPwd.Close()
                g_frmEnterModelsLoginPwd.Dispose()
            End If
            ' The old form is closed and disposed before a fresh instance replaces it, so later
            ' ShowDialog calls use an empty form. It is shown now only when the grid already has
            ' devices.
            g_frmEnterModelsLoginPwd = New frmEnterModelsLoginPwd
            If dgvSipPhone.RowCount > 0 Then
                g_frmEnterModelsLoginPwd.ShowDialog()
            End If
        End If
        sfPref.Dispose()

    End Sub
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Control state is applied once the form is visible, using the approach loaded before it
        ' appears.
        GuiUpdateByWebScanApproach()
    End Sub
    Private Sub ThreadSelectMonitorScanIpRangeTableRow()
        ' Exceptions are swallowed because an unhandled exception on this background thread would
        ' end the whole process.
        Try
            Call DoGuiSelectMonitorScanIpRangeTableRow()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DoGuiSelectMonitorScanIpRangeTableRow()
        ' When called off the UI thread, Invoke re-runs this same method on the UI thread and
        ' blocks the caller until it finishes. On that second pass InvokeRequired is False, so the
        ' grid is cleared and then reloaded by ReadIPRangeFromFile.
        If dgvMonitorIpRange.InvokeRequired Then
            dgvMonitorIpRange.Invoke(New m_delGuiSelectMonitorScanIpRangeTableRow(AddressOf DoGuiSelectMonitorScanIpRangeTableRow))
        Else
            dgvMonitorIpRange.Rows.Clear()
            ReadIPRangeFromFile()
        End If
    End Sub

    Private Sub chkMonitorIPRange_CheckedChanged(sender As Object, e As EventArgs) Handles chkMonitorIPRange.CheckedChanged
        dgvMonitorIpRange.Enabled = chkMonitorIPRange.Checked
    End Sub

    Private Sub tabProvisioningControl_Selected(sender As Object, e As TabControlEventArgs) Handles tabProvisioningControl.Selected
        If tabProvisioningControl.SelectedTab Is tabMonitor Then
            Dim oThr As Thread
            ' A new thread starts on every selection of the Monitor tab. IsBackground keeps it
            ' from holding the process open at exit.
            oThr = New Thread(AddressOf ThreadSelectMonitorScanIpRangeTableRow)
            oThr.IsBackground = True
            oThr.Start()
        End If
    End Sub

    Private Sub chkMonitorByMac_CheckedChanged(sender As Object, e As EventArgs) Handles chkMonitorByMac.CheckedChanged
        ' CheckedChanged also fires when Checked is set from code, so programmatic changes are
        ' persisted as "1" or "0" too.
        If chkMonitorByMac.Checked Then
            SaveFileSetting(g_szShpToolFilePath, "MonitorScanByMac", "1")
        Else
            SaveFileSetting(g_szShpToolFilePath, "MonitorScanByMac", "0")
        End If
    End Sub

    Private Sub CmdDisplay_Click(sender As Object, e As EventArgs) Handles CmdDisplay.Click
        frmDisplaySetting.ShowDialog()
    End Sub

    Private Sub cmdDeviceDeleteAllHs_Click(sender As Object, e As EventArgs) Handles cmdDeviceDeleteAllHs.Click
        ' The button text is the state: "Delete all HS" starts the operation, and any other text,
        ' such as "Stop", takes the stop branch.
        If (cmdDeviceDeleteAllHs.Text = "Delete all HS") Then
            Dim iCountProperModelIp As Integer = 0
            Dim bIsAnyLs70WsModelSelected As Boolean = False
            Dim bIsRequiresLs70PasswordFromUser As Boolean = False
            For Each r As DataGridViewRow In dgvSipPhone.SelectedRows
                ' Only rows with a non-empty IP are counted. LS_Series rows mark the LS password
                ' as needed; every other counted row marks the CtmCl password as needed.
                If r.Cells(4).Value.ToString <> "" Then
                    iCountProperModelIp += 1
                    ' LS_Series rows need the LS admin password; every other row needs the CtmCl
                    ' password.
                    If (r.Cells(ESipPhoneStatus.ModelSeries).Value.ToString = ModelSeries.LS_Series.ToString) Then
                        bIsRequiresLs70PasswordFromUser = True
                    Else
                        bIsAnyLs70WsModelSelected = True
                    End If
                End If
            Next
            ' And binds tighter than Or, so this reads (CtmCl needed and empty) Or (LS needed and
            ' empty). Example: one LS_Series row, an empty LS password and a set CtmCl password
            ' gives a prompt.
            If ((bIsAnyLs70WsModelSelected And g_szLoginCtmClSeriesAdminPwd = "") Or bIsRequiresLs70PasswordFromUser And g_szLoginLSSeriesAdminPwd = "") Then
                If g_frmEnterModelsLoginPwd.ShowDialog() = DialogResult.Cancel Then Return
            End If
            ' The zero check comes after the password prompt, so a selection of only blank IPs can
            ' still prompt and then do nothing.
            If (iCountProperModelIp = 0) Then Return
            Dim szIpList(iCountProperModelIp - 1) As String
            Dim i1 As Integer = 0
            ' The run mode is set and the stop flag cleared before any confirmation, so they
            ' change even when the user later answers No.
            g_iToolRunTimeStatus = RunTimeMode.DeviceReboot

            g_bStopRequest = False

            If dgvSipPhone.Rows.Count > 0 Then
                If dgvSipPhone.SelectedRows.Count > 0 Then
                    ' If CheckIPAddressExist returns False, nothing is started and the user is
                    ' asked to refresh or unselect rows.
                    If CheckIPAddressExist() Then
                        If MsgBox("Delete all handset selected device(s)?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                            ButtonEnable(False, DeviceStateGUI.Cancel)
                            'reserve memory for session id handling
                            ReDim szIpList(iCountProperModelIp - 1)
                            For Each iIp As DataGridViewRow In dgvSipPhone.SelectedRows
                                szIpList(i1) = iIp.Cells(4).Value
                                i1 = i1 + 1
                            Next
                            ' Switching the text to "Stop" sends the next click to the stop
                            ' branch.
                            cmdDeviceDeleteAllHs.Text = "Stop"
                            objStripStatusLabel.Text = "Deleting selected handset(s)... please wait"

                            g_oCfgThread.DeleteAllHs(szIpList)
                        End If
                    Else
                        MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    End If
                Else
                    MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            'stop request
            cmdDeviceDeleteAllHs.Text = "Stop Request ..."
            ' The button is disabled so repeated clicks cannot raise more requests. g_bStopRequest
            ' stays True until a start branch clears it again.
            cmdDeviceDeleteAllHs.Enabled = False
            g_bStopRequest = True
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()
        End If

    End Sub

    Private Sub cmdHandsetStatus_Click(sender As Object, e As EventArgs) Handles cmdHandsetStatus.Click
        ' Mirrors the delete handler: the same password rules, the same zero-count and
        ' reachability checks, and text-as-state toggling. The IP list goes to SearchHs instead.
        If (cmdHandsetStatus.Text = "Handset status") Then
            Dim iCountProperModelIp As Integer = 0
            Dim bIsAnyLs70WsModelSelected As Boolean = False
            Dim bIsRequiresLs70PasswordFromUser As Boolean = False
            For Each r As DataGridViewRow In dgvSipPhone.SelectedRows
                If r.Cells(4).Value.ToString <> "" Then
                    iCountProperModelIp += 1
                    If (r.Cells(ESipPhoneStatus.ModelSeries).Value.ToString = ModelSeries.LS_Series.ToString) Then
                        bIsRequiresLs70PasswordFromUser = True
                    Else
                        bIsAnyLs70WsModelSelected = True
                    End If
                End If
            Next
            ' Same precedence as the delete handler: (CtmCl needed and empty) Or (LS needed and
            ' empty).
            If ((bIsAnyLs70WsModelSelected And g_szLoginCtmClSeriesAdminPwd = "") Or bIsRequiresLs70PasswordFromUser And g_szLoginLSSeriesAdminPwd = "") Then
                If g_frmEnterModelsLoginPwd.ShowDialog() = DialogResult.Cancel Then Return
            End If
            If (iCountProperModelIp = 0) Then Return
            Dim szIpList(iCountProperModelIp - 1) As String
            Dim i1 As Integer = 0
            g_iToolRunTimeStatus = RunTimeMode.DeviceReboot

            g_bStopRequest = False

            If dgvSipPhone.Rows.Count > 0 Then
                If dgvSipPhone.SelectedRows.Count > 0 Then
                    If CheckIPAddressExist() Then
                        If MsgBox("Search handset status for selected device(s)?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                            ButtonEnable(False, DeviceStateGUI.Cancel)
                            'reserve memory for session id handling
                            ReDim szIpList(iCountProperModelIp - 1)
                            For Each iIp As DataGridViewRow In dgvSipPhone.SelectedRows
                                szIpList(i1) = iIp.Cells(4).Value
                                i1 = i1 + 1
                            Next
                            ' The text must change away from "Handset status" so the next click is
                            ' treated as a stop request.
                            cmdHandsetStatus.Text = "Stop"
                            objStripStatusLabel.Text = "Searching selected handset(s)... please wait"

                            g_oCfgThread.SearchHs(szIpList)
                        End If
                    Else
                        MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    End If
                Else
                    MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            'stop request
            cmdHandsetStatus.Text = "Stop Request ..."
            cmdHandsetStatus.Enabled = False
            ' Sets the shared stop flag; it is reset to False when this handler next starts a
            ' search.
            g_bStopRequest = True
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Designer components are released only for an explicit dispose. The Finally block
            ' makes sure the base Dispose still runs if that release throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
