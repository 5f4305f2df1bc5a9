' Validates and launches packet-capture and print-log configuration for the SIP devices the user
' has selected in dgvSipPhone, and handles several grid, label, dialog and search events on the
' main form. Each start routine follows the same path: check the form inputs, collect the IP
' address of every selected row into an array, pass the settings to SaveFileSetting with
' g_szShpToolFilePath, and then hand the array to a worker object (g_oCfgThread or
' g_oFirmwareThread). State is shared with the worker through globals: g_bStopRequest is cleared
' when a run starts and set by the stop click, and the two print-log dictionaries must be rebuilt
' before LsSeriesPrintLogThread is called. LsSeriesPrintLogSettingInit loads the LS-series syslog
' controls from the settings file, and the search command moves matching rows to the top of the
' grid.
Option Explicit On
Imports System.IO
Imports System.Net.Sockets
Imports System.Net
Imports System.Data.OleDb
Imports SpreadsheetLight

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The TFTP address is checked only when capture is enabled; bIpFormatPass starts True, so with
    ''' capture disabled the run goes straight to the device checks.
    ''' </summary>
    Private Sub StartConfigPcap()
        Dim szPcapTftpServerIP As String
        Dim iTmpCount As Integer = 0
        Dim bIpFormatPass As Boolean = True
        Dim szTargetIpArray() As String

        ' A stop request set by an earlier run in cmdPrintLogDebugUpdate_Click would otherwise
        ' still be pending when the new run starts.
        g_bStopRequest = False

        If chkPcapEnable.Checked = True Then
            If txtPcapTftpServerIP.Text <> "" Then
                szPcapTftpServerIP = txtPcapTftpServerIP.Text.Replace(" ", "") 'remove empty space
                txtPcapTftpServerIP.Text = szPcapTftpServerIP

                If IpFormatCheck(szPcapTftpServerIP) = True Then
                    bIpFormatPass = True
                Else
                    bIpFormatPass = False

                    '---Show Msg---
                    MsgBox("Please enter the valid TFTP server IP.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    '--------------
                End If
            Else
                bIpFormatPass = False

                '---Show Msg---
                MsgBox("Please enter the TFTP server IP.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                '--------------
            End If
        End If

        ' A failed address check has already shown its message, so nothing else happens and no
        ' buttons are changed.
        If bIpFormatPass = True Then
            If dgvSipPhone.Rows.Count > 0 Then
                If dgvSipPhone.SelectedRows.Count > 0 Then
                    ' Buttons are only disabled after every check has passed, so a rejected
                    ' attempt leaves the form usable.
                    If CheckIPAddressExist() = True Then
                        ButtonEnable(False, 10)

                        'get a total selected sip phone(s)
                        '--------------------------------------------
                        ReDim szTargetIpArray(dgvSipPhone.SelectedRows.Count - 1)
                        ' The array is filled from its last slot backwards. With three selected
                        ' rows enumerated as A, B, C, the array ends up as C, B, A.
                        iTmpCount = dgvSipPhone.SelectedRows.Count - 1

                        For Each oSelectedRow In dgvSipPhone.SelectedRows
                            ' The IP address is read from the column whose index is
                            ' ESipPhoneStatus.IPAddress.
                            szTargetIpArray(iTmpCount) = oSelectedRow.Cells(ESipPhoneStatus.IPAddress).Value
                            iTmpCount -= 1
                        Next
                        '--------------------------------------------

                        'MMI settings (enable & pcapTftpServerIP)
                        '-------------------------------------------------------------------------------------
                        If chkPcapEnable.Checked = True Then '"PcapEnable" ->1:Enable, 0:Disable
                            ' PcapTftpServerIP is written only when capture is enabled, so a run
                            ' with capture disabled leaves the stored address as it was.
                            SaveFileSetting(g_szShpToolFilePath, "PcapEnable", 1)
                            SaveFileSetting(g_szShpToolFilePath, "PcapTftpServerIP", txtPcapTftpServerIP.Text)
                        Else
                            SaveFileSetting(g_szShpToolFilePath, "PcapEnable", 0)
                        End If

                        If chkPcapPacketsInclude.Checked = True Then '"PcapPacketsInclude" ->1:Enable, 0:Disable
                            SaveFileSetting(g_szShpToolFilePath, "PcapPacketsInclude", 1)
                        Else
                            SaveFileSetting(g_szShpToolFilePath, "PcapPacketsInclude", 0)
                        End If

                        If optPcapStart.Checked = True Then '"PcapStart" ->1:Start 0:Stop
                            SaveFileSetting(g_szShpToolFilePath, "PcapStart", 1)
                        Else
                            SaveFileSetting(g_szShpToolFilePath, "PcapStart", 0)
                        End If
                        '-------------------------------------------------------------------------------------

                        g_oCfgThread.ConfigPcapInDevice(szTargetIpArray)
                    Else
                        '---Show Msg---
                        MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        '--------------
                    End If
                Else
                    '---Show Msg---
                    MsgBox("Please select target device(s)", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    '--------------
                End If
            Else
                '---Show Msg---
                MsgBox("Please select target device(s)", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                '--------------
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads four keys in one call and fills the LS-series syslog controls from them. On a read
    ''' error or a wrong value count it shows a message and returns before touching any control, so
    ''' the combo box then stays empty.
    ''' </summary>
    Private Sub LsSeriesPrintLogSettingInit()
        ' An upper bound of 3 gives four slots, one for each key below.
        Dim szVarArray() As String = New String(3) {}
        Dim szValArray() As String = Nothing
        Dim szGen2PrintLogEnable As String
        Dim szGen2PrintSyslogServer As String
        Dim szGen2PrintSyslogServerPort As String
        Dim szGen2PrintLogLevel As String

        szVarArray(0) = "Gen2PrintLogEnable"
        szVarArray(1) = "Gen2PrintSyslogServer"
        szVarArray(2) = "Gen2PrintSyslogServerPort"
        szVarArray(3) = "Gen2PrintLogLevel"

        ' The values come back in the same order as the keys, which is why positions 0 to 3 are
        ' read below.
        If ReadSHPToolIniFile(g_szShpToolFilePath, szVarArray, szValArray) = ErrorCode.Ok Then
            ' Guards the four indexed reads below against a short result.
            If szValArray.Length = 4 Then
                szGen2PrintLogEnable = szValArray(0)
                szGen2PrintSyslogServer = szValArray(1)
                szGen2PrintSyslogServerPort = szValArray(2)
                szGen2PrintLogLevel = szValArray(3)
            Else
                '---Show Msg---
                MsgBox("Error: Fail to get settings from 'SHPTool.txt' file to initialize an application.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                '--------------
                Exit Sub
            End If
        Else
            '---Show Msg---
            MsgBox("Error: Fail to get settings from 'SHPTool.txt' file.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            '--------------
            Exit Sub
        End If

        '"Gen2PrintLogEnable" ->1:Enable, 0:Disable
        If szGen2PrintLogEnable = "1" Then
            ' Setting Checked raises CheckedChanged only when the value actually changes; in that
            ' case the handler also saves Gen2PrintLogEnable again.
            chkLsSeriesSyslogEnable.Checked = True
            ' Called directly because no CheckedChanged event fires when the box already holds the
            ' loaded value.
            Call EnableLsSeriesPrintLogMMI(True)
            g_bLsSeriesPrintLogEnable = True
        Else
            chkLsSeriesSyslogEnable.Checked = False
            Call EnableLsSeriesPrintLogMMI(False)
            g_bLsSeriesPrintLogEnable = False
        End If

        ' The loaded server and port are shown without any checks; they are validated when an
        ' update is started.
        txtLsSeriesSyslogServerIP.Text = szGen2PrintSyslogServer
        txtLsSeriesSyslogServerPort.Text = szGen2PrintSyslogServerPort

        ' The order of these items fixes the index-to-level mapping: 0 CRIT, 1 ERROR, 2 WARN, 3
        ' INFO, 4 DEBUG, 5 ALL. The level is saved as SelectedIndex, so it comes back as the same
        ' index.
        cboLsSeriesLogLevel.Items.Add("CRIT")
        cboLsSeriesLogLevel.Items.Add("ERROR")
        cboLsSeriesLogLevel.Items.Add("WARN")
        cboLsSeriesLogLevel.Items.Add("INFO")
        cboLsSeriesLogLevel.Items.Add("DEBUG")
        cboLsSeriesLogLevel.Items.Add("ALL")
        ' A stored "3" selects INFO. Text that is not numeric falls back to index 2, which is
        ' WARN.
        If IsNumeric(szGen2PrintLogLevel) Then
            cboLsSeriesLogLevel.SelectedIndex = CInt(szGen2PrintLogLevel)
        Else
            cboLsSeriesLogLevel.SelectedIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Every toggle is saved at once, including a toggle caused by LsSeriesPrintLogSettingInit.
    ''' g_bLsSeriesPrintLogEnable is kept equal to the checkbox.
    ''' </summary>
    Private Sub chkLsSeriesSyslogEnable_CheckedChanged(sender As Object, e As EventArgs) Handles chkLsSeriesSyslogEnable.CheckedChanged
        If chkLsSeriesSyslogEnable.Checked = True Then
            SaveFileSetting(g_szShpToolFilePath, "Gen2PrintLogEnable", 1) 'enable
            EnableLsSeriesPrintLogMMI(True)
            g_bLsSeriesPrintLogEnable = True
        Else
            SaveFileSetting(g_szShpToolFilePath, "Gen2PrintLogEnable", 0) 'disable
            EnableLsSeriesPrintLogMMI(False)
            g_bLsSeriesPrintLogEnable = False
        End If
    End Sub

    ''' <summary>
    ''' The checkbox itself stays enabled, so the user can turn these inputs back on.
    ''' </summary>
    Private Sub EnableLsSeriesPrintLogMMI(ByVal bEnabled As Boolean)
        txtLsSeriesSyslogServerIP.Enabled = bEnabled
        txtLsSeriesSyslogServerPort.Enabled = bEnabled
        cboLsSeriesLogLevel.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' The button caption serves as the run state. "Update" starts a run, and any other caption is
    ''' treated as a stop request.
    ''' </summary>
    Private Sub cmdPrintLogDebugUpdate_Click(sender As Object, e As EventArgs) Handles cmdPrintLogDebugUpdate.Click
        If cmdPrintLogDebugUpdate.Text = "Update" Then '--->To start configure print
            ' The run mode is set before the start routine, which may still exit on a validation
            ' failure.
            g_iToolRunTimeStatus = RunTimeMode.ConfigPrintLog

            Call StartLsSeriesConfigPrintLog()
        Else '--->To stop configure print
            ' The worker sees this shared flag. Disabling the button and changing its caption
            ' stops a second click from sending the request again.
            g_bStopRequest = True
            cmdPrintLogDebugUpdate.Enabled = False
            cmdPrintLogDebugUpdate.Text = "Stop Request ..."

            '---Update the message to GUI---
            objStripStatusLabel.Text = "Stop request ... please wait"
            '-------------------------------

            Call ChangeStopRequestState()
            lblPrintLogStopRemind.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the Gen1 checks only when capture start and print log are both selected, and the
    ''' LS-series checks only when LS syslog is enabled. Each failure shows a message and exits
    ''' before anything is saved or any button is disabled.
    ''' </summary>
    Private Sub StartLsSeriesConfigPrintLog()
        Dim szPrintSyslogServer As String
        Dim szLsSeriesPrintSyslogServer As String
        Dim szLsSeriesPrintSyslogServerPort As String
        Dim iTmpCount As Integer = 0
        Dim szTargetIpArray() As String

        ' For example, optPcapStart checked but chkPrintLogEnable cleared gives False, so the Gen1
        ' mask and server checks are skipped.
        If optPcapStart.Checked = True And chkPrintLogEnable.Checked = True Then
            g_bEnableGen1PrintLog = True
        Else
            g_bEnableGen1PrintLog = False
        End If

        If g_bEnableGen1PrintLog = True Then
            If txtPrintModulesMask.Text <> "" Then
                ' Only the length is tested here. "00FF" passes and "FF" fails.
                If txtPrintModulesMask.Text.Length = 4 Then
                    If txtSyslogServerIP.Text <> "" Then
                        ' Spaces are removed before the format check, and a valid address is
                        ' written back so the text saved and sent below has no spaces.
                        szPrintSyslogServer = txtSyslogServerIP.Text.Replace(" ", "") 'remove empty space

                        ' On failure the box keeps the text the user typed; only a valid address
                        ' is written back without spaces.
                        If IpFormatCheck(szPrintSyslogServer) = False Then
                            '---Show Msg---
                            MsgBox("Please enter the valid server IP in CTM and CL series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                            Exit Sub
                            '--------------
                        End If
                        txtSyslogServerIP.Text = szPrintSyslogServer
                    Else
                        '---Show Msg---
                        MsgBox("Please enter the server IP in CTM and CL series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        Exit Sub
                        '--------------
                    End If
                Else
                    '---Show Msg---
                    MsgBox("Please enter the valid modules mask value in CTM and CL series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                    '--------------
                End If
            Else
                '---Show Msg---
                MsgBox("Please enter the modules mask value in CTM and CL series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
                '--------------
            End If
        End If

        ' These checks run whatever the Gen1 flag is.
        If chkLsSeriesSyslogEnable.Checked = True Then
            If txtLsSeriesSyslogServerIP.Text <> "" Then
                szLsSeriesPrintSyslogServer = txtLsSeriesSyslogServerIP.Text.Replace(" ", "") 'remove empty space

                If IpFormatCheck(szLsSeriesPrintSyslogServer) = False Then
                    '---Show Msg---
                    MsgBox("Please enter a valid server IP in CTM(Gen2) and LS series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                    '--------------
                End If
                txtLsSeriesSyslogServerIP.Text = szLsSeriesPrintSyslogServer
            Else
                '---Show Msg---
                MsgBox("Please enter a server IP in CTM(Gen2) and LS series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
                '--------------
            End If

            If txtLsSeriesSyslogServerPort.Text <> "" Then
                ' The port is used as typed, without removing spaces. IsNumeric only requires text
                ' that parses as a number, for example "514".
                szLsSeriesPrintSyslogServerPort = txtLsSeriesSyslogServerPort.Text

                If IsNumeric(szLsSeriesPrintSyslogServerPort) = False Then
                    '---Show Msg---
                    MsgBox("Please enter a valid port number in CTM(Gen2) and LS series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                    '--------------
                End If
            Else
                '---Show Msg---
                MsgBox("Please enter a port number in CTM(Gen2) and LS series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
                '--------------
            End If
        End If

        If dgvSipPhone.Rows.Count > 0 Then
            If dgvSipPhone.SelectedRows.Count > 0 Then
                If CheckIPAddressExist() = True Then
                    ButtonEnable(False, eButtonEnableCmd.cmdPrintLogUpdate)

                    'get a total selected sip phone(s)
                    '--------------------------------------------
                    ReDim szTargetIpArray(dgvSipPhone.SelectedRows.Count - 1)
                    ' Same backward fill as in StartConfigPcap: the first enumerated row lands in
                    ' the last slot.
                    iTmpCount = dgvSipPhone.SelectedRows.Count - 1

                    For Each oSelectedRow In dgvSipPhone.SelectedRows
                        szTargetIpArray(iTmpCount) = oSelectedRow.Cells(ESipPhoneStatus.IPAddress).Value
                        iTmpCount -= 1
                    Next
                    '--------------------------------------------

                    'MMI settings (Gen1)
                    '-------------------------------------------------------------------------------------
                    If chkPcapEnable.Checked = True Then '"PcapEnable" ->1:Enable, 0:Disable
                        SaveFileSetting(g_szShpToolFilePath, "PcapEnable", 1)
                    Else
                        SaveFileSetting(g_szShpToolFilePath, "PcapEnable", 0)
                    End If
                    ' On this path the TFTP address is saved whether capture is enabled or not,
                    ' and it is not validated here.
                    SaveFileSetting(g_szShpToolFilePath, "PcapTftpServerIP", txtPcapTftpServerIP.Text)

                    If chkPcapPacketsInclude.Checked = True Then '"PcapPacketsInclude" ->1:Enable, 0:Disable
                        SaveFileSetting(g_szShpToolFilePath, "PcapPacketsInclude", 1)
                    Else
                        SaveFileSetting(g_szShpToolFilePath, "PcapPacketsInclude", 0)
                    End If

                    If optPcapStart.Checked = True Then '"PcapStart" ->1:Start 0:Stop
                        SaveFileSetting(g_szShpToolFilePath, "PcapStart", 1)
                    Else
                        SaveFileSetting(g_szShpToolFilePath, "PcapStart", 0)
                    End If

                    ' Dictionary.Add throws on a key that already exists, so clearing first keeps
                    ' keys from a previous run from causing a failure.
                    g_dictPrintLogFieldToParams.Clear()
                    If chkPrintLogEnable.Checked = True Then
                        g_dictPrintLogFieldToParams.Add("print_enable", "1")
                        g_dictPrintLogFieldToParams.Add("print_level", cboPrintLevel.SelectedIndex)
                        g_dictPrintLogFieldToParams.Add("print_to", "3") 'Gen1PrintTo is fixed "3" for syslog server
                        ' The mask is sent with a hex prefix, so "00FF" becomes "0x00FF".
                        g_dictPrintLogFieldToParams.Add("print_mask", "0x" + txtPrintModulesMask.Text)
                        g_dictPrintLogFieldToParams.Add("syslog_server_ip", txtSyslogServerIP.Text)
                    Else
                        g_dictPrintLogFieldToParams.Add("print_enable", "0")
                    End If
                    '-------------------------------------------------------------------------------------

                    'MMI settings (LsSeries)
                    '-------------------------------------------------------------------------------------
                    If g_bPrintLogEnable = True Then '"PrintLogEnable" -> 1:Enable, 0:Disable      ---> for Gen1
                        SaveFileSetting(g_szShpToolFilePath, "PrintLogEnable", 1)
                    Else
                        SaveFileSetting(g_szShpToolFilePath, "PrintLogEnable", 0)
                    End If

                    ' If no level is selected, SelectedIndex is -1 and "-1" is saved.
                    SaveFileSetting(g_szShpToolFilePath, "PrintLogLevel", cboPrintLevel.SelectedIndex.ToString) 'CRIT,ERROR,WARN,INFO,DEBUG,ALL   ---> for Gen1
                    SaveFileSetting(g_szShpToolFilePath, "PrintLogModulesMask", txtPrintModulesMask.Text) 'h'0000 to 'hFFFF                     ---> for Gen1
                    SaveFileSetting(g_szShpToolFilePath, "PrintSyslogServer", txtSyslogServerIP.Text) 'IP address                                  ---> for Gen1

                    If chkLsSeriesSyslogEnable.Checked = True Then 'Gen2PrintLogEnable  -> ex:"1:Enable, 0:Disable" ---> for Gen2, need to convert 0/1 to Disable/Enable, when download to SIP phone
                        SaveFileSetting(g_szShpToolFilePath, "Gen2PrintLogEnable", "1")
                    Else
                        SaveFileSetting(g_szShpToolFilePath, "Gen2PrintLogEnable", "0")
                    End If

                    SaveFileSetting(g_szShpToolFilePath, "Gen2PrintSyslogServer", txtLsSeriesSyslogServerIP.Text) 'ex: "IP address"                 ---> for Gen2
                    SaveFileSetting(g_szShpToolFilePath, "Gen2PrintSyslogServerPort", txtLsSeriesSyslogServerPort.Text) 'ex ;"port number"         ---> for Gen2
                    SaveFileSetting(g_szShpToolFilePath, "Gen2PrintLogLevel", cboLsSeriesLogLevel.SelectedIndex.ToString) 'CRIT,ERROR,WARN,INFO,DEBUG,ALL   ---> for Gen2
                    '-------------------------------------------------------------------------------------

                    g_dictLsSeriesPrintLogFieldToParams.Clear()
                    ' The LS dictionary always gets the same four keys. When syslog is disabled,
                    ' the server and port are blank and the level is "2", which is WARN in the
                    ' combo order set in LsSeriesPrintLogSettingInit.
                    If chkLsSeriesSyslogEnable.Checked = True Then
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintLogEnable", "1")
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintSyslogServer", txtLsSeriesSyslogServerIP.Text)
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintSyslogServerPort", txtLsSeriesSyslogServerPort.Text)
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintLogLevel", cboLsSeriesLogLevel.SelectedIndex.ToString)
                    Else
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintLogEnable", "0")
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintSyslogServer", "")
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintSyslogServerPort", "")
                        g_dictLsSeriesPrintLogFieldToParams.Add("Gen2PrintLogLevel", "2") 'default WARN
                    End If

                    ' Only the IP array is passed, so both dictionaries and the saved settings
                    ' must be in place before this call.
                    g_oFirmwareThread.LsSeriesPrintLogThread(szTargetIpArray)
                Else
                    '---Show Msg---
                    MsgBox("The selected rows contain unreachable devices." & vbCrLf & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    '--------------
                End If
            Else
                '---Show Msg---
                MsgBox("Please select target device(s)", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
                '--------------
            End If
        Else
            '---Show Msg---
            MsgBox("Please select target device(s)", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            Exit Sub
            '--------------
        End If
    End Sub

    ''' <summary>
    ''' Returns Ok when any line contains szTargetContent as a case-sensitive substring,
    ''' FileFormatFail when none does, and FileCannotAccess with the exception text in szErrorMsg
    ''' when the file cannot be read.
    ''' </summary>
    Private Function CheckFileContent(ByVal szFilePath As String, ByVal szTargetContent As String, ByRef szErrorMsg As String) As ErrorCode
        Dim oObjFileStream As StreamReader
        Dim szLineArray() As String = Nothing
        Dim iArrayIdx As Integer

        Try
            'Read file
            oObjFileStream = New StreamReader(szFilePath)
            ' Splitting only on LF leaves a trailing CR on each line of a CRLF file. A target
            ' without line breaks matches exactly when the whole text contains it.
            szLineArray = oObjFileStream.ReadToEnd().Split(ControlChars.Lf)
            oObjFileStream.Close()
        Catch ex As Exception
            szErrorMsg = ex.Message
            Return ErrorCode.FileCannotAccess
        End Try

        'Check content
        CheckFileContent = ErrorCode.FileFormatFail
        For iArrayIdx = 0 To szLineArray.Length - 1 Step 1
            If szLineArray(iArrayIdx).IndexOf(szTargetContent) > -1 Then
                CheckFileContent = ErrorCode.Ok
                Exit For
            End If
        Next
    End Function

    Private Sub lblPushConfigShowModelList_Click(sender As Object, e As EventArgs) Handles lblPushConfigShowModelList.Click
        Call ShowModelListMsg()
    End Sub

    Private Sub lblImportConfigShowModelList_Click(sender As Object, e As EventArgs) Handles lblImportConfigShowModelList.Click
        Call ShowModelListMsg()
    End Sub

    Private Sub lblFirmwareShowModelList_Click(sender As Object, e As EventArgs) Handles lblFirmwareShowModelList.Click
        Call ShowModelListMsg()
    End Sub

    Private Sub lblAdminConfigShowModelList_Click(sender As Object, e As EventArgs) Handles lblAdminConfigShowModelList.Click
        Call ShowModelListMsg()
    End Sub

    ''' <summary>
    ''' Shared by the four LS-series labels above. The Gen1 labels below show
    ''' g_szCtmClSeriesModelListTip instead.
    ''' </summary>
    Private Sub ShowModelListMsg()
        '---Show Msg---
        MsgBox(g_szLsSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        '--------------
    End Sub

    Private Sub lblGen1PushConfigShowModelList_Click(sender As Object, e As EventArgs) Handles lblGen1PushConfigShowModelList.Click
        '---Show Msg---
        MsgBox(g_szCtmClSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        '--------------
    End Sub

    Private Sub lblGen1FirmwareShowModelList_Click(sender As Object, e As EventArgs) Handles lblGen1FirmwareShowModelList.Click
        '---Show Msg---
        MsgBox(g_szCtmClSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        '--------------
    End Sub

    Private Sub lblGen1AdminConfigShowModelList_Click(sender As Object, e As EventArgs) Handles lblGen1AdminConfigShowModelList.Click
        '---Show Msg---
        MsgBox(g_szCtmClSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        '--------------
    End Sub

    ''' <summary>
    ''' RowIndex -1 is the header row, so header double-clicks are ignored.
    ''' </summary>
    Private Sub dgvShowIpRange_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvShowIpRange.CellDoubleClick
        'click on valid row(not include column header)
        If e.RowIndex >= 0 Then
            If dgvShowIpRange.SelectedRows.Count > 0 Then
                ' The refresh handler is called with Nothing for both arguments, so it must not
                ' depend on sender or e.
                Call cmdRefreshSipStatusGrid_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub dgvShowIpRange_SelectionChanged(sender As Object, e As EventArgs) Handles dgvShowIpRange.SelectionChanged
        ' Selection changes made in code while the grid is not focused leave the buttons as they
        ' are.
        If dgvShowIpRange.Focused = True Then 'focus the cell won't triggle the changed event
            If dgvShowIpRange.SelectedRows.Count > 0 Then
                cmdRefreshSipStatusGrid.Enabled = True
                cmdClearIpRange.Enabled = True
            Else
                cmdRefreshSipStatusGrid.Enabled = False
                cmdClearIpRange.Enabled = False
            End If
        End If
    End Sub

    Private Sub dgvSipPhone_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSipPhone.SelectionChanged
        If dgvSipPhone.Focused = True Then 'focus the cell or scroll the up/down key, won't triggle the changed event
            If dgvSipPhone.SelectedRows.Count > 0 Then
                '-----------------------------
                'during the scanning, leave enable button state unchanged
                If cmdRefreshSipStatusGrid.Enabled = True And cmdRefreshSipStatusGrid.Text.ToLower <> "stop" Then
                    cmdDeviceDeleteAllHs.Enabled = True
                    cmdHandsetStatus.Enabled = True
                    cmdDeviceReboot.Enabled = True

                    cmdRefreshSelected.Enabled = True
                    cmdRemoveSelected.Enabled = True
                End If
                '------------------------------

                lblScannedDeviceCount.Text = dgvSipPhone.SelectedRows.Count.ToString + "/" + dgvSipPhone.Rows.Count.ToString + " unit(s)"
            Else
                cmdDeviceDeleteAllHs.Enabled = False
                cmdHandsetStatus.Enabled = False
                cmdDeviceReboot.Enabled = False

                cmdRefreshSelected.Enabled = False
                cmdRemoveSelected.Enabled = False

                lblScannedDeviceCount.Text = dgvSipPhone.Rows.Count.ToString + " unit(s)"
            End If
        End If
    End Sub

    Private Sub cmdChangeAdminPwd_Click(sender As Object, e As EventArgs) Handles cmdChangeAdminPwd.Click
        ' The button and the menu item open the same dialog, modally.
        g_frmEnterModelsLoginPwd.ShowDialog()
    End Sub

    Private Sub LoginAdminPasswordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoginAdminPasswordToolStripMenuItem.Click
        g_frmEnterModelsLoginPwd.ShowDialog()
    End Sub

    Private Sub cmdLoadLsSeriesRemoteMOH_Click(sender As Object, e As EventArgs) Handles cmdLoadLsSeriesRemoteMOH.Click
        ' The dialog object is reused. It starts in the last folder, which is tracked in
        ' g_szOpenFileDialogPath and not by the dialog itself.
        objOpenFirmwareDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFirmwareDialog.Title = "Select file"
        objOpenFirmwareDialog.Filter = "Audio (*.wav)|*.wav"

        objOpenFirmwareDialog.RestoreDirectory = True

        'When selecting a file, save the old path.
        '------------------------------------------------------------------------------
        If (objOpenFirmwareDialog.ShowDialog() = DialogResult.OK) Then
            txtLoadLsSeriesRemoteMOH.Text = objOpenFirmwareDialog.FileName
            ' For example, a chosen file C:\moh\hold.wav stores C:\moh for the next dialog.
            g_szOpenFileDialogPath = Path.GetDirectoryName(objOpenFirmwareDialog.FileName)
        End If
        '------------------------------------------------------------------------------
    End Sub

    Private Sub cmdClearDeviceList_Click(sender As Object, e As EventArgs) Handles cmdClearDeviceList.Click
        If dgvSipPhone.Rows.Count > 0 Then
            If MsgBox("Clear device list?", MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then
                ' The grid rows and g_dictSipPhone are cleared together so the two stay in step.
                dgvSipPhone.Rows.Clear()

                lblScannedDeviceCount.Text = "0 unit(s)"

                'Clear all Device(s) info in g_dictSipPhone
                '---------------------------------------
                g_dictSipPhone.Clear()
                '---------------------------------------
            End If
        End If
    End Sub

    Private Sub mnuSearch_Click(sender As Object, e As EventArgs) Handles mnuSearch.Click
        ' InputBox returns an empty string on Cancel, so the blank check below also handles
        ' Cancel.
        Dim szKeyword As String = InputBox("Please enter search keyword.", "")
        Dim arList As New ArrayList()
        Dim arMoveToTopList As New ArrayList()
        Dim row As DataGridViewRow
        Dim iRowIndex As Integer

        If szKeyword.Trim = "" Then Exit Sub
        If szKeyword.Trim = "" Then Exit Sub

        ' A row is recorded once, on its first visible cell that contains the keyword, ignoring
        ' case. An empty cell counts as empty text. arList ends up in ascending row order.
        For Each oCurrentDataGridViewRow As DataGridViewRow In dgvSipPhone.Rows

            For Each cell As DataGridViewCell In oCurrentDataGridViewRow.Cells
                If cell.Visible = True Then
                    If Convert.ToString(cell.Value).ToLower().IndexOf(szKeyword.ToLower()) >= 0 Then
                        arList.Add(cell.RowIndex)
                        Exit For
                    End If
                End If
            Next

        Next

        ' The row objects are captured before any removal, because removing rows shifts the
        ' indexes held in arList.
        For Each index As Integer In arList
            row = dgvSipPhone.Rows(index)
            arMoveToTopList.Add(row)
        Next

        ' Rows are removed from the highest index down so the lower indexes stay valid. For
        ' matches at rows 2 and 5, row 5 is removed first.
        For iRowIndex = arList.Count - 1 To 0 Step -1
            dgvSipPhone.Rows.RemoveAt(CInt(arList(iRowIndex)))
        Next

        ' Each row is inserted at position 0, starting from the last match, so the matches keep
        ' their original order at the top. For rows 2 and 5, row 5 goes in first and row 2 then
        ' lands above it.
        For iRowIndex = arMoveToTopList.Count - 1 To 0 Step -1
            row = arMoveToTopList(iRowIndex)
            dgvSipPhone.Rows.Insert(0, row)
        Next

        If arList.Count > 0 Then
            dgvSipPhone.ClearSelection()
            ' After the move the matches occupy indexes 0 to Count-1, so exactly those rows are
            ' selected and the grid scrolls to the top.
            For iRowIndex = 0 To arList.Count - 1
                dgvSipPhone.Rows(iRowIndex).Selected = True
            Next
            dgvSipPhone.FirstDisplayedScrollingRowIndex = 0
        Else
            ' With no match the row order is unchanged and only the selection is cleared.
            dgvSipPhone.ClearSelection()
        End If

    End Sub

End Class
