' Handles part of the main form's controls. It starts and stops password changes on devices picked
' either by IP range or by selected rows in the phone grid. It loads and saves print-log and
' packet-capture settings, and keeps dependent controls enabled in step with their checkboxes and
' radio buttons. Each start button is also its stop button: its caption decides the branch. The
' start branches validate input and the selected rows, set the shared g_iToolRunTimeStatus mode,
' clear g_bStopRequest and pass the targets on to worker code, while the stop branches raise
' g_bStopRequest. Settings go through ReadSHPToolIniFile and SaveFileSetting, with fixed fallbacks
' for empty stored values, and KeyPress handlers filter what can be typed into numeric, time and
' hex fields.
Imports System.Threading
Imports SpreadsheetLight
Imports System.Text.RegularExpressions
Imports CynoRel.CPConfig101C
Imports System.Web

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Password change over the IP range table. The button caption is the state: "Apply" means
    ''' nothing is running, and any other caption means a run started here and this click is a stop
    ''' request.
    ''' </summary>
    Private Sub cmdStartChangeAllPwd_temp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartChangeAllPwd_temp.Click
        ' The mode is set before any check. Paths that end on a validation message fall through to
        ' the Idle reset at the bottom, while the start and stop paths leave with Exit Sub so the
        ' mode they set stays in place.
        g_iToolRunTimeStatus = RunTimeMode.UpdateRootPwd
        If cmdStartChangeAllPwd_temp.Text = "Apply" Then
            If dgvShowIpRange.RowCount > 0 Then
                ' Any selected row lets the run go on, and the list below is built from every
                ' selected row.
                If dgvShowIpRange.SelectedRows.Count > 0 Then
                    ' Both password boxes must be filled and equal; the text of the first box
                    ' becomes the new password once the user confirms.
                    If txtFirstPwd.Text = "" Or txtSecondPwd.Text = "" Then
                        MsgBox("New password cannot be blank.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    ElseIf Not txtFirstPwd.Text = txtSecondPwd.Text Then
                        MsgBox("Password do not match.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Else
                        ' Row indexes are collected and sorted so the confirmation text lists the
                        ' ranges in grid order, whatever order the rows were selected in.
                        Dim lstSelectedRowIndex As New List(Of Integer)
                        For Each IPRangeRow As DataGridViewRow In dgvShowIpRange.SelectedRows
                            lstSelectedRowIndex.Add(IPRangeRow.Index)
                        Next
                        lstSelectedRowIndex.Sort()
                        Dim lstSelectIpLow As New List(Of String)
                        Dim lstSelectIpHigh As New List(Of String)
                        Dim szInfo As String = ""
                        Dim iIndex As Integer
                        For i As Integer = 0 To lstSelectedRowIndex.Count - 1
                            iIndex = lstSelectedRowIndex(i)
                            ' Column 0 holds the range start and column 1 the optional end. An
                            ' empty end prints the start alone, while a filled one prints "start -
                            ' end", each on its own indented line.
                            If dgvShowIpRange.Item(1, iIndex).Value = "" Then
                                szInfo = szInfo & "    " & dgvShowIpRange.Item(0, iIndex).Value & vbCrLf
                            Else
                                szInfo = szInfo & "    " & dgvShowIpRange.Item(0, iIndex).Value & " - " & dgvShowIpRange.Item(1, iIndex).Value & vbCrLf
                            End If
                        Next
                        ' Nothing is changed until the user answers Yes; answering No leaves
                        ' without starting a scan.
                        If MsgBox("Devices password under these IP ranges will be changed:" & vbCrLf & vbCrLf & szInfo & vbCrLf & "Confirm to proceed?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                            g_bStopRequest = False
                            cmdStartChangeAllPwd_temp.Text = "Stop"
                            g_szNewPassword = txtFirstPwd.Text
                            ' Caps both worker and I/O completion threads of the process-wide pool
                            ' at g_iConcurrentThread. The .NET call returns False and changes
                            ' nothing if the value is below the pool's current minimum.
                            ThreadPool.SetMaxThreads(g_iConcurrentThread, g_iConcurrentThread)
                            ButtonEnable(False, eButtonEnableCmd.cmdStartChangeAllPwd_temp)
                            ' The scan is started in UpdateRootPwd mode after g_bStopRequest is
                            ' cleared and g_szNewPassword is set, so the run begins with a clear
                            ' stop flag and the new password already stored.
                            PrepareIpElementScan(RunTimeMode.UpdateRootPwd)
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    MsgBox("Please select row(s) in IP range table.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please enter the IP range!", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        Else
            ' Stopping here only raises the shared flag and disables the button so a second stop
            ' cannot be sent. The caption stays "Stop Request ..." until other code changes it.
            cmdStartChangeAllPwd_temp.Text = "Stop Request ..."
            cmdStartChangeAllPwd_temp.Enabled = False
            g_bStopRequest = True
            objStripStatusLabel.Text = "Stop request ... please wait"
            Exit Sub
        End If
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub

    ''' <summary>
    ''' Returns True as soon as one selected grid row has a ModelSeries cell whose text equals the
    ''' given name. Unselected rows are ignored, and with no selection it returns False.
    ''' </summary>
    Private Function IsModelSeriesSelected(ByVal szModelSeries As String) As Boolean
        For Each row As DataGridViewRow In dgvSipPhone.SelectedRows
            ' The cell value is compared as text, so callers pass the enum member's ToString(),
            ' for example "LS_Series".
            If row.Cells(ESipPhoneStatus.ModelSeries).Value.ToString() = szModelSeries Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Password change over the selected grid rows. Each enabled series is checked in turn before
    ''' the run starts, and any failed check leaves without changing the mode.
    ''' </summary>
    Private Sub cmdStartChangeAllPwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartChangeAllPwd.Click
        If cmdStartChangeAllPwd.Text = "Apply" Then
            If chkEnableCtmClPwdChange.Checked = True Then
                ' An enabled series must have at least one selected device of that series;
                ' otherwise the run is refused before any password prompt.
                If Not IsModelSeriesSelected(ModelSeries.CTM_CL_Series.ToString()) Then
                    MsgBox("Please select device(s) of CTM and CL series", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                Else
                    ' An admin login password is asked for only when none is stored yet. Cancel on
                    ' the dialog aborts the whole click, and the same dialog is shown for both
                    ' series.
                    If g_szLoginCtmClSeriesAdminPwd = "" Then
                        If g_frmEnterModelsLoginPwd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            If chkEnableLsSeriesPwdChange.Checked = True Then
                If Not IsModelSeriesSelected(ModelSeries.LS_Series.ToString()) Then
                    MsgBox("Please select device(s) of CTM(GEN 2) and LS series", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                Else
                    If g_szLoginLSSeriesAdminPwd = "" Then
                        If g_frmEnterModelsLoginPwd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' The mode is set only after both series checks pass, and StartChangePwd then runs its
            ' own input and row validation.
            g_iToolRunTimeStatus = RunTimeMode.UpdateRootPwd
            StartChangePwd()
        Else
            ' Stop branch: raises g_bStopRequest, disables and relabels the button, calls
            ' ChangeStopRequestState and shows the reminder label. The work already running is not
            ' ended here.
            g_bStopRequest = True
            cmdStartChangeAllPwd.Enabled = False
            Me.cmdStartChangeAllPwd.Text = "Stop Request ..."
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()
            lblPrintLogStopRemind.Visible = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Checks the password fields of each enabled series and the grid selection, then gives the
    ''' selected devices' IP addresses to g_oFirmwareThread.UpdateAllPwdThread. Every failed check
    ''' shows a message and sends nothing.
    ''' </summary>
    Private Sub StartChangePwd()
        Dim szTgtSipPhoneIp() As String
        Dim k As Integer = 0
        ' At least one of the two series boxes must be ticked, otherwise there is nothing to
        ' update.
        If chkEnableCtmClPwdChange.Checked = False And chkEnableLsSeriesPwdChange.Checked = False Then
            MsgBox("Please enable model series to update password.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableCtmClPwdChange.Checked = True Then
            If txtFirstPwd.Text = "" Or txtSecondPwd.Text = "" Then
                MsgBox("Please enter passwords for CTM and CL series.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            Else
                If Not txtFirstPwd.Text = txtSecondPwd.Text Then
                    MsgBox("The new password for CTM and CL series is not valid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                End If
            End If
        End If
        If chkEnableLsSeriesPwdChange.Checked = True Then
            ' The LS group needs old, new and confirm boxes all filled; new must equal confirm and
            ' must differ from old.
            If txtLsSeriesOldPwd.Text = "" Or txtLsSeriesNewPwd.Text = "" Or txtLsSeriesConfirmPwd.Text = "" Then
                MsgBox("Please enter passwords for CTM(Gen2) and LS series.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            Else
                If Not txtLsSeriesNewPwd.Text = txtLsSeriesConfirmPwd.Text Then
                    MsgBox("The new password for CTM(Gen2) and LS series is not valid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                Else
                    If txtLsSeriesNewPwd.Text = txtLsSeriesOldPwd.Text Then
                        MsgBox("The new password for CTM(Gen2) and LS series cannot be same as old password.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' The stop flag is cleared before the row checks so a run started below does not see a
        ' stop left over from an earlier run.
        g_bStopRequest = False
        If dgvSipPhone.Rows.Count > 0 Then
            If dgvSipPhone.SelectedRows.Count > 0 Then
                ' When CheckIPAddressExist returns False the run is refused with the
                ' unreachable-devices message and the buttons stay as they are.
                If CheckIPAddressExist() Then
                    ButtonEnable(False, eButtonEnableCmd.cmdStartChangeAllPwd)
                    ' The array gets one slot per selected row. It is filled from the last slot
                    ' back, so it holds the addresses in the reverse of the order SelectedRows
                    ' enumerates them: with three rows enumerated A, B, C the array is C, B, A.
                    ReDim szTgtSipPhoneIp(dgvSipPhone.SelectedRows.Count - 1)
                    k = dgvSipPhone.SelectedRows.Count - 1
                    For Each row In dgvSipPhone.SelectedRows
                        szTgtSipPhoneIp(k) = row.Cells(ESipPhoneStatus.IPAddress).Value
                        k = k - 1
                    Next
                    g_oFirmwareThread.UpdateAllPwdThread(szTgtSipPhoneIp)
                Else
                    MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If
    End Sub

    Private Sub chkNeedPhoneCfgFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNeedPhoneCfgFile.CheckedChanged

    End Sub

    ''' <summary>
    ''' The two file-source radio buttons are usable only while this box is ticked; enabling them in
    ''' turn fires their EnabledChanged handler, which sets the folder and single-file controls.
    ''' </summary>
    Private Sub chkEnableCtmClPushConfig_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCtmClPushConfig.CheckedChanged
        If chkEnableCtmClPushConfig.Checked = True Then
            optPushConfigFileSetSelect.Enabled = True
            optPushConfigFileSingleSelect.Enabled = True
        Else
            optPushConfigFileSetSelect.Enabled = False
            optPushConfigFileSingleSelect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When the box itself is disabled the radio buttons are disabled whatever its Checked state,
    ''' so a ticked but disabled box never leaves them usable.
    ''' </summary>
    Private Sub chkEnableCtmClPushConfig_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCtmClPushConfig.EnabledChanged
        If chkEnableCtmClPushConfig.Enabled = True Then
            If chkEnableCtmClPushConfig.Checked = True Then
                optPushConfigFileSetSelect.Enabled = True
                optPushConfigFileSingleSelect.Enabled = True
            Else
                optPushConfigFileSetSelect.Enabled = False
                optPushConfigFileSingleSelect.Enabled = False
            End If

        Else
            optPushConfigFileSetSelect.Enabled = False
            optPushConfigFileSingleSelect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only the set radio has a handler. Selecting the single-file radio unchecks it, which fires
    ''' this handler too, so one handler covers both choices: folder controls for a set, file
    ''' controls otherwise.
    ''' </summary>
    Private Sub optPushConfigFileSetSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPushConfigFileSetSelect.CheckedChanged
        If optPushConfigFileSetSelect.Checked = True Then
            txtLoadCfgFolderPath.Enabled = True
            cmdLoadCfgFolder.Enabled = True
            txtLoadSingleCfgFilePath.Enabled = False
            cmdLoadSingleCfgFile.Enabled = False
        Else
            txtLoadCfgFolderPath.Enabled = False
            cmdLoadCfgFolder.Enabled = False
            txtLoadSingleCfgFilePath.Enabled = True
            cmdLoadSingleCfgFile.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Disabling the set radio disables all four path controls; enabling it restores the split that
    ''' matches its Checked state.
    ''' </summary>
    Private Sub optPushConfigFileSetSelect_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPushConfigFileSetSelect.EnabledChanged
        If optPushConfigFileSetSelect.Enabled = True Then
            If optPushConfigFileSetSelect.Checked = True Then
                txtLoadCfgFolderPath.Enabled = True
                cmdLoadCfgFolder.Enabled = True
                txtLoadSingleCfgFilePath.Enabled = False
                cmdLoadSingleCfgFile.Enabled = False
            Else
                txtLoadCfgFolderPath.Enabled = False
                cmdLoadCfgFolder.Enabled = False
                txtLoadSingleCfgFilePath.Enabled = True
                cmdLoadSingleCfgFile.Enabled = True
            End If
        Else
            txtLoadCfgFolderPath.Enabled = False
            cmdLoadCfgFolder.Enabled = False
            txtLoadSingleCfgFilePath.Enabled = False
            cmdLoadSingleCfgFile.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only the range hint changes with the unit: index 0 shows 1 - 60, 1 shows 1 - 24 and 2 shows
    ''' 1 - 7. No selection (index -1) leaves the label as it was.
    ''' </summary>
    Private Sub cboTimeRangeUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeRangeUnit.SelectedIndexChanged
        If cboTimeRangeUnit.SelectedIndex = 0 Then
            lblTimeSlotRange.Text = "( Range: 1 - 60 )"
        ElseIf cboTimeRangeUnit.SelectedIndex = 1 Then
            lblTimeSlotRange.Text = "( Range: 1 - 24 )"
        ElseIf cboTimeRangeUnit.SelectedIndex = 2 Then
            lblTimeSlotRange.Text = "( Range: 1 - 7 )"
        End If

    End Sub

    ''' <summary>
    ''' Only digits 0-9 (codes 48-57) and Backspace (code 8) are let through, and the two-character
    ''' limit covers every upper bound in the range hints up to 60.
    ''' </summary>
    Private Sub txtTimeSlot_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTimeSlot.KeyPress
        txtTimeSlot.MaxLength = 2
        If (Asc(e.KeyChar) <> 8) Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allows digits, the colon (code 58) and Backspace, up to five characters, which fits a value
    ''' such as 08:30. Any other key is swallowed by setting Handled.
    ''' </summary>
    Private Sub txtScheduleScanStartTime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScheduleScanStartTime.KeyPress
        txtScheduleScanStartTime.MaxLength = 5
        If Not (Asc(e.KeyChar) = 8) Then
            If Not (Asc(e.KeyChar) = 58) Then
                If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the shared g_bPrintLogEnable flag and the print-log input controls in step with the
    ''' box; StartConfigPrintLog later saves this flag.
    ''' </summary>
    Private Sub chkPrintLogEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintLogEnable.CheckedChanged
        If chkPrintLogEnable.Checked = True Then
            g_bPrintLogEnable = True
            EnablePrintLogMMI(True)
        Else
            g_bPrintLogEnable = False
            EnablePrintLogMMI(False)
        End If
    End Sub

    ''' <summary>
    ''' Turns the print-log labels and inputs on or off together.
    ''' </summary>
    Private Sub EnablePrintLogMMI(ByVal bEnabled As Boolean)
        lblPrintLevel.Enabled = bEnabled
        lblPrintModulesMask.Enabled = bEnabled
        lblSyslogServerIP.Enabled = bEnabled
        cboPrintLevel.Enabled = bEnabled
        txtPrintModulesMask.Enabled = bEnabled
        lblPrintMaskSample.Enabled = bEnabled
        txtSyslogServerIP.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Fills the print-log controls from four named fields of the settings file. A read failure or
    ''' a result count other than four shows an error and leaves the controls untouched.
    ''' </summary>
    Private Sub PrintLogSettingInit()
        Dim szPrintLogEnable As String
        Dim szPrintLevel As String
        Dim szPrintModulesMask As String
        Dim szPrintSyslogServer As String
        Dim szFieldList(3) As String
        Dim rtnVal As Integer
        Dim szResult() As String = Nothing
        szFieldList(0) = "PrintLogEnable"
        szFieldList(1) = "PrintLogLevel"
        szFieldList(2) = "PrintLogModulesMask"
        szFieldList(3) = "PrintSyslogServer"
        rtnVal = ReadSHPToolIniFile(g_szShpToolFilePath, szFieldList, szResult)
        If rtnVal = 0 Then
            If szResult.Length = 4 Then
                szPrintLogEnable = szResult(0)
                szPrintLevel = szResult(1)
                szPrintModulesMask = szResult(2)
                szPrintSyslogServer = szResult(3)
            Else
                MsgBox("Error: Fail to get settings from 'SHPTool.txt' file to initialize an application.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        Else
            MsgBox("Error: Fail to get settings from 'SHPTool.txt' file.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If
        If szPrintLogEnable = "1" Then
            ' Setting Checked fires the CheckedChanged handler only when the value actually
            ' changes, so the flag and controls are also set here directly to cover the case where
            ' the box already had that value.
            chkPrintLogEnable.Checked = True
            EnablePrintLogMMI(True)
            g_bPrintLogEnable = True
        Else
            chkPrintLogEnable.Checked = False
            EnablePrintLogMMI(False)
            g_bPrintLogEnable = False
        End If
        ' The four items are added in order so a stored level number maps straight to its item
        ' index.
        cboPrintLevel.Items.Add("Level General Information")
        cboPrintLevel.Items.Add("Level Error Message")
        cboPrintLevel.Items.Add("Level Debug Message")
        cboPrintLevel.Items.Add("Level Debug With Kernal Message")
        Try
            ' A stored level of 0-3 selects that item, and 4 or more leaves the list unselected. A
            ' value that CInt cannot convert, such as an empty string, throws and falls back to
            ' index 2.
            If CInt(szPrintLevel) < 4 Then
                cboPrintLevel.SelectedIndex = CInt(szPrintLevel)
            End If
        Catch ex As Exception
            cboPrintLevel.SelectedIndex = 2
        End Try
        ' Empty stored values fall back to a mask of "0000" and to a fixed default server address.
        If Not szPrintModulesMask = "" Then
            txtPrintModulesMask.Text = szPrintModulesMask
        Else
            txtPrintModulesMask.Text = "0000"
        End If
        If Not szPrintSyslogServer = "" Then
            txtSyslogServerIP.Text = szPrintSyslogServer
        Else
            txtSyslogServerIP.Text = "10.0.0.1"
        End If

    End Sub

    ''' <summary>
    ''' Caption "Update" starts a print-log push, and any other caption sends a stop request, in the
    ''' same way as the password buttons.
    ''' </summary>
    Private Sub cmdPrintLogUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintLogUpdate.Click
        If cmdPrintLogUpdate.Text = "Update" Then
            g_iToolRunTimeStatus = RunTimeMode.ConfigPrintLog
            StartConfigPrintLog()
        Else
            g_bStopRequest = True
            cmdPrintLogUpdate.Enabled = False
            cmdPrintLogUpdate.Text = "Stop Request ..."
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()
            lblPrintLogStopRemind.Visible = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Checks the print-log inputs only when logging is enabled, then pushes the fields to the
    ''' selected devices and saves them to the settings file.
    ''' </summary>
    Private Sub StartConfigPrintLog()
        Dim szPrintSyslogServerIP As String
        Dim szTgtSipPhoneIp() As String
        Dim k As Integer = 0
        Dim bPrintLogParamVailed As Boolean = True
        g_bStopRequest = False
        If chkPrintLogEnable.Checked = True Then
            If Not txtPrintModulesMask.Text = "" Then
                ' The mask must be exactly four characters; the KeyPress filter already limits
                ' them to 0-9 and A-F.
                If txtPrintModulesMask.Text.Length = 4 Then
                    If Not txtSyslogServerIP.Text = "" Then
                        ' Spaces are removed before the format check, and a valid address is
                        ' written back so the text stored and sent below has no spaces.
                        szPrintSyslogServerIP = txtSyslogServerIP.Text.Replace(" ", "")
                        If IpFormatCheck(szPrintSyslogServerIP) = False Then
                            bPrintLogParamVailed = False
                            MsgBox("Please enter the valid server IP.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        Else
                            txtSyslogServerIP.Text = szPrintSyslogServerIP
                        End If
                    Else
                        bPrintLogParamVailed = False
                        MsgBox("Please enter the server IP.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    End If
                Else
                    bPrintLogParamVailed = False
                    MsgBox("Please enter the valid modules mask value.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                bPrintLogParamVailed = False
                MsgBox("Please enter the modules mask value.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If
        End If

        ' Device selection is checked only when every input check passed; a failed input check has
        ' already shown its message.
        If bPrintLogParamVailed = True Then
            If dgvSipPhone.Rows.Count > 0 Then
                If dgvSipPhone.SelectedRows.Count > 0 Then
                    If CheckIPAddressExist() Then
                        ButtonEnable(False, eButtonEnableCmd.cmdPrintLogUpdate)
                        ReDim szTgtSipPhoneIp(dgvSipPhone.SelectedRows.Count - 1)
                        k = dgvSipPhone.SelectedRows.Count - 1
                        For Each row In dgvSipPhone.SelectedRows
                            szTgtSipPhoneIp(k) = row.Cells(ESipPhoneStatus.IPAddress).Value
                            k = k - 1
                        Next
                        ' The shared dictionary is cleared before filling so fields from an
                        ' earlier push are not sent again.
                        g_dictPrintLogFieldToParams.Clear()
                        If chkPrintLogEnable.Checked = True Then
                            g_dictPrintLogFieldToParams.Add("print_enable", "1")
                            ' The level is sent as the selected item's index, and the mask gets a
                            ' "0x" prefix, so "00FF" is sent as "0x00FF".
                            g_dictPrintLogFieldToParams.Add("print_level", cboPrintLevel.SelectedIndex)
                            g_dictPrintLogFieldToParams.Add("print_to", "3")
                            g_dictPrintLogFieldToParams.Add("print_mask", "0x" & txtPrintModulesMask.Text)
                            g_dictPrintLogFieldToParams.Add("syslog_server_ip", txtSyslogServerIP.Text)
                        Else
                            ' When logging is disabled only print_enable "0" is sent, but the
                            ' level, mask and server fields below are still saved from the current
                            ' controls.
                            g_dictPrintLogFieldToParams.Add("print_enable", "0")
                        End If

                        ' The saved enable value comes from g_bPrintLogEnable, which the checkbox
                        ' handler and PrintLogSettingInit keep equal to the box.
                        If g_bPrintLogEnable Then
                            SaveFileSetting(g_szShpToolFilePath, "PrintLogEnable", 1)
                        Else
                            SaveFileSetting(g_szShpToolFilePath, "PrintLogEnable", 0)
                        End If
                        SaveFileSetting(g_szShpToolFilePath, "PrintLogLevel", cboPrintLevel.SelectedIndex.ToString)
                        SaveFileSetting(g_szShpToolFilePath, "PrintLogModulesMask", txtPrintModulesMask.Text)
                        SaveFileSetting(g_szShpToolFilePath, "PrintSyslogServer", txtSyslogServerIP.Text)

                        ' Settings are written before the push starts, so the file holds the new
                        ' values even if the push is later stopped.
                        g_oCfgThread.ConfigPrintLogInDevice(szTgtSipPhoneIp)
                    Else
                        MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    End If
                Else
                    MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Accepts Backspace, digits and upper-case A-F. Codes above 64 pass only from 65 to 70, so
    ''' lower-case 'a' (97) is rejected, and codes at or below 64 pass only from 48 to 57.
    ''' </summary>
    Private Sub txtPrintModulesMask_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrintModulesMask.KeyPress
        If (Asc(e.KeyChar) <> 8) Then
            If Asc(e.KeyChar) > 64 Then
                If Asc(e.KeyChar) < 65 Or Asc(e.KeyChar) > 70 Then
                    e.Handled = True
                End If
            Else
                If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables the TFTP server address controls only while capture is ticked.
    ''' </summary>
    Private Sub chkPcapEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPcapEnable.CheckedChanged
        If chkPcapEnable.Checked = True Then
            EnablePcapMMI(True)
        Else
            EnablePcapMMI(False)
        End If
    End Sub

    Private Sub EnablePcapMMI(ByVal bEnabled As Boolean)
        txtPcapTftpServerIP.Enabled = bEnabled
        lblPcapTftpServerIP.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Fills the capture controls from four settings-file fields, with the same failure handling as
    ''' the print-log init: a bad read shows a message and changes nothing.
    ''' </summary>
    Private Sub PcapSettingInit()
        Dim szPcapEnable As String
        Dim szPcapTftpServerIP As String
        Dim szPcapPcktsInclude As String
        Dim szPcapStart As String
        Dim szFieldList(3) As String
        Dim rtnVal As Integer
        Dim szResult() As String = Nothing
        szFieldList(0) = "PcapEnable"
        szFieldList(1) = "PcapTftpServerIP"
        szFieldList(2) = "PcapPacketsInclude"
        szFieldList(3) = "PcapStart"
        rtnVal = ReadSHPToolIniFile(g_szShpToolFilePath, szFieldList, szResult)
        If rtnVal = 0 Then
            If szResult.Length = 4 Then
                szPcapEnable = szResult(0)
                szPcapTftpServerIP = szResult(1)
                szPcapPcktsInclude = szResult(2)
                szPcapStart = szResult(3)
            Else
                MsgBox("Error: Fail to get settings from 'SHPTool.txt' file to initialize an application.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        Else
            MsgBox("Error: Fail to get settings from 'SHPTool.txt' file.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        ' Only a stored "1" ticks capture or packet inclusion; any other value, empty included,
        ' leaves the box clear.
        If szPcapEnable = "1" Then
            chkPcapEnable.Checked = True
            EnablePcapMMI(True)
        Else
            chkPcapEnable.Checked = False
            EnablePcapMMI(False)
        End If
        ' The address box takes the stored address, and stays empty when none is stored.
        If Not szPcapTftpServerIP = "" Then
            txtPcapTftpServerIP.Text = szPcapTftpServerIP
        Else
            txtPcapTftpServerIP.Text = ""
        End If
        If szPcapPcktsInclude = "1" Then
            chkPcapPacketsInclude.Checked = True
        Else
            chkPcapPacketsInclude.Checked = False
        End If
        ' An empty stored start value is treated as start; any other value than "1" or empty
        ' selects stop.
        If szPcapStart = "1" Or szPcapStart = "" Then
            optPcapStart.Checked = True
        Else
            optPcapStop.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Caption "Update" starts the capture push in ConfigPcapSettings mode, and any other caption
    ''' sends a stop request, as with the print-log button.
    ''' </summary>
    Private Sub cmdPcapUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPcapUpdate.Click
        If cmdPcapUpdate.Text = "Update" Then
            g_iToolRunTimeStatus = RunTimeMode.ConfigPcapSettings
            StartConfigPcap()
        Else
            g_bStopRequest = True
            cmdPcapUpdate.Enabled = False
            cmdPcapUpdate.Text = "Stop Request ..."
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()
            lblPrintLogStopRemind.Visible = True
            Exit Sub
        End If
    End Sub
End Class
