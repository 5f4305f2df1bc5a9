Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.IO
Imports CynoRel.clsSharedFunc_vb
Partial Public Class frmMain
    Inherits Form
    'Ls series password change function
    ' w/ Enable LS series password checkbox ready event

    Private Sub chkEnableLsSeriesPwdChange_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesPwdChange.EnabledChanged
        'Enable LS series password change
        If chkEnableLsSeriesPwdChange.Enabled Then 'This program will trigger when Ls series password change option is enabled.
            ' The three password boxes are unlocked only when the checkbox is both enabled and
            ' checked. Any other combination locks all three.
            If chkEnableLsSeriesPwdChange.Checked Then 'This program will trigger when Enable Ls series password change option is checked.
                'Enable result textbox for Ls series password change
                txtLsSeriesOldPwd.Enabled = True
                txtLsSeriesOldPwd.ReadOnly = False
                'Enable result textbox for Ls series password change
                txtLsSeriesNewPwd.Enabled = True
                txtLsSeriesNewPwd.ReadOnly = False
                'Enable result textbox for Ls series password change
                txtLsSeriesConfirmPwd.Enabled = True
                txtLsSeriesConfirmPwd.ReadOnly = False
            Else
                'Disable result textbox for Ls series password change
                txtLsSeriesOldPwd.Enabled = False
                txtLsSeriesOldPwd.ReadOnly = True
                'Disable result textbox for Ls series password change
                txtLsSeriesNewPwd.Enabled = False
                txtLsSeriesNewPwd.ReadOnly = True
                'Disable result textbox for Ls series password change
                txtLsSeriesConfirmPwd.Enabled = False
                txtLsSeriesConfirmPwd.ReadOnly = True
            End If
        Else 'This program will trigger when Ls series password change option is disabled.
            'Disable result textbox for Ls series password change
            txtLsSeriesOldPwd.Enabled = False
            txtLsSeriesOldPwd.ReadOnly = True
            'Disable result textbox for Ls series password change
            txtLsSeriesNewPwd.Enabled = False
            txtLsSeriesNewPwd.ReadOnly = True
            'Disable result textbox for Ls series password change
            txtLsSeriesConfirmPwd.Enabled = False
            txtLsSeriesConfirmPwd.ReadOnly = True
        End If
    End Sub
    'End of enable LS series password checkbox ready event


    'CTM series / CL series firmware update function
    ' w/ Load CTM series & CL series firmware file button
    ' w/ Enable CTM series / CL series firmware update checkbox
    ' w/ Enable CTM series / CL series firmware update checkbox ready event
    ' w/ Enable CTM series / CL series firmware update checkbox value change event

    Private Sub chkEnableCtmClSeriesFirmwareUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableCtmClSeriesFirmwareUpdate.CheckedChanged
        ' Both Enabled and ReadOnly are switched, so a locked path box can be neither focused nor
        ' edited.
        If chkEnableCtmClSeriesFirmwareUpdate.Checked Then 'This program will trigger when CTM series / CL series firmware update option is checked.
            txtLoadCtmClSeriesFirmwareFilePath.Enabled = True
            txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = False
            cmdLoadCtmClSeriesFirmwareFile.Enabled = True
        Else 'This program will trigger when CTM series / CL series firmware update option is unchecked.
            txtLoadCtmClSeriesFirmwareFilePath.Enabled = False
            txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True
            cmdLoadCtmClSeriesFirmwareFile.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enabled and Checked are tracked separately. A disabled checkbox always locks its path box
    ''' and browse button, but keeps its checked state. Re-enabling restores the fields from that
    ''' state.
    ''' </summary>
    Private Sub chkEnableCtmClSeriesFirmwareUpdate_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableCtmClSeriesFirmwareUpdate.EnabledChanged
        'Enable CTM series / CL series firmware update
        If chkEnableCtmClSeriesFirmwareUpdate.Enabled Then 'This program will trigger when CTM series / CL series firmware update option is enabled.
            ' This branch repeats the CheckedChanged rule, so enabling the checkbox gives the same
            ' field state as toggling it.
            If chkEnableCtmClSeriesFirmwareUpdate.Checked Then 'This program will trigger when Enable CTM series / CL series firmware update option is checked.
                'Enable result textbox for CTM series / CL series firmware file
                txtLoadCtmClSeriesFirmwareFilePath.Enabled = True
                txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = False
                'Enable result select CTM series / CL series firmware file
                cmdLoadCtmClSeriesFirmwareFile.Enabled = True
            Else 'This program will trigger when Enable CTM series / CL series firmware update option isn't checked.
                'Disable result textbox for CTM series / CL series firmware file
                txtLoadCtmClSeriesFirmwareFilePath.Enabled = False
                txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True
                'Disable result select CTM series / CL series firmware file
                cmdLoadCtmClSeriesFirmwareFile.Enabled = False
            End If
        Else 'This program will trigger when CTM series / CL series firmware update option is disabled.
            'Disable result textbox for CTM series / CL series firmware file
            txtLoadCtmClSeriesFirmwareFilePath.Enabled = False
            txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True
            'Disable result select CTM series / CL series firmware file
            cmdLoadCtmClSeriesFirmwareFile.Enabled = False
        End If
    End Sub
    'End of CTM series / CL series firmware update checkbox ready event

    'End of CTM series / CL series firmware file function


    'LS series base firmware update function
    ' w/ Enable LS series base firmware update checkbox
    ' w/ Load LS series base firmware file button

    Private Sub chkEnableLsSeriesFirmwareUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesFirmwareUpdate.CheckedChanged
        ' Checking the box unlocks the path box and browse button. Unchecking locks both, and the
        ' typed path is kept.
        If chkEnableLsSeriesFirmwareUpdate.Checked Then 'This program will trigger when LS series base firmware update option is checked.
            txtLoadLsSeriesFirmwareFilePath.Enabled = True
            txtLoadLsSeriesFirmwareFilePath.ReadOnly = False
            cmdLoadLsSeriesFirmwareFile.Enabled = True
        Else 'This program will trigger when LS series base firmware update option is unchecked.
            txtLoadLsSeriesFirmwareFilePath.Enabled = False
            txtLoadLsSeriesFirmwareFilePath.ReadOnly = True
            cmdLoadLsSeriesFirmwareFile.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This follows the same Enabled and Checked rule as the CTM/CL handler above.
    ''' </summary>
    Private Sub chkEnableLsSeriesFirmwareUpdate_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesFirmwareUpdate.EnabledChanged
        'Enable LS series base firmware update
        If chkEnableLsSeriesFirmwareUpdate.Enabled Then 'This program will trigger when LS series base firmware update option is enabled.
            If chkEnableLsSeriesFirmwareUpdate.Checked Then 'This program will trigger when Enable LS series base firmware update option is checked.
                'Enable result textbox for LS series base firmware file
                txtLoadLsSeriesFirmwareFilePath.Enabled = True
                txtLoadLsSeriesFirmwareFilePath.ReadOnly = False
                'Enable result select LS series base firmware file
                cmdLoadLsSeriesFirmwareFile.Enabled = True
            Else 'This program will trigger when Enable LS series base firmware update option isn't checked.
                'Disable result textbox for LS series base firmware file
                txtLoadLsSeriesFirmwareFilePath.Enabled = False
                txtLoadLsSeriesFirmwareFilePath.ReadOnly = True
                'Disable result select LS series base firmware file
                cmdLoadLsSeriesFirmwareFile.Enabled = False
            End If
        Else 'This program will trigger when LS series base firmware update option is disabled.
            'Disable result textbox for LS series base firmware file
            txtLoadLsSeriesFirmwareFilePath.Enabled = False
            txtLoadLsSeriesFirmwareFilePath.ReadOnly = True
            'Disable result select LS series firmware file
            cmdLoadLsSeriesFirmwareFile.Enabled = False
        End If
    End Sub

    'End of LS series firmware update checkbox ready event


    'LS series handset firmware update function
    ' w/ Enable LS series handset firmware update checkbox
    ' w/ Load LS handset series firmware file button

    Private Sub chkEnableLsSeriesHsFirmwareUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesHsFirmwareUpdate.CheckedChanged
        If chkEnableLsSeriesHsFirmwareUpdate.Checked Then 'This program will trigger when LS series handset firmware update option is checked.
            txtLoadLsSeriesHsFirmwareFilePath.Enabled = True
            txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = False
            cmdLoadLsSeriesHsFirmwareFile.Enabled = True
        Else 'This program will trigger when LS series handset firmware update option is unchecked.
            txtLoadLsSeriesHsFirmwareFilePath.Enabled = False
            txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = True
            cmdLoadLsSeriesHsFirmwareFile.Enabled = False
        End If
    End Sub
    'End of LS series handset firmware update checkbox ready event


    'LS series deskset firmware update function
    ' w/ Enable LS series deskset firmware update checkbox
    ' w/ Load LS series deskset firmware file button

    Private Sub chkEnableLsSeriesDskFirmwareUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesDskFirmwareUpdate.CheckedChanged
        If chkEnableLsSeriesDskFirmwareUpdate.Checked Then 'This program will trigger when LS series deskset firmware update option is checked.
            txtLoadLsSeriesDskFirmwareFilePath.Enabled = True
            txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = False
            cmdLoadLsSeriesDskFirmwareFile.Enabled = True
        Else 'This program will trigger when LS series deskset firmware update option is unchecked.
            txtLoadLsSeriesDskFirmwareFilePath.Enabled = False
            txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = True
            cmdLoadLsSeriesDskFirmwareFile.Enabled = False
        End If
    End Sub
    'End of LS series deskset firmware update checkbox ready event


    'LS series MOH update function
    ' w/ Enable remote MOH checkbox
    ' w/ Load remote MOH file button
    Private Sub chkEnableLsSeriesRemoteMOH_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesRemoteMOH.CheckedChanged
        ' This is the same lock rule as the firmware checkboxes, written directly from Checked.
        txtLoadLsSeriesRemoteMOH.Enabled = chkEnableLsSeriesRemoteMOH.Checked
        txtLoadLsSeriesRemoteMOH.ReadOnly = Not chkEnableLsSeriesRemoteMOH.Checked
        cmdLoadLsSeriesRemoteMOH.Enabled = chkEnableLsSeriesRemoteMOH.Checked
    End Sub

    ''' <summary>
    ''' This follows the same Enabled and Checked rule for the handset firmware fields.
    ''' </summary>
    Private Sub chkEnableLsSeriesHsFirmwareUpdate_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesHsFirmwareUpdate.EnabledChanged
        'Enable LS series handset firmware update
        If chkEnableLsSeriesHsFirmwareUpdate.Enabled Then 'This program will trigger when LS series handset firmware update option is enabled.
            If chkEnableLsSeriesHsFirmwareUpdate.Checked Then 'This program will trigger when Enable LS series handset firmware update option is checked.
                'Enable result textbox for LS series handset firmware file
                txtLoadLsSeriesHsFirmwareFilePath.Enabled = True
                txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = False
                'Enable result select LS series handset firmware file
                cmdLoadLsSeriesHsFirmwareFile.Enabled = True
            Else 'This program will trigger when Enable LS series handset firmware update option isn't checked.
                'Disable result textbox for LS series handset firmware file
                txtLoadLsSeriesHsFirmwareFilePath.Enabled = False
                txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = True
                'Disable result select LS series handset firmware file
                cmdLoadLsSeriesHsFirmwareFile.Enabled = False
            End If
        Else 'This program will trigger when LS series handset firmware update option is disabled.
            'Disable result textbox for LS series handset firmware file
            txtLoadLsSeriesHsFirmwareFilePath.Enabled = False
            txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = True
            'Disable result select LS series handset firmware file
            cmdLoadLsSeriesHsFirmwareFile.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This follows the same Enabled and Checked rule for the deskset firmware fields.
    ''' </summary>
    Private Sub chkEnableLsSeriesDskFirmwareUpdate_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableLsSeriesDskFirmwareUpdate.EnabledChanged
        'Enable LS series deskset firmware update
        If chkEnableLsSeriesDskFirmwareUpdate.Enabled Then 'This program will trigger when LS series deskset firmware update option is enabled.
            If chkEnableLsSeriesDskFirmwareUpdate.Checked Then 'This program will trigger when Enable LS series deskset firmware update option is checked.
                'Enable result textbox for LS series deskset firmware file
                txtLoadLsSeriesDskFirmwareFilePath.Enabled = True
                txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = False
                'Enable result select LS series deskset firmware file
                cmdLoadLsSeriesDskFirmwareFile.Enabled = True
            Else 'This program will trigger when Enable LS series deskset firmware update option isn't checked.
                'Disable result textbox for LS series deskset firmware file
                txtLoadLsSeriesDskFirmwareFilePath.Enabled = False
                txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = True
                'Disable result select LS series deskset firmware file
                cmdLoadLsSeriesDskFirmwareFile.Enabled = False
            End If
        Else 'This program will trigger when LS series deskset firmware update option is disabled.
            'Disable result textbox for LS series deskset firmware file
            txtLoadLsSeriesDskFirmwareFilePath.Enabled = False
            txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = True
            'Disable result select LS series deskset firmware file
            cmdLoadLsSeriesDskFirmwareFile.Enabled = False
        End If
    End Sub

    Private Sub cmdLoadFirmware_Click(sender As Object, e As EventArgs) Handles cmdLoadFirmware.Click
        ' OrElse short-circuits, so the password dialog appears only while the LS admin password
        ' is still empty. A Cancel there blocks both starting an update and stopping one. Any
        ' other dialog result lets the click through.
        If g_szLoginLSSeriesAdminPwd <> "" OrElse g_frmEnterModelsLoginPwd.ShowDialog() <> DialogResult.Cancel Then
            ' The button caption is the run state. "Update" means idle and starts a run. Any other
            ' caption means a run is active, so the click becomes a stop request.
            If cmdLoadFirmware.Text = "Update" Then
                ' The run status is set here. This method does not set it back on any exit path.
                g_iToolRunTimeStatus = RunTimeMode.UpdateFirmware
                StartLoadFirmware()
            Else
                ' The stop flag is raised first, before any of the UI changes below.
                g_bStopRequest = True
                ' The button is disabled so a second stop cannot be requested while the first is
                ' pending.
                cmdLoadFirmware.Enabled = False
                cmdLoadFirmware.Text = "Stop"
                objStripStatusLabel.Text = "Stop request ... please wait"
                ChangeStopRequestState()
                lblFirmwareStopRemind.Visible = True
            End If
        End If
    End Sub
    Private Sub StartLoadFirmware()
        Dim edgvrSelectRow As DataGridViewRow
        Dim i As Integer = 0
        Dim szDeviceIpArray() As String, szError As String = ""
        ' The flag is lowered at the start of every attempt. This means a stop raised during an
        ' earlier run is not still set when this one begins, even if validation below exits early.
        g_bStopRequest = False
        ' With no option checked, this returns silently with no message and no device contacted.
        If chkEnableCtmClSeriesFirmwareUpdate.Checked = False And chkEnableLsSeriesFirmwareUpdate.Checked = False And chkEnableLsSeriesHsFirmwareUpdate.Checked = False And chkEnableLsSeriesDskFirmwareUpdate.Checked = False And chkEnableLsSeriesRemoteMOH.Checked = False Then
            Exit Sub
        End If
        ' The trimmed paths are copied into the globals before any check. If a later check fails,
        ' the globals still hold these values.
        g_szCtmClSeriesFirmwareFilePath = txtLoadCtmClSeriesFirmwareFilePath.Text.Trim
        g_szLsSeriesFirmwareFilePath = txtLoadLsSeriesFirmwareFilePath.Text.Trim
        g_szLsSeriesHsFirmwareFilePath = txtLoadLsSeriesHsFirmwareFilePath.Text.Trim
        g_szLsSeriesDskFirmwareFilePath = txtLoadLsSeriesDskFirmwareFilePath.Text.Trim
        g_szLsSeriesRemoteMohFilePath = txtLoadLsSeriesRemoteMOH.Text.Trim
        ' All empty-path checks run before any format or existence check. Only the first failure
        ' is reported, and then the method exits.
        If chkEnableCtmClSeriesFirmwareUpdate.Checked And g_szCtmClSeriesFirmwareFilePath = "" Then
            MsgBox("Please enter target CTM and CL series firmware file path.", , g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableLsSeriesFirmwareUpdate.Checked And g_szLsSeriesFirmwareFilePath = "" Then
            MsgBox("Please enter target LS series base firmware file path", , g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableLsSeriesHsFirmwareUpdate.Checked And g_szLsSeriesHsFirmwareFilePath = "" Then
            MsgBox("Please enter target LS series handset firmware file path", , g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableLsSeriesDskFirmwareUpdate.Checked And g_szLsSeriesDskFirmwareFilePath = "" Then
            MsgBox("Please enter target LS series deskset firmware / color handset firmware file path", , g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableLsSeriesRemoteMOH.Checked And g_szLsSeriesRemoteMohFilePath = "" Then
            MsgBox("Please enter target LS series MOH file path", , g_szMsgBoxTitle)
            Exit Sub
        End If
        If chkEnableCtmClSeriesFirmwareUpdate.Checked Then
            ' szError is filled by CheckFileFormat and shown as the whole message.
            If Not CheckFileFormat(g_szCtmClSeriesFirmwareFilePath, ModelSeries.CTM_CL_Series, szError) Then
                MsgBox(szError, , g_szMsgBoxTitle)
                Exit Sub
            End If
            If Not CheckFileExist(g_szCtmClSeriesFirmwareFilePath) Then
                MsgBox("'" & g_szCtmClSeriesFirmwareFilePath & "'" & vbCrLf & "File not found.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If
        If chkEnableLsSeriesFirmwareUpdate.Checked Then
            If Not CheckFileFormat(g_szLsSeriesFirmwareFilePath, ModelSeries.LS_Series, szError) Then
                MsgBox(szError, , g_szMsgBoxTitle)
                Exit Sub
            End If
            If Not CheckFileExist(g_szLsSeriesFirmwareFilePath) Then
                MsgBox("'" & g_szLsSeriesFirmwareFilePath & "'" & vbCrLf & "File not found.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If
        If chkEnableLsSeriesHsFirmwareUpdate.Checked Then
            ' Handset firmware is checked against the LS series format, the same as base firmware.
            If Not CheckFileFormat(g_szLsSeriesHsFirmwareFilePath, ModelSeries.LS_Series, szError) Then
                MsgBox(szError, , g_szMsgBoxTitle)
                Exit Sub
            End If
            If Not CheckFileExist(g_szLsSeriesHsFirmwareFilePath) Then
                MsgBox("'" & g_szLsSeriesHsFirmwareFilePath & "'" & vbCrLf & "File not found.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If
        If chkEnableLsSeriesDskFirmwareUpdate.Checked Then
            ' Deskset firmware is also checked against the LS series format.
            If Not CheckFileFormat(g_szLsSeriesDskFirmwareFilePath, ModelSeries.LS_Series, szError) Then
                MsgBox(szError, , g_szMsgBoxTitle)
                Exit Sub
            End If
            If Not CheckFileExist(g_szLsSeriesDskFirmwareFilePath) Then
                MsgBox("'" & g_szLsSeriesDskFirmwareFilePath & "'" & vbCrLf & "File not found.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If
        ' The MOH file gets only an existence check, not a format check.
        If chkEnableLsSeriesRemoteMOH.Checked Then
            If Not CheckFileExist(g_szLsSeriesRemoteMohFilePath) Then
                MsgBox("'" & g_szLsSeriesRemoteMohFilePath & "'" & vbCrLf & "File not found.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If
        ' An empty grid gives the same message as a grid with no selection.
        If dgvSipPhone.Rows.Count > 0 Then
            If dgvSipPhone.SelectedRows.Count = 0 Then
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            End If
            ' All selected devices must pass this before any are sent work. One failing row blocks
            ' the whole batch.
            If CheckIPAddressExist() = False Then
                MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", , g_szMsgBoxTitle)
                Exit Sub
            End If
            ' The array is filled from its last index down, so the first row in SelectedRows lands
            ' last. For example, 3 selected rows fill indexes 2, 1, 0 in that order.
            ReDim szDeviceIpArray(dgvSipPhone.SelectedRows.Count - 1)
            i = dgvSipPhone.SelectedRows.Count - 1
            For Each edgvrSelectRow In dgvSipPhone.SelectedRows
                ' Column 4 holds the device IP. The double-click handler reads the same column as
                ' its key into g_dictSipPhone.
                szDeviceIpArray(i) = CStr(edgvrSelectRow.Cells(4).Value)
                i = i - 1
            Next
            ' This is called before the work is handed off, so it runs before FirmwareDLThread
            ' starts.
            ButtonEnable(False, 3)
            g_oFirmwareThread.FirmwareDLThread(szDeviceIpArray)
        Else
            MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If
    End Sub

    Private Sub cmdLoadCfgFolder_Click(sender As Object, e As EventArgs) Handles cmdLoadCfgFolder.Click
        objLoadCfgFolderDialog.Description = "Select the cfg folder:"
        ' The browser is rooted at the desktop each time. Unlike the file pickers, it does not
        ' reuse the last folder.
        objLoadCfgFolderDialog.RootFolder = Environment.SpecialFolder.Desktop
        If objLoadCfgFolderDialog.ShowDialog = DialogResult.OK Then
            txtLoadCfgFolderPath.Text = objLoadCfgFolderDialog.SelectedPath
        End If
    End Sub

    Private Sub cmdLoadCfgFile_Click(sender As Object, e As EventArgs) Handles cmdLoadCfgFile.Click
        ' g_szOpenFileDialogPath is shared by every picker, so each dialog opens in the folder of
        ' the last file picked in any of them.
        objOpenCfgFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenCfgFileDialog.Title = "Select a master file"
        objOpenCfgFileDialog.Filter = "Excel (*.xlsx)|*.xlsx"
        ' RestoreDirectory returns the process working directory to its prior value after the
        ' dialog closes.
        objOpenCfgFileDialog.RestoreDirectory = True
        If objOpenCfgFileDialog.ShowDialog = DialogResult.OK Then
            txtLoadCfgFilePath.Text = objOpenCfgFileDialog.FileName
            ' Only the folder is remembered, not the file name.
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenCfgFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadSingleCfgFile_Click(sender As Object, e As EventArgs) Handles cmdLoadSingleCfgFile.Click
        objLoadSingleCfgFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objLoadSingleCfgFileDialog.Title = "Select a cfg file"
        objLoadSingleCfgFileDialog.Filter = "Config File (*.cfg)|*.cfg"
        objLoadSingleCfgFileDialog.RestoreDirectory = True
        If objLoadSingleCfgFileDialog.ShowDialog = DialogResult.OK Then
            txtLoadSingleCfgFilePath.Text = objLoadSingleCfgFileDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objLoadSingleCfgFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadLsSeriesSingleCfgFile_Click(sender As Object, e As EventArgs) Handles cmdLoadLsSeriesSingleCfgFile.Click
        objLoadSingleCfgFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objLoadSingleCfgFileDialog.Title = "Select a cfg file"
        objLoadSingleCfgFileDialog.Filter = "Config File (*.cfg)|*.cfg"
        objLoadSingleCfgFileDialog.RestoreDirectory = True
        If objLoadSingleCfgFileDialog.ShowDialog = DialogResult.OK Then
            txtLoadLsSeriesSingleCfgFilePath.Text = objLoadSingleCfgFileDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objLoadSingleCfgFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdImportLsSeriesSingleCfgFile_Click(sender As Object, e As EventArgs) Handles cmdImportLsSeriesSingleCfgFile.Click
        objLoadSingleCfgFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objLoadSingleCfgFileDialog.Title = "Select a cfg file"
        objLoadSingleCfgFileDialog.Filter = "Config File (*.cfg)|*.cfg"
        objLoadSingleCfgFileDialog.RestoreDirectory = True
        If objLoadSingleCfgFileDialog.ShowDialog = DialogResult.OK Then
            txtImportLsSeriesSingleCfgFilePath.Text = objLoadSingleCfgFileDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objLoadSingleCfgFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadCtmClSeriesFirmwareFile_Click(sender As Object, e As EventArgs) Handles cmdLoadCtmClSeriesFirmwareFile.Click
        objOpenFirmwareDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFirmwareDialog.Title = "Select a firmware file"
        ' CTM/CL firmware is not limited by extension here. Its format is checked by
        ' CheckFileFormat when the update starts.
        objOpenFirmwareDialog.Filter = "All (*.*)|*.*"
        objOpenFirmwareDialog.RestoreDirectory = True
        If objOpenFirmwareDialog.ShowDialog = DialogResult.OK Then
            txtLoadCtmClSeriesFirmwareFilePath.Text = objOpenFirmwareDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenFirmwareDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadLsSeriesFirmwareFile_Click(sender As Object, e As EventArgs) Handles cmdLoadLsSeriesFirmwareFile.Click
        objOpenFirmwareDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFirmwareDialog.Title = "Select a firmware file"
        ' LS series firmware pickers offer .img files.
        objOpenFirmwareDialog.Filter = "Image (*.img)|*.img"
        objOpenFirmwareDialog.RestoreDirectory = True
        If objOpenFirmwareDialog.ShowDialog = DialogResult.OK Then
            txtLoadLsSeriesFirmwareFilePath.Text = objOpenFirmwareDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenFirmwareDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadLsSeriesHsFirmwareFile_Click(sender As Object, e As EventArgs) Handles cmdLoadLsSeriesHsFirmwareFile.Click
        objOpenFirmwareDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFirmwareDialog.Title = "Select a firmware file"
        objOpenFirmwareDialog.Filter = "Image (*.img)|*.img"
        objOpenFirmwareDialog.RestoreDirectory = True
        If objOpenFirmwareDialog.ShowDialog = DialogResult.OK Then
            txtLoadLsSeriesHsFirmwareFilePath.Text = objOpenFirmwareDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenFirmwareDialog.FileName)
        End If
    End Sub

    Private Sub cmdLoadLsSeriesDskFirmwareFile_Click(sender As Object, e As EventArgs) Handles cmdLoadLsSeriesDskFirmwareFile.Click
        objOpenFirmwareDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFirmwareDialog.Title = "Select a firmware file"
        objOpenFirmwareDialog.Filter = "Image (*.img)|*.img"
        objOpenFirmwareDialog.RestoreDirectory = True
        If objOpenFirmwareDialog.ShowDialog = DialogResult.OK Then
            txtLoadLsSeriesDskFirmwareFilePath.Text = objOpenFirmwareDialog.FileName
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenFirmwareDialog.FileName)
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub ConfigFileGeneratorOption66ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigFileGeneratorOption66ToolStripMenuItem.Click
        ' ShowDialog is modal, so the reset to SELECT_FUNCTION runs only after the generator
        ' window closes.
        g_iToolRunTimeStatus = RunTimeMode.CfgFileGenerate
        frmConfigGenerate.ShowDialog()
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub

    Private Sub NewMasterFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewMasterFileToolStripMenuItem.Click
        ' This generator does not change g_iToolRunTimeStatus.
        frmMasterFileGenerate.ShowDialog()
    End Sub

    Private Sub UserSettingsExcelGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserSettingsExcelGeneratorToolStripMenuItem.Click
        g_iToolRunTimeStatus = RunTimeMode.UserSettingExcelGenerate
        frmUserSettingGenerator.ShowDialog()
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub
    Private Sub ConfigFileGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigFileGeneratorToolStripMenuItem.Click
        g_iToolRunTimeStatus = RunTimeMode.CfgFileGenerate
        frmConfigExportAndGenerate.ShowDialog()
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub

    Private Sub HandsetConfigFileGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HandsetConfigFileGeneratorToolStripMenuItem.Click
        g_iToolRunTimeStatus = RunTimeMode.HsConfigFileGenerate
        frmHsConfigFileGenerate.ShowDialog()
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub

    Private Sub SyslogServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SyslogServerToolStripMenuItem.Click
        ' The server is expected beside this program's executable, built by plain string
        ' concatenation with a backslash.
        Dim szExeName As String = Application.StartupPath + "\CynorelSyslogServer.exe"
        Dim oProcess As Process
        Try
            ' A missing executable gives the install message. Any exception raised while starting
            ' it is shown in a message box.
            If File.Exists(szExeName) Then
                oProcess = New Process()
                oProcess.StartInfo.FileName = szExeName
                oProcess.Start()
            Else
                MsgBox("Please install CynoRel Syslog Server.", , g_szMsgBoxTitle)
            End If
        Catch ex As Exception
            MsgBox("Unable to start CynoRel Syslog Server." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End Try
    End Sub

    Private Sub dgvShowIpRange_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvShowIpRange.KeyDown
        ' Marking Delete and Enter as handled stops the grid's own handling of those keys.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Enter Then
            e.Handled = True
        End If
        If e.KeyCode = Keys.Escape Then
            dgvShowIpRange.ClearSelection()
        End If
    End Sub

    Private Sub dgvShowIpRange_MouseUp(sender As Object, e As MouseEventArgs) Handles dgvShowIpRange.MouseUp
        ' HitTest gives a negative RowIndex for clicks on headers or the empty area below the
        ' rows. Clicking there clears the selection.
        If dgvShowIpRange.HitTest(e.X, e.Y).RowIndex < 0 Then
            dgvShowIpRange.ClearSelection()
        End If
    End Sub

    Private Sub dgvSipPhone_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvSipPhone.KeyDown
        ' Delete and Enter are suppressed here as in the IP range grid. Escape clears the
        ' selection.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Enter Then
            e.Handled = True
        End If
        If e.KeyCode = Keys.Escape Then
            dgvSipPhone.ClearSelection()
        End If
    End Sub

    Private Sub dgvSipPhone_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSipPhone.CellDoubleClick
        Dim szSipPhoneIp As String
        Dim oSipPhone As clsSipPhone
        oSipPhone = Nothing
        ' RowIndex is -1 for a header double-click, which is ignored.
        If e.RowIndex <> -1 Then
            If dgvSipPhone.Rows.Count > 0 Then
                ' This acts only when the double-clicked row is itself selected and it is the only
                ' selected row. Multi-row selections are ignored.
                If dgvSipPhone.CurrentRow.Selected Then
                    If dgvSipPhone.SelectedRows.Count <> 1 Then
                        Exit Sub
                    End If
                    szSipPhoneIp = dgvSipPhone.Item(4, dgvSipPhone.CurrentRow.Index).Value.ToString()
                    ' The IP string is the key into g_dictSipPhone. A row whose IP is not in the
                    ' dictionary leaves oSipPhone as Nothing and leads to the refresh message.
                    If g_dictSipPhone.ContainsKey(szSipPhoneIp) Then
                        oSipPhone = g_dictSipPhone.Item(szSipPhoneIp)
                    End If
                    ' And evaluates both sides. Both an empty IP and a missing dictionary entry
                    ' end in the same message.
                    If szSipPhoneIp <> "" And Not oSipPhone Is Nothing Then
                        ' The web portal opens only if a password is already stored for the
                        ' phone's series or the prompt was not cancelled.
                        If checkAndReEnterDevicePwd(oSipPhone) <> Windows.Forms.DialogResult.Cancel Then
                            ShowSipPhoneWebPortal(szSipPhoneIp, oSipPhone)
                        End If
                    Else
                        MsgBox("Please refresh all devices", , g_szMsgBoxTitle)
                    End If
                End If
            End If
        End If
    End Sub

    Private Function checkAndReEnterDevicePwd(oSipPhone As clsSipPhone) As DialogResult
        Dim bDialogShow As Boolean = False
        ' Only the CTM/CL series uses the CTM/CL password. Every other series value falls to the
        ' LS password.
        If oSipPhone.m_eModelSeries = ModelSeries.CTM_CL_Series Then
            If g_szLoginCtmClSeriesAdminPwd = "" Then
                bDialogShow = True
            End If
        Else
            If g_szLoginLSSeriesAdminPwd = "" Then
                bDialogShow = True
            End If
        End If
        If bDialogShow Then
            ' Any earlier prompt form is closed and disposed, and a new instance is made. The
            ' dialog therefore always starts from a fresh form rather than a reused one.
            If g_frmEnterModelsLoginPwd IsNot Nothing Then
                g_frmEnterModelsLoginPwd.Close()
                g_frmEnterModelsLoginPwd.Dispose()

            End If
            g_frmEnterModelsLoginPwd = New frmEnterModelsLoginPwd
            Return g_frmEnterModelsLoginPwd.ShowDialog
        Else
            ' When a password is already stored for the series, no prompt is shown and OK is
            ' returned.
            Return Windows.Forms.DialogResult.OK
        End If

    End Function

    Private Sub cmdDeviceOpenWebPortal_Click(sender As Object, e As EventArgs) Handles cmdDeviceOpenWebPortal.Click
        If dgvSipPhone.SelectedRows.Count = 0 Then
            MsgBox(ERR_MSG_SELECT_TARGET_DEVICES, , g_szMsgBoxTitle)
            Exit Sub
        End If
        Dim szSipPhoneIp As String = dgvSipPhone.SelectedRows(0).Cells(ESipPhoneStatus.IPAddress).Value.ToString()
        If g_dictSipPhone.ContainsKey(szSipPhoneIp) = False Then
            MsgBox("Please refresh all devices", , g_szMsgBoxTitle)
        ElseIf checkAndReEnterDevicePwd(g_dictSipPhone(szSipPhoneIp)) <> Windows.Forms.DialogResult.Cancel Then
            ShowSipPhoneWebPortal(szSipPhoneIp, g_dictSipPhone(szSipPhoneIp))
        End If
    End Sub

End Class
