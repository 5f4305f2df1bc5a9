' Keeps an IP range table in sync with the [IP-Range] section of a settings file, toggles
' dependent controls when option check boxes change, and validates input before handing the
' selected devices to g_oCfgThread for a push, import or parameter-edit run. The three run buttons
' each act as a start/stop toggle keyed on their caption: "Update" starts a run, and any other
' caption sets the shared g_bStopRequest flag. Each Start routine follows the same order: reset
' g_bStopRequest, copy paths from the form into globals, validate, disable buttons through
' ButtonEnable, then pass a device array to the worker object. WriteIPRangeToFile and
' ReadIPRangeFromFile share one line format, "IPRange_<n>=<start>[-<end>],<0|1>".
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites the settings file, replacing the [IP-Range] section with the rows of dgvShowIpRange
    ''' and copying the lines before it unchanged. Returns False after showing a message when the
    ''' file cannot be created, read or written, and True otherwise.
    ''' </summary>
    Public Function WriteIPRangeToFile() As Boolean
        Dim szFilePath As String
        Dim szIPRangeConfigString() As String = Nothing
        Dim iTotalRowIndex As Integer = 0
        ' Declared without an initial value, so the Catch block can only clean up the writer.
        Dim oReadIpRangeConfig As StreamReader
        Dim oWriteIpRangeConfig As StreamWriter = Nothing
        Dim bIsSelected As Boolean
        Dim i As Integer
        Dim j As Integer

        'Initial temp variable
        szFilePath = g_szShpToolFilePath

        'Check file existed
        If CheckFileExist(szFilePath) = False Then
            'file does not found, create new one
            If CreateSHPToolFile() <> ErrorCode.Ok Then
                MsgBox("Error: Fail to write settings", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Return False
            End If
        End If


        ' The whole old file is read into memory before the same path is reopened with
        ' FileMode.Create, which truncates it. Without this buffering the existing lines would be
        ' lost before they could be copied.
        Try
            oReadIpRangeConfig = New StreamReader(szFilePath)
            'Read to the end of file line by line
            While oReadIpRangeConfig.EndOfStream = False
                'dynamic allocate
                ReDim Preserve szIPRangeConfigString(iTotalRowIndex)
                szIPRangeConfigString(iTotalRowIndex) = oReadIpRangeConfig.ReadLine()
                iTotalRowIndex = iTotalRowIndex + 1
            End While
            oReadIpRangeConfig.Close()
            oReadIpRangeConfig.Dispose()

            oWriteIpRangeConfig = New StreamWriter(File.Open(szFilePath, FileMode.Create, FileAccess.Write))

            bIsSelected = False
            ' Lines are copied through until the first line containing "[IP-Range]". After the new
            ' entries are written the loop exits, so no line after that header in the old file is
            ' written back, including the old IPRange_ entries. If no header exists, the file is
            ' rewritten unchanged and the table is not saved.
            For i = 0 To szIPRangeConfigString.Length - 1
                'If found the IP range head item
                If InStr(szIPRangeConfigString(i), "[IP-Range]") > 0 Then
                    oWriteIpRangeConfig.WriteLine(szIPRangeConfigString(i))
                    'write the table's data to the config file
                    If dgvShowIpRange.Rows.Count > 0 Then
                        ' The entry number is the row index, so a saved table always numbers its
                        ' entries 0, 1, 2 and so on in row order.
                        For j = 0 To dgvShowIpRange.Rows.Count - 1
                            bIsSelected = False
                            'Check the IP address status(enable/disable) in table
                            For Each objRow As DataGridViewRow In dgvMonitorIpRange.Rows
                                If objRow.Cells(0).Value = dgvShowIpRange.Item(0, j).Value And _
                                   objRow.Cells(1).Value = dgvShowIpRange.Item(1, j).Value Then
                                    If objRow.Selected = False Then
                                        bIsSelected = False
                                    Else
                                        bIsSelected = True
                                    End If
                                    Exit For
                                End If
                            Next

                            If dgvShowIpRange.Item(1, j).Value <> "" Then
                                'with end IP
                                oWriteIpRangeConfig.WriteLine("IPRange_" & j & "=" & dgvShowIpRange.Item(0, j).Value & "-" & dgvShowIpRange.Item(1, j).Value & "," & IIf(bIsSelected = True, "1", "0"))
                            Else
                                'without end IP
                                oWriteIpRangeConfig.WriteLine("IPRange_" & j & "=" & dgvShowIpRange.Item(0, j).Value & "," & IIf(bIsSelected = True, "1", "0"))
                            End If
                        Next
                        ' Also reached when the table is empty. In that case only the header is
                        ' written, which clears the saved ranges.
                        Exit For
                    Else
                        'table row = 0
                        Exit For
                    End If

                Else
                    oWriteIpRangeConfig.WriteLine(szIPRangeConfigString(i))
                End If
            Next
            oWriteIpRangeConfig.Close()

        Catch ex As Exception
            ' The writer is closed here so the file handle is released even when writing fails
            ' partway. The file may then be left truncated.
            If oWriteIpRangeConfig IsNot Nothing Then
                oWriteIpRangeConfig.Close()
            End If
            MsgBox("Error: Save IP range config fail!", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads every IPRange_ line of the settings file into the grid through AddIpToDataGrid, in
    ''' file order. The number after IPRange_ is ignored. A missing file leaves the grid untouched.
    ''' </summary>
    Private Sub ReadIPRangeFromFile()
        Dim szFilePath As String
        Dim szString As String
        Dim szSplitString() As String
        Dim szSplitStr() As String
        Dim oReadIPRangeConfig As StreamReader
        Dim iDelIndex As Integer
        Dim bMonitorRowIsSelected As Boolean = False

        'Initial temp variable
        szFilePath = g_szDataPath & "\SHPTool.txt"

        'Check file existed
        If CheckFileExist(szFilePath) = False Then
            Exit Sub
        End If

        oReadIPRangeConfig = New StreamReader(szFilePath)
        'Read to the end of file line by line
        While oReadIPRangeConfig.EndOfStream = False
            ' Only leading whitespace is trimmed first, so the ";" comment test sees the first
            ' visible character. Lines without both "IPRange_" and "=" are skipped.
            szString = oReadIPRangeConfig.ReadLine()
            'remove the spaces(ascii char 32) of start string
            szString = szString.TrimStart()
            'set default value as unselected
            bMonitorRowIsSelected = False

            'if line is commented with ';' then ignore
            If szString.StartsWith(";") = False And InStr(szString, "IPRange_") > 0 And InStr(szString, "=") > 0 Then
                'remove all spaces
                szString = szString.Replace(" ", "")
                'split config value
                szSplitString = szString.Split("=")

                ' The flag is whatever follows the first comma. "0" means unselected and any other
                ' value means selected. A line with no comma loads as unselected.
                If szSplitString(1).Contains(",") Then
                    If szSplitString(1).Split(",")(1) = "0" Then
                        'unselected
                        bMonitorRowIsSelected = False
                    Else
                        'selected
                        bMonitorRowIsSelected = True
                    End If
                End If

                If InStr(szSplitString(1), "-") > 0 Then
                    'with end ip 
                    szSplitStr = szSplitString(1).Split("-")
                    'remove end ip string if comment with ','
                    iDelIndex = szSplitStr(1).IndexOf(",")
                    If iDelIndex >= 0 Then
                        szSplitStr(1) = szSplitStr(1).Substring(0, iDelIndex)
                    End If
                    AddIpToDataGrid(szSplitStr(0), szSplitStr(1), bMonitorRowIsSelected)
                Else
                    'without end ip
                    'remove end ip string if comment with ','
                    iDelIndex = szSplitString(1).IndexOf(",")
                    If iDelIndex >= 0 Then
                        szSplitString(1) = szSplitString(1).Substring(0, iDelIndex)
                    End If
                    AddIpToDataGrid(szSplitString(1), "", bMonitorRowIsSelected)
                End If

            End If
        End While

        oReadIPRangeConfig.Close()
        oReadIPRangeConfig.Dispose()

    End Sub

    ''' <summary>
    ''' The LS file path box, its browse button and the HS menu option are usable only while LS push
    ''' is checked. Changing chkEnableHsMenuConfig.Enabled here raises its EnabledChanged handler,
    ''' which in turn updates cmdConfigHsMenu.
    ''' </summary>
    Private Sub chkEnableLsPushConfig_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableLsPushConfig.CheckedChanged
        If chkEnableLsPushConfig.Checked = True Then
            txtLoadLsSeriesSingleCfgFilePath.Enabled = True
            txtLoadLsSeriesSingleCfgFilePath.ReadOnly = False
            cmdLoadLsSeriesSingleCfgFile.Enabled = True
            chkEnableHsMenuConfig.Enabled = True
        Else
            txtLoadLsSeriesSingleCfgFilePath.Enabled = False
            txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
            cmdLoadLsSeriesSingleCfgFile.Enabled = False
            chkEnableHsMenuConfig.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Dependents are enabled only when this box is both enabled and checked. Disabling the box
    ''' locks them regardless of its checked state, and that keeps the chain down to cmdConfigHsMenu
    ''' consistent.
    ''' </summary>
    Private Sub chkEnableLsPushConfig_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableLsPushConfig.EnabledChanged
        If chkEnableLsPushConfig.Enabled = True Then
            If chkEnableLsPushConfig.Checked = True Then
                txtLoadLsSeriesSingleCfgFilePath.Enabled = True
                txtLoadLsSeriesSingleCfgFilePath.ReadOnly = False
                cmdLoadLsSeriesSingleCfgFile.Enabled = True
                chkEnableHsMenuConfig.Enabled = True
            Else
                txtLoadLsSeriesSingleCfgFilePath.Enabled = False
                txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
                cmdLoadLsSeriesSingleCfgFile.Enabled = False
                chkEnableHsMenuConfig.Enabled = False
            End If
        Else
            txtLoadLsSeriesSingleCfgFilePath.Enabled = False
            txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
            cmdLoadLsSeriesSingleCfgFile.Enabled = False
            chkEnableHsMenuConfig.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The configure button follows the check state. Its disabled state also follows the Enabled
    ''' handler below when this box itself is disabled.
    ''' </summary>
    Private Sub chkEnableHsMenuConfig_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableHsMenuConfig.CheckedChanged
        If chkEnableHsMenuConfig.Checked = True Then
            cmdConfigHsMenu.Enabled = True
        Else
            cmdConfigHsMenu.Enabled = False
        End If
    End Sub

    Private Sub chkEnableHsMenuConfig_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableHsMenuConfig.EnabledChanged
        ' Same rule as for the LS push box: the button is enabled only while this box is both
        ' enabled and checked.
        If chkEnableHsMenuConfig.Enabled = True Then
            If chkEnableHsMenuConfig.Checked = True Then
                cmdConfigHsMenu.Enabled = True
            Else
                cmdConfigHsMenu.Enabled = False
            End If
        Else
            cmdConfigHsMenu.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Parses a loop count into iLoopCount and returns whether it is valid. An empty string means
    ''' 0. When parsing fails, iLoopCount is left as the caller passed it.
    ''' </summary>
    Private Function CheckLoopCount(ByVal szLoopCount As String, ByRef iLoopCount As Integer) As Boolean
        If szLoopCount = "" Then
            iLoopCount = 0
            Return True
        Else
            Try
                ' Convert.ToUInt32 rejects negative and non-numeric text. Assigning the result to
                ' an Integer then overflows above Integer.MaxValue, so "-1", "abc" and
                ' "4000000000" all end in the Catch, and only 0 to 2147483647 is accepted.
                iLoopCount = Convert.ToUInt32(szLoopCount)

            Catch ex As Exception
                Return False
            End Try
        End If

        Return True
    End Function

    Private Sub cmdConfigHsMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConfigHsMenu.Click
        Dim objHsMenuPushConfigFolder As New DirectoryInfo(g_szHsCustomMenuConfigFolderPath)

        'Check the existence of HS menu config folder
        If objHsMenuPushConfigFolder.Exists = False Then
            ' The folder is created first so the menu dialog has a place to keep its file.
            objHsMenuPushConfigFolder.Create()
        End If

        'delete existed config file before configure HS menu
        If CheckFileExist(g_szHsCustomMenuForPushConfigFilePath) = True Then
            ' StartWriteCfg refuses an HS menu push while this file is missing. Deleting it here
            ' means a menu file from an earlier session cannot be reused once this button is
            ' clicked.
            File.Delete(g_szHsCustomMenuForPushConfigFilePath)
        End If
        ' The mode is set before the modal dialog opens so the shared global already holds
        ' PushConfig while the dialog runs.
        g_iHsMenuConfigMode = HsMenuConfigMode.PushConfig
        frmConfigHsMenu.ShowDialog()

    End Sub

    Private Sub cmdWriteCfg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdWriteCfg.Click
        ' The caption holds the run state. "Update" starts a push, and any other caption means a
        ' run is active and this click is a stop request.
        If cmdWriteCfg.Text = "Update" Then
            'check the login password of CTM and CL series at first
            If chkEnableCtmClPushConfig.Checked = True Then
                ' The password prompt appears only when no password is stored yet. Cancelling it
                ' aborts before the run mode is changed.
                If g_szLoginCtmClSeriesAdminPwd = "" Then
                    'ask for login password
                    If g_frmEnterModelsLoginPwd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If
            End If

            If chkEnableLsPushConfig.Checked = True Then
                If g_szLoginLSSeriesAdminPwd = "" Then
                    'ask for login password
                    If g_frmEnterModelsLoginPwd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If
            End If

            ' The run mode is set before StartWriteCfg. Note that it stays set even when that
            ' routine rejects the input and returns early.
            g_iToolRunTimeStatus = RunTimeMode.UpdateDeviceCfg
            'Start push configuration
            StartWriteCfg()
        Else
            ' Raises the shared stop flag. StartWriteCfg clears it again at the start of the next
            ' run.
            g_bStopRequest = True
            ' Disabling the button prevents a second stop click while the request is pending.
            cmdWriteCfg.Enabled = False
            cmdWriteCfg.Text = "Stop Request ..."
            'Update the status and progress bar
            objStripStatusLabel.Text = "Stop request ... please wait"
            'change the button's and combo's state
            ChangeStopRequestState()

            lblPushCfgStopRemind.Visible = True
        End If
    End Sub


#Region "Push Configuration To Device"

    ''' <summary>
    ''' Validates the master file, the enabled CTM/CL and LS golden configurations and the HS menu
    ''' file, in that order, then passes the selected devices to g_oCfgThread.WriteCfgToDevice. Each
    ''' check that fails shows a message and returns before any button is disabled.
    ''' </summary>
    Private Sub StartWriteCfg()
        Dim i As Integer = 0
        Dim arrDevice() As String
        Dim objRow As DataGridViewRow
        Dim eCheckIpExistRet As ErrorCode
        Dim szReturn As String = ""

        'Initial 
        g_bStopRequest = False
        ' Each path is stored in its global before it is checked, so a failed check still leaves
        ' the new, unvalidated path in the global.
        g_szMasterFilePath = txtLoadCfgFilePath.Text

        'Check golden folder or file exist
        If g_szMasterFilePath <> "" Then
            If CheckFileExist(g_szMasterFilePath) = False Then
                MsgBox("'" & g_szMasterFilePath & "'" & vbCrLf & "File not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        Else
            MsgBox("Please load the master file!", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        '--- Check golden config is enable or not----------
        If chkEnableCtmClPushConfig.Checked = False And chkEnableLsPushConfig.Checked = False Then
            MsgBox("Please enable the configuration option in step 2.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        '-----check is enable golden SIP account CTM and CL series config----
        If chkEnableCtmClPushConfig.Checked = True Then
            ' With the file-set option selected, g_szGoldenCtmClSeriesCfgFolderPath holds a folder
            ' path. Otherwise the same global holds a single file path.
            If optPushConfigFileSetSelect.Checked = True Then
                'select for golden config file set
                'set the golden folder path
                g_szGoldenCtmClSeriesCfgFolderPath = txtLoadCfgFolderPath.Text

                ' CheckFolderExist fills szReturn with the message text, which is shown as-is for
                ' an empty path and prefixed with the quoted path otherwise.
                If CheckFolderExist(g_szGoldenCtmClSeriesCfgFolderPath, szReturn) = False Then
                    If g_szGoldenCtmClSeriesCfgFolderPath = "" Then
                        'empty folder path
                        MsgBox(szReturn, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Else
                        'incorrect folder path
                        MsgBox("'" & g_szGoldenCtmClSeriesCfgFolderPath & "'" & vbCrLf & szReturn, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    End If
                    Exit Sub
                End If
            Else
                'select for golden single config file
                'set the golden file path
                g_szGoldenCtmClSeriesCfgFolderPath = txtLoadSingleCfgFilePath.Text

                'Check golden file name
                If g_szGoldenCtmClSeriesCfgFolderPath <> "" Then
                    'data may be incorrect
                    If CheckFileExist(g_szGoldenCtmClSeriesCfgFolderPath) = True Then
                        'check the config file format
                        eCheckIpExistRet = CheckFileContent(g_szGoldenCtmClSeriesCfgFolderPath, "appl_version_log.cfg.ModelNumber", szReturn)
                        ' CheckFileContent is asked to find the given key in the file. Any result
                        ' other than ErrorCode.Ok is shown by its enum name.
                        If eCheckIpExistRet <> ErrorCode.Ok Then
                            'incorrect format of the golden config file
                            MsgBox("Invalid format of golden configuration file in CTM and CL series." & vbCrLf & "Error[" & eCheckIpExistRet.ToString & "]", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                            Exit Sub
                        End If
                    Else
                        'single golden config file does not exist
                        MsgBox("'" & g_szGoldenCtmClSeriesCfgFolderPath & "'" & vbCrLf & "The file for CTM and CL series does not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                Else
                    MsgBox("Please enter a single config file path for CTM and CL series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                End If
            End If
        End If

        '-----check is enable golden LS series config----
        If chkEnableLsPushConfig.Checked = True Then
            'set the golden file path
            g_szGoldenLsSeriesCfgFolderPath = txtLoadLsSeriesSingleCfgFilePath.Text

            'Check golden file name
            If g_szGoldenLsSeriesCfgFolderPath <> "" Then
                'data may be incorrect
                If CheckFileExist(g_szGoldenLsSeriesCfgFolderPath) = True Then
                    'check the config file format
                    eCheckIpExistRet = CheckFileContent(g_szGoldenLsSeriesCfgFolderPath, "sip_account.1.user_id", szReturn)
                    ' LS files are checked against the key "sip_account.1.user_id" instead of the
                    ' CTM/CL key.
                    If eCheckIpExistRet <> ErrorCode.Ok Then
                        'incorrect format of the golden config file
                        MsgBox("Invalid format of golden configuration file in LS series." & vbCrLf & "Error[" & eCheckIpExistRet.ToString & "]", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                Else
                    'single golden config file does not exist
                    MsgBox("'" & g_szGoldenLsSeriesCfgFolderPath & "'" & vbCrLf & "The file for LS series does not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Sub
                End If
            Else
                MsgBox("Please enter a single config file path for LS series.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        End If

        '-----check if the HS menu config is applied or not----
        If chkEnableHsMenuConfig.Checked = True Then
            ' The file is deleted whenever the configure button is clicked, so this check enforces
            ' that the menu is configured before the push.
            If CheckFileExist(g_szHsCustomMenuForPushConfigFilePath) = False Then
                'custom menu config file does not found
                MsgBox("The HS menu configuration is not applied. Please click 'Configure HS Menu' button to configure HS menu.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        End If

        'Check If user already select the Ip
        If dgvSipPhone.Rows.Count > 0 Then
            ' Both empty checks show the same message: an empty grid and a grid with nothing
            ' selected.
            If dgvSipPhone.SelectedRows.Count > 0 Then
                'Check IP address exist or not
                If CheckIPAddressExist() = True Then
                    'Disable the button's state
                    ButtonEnable(False, 0)

                    ' The array is filled from the last index down. If SelectedRows yields rows A,
                    ' B, C, arrDevice becomes {C, B, A}. Cell 4 of each row supplies the value
                    ' sent to the worker.
                    ReDim arrDevice(dgvSipPhone.SelectedRows.Count - 1)
                    'Assign the arrIP with the selected rows' IP value
                    i = dgvSipPhone.SelectedRows.Count - 1
                    For Each objRow In dgvSipPhone.SelectedRows
                        arrDevice(i) = objRow.Cells(4).Value
                        i = i - 1
                    Next

                    ' Buttons are already disabled at this point. The worker call is the last
                    ' step, so nothing after it depends on the run finishing.
                    g_oCfgThread.WriteCfgToDevice(arrDevice)
                Else
                    MsgBox("The selected rows contain unreachable devices." & vbCrLf &
                           "Please refresh the table or unselect the unreachable devices to continue.",
                           MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If

    End Sub

#End Region


#Region "Import LS Series CFG to Device"
    Private Sub cmdImportLsSeriesSingleCfg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImportLsSeriesSingleCfg.Click
        ' The same caption-based toggle as cmdWriteCfg_Click, but this one always requires the LS
        ' password. Its stop branch sets the caption to "Stop" and shows no reminder label.
        If cmdImportLsSeriesSingleCfg.Text = "Update" Then
            'check the login password at first
            If g_szLoginLSSeriesAdminPwd = "" Then
                'ask for login password
                If g_frmEnterModelsLoginPwd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End If

            g_iToolRunTimeStatus = RunTimeMode.UpdateDeviceCfg
            'Start import configuration
            StartImportCfg()
        Else
            g_bStopRequest = True
            cmdImportLsSeriesSingleCfg.Enabled = False
            cmdImportLsSeriesSingleCfg.Text = "Stop"
            'Update the status and progress bar
            objStripStatusLabel.Text = "Stop request... please wait"
            'change the button's and combo's state
            ChangeStopRequestState()
        End If
    End Sub

#End Region

#Region "Import LS Series CFG to Device"
    ''' <summary>
    ''' Only checks that the LS file path is set and exists, without the content check used by
    ''' StartWriteCfg, then sends the selected devices to ImportSingleCfgToDevice. The array is
    ''' built in the same reversed order as in StartWriteCfg.
    ''' </summary>
    Private Sub StartImportCfg()
        Dim i As Integer = 0
        Dim arrDevice() As String
        Dim objRow As DataGridViewRow

        'Initial 
        g_bStopRequest = False
        'set the golden file path
        g_szGoldenLsSeriesCfgFolderPath = txtImportLsSeriesSingleCfgFilePath.Text

        'Check golden folder or file exist
        If g_szGoldenLsSeriesCfgFolderPath <> "" Then
            If CheckFileExist(g_szGoldenLsSeriesCfgFolderPath) = False Then
                MsgBox("'" & g_szGoldenLsSeriesCfgFolderPath & "'" & vbCrLf & "File not found.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        Else
            MsgBox("Please enter a single config file path.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        'Check If user already select the Ip
        If dgvSipPhone.Rows.Count > 0 Then
            If dgvSipPhone.SelectedRows.Count > 0 Then
                'Check IP address exist or not
                If CheckIPAddressExist() = True Then
                    'Disable the button's state
                    ButtonEnable(False, enuSelectedTabPageIndex.TAB_PAGE_INDEX_IMPORT_CONFIG_IP_RANGE)

                    ReDim arrDevice(dgvSipPhone.SelectedRows.Count - 1)
                    'Assign the arrIP with the selected rows' IP value
                    i = dgvSipPhone.SelectedRows.Count - 1
                    For Each objRow In dgvSipPhone.SelectedRows
                        arrDevice(i) = objRow.Cells(4).Value
                        i = i - 1
                    Next

                    g_oCfgThread.ImportSingleCfgToDevice(arrDevice)
                Else
                    MsgBox("The selected rows contain unreachable devices." & vbCrLf &
                           "Please refresh the table or unselect the unreachable devices to continue.",
                           MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If

    End Sub

#End Region

#Region "Update Parameter For Devices"
    'update parameter in .cfg base on IP range selection
    Private Sub cmdEditCfgParam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditCfgParam.Click
        ' Unlike the push and import buttons, this one asks for no password before starting.
        If cmdEditCfgParam.Text = "Update" Then
            g_iToolRunTimeStatus = RunTimeMode.EditDeviceCfgParam
            'Start Edit device's config parameter
            StartEditCfgParam()
        Else
            g_bStopRequest = True
            cmdEditCfgParam.Enabled = False
            cmdEditCfgParam.Text = "Stop Request ..."
            'Update the status and progress bar
            objStripStatusLabel.Text = "Stop request ... please wait"
            'change the button's and combo's state
            ChangeStopRequestState()

            lblEditCfgStopRemind.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Requires a config name containing ".cfg" and a field name, while the parameter value may be
    ''' empty. It then confirms with the user and sends the selected devices to
    ''' EditCfgParamInDevice.
    ''' </summary>
    Private Sub StartEditCfgParam()
        Dim i As Integer = 0
        Dim arrDevice() As String
        Dim objRow As DataGridViewRow

        'Initial 
        g_bStopRequest = False

        If txtUpdateCfgName.Text = "" Then
            MsgBox("Please enter the cfg name.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        ' The test is a substring match, so a name such as "a.cfg.bak" passes as well.
        If InStr(txtUpdateCfgName.Text, ".cfg") <= 0 Then
            'just check the '.cfg' string only
            MsgBox("Invalid cfg name.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If


        If txtUpdateCfgField.Text = "" Then
            MsgBox("Please enter the field name.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        'Check If user already select the Ip
        If dgvSipPhone.Rows.Count > 0 Then
            If dgvSipPhone.SelectedRows.Count > 0 Then

                'Check IP address exist or not
                If CheckIPAddressExist() = True Then
                    ' The line-feed-free text is written back into the boxes, so the confirmation
                    ' shows, and anything later reading these boxes gets, single-line values.
                    ' Carriage returns are left in place.
                    txtUpdateCfgName.Text = txtUpdateCfgName.Text.Replace(vbLf, "")
                    txtUpdateCfgField.Text = txtUpdateCfgField.Text.Replace(vbLf, "")
                    txtUpdateCfgParam.Text = txtUpdateCfgParam.Text.Replace(vbLf, "")

                    ' Answering No returns without disabling any buttons or calling the worker.
                    If MsgBox("Selected device(s) will be configurated:" & vbCrLf & vbCrLf &
                              "  << " & txtUpdateCfgName.Text & " >>" & vbCrLf &
                              "      " & txtUpdateCfgField.Text & "=" & txtUpdateCfgParam.Text,
                              MsgBoxStyle.YesNo, g_szMsgBoxTitle) = MsgBoxResult.Yes Then

                        'Disable the button's state
                        ButtonEnable(False, enuSelectedTabPageIndex.TAB_PAGE_INDEX_EDIT_CONFIG_PARAM)

                        ' The array is filled in reverse selection order, the same way as in
                        ' StartWriteCfg.
                        ReDim arrDevice(dgvSipPhone.SelectedRows.Count - 1)
                        'Assign the arrIP with the selected rows' IP value
                        i = dgvSipPhone.SelectedRows.Count - 1
                        For Each objRow In dgvSipPhone.SelectedRows
                            arrDevice(i) = objRow.Cells(4).Value
                            i = i - 1
                        Next

                        g_oCfgThread.EditCfgParamInDevice(arrDevice)
                    End If
                Else
                    MsgBox("The selected rows contain unreachable devices." & vbCrLf &
                           "Please refresh the table or unselect the unreachable devices to continue.",
                           MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                End If
            Else
                MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            End If
        Else
            MsgBox("Please select target device(s)", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If
    End Sub

#End Region


    'change password part
    Private Sub chkEnableCtmClPwdChange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableCtmClPwdChange.CheckedChanged
        ' Enables the two CTM/CL password boxes with the check state. The shared start button is
        ' enabled whenever either password-change option is checked.
        If chkEnableCtmClPwdChange.Checked = True Then
            txtFirstPwd.Enabled = True
            txtFirstPwd.ReadOnly = False
            txtSecondPwd.Enabled = True
            txtSecondPwd.ReadOnly = False
        Else
            txtFirstPwd.Enabled = False
            txtFirstPwd.ReadOnly = True
            txtSecondPwd.Enabled = False
            txtSecondPwd.ReadOnly = True
        End If

        If chkEnableCtmClPwdChange.Checked Or chkEnableLsSeriesPwdChange.Checked Then
            cmdStartChangeAllPwd.Enabled = True
        Else
            cmdStartChangeAllPwd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the CheckedChanged handler, this one leaves cmdStartChangeAllPwd as it is and only
    ''' locks or unlocks the two password boxes.
    ''' </summary>
    Private Sub chkEnableCtmClPwdChange_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableCtmClPwdChange.EnabledChanged
        If chkEnableCtmClPwdChange.Enabled = True Then
            If chkEnableCtmClPwdChange.Checked = True Then
                txtFirstPwd.Enabled = True
                txtFirstPwd.ReadOnly = False
                txtSecondPwd.Enabled = True
                txtSecondPwd.ReadOnly = False
            Else
                txtFirstPwd.Enabled = False
                txtFirstPwd.ReadOnly = True
                txtSecondPwd.Enabled = False
                txtSecondPwd.ReadOnly = True
            End If
        Else
            txtFirstPwd.Enabled = False
            txtFirstPwd.ReadOnly = True
            txtSecondPwd.Enabled = False
            txtSecondPwd.ReadOnly = True
        End If
    End Sub


    ''' <summary>
    ''' Same rule for the three LS series password boxes, ending with the same shared check for the
    ''' start button, so either handler leaves it consistent.
    ''' </summary>
    Private Sub chkEnableLsSeriesPwdChange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableLsSeriesPwdChange.CheckedChanged
        If chkEnableLsSeriesPwdChange.Checked = True Then
            txtLsSeriesOldPwd.Enabled = True
            txtLsSeriesOldPwd.ReadOnly = False
            txtLsSeriesNewPwd.Enabled = True
            txtLsSeriesNewPwd.ReadOnly = False
            txtLsSeriesConfirmPwd.Enabled = True
            txtLsSeriesConfirmPwd.ReadOnly = False
        Else
            txtLsSeriesOldPwd.Enabled = False
            txtLsSeriesOldPwd.ReadOnly = True
            txtLsSeriesNewPwd.Enabled = False
            txtLsSeriesNewPwd.ReadOnly = True
            txtLsSeriesConfirmPwd.Enabled = False
            txtLsSeriesConfirmPwd.ReadOnly = True
        End If

        If chkEnableCtmClPwdChange.Checked Or chkEnableLsSeriesPwdChange.Checked Then
            cmdStartChangeAllPwd.Enabled = True
        Else
            cmdStartChangeAllPwd.Enabled = False
        End If
    End Sub


End Class
