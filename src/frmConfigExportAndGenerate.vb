Public Class frmConfigExportAndGenerate

    ''' <summary>
    ''' Guards the four index/series dictionaries while they are filled. It also guards the two
    ''' index counters that CreateCfgByExtention and CreateCfgByMac pre-increment to claim work, and
    ''' the completion count in GenerateCfgProc. One lock covers all of them, so one item's claiming
    ''' step never interleaves with another's.
    ''' </summary>
    Private m_oExtensionNumLock As New Object
    Private m_oReadCfgSettingLock As New Object

    ''' <summary>
    ''' The key is a dense 0-based index assigned in reading order, the CTM/CL sheet first and then
    ''' LS; the value is the extension. ExcelUserSettingHeaderToParamByExtension walks keys
    ''' 0..Count-1 and the work items look up the index they claim, so the keys must stay
    ''' consecutive with no gaps.
    ''' </summary>
    Private m_dictIndexToExtension As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps an extension to a series name (a ModelSeries value's ToString). It decides whether
    ''' CreateCfgByExtention takes the CTM/CL branch or the LS branch, and which sheet and key
    ''' column are read for that row.
    ''' </summary>
    Private m_dictExtensionToSeries As New Dictionary(Of String, String)
    ''' <summary>
    ''' Same layout as m_dictIndexToExtension but for MAC addresses, stored upper-cased so that
    ''' duplicate checks and file names do not depend on the case typed in the workbook.
    ''' </summary>
    Private m_dictIndexToMacAddress As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps an upper-cased MAC address to a series name; it plays the role of
    ''' m_dictExtensionToSeries for the MAC-based branch.
    ''' </summary>
    Private m_dictMacToSeries As New Dictionary(Of String, String)
    Private m_dictUserExcelHeaderToFieldName As New Dictionary(Of Integer, String)
    Private m_dictGoldenCfgFieldAndParams As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' For each extension index, a LinkedList whose head is the extension itself and whose
    ''' following items are "header=value" strings for that row.
    ''' ExcelUserSettingHeaderToParamByExtension writes it before any work item is queued,
    ''' CreateCfgByExtention reads it, and the last finishing work item clears it.
    ''' </summary>
    Private m_dictLinkListByExtension As New Dictionary(Of Integer, LinkedList)
    ''' <summary>
    ''' MAC counterpart of m_dictLinkListByExtension, with the upper-cased MAC address as head item;
    ''' filled by ExcelUserSettingHeaderToParamByMac and read by CreateCfgByMac.
    ''' </summary>
    Private m_dictLinkListByMac As New Dictionary(Of Integer, LinkedList)

    ''' <summary>
    ''' Dated output folder for the current run, "&lt;data
    ''' path&gt;\Opt66_Output\&lt;yyyyMMdd&gt;_&lt;version&gt;". It is set before the worker starts,
    ''' and RemoveOutputFolder deletes it if the run fails or is stopped.
    ''' </summary>
    Private m_szCfgGenerateFolderName As String
    ''' <summary>
    ''' Holds an OperState value. EnableGUI reads it to decide which generate button is disabled and
    ''' which one stays enabled with its caption switched to "Stop Generate".
    ''' </summary>
    Private m_iState As Integer

    ''' <summary>
    ''' Last extension index claimed. It is reset to -1 for each run because CreateCfgByExtention
    ''' increments before reading, so the first work item gets index 0, the second 1, and so on.
    ''' </summary>
    Private m_iSipAccount1UserNameIndex As Integer
    ''' <summary>
    ''' Last MAC index claimed; reset to -1 and advanced the same way by CreateCfgByMac.
    ''' </summary>
    Private m_iMacIndex As Integer
    ''' <summary>
    ''' Number of work items that have finished. GenerateCfgProc compares it with the item total to
    ''' find the item that finalizes the run.
    ''' </summary>
    Private m_iGenerateThreadIndexCount As Integer
    ''' <summary>
    ''' Set by any failing work item and not cleared during a run, so one failure among many items
    ''' still makes the last item delete the output folder.
    ''' </summary>
    Private m_bCfgGenItemFailed As Boolean = False
    ''' <summary>
    ''' Version number parsed from txtVersionNum when generation starts. It is written into each
    ''' ConfigVersion field, and DoIncrementCfgVersionNum saves this value plus one after a fully
    ''' successful run.
    ''' </summary>
    Private m_iCfgVersionNum As Integer
    Private m_bHaveMacColumn As Boolean
    ''' <summary>
    ''' Copied from chkExportToSingleFolder at the start of a run. When True, every file goes
    ''' straight into the EXT or MAC folder, named by its extension or MAC, instead of one subfolder
    ''' per phone.
    ''' </summary>
    Private m_bGenFilesInSingleFolder As Boolean = False
    Private m_szMasterFileGenerateFolderName As String
    Private m_szMasterFileGenerateFileName As String
    Private m_iReadCfgSettingIndex As Integer
    Private m_iReadCfgSettingThreadIndexCount As Integer
    ''' <summary>
    ''' Copy of cboOutputOption.SelectedIndex so the worker and pool threads read a plain integer. 0
    ''' is extension and MAC, 1 is MAC only and 2 is extension only, matching the item order added
    ''' in Load.
    ''' </summary>
    Private m_icboOutputOption As Integer
    ''' <summary>
    ''' Stop flag shared by both generation runs. The click handlers set it when their button shows
    ''' a stop caption, and the worker code checks it between steps and inside loops, then ends at
    ''' its error path.
    ''' </summary>
    Private m_bCfgGenStopRequest As Boolean = False
    ''' <summary>
    ''' Start folder of the CTM/CL single-file dialog: at first the root of the data path's drive,
    ''' then the folder of the last chosen file.
    ''' </summary>
    Private m_szCtmClOpenSingleFileDialogPath = System.IO.Directory.GetDirectoryRoot(g_szDataPath)
    Private m_szLsOpenFileDialogPath = System.IO.Directory.GetDirectoryRoot(g_szDataPath)
    ''' <summary>
    ''' Operation that currently owns the form's buttons; Idle while nothing is running.
    ''' </summary>
    Private Enum OperState
        Idle = 0
        CfgGenerate = 1
        MasterExcelGenerate = 2
    End Enum

    ''' <summary>
    ''' The values follow the order of the three items added to cboOutputOption in Load, so they
    ''' line up with m_icboOutputOption.
    ''' </summary>
    Private Enum GenerateToFolder
        MacAndExtension = 0
        MacOnly = 1
        ExtensionOnly = 2
    End Enum

    ''' <summary>
    ''' Fills the output-option list, loads the saved cfg version number and sets the initial
    ''' enabled state. The series groups start disabled and GuiAddAllModelsToCheckedList then
    ''' enables them according to the selected models.
    ''' </summary>
    Private Sub frmConfigExportAndGenerate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' One-element key and result arrays: ReadSHPToolIniFile takes parallel arrays of keys and
        ' values, and only the version number is needed here.
        Dim oReadCfgFileKeyName(0) As String
        Dim aszReturnString(0) As String
        Dim eRet As ErrorCode

        Me.Text = "Configuration File Generator"

        cboOutputOption.Items.Clear()
        cboOutputOption.Items.Add("Mac Address and Extension")
        cboOutputOption.Items.Add("Mac Address")
        cboOutputOption.Items.Add("Extension")
        cboOutputOption.SelectedIndex = 0

        txtVersionNum.ReadOnly = True
        oReadCfgFileKeyName(0) = "CfgVerNum"
        ' Uses the same "CfgVerNum" key that cmdEditVersionNum_Click and DoIncrementCfgVersionNum
        ' save. On failure the text box stays empty, which the Integer.TryParse in
        ' cmdGenerateCfgFile_Click later rejects.
        eRet = frmMain.ReadSHPToolIniFile(g_szShpToolFilePath, oReadCfgFileKeyName, aszReturnString)
        If eRet = ErrorCode.Ok Then
            txtVersionNum.Text = aszReturnString(0)
        Else
            MsgBox("Error: [" & eRet.ToString & "]" & vbNewLine & "Read cfg version number in 'SHPTool.txt' fail.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        End If

        ' Disabled first, so that after the model list loads only the groups for series with a
        ' selected model end up enabled.
        gpCtmClSeriesConfigFile.Enabled = False
        gpLsSeriesConfigFile.Enabled = False
        gpStep3.Enabled = False
        gpStep4.Enabled = False
        ' Folder mode is the default golden source for CTM/CL. The four statements after it set
        ' the same enabled states as its CheckedChanged handler, so the state holds even when the
        ' check does not change.
        optCtmClSeriesGoldenCfgFolderSelect.Checked = True
        txtPhoneConfigFileDirPath.Enabled = True
        cmdPhoneConfigFileDirPath.Enabled = True
        txtPhoneConfigSingleFilePath.Enabled = False
        cmdPhoneConfigSingleFilePath.Enabled = False
        chkEnablePhoneConfigHsMenu.Visible = False ''UI
        cmdPhoneConfigHsMenu.Visible = False ''UI

        ' Idle makes EnableGUI toggle both generate buttons together.
        m_iState = OperState.Idle

        ' check model list
        GuiAddAllModelsToCheckedList()

    End Sub

    ''' <summary>
    ''' Rebuilds the checked list from g_dicAllModel in its enumeration order. For each model marked
    ''' selected it checks the item and enables the matching group: generation 1 enables the CTM/CL
    ''' group, any other generation the LS group, and either one enables steps 3 and 4.
    ''' </summary>
    Private Sub GuiAddAllModelsToCheckedList()
        Dim oCurModel As KeyValuePair(Of String, clsModel)

        Call chklstAllModels.Items.Clear()
        For Each oCurModel In g_dicAllModel
            chklstAllModels.Items.Add(oCurModel.Value.m_szName)
            If oCurModel.Value.m_bIsSelected = True Then
                ' Count - 1 is the index of the item just added.
                chklstAllModels.SetItemChecked(chklstAllModels.Items.Count - 1, True)

                If oCurModel.Value.m_iGeneration = 1 Then
                    gpCtmClSeriesConfigFile.Enabled = True ''UI - gpCtmClSeriesConfigFile
                Else
                    gpLsSeriesConfigFile.Enabled = True ''UI - gpLsSeriesConfigFile
                End If
                gpStep3.Enabled = True ''UI
                gpStep4.Enabled = True ''UI

            End If
        Next
    End Sub

    ''' <summary>
    ''' Forces the LS-only selection and hides the CTM/CL choices and group, together with the
    ''' handset-menu controls.
    ''' </summary>
    Private Sub LockMmiFunc()
        optSelectLsSeriesOnly.Checked = True
        optSelectCtmClSeriesOnly.Visible = False
        optSelectAllSeries.Visible = False
        gpCtmClSeriesConfigFile.Visible = False

        chkEnablePhoneConfigHsMenu.Visible = False
        cmdPhoneConfigHsMenu.Visible = False
    End Sub

    Private Sub cmdPhoneConfigFileDirPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhoneConfigFileDirPath.Click
        objFolderBrowserDialog.Description = "Select the cfg folder:"
        objFolderBrowserDialog.RootFolder = Environment.SpecialFolder.Desktop
        ' Only an OK result replaces the path; cancelling keeps the current text.
        If objFolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPhoneConfigFileDirPath.Text = objFolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub cmdPhoneConfigSingleFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhoneConfigSingleFilePath.Click
        oCtmClOpenSingleFileDialog.InitialDirectory = m_szCtmClOpenSingleFileDialogPath
        oCtmClOpenSingleFileDialog.Title = "Select a single configuration file"
        oCtmClOpenSingleFileDialog.Filter = "Config File (*.cfg)|*.cfg"
        oCtmClOpenSingleFileDialog.RestoreDirectory = True
        If oCtmClOpenSingleFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPhoneConfigSingleFilePath.Text = oCtmClOpenSingleFileDialog.FileName
            ' Remembers the chosen folder for the next time this dialog opens; the LS dialog does
            ' the same with its own field.
            m_szCtmClOpenSingleFileDialogPath = IO.Path.GetDirectoryName(oCtmClOpenSingleFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdPhoneConfigLsSeriesFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPhoneConfigLsSeriesFilePath.Click
        oLsOpenFileDialog.InitialDirectory = m_szLsOpenFileDialogPath
        oLsOpenFileDialog.Title = "Select a configuration file"
        oLsOpenFileDialog.Filter = "Config File (*.cfg)|*.cfg"
        oLsOpenFileDialog.RestoreDirectory = True
        If oLsOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPhoneConfigLsSeriesFilePath.Text = oLsOpenFileDialog.FileName
            m_szLsOpenFileDialogPath = IO.Path.GetDirectoryName(oLsOpenFileDialog.FileName)
        End If
    End Sub

    Private Sub cmdUserSettingExcelPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUserSettingExcelPath.Click
        objOpenFileDialog.InitialDirectory = g_szOpenFileDialogPath
        objOpenFileDialog.Title = "Select a specific setting file"
        objOpenFileDialog.Filter = "Excel (*.xlsx)|*.xlsx"
        objOpenFileDialog.RestoreDirectory = True
        If objOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtUserSettingExcelPath.Text = objOpenFileDialog.FileName
            ' The workbook dialog stores its folder in the shared g_szOpenFileDialogPath instead
            ' of a field of this form.
            g_szOpenFileDialogPath = IO.Path.GetDirectoryName(objOpenFileDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' The button toggles between "Change", which unlocks the version box, and "Save", which
    ''' validates and stores the number. While the button shows "Save", cmdClose_Click and
    ''' CheckReadyForGenerate refuse to continue.
    ''' </summary>
    Private Sub cmdEditVersionNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditVersionNum.Click
        Dim i As Integer

        If cmdEditVersionNum.Text = "Change" Then
            cmdEditVersionNum.Text = "Save"
            txtVersionNum.ReadOnly = False
            txtVersionNum.BackColor = Color.MediumSpringGreen
        Else
            ' Each character must have a code from 48 to 57, that is, a digit. "12a" fails at 'a';
            ' an empty text passes this loop but then fails in CInt.
            For i = 0 To txtVersionNum.TextLength - 1
                If Not ((Asc(txtVersionNum.Text.Substring(i, 1)) > 47) And (Asc(txtVersionNum.Text.Substring(i, 1)) < 58)) Then
                    MsgBox("Error: The version number is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                End If
            Next
            ' CInt throws for an empty string or for digits beyond Integer.MaxValue, such as
            ' "99999999999". The Catch turns that into the same invalid-number message and leaves
            ' the box editable.
            Try
                If CInt(txtVersionNum.Text) < 0 Then
                    MsgBox("Error: The version number is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("Error: The version number is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            End Try

            cmdEditVersionNum.Text = "Change"
            txtVersionNum.ReadOnly = True
            txtVersionNum.BackColor = Color.White
            ' Persisted under "CfgVerNum" in the SHPTool settings file, the key Load reads back.
            modGlobal.SaveFileSetting(modGlobal.g_szShpToolFilePath, "CfgVerNum", txtVersionNum.Text)
        End If
    End Sub

    ''' <summary>
    ''' Creates the folder first so OpenFolder always has a folder to open in the shell.
    ''' </summary>
    Private Sub cmdViewOption66Folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewOption66Folder.Click
        Dim szFolerPath As String

        szFolerPath = g_szDataPath & "\" & "Opt66_Output"

        If Dir(szFolerPath, vbDirectory) = "" Then
            MkDir(szFolerPath)
        End If

        ' The Idle state makes EnableGUI disable both generate buttons while the folder is being
        ' opened; the call after OpenFolder enables them again.
        m_iState = OperState.Idle
        EnableGUI(False)

        OpenFolder(szFolerPath)

        EnableGUI(True)
    End Sub

    ''' <summary>
    ''' The button caption selects the action: "Generate cfg File" starts a run, and any other
    ''' caption ("Stop Generate" during a run) requests a stop. Only checks that fail before the
    ''' worker starts fall through to the "terminated" message at the end.
    ''' </summary>
    Private Sub cmdGenerateCfgFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGenerateCfgFile.Click
        Dim szFullCfgFolderPath As String

        szFullCfgFolderPath = g_szDataPath & "\" & "Opt66_Output"

        If cmdGenerateCfgFile.Text = "Generate cfg File" Then

            ' The folder name pattern is "<yyyyMMdd>_<version text>", so running twice on the same
            ' day with the same version reaches the overwrite prompt in CheckOutputFolderExist.
            Dim time As String = Date.Now.ToString("yyyyMMdd")
            m_szCfgGenerateFolderName = szFullCfgFolderPath & "\" & time & "_" & txtVersionNum.Text

            m_bCfgGenStopRequest = False

            ' Shared run state is reset before any worker exists. The index counters start at -1
            ' because each work item pre-increments them to claim its index.
            m_dictLinkListByExtension.Clear()
            m_dictLinkListByMac.Clear()
            m_iSipAccount1UserNameIndex = -1
            m_iMacIndex = -1
            m_iGenerateThreadIndexCount = 0
            m_bCfgGenItemFailed = False
            ' Parsed again here because the version box can hold any text loaded from the settings
            ' file; this exit skips the "terminated" message below.
            If Not Integer.TryParse(txtVersionNum.Text, m_iCfgVersionNum) Then
                MsgBox("Error: The version number is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Sub
            End If
            ' Read once here, so the pool threads do not read the check box.
            m_bGenFilesInSingleFolder = chkExportToSingleFolder.Checked

            ' Input checks come first, then the overwrite question. If either returns False, the
            ' handler ends at the message below with nothing started.
            If CheckReadyForGenerate() = True Then
                If CheckOutputFolderExist(szFullCfgFolderPath, m_szCfgGenerateFolderName) = True Then
                    ' The state is set before EnableGUI(False), so this button stays enabled with
                    ' the caption "Stop Generate" and the master button is disabled.
                    Me.m_iState = OperState.CfgGenerate
                    Me.EnableGUI(False)

                    ' The background thread keeps the form responsive and lets this handler
                    ' return. That thread ends after queueing the work items, and the last work
                    ' item, not this handler, re-enables the form.
                    Dim Thread_StartGenerateProc As New System.Threading.Thread(AddressOf StartGenerateCfgProc)
                    ' A background thread does not keep the process alive when the application
                    ' exits.
                    Thread_StartGenerateProc.IsBackground = True
                    Thread_StartGenerateProc.Start()
                    Exit Sub
                End If
            End If
        Else ' cmdGenerateCfgFile.Text = "Stop Generate"
            ' Only raises the flag; running steps notice it at their next check. The button stays
            ' disabled with "Stop Request" until DoEnableGUI restores it at the end of the run.
            m_bCfgGenStopRequest = True

            cmdGenerateCfgFile.Text = "Stop Request"
            cmdGenerateCfgFile.Enabled = False
            Exit Sub
        End If

        MsgBox("Phone cfg generation is terminated.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        Exit Sub

    End Sub

    Private Sub cmdViewMasterTableFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewMasterTableFolder.Click
        Dim szFolerPath As String

        szFolerPath = g_szDataPath & "\" & "Master_Excel_Output"

        If Dir(szFolerPath, vbDirectory) = "" Then
            MkDir(szFolerPath)
        End If

        ' Same pattern as cmdViewOption66Folder_Click, for the master workbook folder.
        m_iState = OperState.Idle
        EnableGUI(False)

        OpenFolder(szFolerPath)

        EnableGUI(True)
    End Sub

    ''' <summary>
    ''' Same start/stop toggle as cmdGenerateCfgFile_Click, driven by this button's caption and
    ''' sharing m_bCfgGenStopRequest.
    ''' </summary>
    Private Sub cmdMasterConfigFileGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMasterConfigFileGenerate.Click
        If cmdMasterConfigFileGenerate.Text = "Generate Master Configuration Lookup Table" Then

            ' The workbook has a fixed name, so each run replaces the previous one.
            m_szMasterFileGenerateFolderName = g_szDataPath & "\" & "Master_Excel_Output"
            m_szMasterFileGenerateFileName = m_szMasterFileGenerateFolderName & "\" & "CFG_Master_File.xlsx"

            ' Cleared before starting, so a stop requested during an earlier run does not end this
            ' one at its first check.
            m_bCfgGenStopRequest = False
            m_iReadCfgSettingIndex = -1
            m_iReadCfgSettingThreadIndexCount = 0

            If CheckReadyForGenerate() = True Then
                Dim oMasterFileFolder As IO.DirectoryInfo
                oMasterFileFolder = New IO.DirectoryInfo(m_szMasterFileGenerateFolderName)

                ' The whole output folder is deleted and recreated so no previous workbook
                ' remains. If anything in it is open elsewhere, Delete throws and the run ends at
                ' LabelErrorProc before any thread starts.
                If oMasterFileFolder.Exists = True Then
                    Try
                        oMasterFileFolder.Delete(True)
                        oMasterFileFolder.Create()
                    Catch ex As Exception 'cannot delete
                        MsgBox("Error: The process cannot access the directory" & vbNewLine & "'" & m_szMasterFileGenerateFolderName & "' because it is being used by another process.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                        GoTo LabelErrorProc
                    End Try
                Else
                    oMasterFileFolder.Create()
                End If

                ' Set before EnableGUI(False), so this button stays enabled as "Stop Generate"
                ' while the cfg button is disabled.
                m_iState = OperState.MasterExcelGenerate
                Me.EnableGUI(False)

                Dim Thread_StartGenerateMasterExcelProc As New System.Threading.Thread(AddressOf StartGenerateMasterExcelProc)
                Thread_StartGenerateMasterExcelProc.IsBackground = True
                Thread_StartGenerateMasterExcelProc.Start()

                Exit Sub
            End If
        Else
            m_bCfgGenStopRequest = True
            cmdMasterConfigFileGenerate.Text = "Stop Request"
            cmdMasterConfigFileGenerate.Enabled = False
            Exit Sub
        End If

' Reached only when the folder cannot be cleared or CheckReadyForGenerate fails; successful starts
' and stop requests exit earlier.
LabelErrorProc:

        MsgBox("Master config file generation is terminated.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        Exit Sub
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' "Save" means the version box is unlocked with unsaved text, so closing is refused until
        ' it is saved.
        If cmdEditVersionNum.Text = "Save" Then
            MsgBox("Please save the global version number before exit.")
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Runs on a background thread and validates the workbook's CTM/CL sheet: MAC addresses must be
    ''' unique if that column exists, and extensions must be unique. It then creates the output
    ''' workbook, collects every "name=value" line of the golden folder's cfg files, writes them to
    ''' DefaultValues, and splits them into core and web fields for CoreCfgParams. Finally it copies
    ''' the source workbook's page data, together with the web fields, into the output. Every
    ''' failure or stop ends at LabelGenerateMasterExcelError, which reports the end of the run and
    ''' re-enables the form.
    ''' </summary>
    Private Sub StartGenerateMasterExcelProc()
        Dim szFullCfgFolderPath As String
        Dim szMasterFilePath As String
        Dim aoCfgFileInfo() As IO.FileInfo
        Dim oCfgFile As IO.FileInfo
        Dim aszMacAddress() As String = Nothing
        Dim aszExcelCfgName() As String = Nothing
        Dim aszExcelFieldName() As String = Nothing
        Dim bHaveMacAddressColumn As Boolean = False
        Dim dictIndexToMacAddress As New Dictionary(Of Integer, String)
        Dim aszUserName() As String = Nothing
        Dim dictIndexToUserName As New Dictionary(Of Integer, String)
        Dim dictIndexAndUserNameToCfgFieldParam As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim dictDeviceCfgNameToFieldNameAndParams As New Dictionary(Of String, String)
        Dim oCfgKey As Object = New Object
        Dim szCfgKey As String
        Dim i As Integer
        Dim eRet As ErrorCode
        Dim szErrorString As String = ""
        Dim bRes As Boolean
        Dim aszDeviceCfgNameToFieldName() As String
        Dim aszDeviceParams() As String

        ' The text boxes are read from this worker thread; EnableGUI(False) made them read-only
        ' before the thread started, so the user cannot edit them during the run.
        szFullCfgFolderPath = txtPhoneConfigFileDirPath.Text
        szMasterFilePath = txtUserSettingExcelPath.Text

        m_dictUserExcelHeaderToFieldName.Clear()
        m_dictGoldenCfgFieldAndParams.Clear()

        ''Key is column index, Value is param
        eRet = g_SL.GetCfgAndFieldNameFromExcelHeader(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, aszExcelCfgName, aszExcelFieldName, bHaveMacAddressColumn, szErrorString)
        ' bHaveMacAddressColumn comes from the same header read and decides whether the MAC column
        ' below is checked.
        If eRet <> ErrorCode.Ok Then
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read Excel file fail.")
            GoTo LabelGenerateMasterExcelError
        End If

        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateMasterExcelError

        ' When the sheet has a MacAddress column, every value must be unique ignoring case and
        ' usable as a file name, and a column with no values ends the run.
        If bHaveMacAddressColumn = True Then
            eRet = g_SL.ReadExcelColumn(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, "MacAddress", aszMacAddress, szErrorString)
            If eRet = ErrorCode.Ok Then
                If aszMacAddress IsNot Nothing Then
                    For i = 0 To aszMacAddress.Length - 1
                        ' Values are compared upper-cased, so "ab12" and "AB12" count as
                        ' duplicates.
                        If dictIndexToMacAddress.ContainsValue(aszMacAddress(i).ToUpper) = False Then
                            ' CharacterFormatCheck shows its own message, so only the jump is
                            ' needed here.
                            If CharacterFormatCheck("MAC address", aszMacAddress(i)) = False Then
                                GoTo LabelGenerateMasterExcelError '' msgbox in character format check function
                            End If
                            dictIndexToMacAddress.Add(i, aszMacAddress(i).ToUpper)
                        Else
                            Call DoShowMsgBox("Error: MAC address (" & aszMacAddress(i).ToUpper & ") in the phone specific settings excel file is duplicated.")
                            GoTo LabelGenerateMasterExcelError
                        End If
                    Next
                Else
                    Call DoShowMsgBox("Please fill all the MAC addresses in phone specific settings excel before master config file generation.")
                    GoTo LabelGenerateMasterExcelError
                End If
            Else
                Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read MAC addresses from Excel file fail.")
                GoTo LabelGenerateMasterExcelError
            End If
        End If

        ''Get userName-col-index pair, read user name from Excel column
        eRet = g_SL.ReadExcelColumn(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, "SIP_account_1/user_name", aszUserName, szErrorString)
        ' Extensions are read from the "SIP_account_1/user_name" column; a Nothing result means
        ' the column held no values and ends the run.
        If eRet = ErrorCode.Ok Then
            If aszUserName IsNot Nothing Then
                For i = 0 To aszUserName.Length - 1
                    ' Unlike MAC addresses, extensions are compared as typed, so "A101" and "a101"
                    ' are both accepted.
                    If Not dictIndexToUserName.ContainsValue(aszUserName(i)) Then
                        If CharacterFormatCheck("extension", aszUserName(i)) = False Then
                            GoTo LabelGenerateMasterExcelError '' msgbox in character format check function
                        End If
                        dictIndexToUserName.Add(i, aszUserName(i))
                    Else
                        Call DoShowMsgBox("Error: Extension number (" & aszUserName(i) & ") in the phone specific settings excel file is duplicated.")
                        GoTo LabelGenerateMasterExcelError
                    End If

                    ' Stop is checked after each extension, so a long column can be interrupted.
                    If m_bCfgGenStopRequest = True Then GoTo LabelGenerateMasterExcelError
                Next
            Else
                Call DoShowMsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No extension number exist in Excel file.")
                GoTo LabelGenerateMasterExcelError
            End If
        Else
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read extension number from Excel file fail.")
            GoTo LabelGenerateMasterExcelError
        End If

        'Save master excel sheet
        If Not System.IO.Directory.Exists(m_szMasterFileGenerateFolderName) Then
            ' Recreates the folder if it disappeared after the click handler recreated it.
            System.IO.Directory.CreateDirectory(m_szMasterFileGenerateFolderName)
        End If

        ''Create empty spreadsheet in WorkBook
        eRet = g_SL.CreateBlankSheet(m_szMasterFileGenerateFileName, ModelSeries.CTM_CL_Series.ToString, szErrorString)
        ' The blank sheet is named after the CTM/CL series, and the later writes in this procedure
        ' target the same output file.
        If eRet <> ErrorCode.Ok Then
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] Create spreadsheet 'SipCfgParams' fail.")
            GoTo LabelGenerateMasterExcelError
        End If

        ''Read cfg file content
        If szFullCfgFolderPath = "" Then
            ' Master generation reads only the CTM/CL golden folder, so an empty folder path ends
            ' the run even when only LS models are selected. By this point the blank workbook has
            ' already been created.
            Call DoShowMsgBox("Please input the golden configuration folder for CTM and CL series.")
            GoTo LabelGenerateMasterExcelError
        End If
        Dim oCfgFileFullPath As IO.DirectoryInfo = New IO.DirectoryInfo(szFullCfgFolderPath)
        ' Only *.cfg files directly inside the folder are read; subfolders are not searched.
        aoCfgFileInfo = oCfgFileFullPath.GetFiles("*.cfg")
        If aoCfgFileInfo.Length > 0 Then
            For Each oCfgFile In aoCfgFileInfo
                Dim aszFileCfgNameToFieldName() As String = Nothing
                Dim aszFileParams() As String = Nothing
                ' GetCfgFileContent reports through bRes whether the file gave usable lines; a
                ' file it rejects or skips is left out without stopping the run.
                eRet = GetCfgFileContent(szFullCfgFolderPath, oCfgFile.Name, bRes, aszFileCfgNameToFieldName, aszFileParams)
                If eRet <> ErrorCode.Ok Then GoTo LabelGenerateMasterExcelError
                If bRes = True Then
                    For i = 0 To aszFileCfgNameToFieldName.Length - 1
                        ' Keys carry the file name, so equal field names from different files do
                        ' not collide; within one file the first occurrence of a field wins. For
                        ' example, audio_settings_1.cfg containing "codec.4=0" gives the key
                        ' "audio_settings_1/codec_C46_4" with the value "0".
                        If dictDeviceCfgNameToFieldNameAndParams.ContainsKey(aszFileCfgNameToFieldName(i)) = False Then
                            dictDeviceCfgNameToFieldNameAndParams.Add(aszFileCfgNameToFieldName(i), aszFileParams(i))
                        End If
                    Next
                End If

                If m_bCfgGenStopRequest = True Then GoTo LabelGenerateMasterExcelError
            Next
        Else
            Call DoShowMsgBox("Error: No files exist in path:" & vbNewLine & "'" & szFullCfgFolderPath & "'")
            GoTo LabelGenerateMasterExcelError
        End If

        ''Convert to full Cfg-Name and full Field-Name
        aszDeviceCfgNameToFieldName = Nothing
        aszDeviceParams = Nothing

        ' Turns the dictionary into two parallel arrays for WriteExcelAll, in the dictionary's
        ' enumeration order: element i of the name array pairs with element i of the value array.
        i = 0
        ' Keys is held in an Object, so the For Each below is late-bound, and szCfgKey receives
        ' each key as a String.
        oCfgKey = dictDeviceCfgNameToFieldNameAndParams.Keys()
        For Each szCfgKey In oCfgKey
            ' Both arrays start as Nothing and grow by one element per key with ReDim Preserve.
            ReDim Preserve aszDeviceCfgNameToFieldName(i)
            ReDim Preserve aszDeviceParams(i)

            aszDeviceCfgNameToFieldName(i) = szCfgKey
            aszDeviceParams(i) = dictDeviceCfgNameToFieldNameAndParams.Item(szCfgKey)
            i += 1

            If m_bCfgGenStopRequest = True Then GoTo LabelGenerateMasterExcelError
        Next

        ''Write to 'DefaultValues' spreadsheet from Cfg Name / Field Name
        eRet = g_SL.WriteExcelAll(m_szMasterFileGenerateFileName, "DefaultValues", aszDeviceCfgNameToFieldName, aszDeviceParams, szErrorString)
        If eRet <> ErrorCode.Ok Then
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] Write spreadsheet 'DefaultValues' fail.")
            GoTo LabelGenerateMasterExcelError
        End If

        ''Write 'CoreCfgParams' spreadsheet: Cfg-Name and Field-Name of the Core section
        Dim aszCoreCfgToFieldName() As String = Nothing
        Dim aszCoreParams() As String = Nothing
        Dim aszWebCfgToFieldName() As String = Nothing
        Dim aszWebParams() As String = Nothing
        ' Core names are a fixed list whose entries missing from the golden files keep a
        ' placeholder value. All other names become web fields, which are used only in the page
        ' write below.
        ClassifyCfgAndFieldToParamsFunc(aszDeviceCfgNameToFieldName, aszDeviceParams, aszCoreCfgToFieldName, aszCoreParams, aszWebCfgToFieldName, aszWebParams)
        ' CoreCfgParams receives the full fixed core list, including core fields that no golden
        ' file contained.
        eRet = g_SL.WriteExcelAll(m_szMasterFileGenerateFileName, "CoreCfgParams", aszCoreCfgToFieldName, aszCoreParams, szErrorString)
        If eRet <> ErrorCode.Ok Then
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] Write spreadsheet 'CoreCfgParams' fail.")
            GoTo LabelGenerateMasterExcelError
        End If

        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateMasterExcelError

        ' Keyed by integer, each value a name-to-value dictionary; filled from the source
        ' workbook's CTM/CL data and passed on to the page write together with the web fields.
        Dim dictPageNameToCfgField As New Dictionary(Of Integer, Dictionary(Of String, String))
        ''Read WorkBook
        eRet = g_SL.ReadExcelCfgParamWholePage(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, dictPageNameToCfgField, szErrorString)
        ' A failure of either the page read or the page write falls through to the generic
        ' terminated message, with no error text of its own.
        If eRet = ErrorCode.Ok Then '' ok
            ''Write WorkBook
            eRet = g_SL.WriteExcelCfgParamWholePage(m_szMasterFileGenerateFileName, ModelSeries.CTM_CL_Series.ToString, aszWebCfgToFieldName, aszWebParams, dictPageNameToCfgField, szErrorString)
            If eRet = ErrorCode.Ok Then '' ok
                Call DoShowMsgBox("Operation Finished." & vbNewLine & "File: [" & m_szMasterFileGenerateFileName & "] is created.")
                ' Exit Sub keeps the success path from running into the error label below.
                Call DoEnableGUI()
                Exit Sub
            End If
        End If

LabelGenerateMasterExcelError:
        ' Shown through Invoke because this runs on the worker thread; DoEnableGUI then restores
        ' both buttons whatever the cause.
        Call DoShowMsgBox("Master config file generation is terminated.")
        Call DoEnableGUI()
    End Sub

    Private Function GetCfgFileContent(ByVal szMasterFilePath As String, ByVal szDeviceCfgName As String, ByRef bRetrieveSucess As Boolean, ByRef aszDeviceCfgNameToFieldName() As String, ByRef aszDeviceParams() As String) As ErrorCode
        Dim oStreamReader As IO.StreamReader
        Dim aszTempCfgFieldParam() As String = Nothing
        Dim aszFieldParams() As String = Nothing
        Dim i As Integer
        Dim iCount As Integer = 0

        ' Cleared first, so every early exit reports that nothing was retrieved.
        bRetrieveSucess = False
        ' These two files are skipped before any reading, so they are never part of the master
        ' data.
        If szDeviceCfgName = "appl_version_log.cfg" Or szDeviceCfgName = "star_codes.cfg" Then GoTo LabelOk

        Dim szTempCfgName As String
        Dim szTempParams As String


        Try
            oStreamReader = New IO.StreamReader(szMasterFilePath & "\" & szDeviceCfgName)
            ' The whole text is trimmed, so leading and trailing blank lines disappear; carriage
            ' returns are removed and the text is split on line feeds, one element per line.
            aszTempCfgFieldParam = oStreamReader.ReadToEnd.Trim.Replace(vbCr, "").Split(vbLf)
            oStreamReader.Close()

            ' Every remaining line must contain '=', including a '#' comment or an empty line
            ' between settings, so one such line rejects the whole file.
            For i = 0 To aszTempCfgFieldParam.Length - 1
                If InStr(aszTempCfgFieldParam(i), "=") = 0 Then
                    bRetrieveSucess = False
                    Exit Function
                End If
            Next
            bRetrieveSucess = True
        Catch ex As Exception
            ' The full exception text is shown on the UI thread and the file is skipped.
            Call DoShowMsgBox(ex.ToString)
            bRetrieveSucess = False
            GoTo LabelOk
        End Try

        If bRetrieveSucess = True Then
            For i = 0 To aszTempCfgFieldParam.Length - 1
                aszTempCfgFieldParam(i) = aszTempCfgFieldParam(i).Trim
                ' Lines are trimmed before the comment test, so indented '#' lines are skipped
                ' too; such lines had to contain '=' to pass the first pass.
                If Not aszTempCfgFieldParam(i).StartsWith("#") Then
                    ' IndexOf > 0 also requires a non-empty name before '=', so a line like "=5"
                    ' is skipped.
                    If (aszTempCfgFieldParam(i).IndexOf("=") > 0) Then
                        ' Splits only at the first '=', so "key=a=b" gives the name "key" and the
                        ' value "a=b".
                        aszFieldParams = aszTempCfgFieldParam(i).Split(New Char() {"="c}, 2)

                        ' In phone_settings.cfg, "ConfigVersion=3" becomes
                        ' "phone_settings/ConfigVersion". A dotted field such as "user_name.0" in
                        ' phone_users.cfg becomes "phone_users/user_name_C46_0", the form used by
                        ' the core list in ClassifyCfgAndFieldToParamsFunc.
                        szTempCfgName = szDeviceCfgName.Replace(".cfg", "") & "/" & aszFieldParams(0).Replace(".", "_C46_")
                        szTempParams = aszFieldParams(1)

                        ' The ByRef arrays grow by one per accepted line; the caller passes
                        ' Nothing for each file, so entries never carry over between files.
                        ReDim Preserve aszDeviceCfgNameToFieldName(iCount)
                        ReDim Preserve aszDeviceParams(iCount)

                        aszDeviceCfgNameToFieldName(iCount) = szTempCfgName
                        aszDeviceParams(iCount) = szTempParams
                        iCount += 1
                    End If
                End If
            Next
            ' A file made only of '#' lines passes the first pass but yields nothing, so it is
            ' reported as not retrieved.
            If iCount = 0 Then bRetrieveSucess = False
        End If
LabelOk:
        ' The function's result is Nothing, the ErrorCode default, on every path including the
        ' Exit Function above; callers learn the outcome from bRetrieveSucess.
        Return Nothing
    End Function

#Region "Generate by call waiting"
    ''' <summary>
    ''' Runs on the background thread started by cmdGenerateCfgFile_Click. It reads the header lists
    ''' of the enabled series, then reads the extensions and/or MAC addresses according to
    ''' m_icboOutputOption and checks them for duplicates and file-name characters. It then builds
    ''' one LinkedList per row and queues one GenerateCfgProc per item, without waiting for them.
    ''' Any failure or stop before queueing ends at LabelGenerateCfgError.
    ''' </summary>
    Private Sub StartGenerateCfgProc()
        Dim szFileName As String
        Dim oExcelUserNameColumn() As String = Nothing
        Dim oExcelMacAddressColumn() As String = Nothing
        Dim aszCoreSpreadSheetName() As String = Nothing ''all core spreadsheet names, except 'DefaultValues'
        Dim szExcelHeaderName() As String = Nothing
        Dim iUserNameColumnCount As Integer = 0
        Dim bRes As Boolean
        Dim iMacAddressColumnCount As Integer = 0
        Dim dictSeriesToMacAddressColumn As New Dictionary(Of String, Boolean)
        Dim eRet As ErrorCode
        Dim i As Integer
        Dim szErrorString As String = ""
        Dim szExcelErrorString As String = ""
        Dim aszLsHeaderName() As String = Nothing
        Dim aszSpreadSheetName(0) As String
        Dim dictAllPagesData As New Dictionary(Of String, Array)

        ' Read directly from the control on this thread; the box is read-only while the run is
        ' active.
        szFileName = txtUserSettingExcelPath.Text

        ''Clear dictionary before search from Excel
        SyncLock m_oExtensionNumLock
            ' Emptied under the lock so the reads below fill them fresh for this run.
            m_dictIndexToExtension.Clear()
            m_dictExtensionToSeries.Clear()
            m_dictIndexToMacAddress.Clear()
            m_dictMacToSeries.Clear()

        End SyncLock

        ''Read all the column headers from Excel
        If gpCtmClSeriesConfigFile.Enabled = True Then ''UI
            ' Each CTM/CL header becomes "<cfg name>/<field name>", built from the two arrays
            ' returned together; this is the same form as the user-name column name
            ' "SIP_account_1/user_name" used below. bRes is recorded as whether the sheet has a
            ' MacAddress column.
            eRet = g_SL.GetCfgAndFieldNameFromExcelHeader(szFileName, ModelSeries.CTM_CL_Series.ToString, aszCoreSpreadSheetName, szExcelHeaderName, bRes, szExcelErrorString)
            If eRet = ErrorCode.Ok Then
                '' New as System.Array
                For i = 0 To aszCoreSpreadSheetName.Length - 1
                    ' aszSpreadSheetName starts with one element and is grown in place, so its
                    ' length ends up equal to the number of returned headers.
                    ReDim Preserve aszSpreadSheetName(i)
                    aszSpreadSheetName(i) = aszCoreSpreadSheetName(i) & "/" & szExcelHeaderName(i)
                Next
                ' Stored per series name. ExcelUserSettingHeaderToParamByExtension and
                ' ExcelUserSettingHeaderToParamByMac pick the header list by the series recorded
                ' for each row.
                dictAllPagesData.Add(ModelSeries.CTM_CL_Series.ToString, CType(aszSpreadSheetName, Array))
            Else
                ' This error code comes with a detailed text that is shown as is; other codes get
                ' a generic message.
                If eRet = ErrorCode.IllegalRowContentInExcelSheet Then
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] " & szExcelErrorString)
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read phone specific settings excel header fail.")
                End If
                GoTo LabelGenerateCfgError
            End If
            ' Remembered so that the MAC step can refuse a series whose sheet has no MacAddress
            ' column.
            dictSeriesToMacAddressColumn.Add(ModelSeries.CTM_CL_Series.ToString, bRes)
        End If

        If gpLsSeriesConfigFile.Enabled = True Then ''UI
            ' For LS, the header names are used as they are, and bRes tells whether "MacAddress"
            ' is among them.
            eRet = g_SL.CheckExcelHeaderNameExisted(szFileName, ModelSeries.LS_Series.ToString, "MacAddress", aszLsHeaderName, bRes, szExcelErrorString)
            If eRet = ErrorCode.Ok Then
                Dim aszTempSpreadSheetName() As String = Nothing
                ' Reused here as a plain counter for the filtered header array; it is reset again
                ' before extensions are numbered.
                iUserNameColumnCount = 0
                For i = 0 To aszLsHeaderName.Length - 1
                    ' Exclude header 'MacAddress'
                    If Not aszLsHeaderName(i) = "MacAddress" Then
                        ' "MacAddress" is left out because this header list becomes the set of
                        ' fields written into each LS file.
                        ReDim Preserve aszTempSpreadSheetName(iUserNameColumnCount)
                        aszTempSpreadSheetName(iUserNameColumnCount) = aszLsHeaderName(i)
                        iUserNameColumnCount += 1
                    End If
                Next
                dictAllPagesData.Add(ModelSeries.LS_Series.ToString, CType(aszTempSpreadSheetName, Array))
            Else
                If eRet = ErrorCode.IllegalRowContentInExcelSheet Then
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] " & szExcelErrorString)
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read phone specific settings excel header fail.")
                End If
                GoTo LabelGenerateCfgError
            End If
            dictSeriesToMacAddressColumn.Add(ModelSeries.LS_Series.ToString, bRes)
        End If

        ' First stop check, after both header reads.
        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError

        Dim bGenerateByExt As Boolean
        Dim bGenerateByMac As Boolean
        ' Any other combo index leaves both flags False, so neither column is read.
        If m_icboOutputOption = 0 Then 'generate all
            bGenerateByExt = True
            bGenerateByMac = True
        ElseIf m_icboOutputOption = 1 Then ' mac only
            bGenerateByExt = False
            bGenerateByMac = True
        ElseIf m_icboOutputOption = 2 Then ' ext only
            bGenerateByExt = True
            bGenerateByMac = False
        End If

        ' Indices continue across both sheets: three CTM/CL extensions take 0 to 2, and two LS
        ' extensions then take 3 and 4.
        iUserNameColumnCount = 0
        ''Read the extension and assign index of that extension (Key=index, Value=extension)
        ''Find out 'SIP_account_1/user_name' column Excel, add each user name into this dictionary
        '' Step 1: Check GEN1 Excel first
        If bGenerateByExt = True Then
            ' Only series whose group is enabled are read; the enabled state of the groups comes
            ' from the model list.
            If gpCtmClSeriesConfigFile.Enabled = True Then ''UI
                eRet = g_SL.ReadExcelColumn(szFileName, ModelSeries.CTM_CL_Series.ToString, "SIP_account_1/user_name", oExcelUserNameColumn, szExcelErrorString)
                If eRet = ErrorCode.Ok Then
                    If oExcelUserNameColumn IsNot Nothing Then
                        For i = 0 To oExcelUserNameColumn.Length - 1
                            ' The duplicate test runs against every extension collected so far,
                            ' including those from the other sheet, so the same extension on both
                            ' sheets is refused.
                            If Not m_dictIndexToExtension.ContainsValue(oExcelUserNameColumn(i)) Then
                                SyncLock m_oExtensionNumLock
                                    ' Leaving the SyncLock with GoTo still releases the lock,
                                    ' because SyncLock releases it on any exit from the block.
                                    If CharacterFormatCheck("extension", oExcelUserNameColumn(i)) = False Then
                                        GoTo LabelGenerateCfgError '' msgbox in character format check function
                                    End If
                                    ' The key is the running counter, not the row number, so the
                                    ' keys stay consecutive.
                                    m_dictIndexToExtension.Add(iUserNameColumnCount, oExcelUserNameColumn(i))
                                    iUserNameColumnCount += 1
                                    ' Add cannot meet a duplicate key, because the value check
                                    ' above already refused repeated extensions.
                                    m_dictExtensionToSeries.Add(oExcelUserNameColumn(i), ModelSeries.CTM_CL_Series.ToString)
                                End SyncLock
                            Else
                                Call DoShowMsgBox("Error: Extension number (" & oExcelUserNameColumn(i) & ") in the phone specific settings excel file is duplicated.")
                                GoTo LabelGenerateCfgError
                            End If

                            If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError
                        Next
                    Else
                        Call DoShowMsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No extension number exist in Excel spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "'.")
                        GoTo LabelGenerateCfgError
                    End If
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read extension number from Excel spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "' fail.")
                    GoTo LabelGenerateCfgError
                End If

            End If

            '' Step 2: check Ls Series Excel
            If gpLsSeriesConfigFile.Enabled = True Then ''UI
                ' The LS sheet's extension column is "sip_account.1.user_id";
                ' ExcelUserSettingHeaderToParamByExtension uses the same column to find the row
                ' again.
                eRet = g_SL.ReadExcelColumn(szFileName, ModelSeries.LS_Series.ToString, "sip_account.1.user_id", oExcelUserNameColumn, szExcelErrorString)
                If eRet = ErrorCode.Ok Then
                    If oExcelUserNameColumn IsNot Nothing Then
                        'Check the user name that already exist in dictionary index-extension
                        For i = 0 To oExcelUserNameColumn.Length - 1
                            If Not m_dictIndexToExtension.ContainsValue(oExcelUserNameColumn(i)) Then
                                SyncLock m_oExtensionNumLock
                                    If CharacterFormatCheck("extension", oExcelUserNameColumn(i)) = False Then
                                        GoTo LabelGenerateCfgError '' msgbox in character format check function
                                    End If
                                    m_dictIndexToExtension.Add(iUserNameColumnCount, oExcelUserNameColumn(i))
                                    iUserNameColumnCount += 1
                                    m_dictExtensionToSeries.Add(oExcelUserNameColumn(i), ModelSeries.LS_Series.ToString)
                                End SyncLock
                            Else
                                Call DoShowMsgBox("Error: Extension number (" & oExcelUserNameColumn(i) & ") in the phone specific settings excel file is duplicated.")
                                GoTo LabelGenerateCfgError
                            End If

                            If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError
                        Next
                    Else
                        Call DoShowMsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No extension number exist in Excel spreadsheet '" & ModelSeries.LS_Series.ToString & "'.")
                        GoTo LabelGenerateCfgError
                    End If
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read extension number from Excel file spreadsheet '" & ModelSeries.LS_Series.ToString & "' fail.")
                    GoTo LabelGenerateCfgError
                End If

            End If
        End If

        ' Stop check between the extension and MAC steps.
        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError

        ''Read the MAC address and assign index of that extension (Key=index, Value=MAC address)
        ''Find out 'MacAddress' column address in Excel
        '' Step 1: Check GEN1 Excel first
        If bGenerateByMac = True Then
            ' Both presence checks run before any MAC value is read, so a missing column on either
            ' enabled sheet ends the run early.
            If gpCtmClSeriesConfigFile.Enabled = True Then ''UI
                If dictSeriesToMacAddressColumn.Item(ModelSeries.CTM_CL_Series.ToString) = False Then
                    Call DoShowMsgBox("Error: The MAC Address column does not contain in Excel spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "'.")
                    GoTo LabelGenerateCfgError
                End If
            End If

            If gpLsSeriesConfigFile.Enabled = True Then ''UI
                If dictSeriesToMacAddressColumn.Item(ModelSeries.LS_Series.ToString) = False Then
                    Call DoShowMsgBox("Error: The MAC Address column does not exist in Excel spreadsheet '" & ModelSeries.LS_Series.ToString & "'.")
                    GoTo LabelGenerateCfgError
                End If
            End If

            ' MAC indices start at 0 and also continue across the two sheets.
            iMacAddressColumnCount = 0
            If gpCtmClSeriesConfigFile.Enabled = True Then ''UI
                eRet = g_SL.ReadExcelColumn(szFileName, ModelSeries.CTM_CL_Series.ToString, "MacAddress", oExcelMacAddressColumn, szExcelErrorString)
                If eRet = ErrorCode.Ok Then
                    If oExcelMacAddressColumn IsNot Nothing Then
                        For i = 0 To oExcelMacAddressColumn.Length - 1
                            ' Values are compared and stored upper-case, so "ab12" on one sheet
                            ' and "AB12" on the other are duplicates.
                            If Not m_dictIndexToMacAddress.ContainsValue(oExcelMacAddressColumn(i).ToUpper) Then
                                SyncLock m_oExtensionNumLock
                                    ' The original value is checked; upper-casing does not change
                                    ' the forbidden characters.
                                    If CharacterFormatCheck("MAC address", oExcelMacAddressColumn(i)) = False Then
                                        GoTo LabelGenerateCfgError '' msgbox in character format check function
                                    End If
                                    m_dictIndexToMacAddress.Add(iMacAddressColumnCount, oExcelMacAddressColumn(i).ToUpper)
                                    iMacAddressColumnCount += 1
                                    m_dictMacToSeries.Add(oExcelMacAddressColumn(i).ToUpper, ModelSeries.CTM_CL_Series.ToString)
                                End SyncLock
                            Else
                                Call DoShowMsgBox("Error: MAC Address (" & oExcelMacAddressColumn(i).ToUpper & ") in the phone specific settings excel file is duplicated.")
                                GoTo LabelGenerateCfgError
                            End If

                            If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError
                        Next
                    Else
                        Call DoShowMsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No MAC Address exist in Excel spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "'.")
                        GoTo LabelGenerateCfgError
                    End If
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read MAC Address from Excel spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "' fail.")
                    GoTo LabelGenerateCfgError
                End If
            End If

            '' Step 2: Check GEN2 Excel
            If gpLsSeriesConfigFile.Enabled = True Then ''UI
                eRet = g_SL.ReadExcelColumn(szFileName, ModelSeries.LS_Series.ToString, "MacAddress", oExcelMacAddressColumn, szExcelErrorString)
                If eRet = ErrorCode.Ok Then
                    If oExcelMacAddressColumn IsNot Nothing Then
                        For i = 0 To oExcelMacAddressColumn.Length - 1
                            If Not m_dictIndexToMacAddress.ContainsValue(oExcelMacAddressColumn(i).ToUpper) Then
                                SyncLock m_oExtensionNumLock
                                    If CharacterFormatCheck("MAC address", oExcelMacAddressColumn(i)) = False Then
                                        GoTo LabelGenerateCfgError '' msgbox in character format check function
                                    End If
                                    m_dictIndexToMacAddress.Add(iMacAddressColumnCount, oExcelMacAddressColumn(i).ToUpper)
                                    iMacAddressColumnCount += 1
                                    m_dictMacToSeries.Add(oExcelMacAddressColumn(i).ToUpper, ModelSeries.LS_Series.ToString)
                                End SyncLock
                            Else
                                Call DoShowMsgBox("Error: MAC Address (" & oExcelMacAddressColumn(i).ToUpper & ") in the phone specific settings excel file is duplicated.")
                                GoTo LabelGenerateCfgError
                            End If

                            If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError
                        Next
                    Else
                        Call DoShowMsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No MAC Address exist in Excel spreadsheet '" & ModelSeries.LS_Series.ToString & "'.")
                        GoTo LabelGenerateCfgError
                    End If
                Else
                    Call DoShowMsgBox("Error: [" & eRet.ToString & "] Read MAC Address from Excel spreadsheet '" & ModelSeries.LS_Series.ToString & "' fail.")
                    GoTo LabelGenerateCfgError
                End If
            End If
        End If

        ' Last stop check before the row data is read.
        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError

        ''*****************************************************************************************

        '' Read user settings from the spreadsheets, by extension and/or by MAC address
        If m_icboOutputOption = 0 Then
            ' For option 0 the MAC lists are built only after all extension lists succeeded. Every
            ' row is read here, before any work item starts, so the pool threads do not read the
            ' workbook.
            eRet = ExcelUserSettingHeaderToParamByExtension(szFileName, dictAllPagesData, szErrorString)
            If eRet = ErrorCode.Ok Then
                eRet = ExcelUserSettingHeaderToParamByMac(szFileName, dictAllPagesData, szErrorString)
            End If
        ElseIf m_icboOutputOption = 2 Then 'extension
            eRet = ExcelUserSettingHeaderToParamByExtension(szFileName, dictAllPagesData, szErrorString)
        ElseIf m_icboOutputOption = 1 Then 'mac
            eRet = ExcelUserSettingHeaderToParamByMac(szFileName, dictAllPagesData, szErrorString)
        End If

        ' szErrorString was filled by the read that failed.
        If eRet <> ErrorCode.Ok Then
            Call DoShowMsgBox("Error: [" & eRet.ToString & "] " & szErrorString & ".")
            GoTo LabelGenerateCfgError
        End If

        If m_bCfgGenStopRequest = True Then GoTo LabelGenerateCfgError

        ''************************************************************************
        '' Queue one work item per extension / MAC address to generate the files

        Dim iGenerateMaxCount As Integer

        ' Holds the number of work items minus one. For option 0 the count is the number of
        ' extensions, and each item in that mode also makes one MAC-based output.
        If m_icboOutputOption = 0 Then 'generate all
            iGenerateMaxCount = m_dictIndexToExtension.Count - 1
        ElseIf m_icboOutputOption = 1 Then ' mac only
            iGenerateMaxCount = m_dictIndexToMacAddress.Count - 1
        ElseIf m_icboOutputOption = 2 Then ' ext only
            iGenerateMaxCount = m_dictIndexToExtension.Count - 1
        End If

        ' The loop value is passed as the work item's state, but GenerateCfgProc takes no
        ' parameter. Each item claims its index from the shared counters instead, so item i does
        ' not necessarily handle index i.
        For i = 0 To iGenerateMaxCount
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf GenerateCfgProc, i)
        Next

        ' Leaves the form disabled; the last work item re-enables it and shows the result.
        Exit Sub

' Reached only before queueing. The dated run folder has not been created yet, since
' CheckOutputFolderExist does not create it and only the work items do.
LabelGenerateCfgError:
        MsgBox("Phone cfg generation is terminated.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        Call DoEnableGUI()

    End Sub

    ''' <summary>
    ''' Returns False, after showing its own message, when the value contains any of \ / : * ? "
    ''' &lt; &gt; |, characters that a Windows file name cannot hold; the value later becomes a
    ''' folder or file name. For example, "101/2" returns False.
    ''' </summary>
    Private Function CharacterFormatCheck(ByVal szDesc As String, ByVal szUserName As String) As Boolean
        Dim bRes As Boolean = True

        If InStr(szUserName, "\") > 0 Or InStr(szUserName, "/") > 0 Or InStr(szUserName, ":") > 0 Or InStr(szUserName, "*") > 0 Or InStr(szUserName, "?") > 0 Or InStr(szUserName, """") > 0 Or InStr(szUserName, "<") > 0 Or InStr(szUserName, ">") > 0 Or InStr(szUserName, "|") > 0 Then
            bRes = False
            MsgBox("The " & szDesc & " ( " & szUserName & " ) will be a file name but it contains special characters." & vbNewLine & vbNewLine & "The " & szDesc & " cannot contain any of the following characters:" & vbNewLine & "       \ / : * "" < > |", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If

        Return bRes
    End Function

    ''This function is called by thread
    ''require parameter User name to generate each cfg
    Private Sub GenerateCfgProc()
        ' A single thread-pool work item. It generates one phone's output according to
        ' m_icboOutputOption and records the result. The last item to finish clears the lists and
        ' reports, then either increments the version number or removes the output folder.
        Dim bGenerateResult As Boolean
        Dim iTotalIndex As Integer

        ' In mode 0 the MAC output is made only when the extension output succeeded; after a
        ' failure this item does not claim a MAC index.
        If m_icboOutputOption = 0 Then
            iTotalIndex = m_dictIndexToExtension.Count
            bGenerateResult = CreateCfgByExtention()
            If bGenerateResult = True Then
                bGenerateResult = CreateCfgByMac()
            End If
        ElseIf m_icboOutputOption = 1 Then 'mac only
            iTotalIndex = m_dictIndexToMacAddress.Count
            bGenerateResult = CreateCfgByMac()
        ElseIf m_icboOutputOption = 2 Then 'ext only
            iTotalIndex = m_dictIndexToExtension.Count
            bGenerateResult = CreateCfgByExtention()
        End If

        ' Counted under the lock so that exactly one item sees the count reach the total. With 3
        ' items the counts are 1, 2 and 3 in whatever order the items finish, and only the item
        ' that makes it 3 runs the block below. The lock stays held while the result box is open;
        ' by then every other item has already counted itself.
        SyncLock m_oExtensionNumLock
            m_iGenerateThreadIndexCount += 1
            If bGenerateResult = False Then m_bCfgGenItemFailed = True
            If iTotalIndex = m_iGenerateThreadIndexCount Then
                ' Frees the per-row lists; the next run also starts with them empty.
                m_dictLinkListByExtension.Clear()
                m_dictLinkListByMac.Clear()
                ' A run counts as successful only if no item failed and no stop was requested,
                ' even if the stop came after all files were written.
                If m_bCfgGenItemFailed = False And m_bCfgGenStopRequest = False Then
                    DoIncrementCfgVersionNum()
                    Call DoShowMsgBox("Operation Finished." & vbNewLine & "Folder: [" & m_szCfgGenerateFolderName & "] is created.")
                Else
                    ''If it's stop request then the incomplete cfg generate folder should be removed
                    RemoveOutputFolder(m_szCfgGenerateFolderName)
                    ' The partial output was removed just before this message.
                    Call DoShowMsgBox("Phone cfg generation is terminated.")
                End If

                ' Restores both generate buttons and their start captions.
                Call DoEnableGUI()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Produces the output for one MAC address: it claims the next MAC index and makes the MAC
    ''' folder. For CTM/CL it copies the golden folder or single golden file and applies the row's
    ''' values, then sets ConfigVersion, ConfigPath (the MAC) and FactoryDefaultModeEnable (0). For
    ''' LS it copies the LS golden file and rewrites it. Returns True only when the steps taken all
    ''' returned Ok.
    ''' </summary>
    Private Function CreateCfgByMac() As Boolean
        Dim szFullCfgFolderPath As String
        Dim szGolden1CfgPath As String
        Dim szUserSettingExcelPath As String
        Dim szGolden2CfgPath As String
        Dim szFullCfgFolderPathAppName As String
        Dim oCoreCfgNameToFieldName As New LinkedList
        Dim eRet As ErrorCode
        Dim szMacAddress As String
        Dim szSeries As String
        Dim oLinkedListItem As LinkedListItem
        Dim aszExcelCfgName() As String = Nothing
        Dim aszExcelFieldName() As String = Nothing
        Dim aszExcelFieldPrams() As String = Nothing
        Dim iAryCount As Integer
        Dim aszGolden1StrToArray As String()
        Dim aszFoundedExcelParamsByGenerateMac As String() = Nothing
        Dim szUpdatedAccountNameInGoldenCfgFile As String
        Dim szUpdatedParamsInGoldenCfgFile As String
        Dim szStrIndex As String

        szFullCfgFolderPath = txtPhoneConfigFileDirPath.Text
        szGolden1CfgPath = txtPhoneConfigSingleFilePath.Text
        szUserSettingExcelPath = txtUserSettingExcelPath.Text
        szGolden2CfgPath = txtPhoneConfigLsSeriesFilePath.Text

        SyncLock m_oExtensionNumLock
            ' Claims an index: the first call after a reset turns -1 into 0. The lookups that
            ' follow read dictionaries that were filled before any item was queued.
            m_iMacIndex += 1
            szStrIndex = CStr(m_iMacIndex)
            ' Converting the index to a string and back gives the same integer.
            szMacAddress = m_dictIndexToMacAddress.Item(CInt(szStrIndex))
            szSeries = (m_dictMacToSeries.Item(szMacAddress))
            oCoreCfgNameToFieldName = m_dictLinkListByMac.Item(CInt(szStrIndex))
        End SyncLock

        ' A stop request counts as a failure of this item.
        If m_bCfgGenStopRequest = True Then
            eRet = ErrorCode.StopRequest
            GoTo LabelRoutineFinished
        End If

        Dim szSetOfCfgPath As String = ""
        ' Single-folder mode puts every MAC output directly in "<run folder>\MAC"; otherwise each
        ' MAC gets "<run folder>\MAC\<MAC>".
        If m_bGenFilesInSingleFolder Then
            szSetOfCfgPath = m_szCfgGenerateFolderName & "\" & "MAC"
        Else
            szSetOfCfgPath = m_szCfgGenerateFolderName & "\" & "MAC" & "\" & szMacAddress.ToUpper
        End If

        szFullCfgFolderPathAppName = szFullCfgFolderPath
        Dim oCfgFileFullPath As IO.DirectoryInfo = New IO.DirectoryInfo(szSetOfCfgPath)

        ' CreateDirectory also creates the dated run folder and the MAC folder when needed and
        ' does nothing for an existing folder, so parallel items can call it for the same path.
        System.IO.Directory.CreateDirectory(szSetOfCfgPath)

        ' Wait until the directory exists
        For iWaitFolderExistedCount As Integer = 0 To 10
            ' Polls up to 11 times, 500 ms apart, then continues whether or not the folder was
            ' seen.
            If oCfgFileFullPath.Exists = True Then
                Exit For
            End If

            System.Threading.Thread.Sleep(500)
        Next


        ' The list head holds the MAC address itself; the row's "header=value" items follow it.
        oLinkedListItem = oCoreCfgNameToFieldName.Head
        szMacAddress = oLinkedListItem.Value.ToString
        oLinkedListItem = oLinkedListItem.NextItem

        ' The series recorded for this MAC address chooses the branch; any value other than CTM/CL
        ' goes to the LS branch.
        If szSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI GEN 1
            If m_bCfgGenStopRequest = True Then
                eRet = ErrorCode.StopRequest
            Else

                ' The arrays restart at one element and grow with each list item, so element k of
                ' the three arrays describes list item k.
                iAryCount = 0
                ReDim aszExcelCfgName(iAryCount)
                ReDim aszExcelFieldName(iAryCount)
                ReDim aszExcelFieldPrams(iAryCount)

                While oLinkedListItem IsNot Nothing
                    '' Assign Get-ed Value from LinkedList
                    ReDim Preserve aszExcelCfgName(iAryCount)
                    ReDim Preserve aszExcelFieldName(iAryCount)
                    ReDim Preserve aszExcelFieldPrams(iAryCount)

                    ' "SIP_account_1/user_name=101" splits at the first '=' into
                    ' "SIP_account_1/user_name" and "101". The name then splits at '/' into the
                    ' cfg name "SIP_account_1" and the field "user_name".
                    aszGolden1StrToArray = oLinkedListItem.Value.ToString.Split(New Char() {"="c}, 2)
                    szUpdatedAccountNameInGoldenCfgFile = aszGolden1StrToArray(0)
                    szUpdatedParamsInGoldenCfgFile = aszGolden1StrToArray(1)
                    aszFoundedExcelParamsByGenerateMac = szUpdatedAccountNameInGoldenCfgFile.Split("/")

                    aszExcelCfgName(iAryCount) = aszFoundedExcelParamsByGenerateMac(0)
                    aszExcelFieldName(iAryCount) = aszFoundedExcelParamsByGenerateMac(1)
                    aszExcelFieldPrams(iAryCount) = szUpdatedParamsInGoldenCfgFile

                    oLinkedListItem = oLinkedListItem.NextItem
                    iAryCount += 1
                End While

                If optCtmClSeriesGoldenCfgFolderSelect.Checked = True Then
                    ' Every file of the golden folder, not only the .cfg files, is copied into
                    ' this item's folder, replacing files already there.
                    Dim astrFiles = System.IO.Directory.GetFiles(szFullCfgFolderPathAppName)
                    For Each strfilename In astrFiles
                        System.IO.File.Copy(strfilename, szSetOfCfgPath & "\" & FileIO.FileSystem.GetName(strfilename), True)
                    Next

                    ' Rewrites "<cfg name>.cfg" in the target folder for each cfg name in the row.
                    eRet = EditCfgInFileSet(szSetOfCfgPath, szMacAddress, aszExcelCfgName, aszExcelFieldName, aszExcelFieldPrams)
                    If eRet = ErrorCode.Ok Then
                        ' These three fields are applied after the row's values, so they override
                        ' any value the workbook gave them.
                        eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "ConfigVersion", CStr(m_iCfgVersionNum))
                        If eRet = ErrorCode.Ok Then
                            ' ConfigPath gets the upper-case MAC address, the same text used for
                            ' the folder name in per-phone mode.
                            eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "ConfigPath", szMacAddress.ToUpper)
                            If eRet = ErrorCode.Ok Then
                                eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "FactoryDefaultModeEnable", "0")
                            End If
                        End If
                    End If
                Else
                    Dim szCfgFilePath As String = szSetOfCfgPath & "\" & szMacAddress.ToUpper & ".cfg"
                    ' In single-file mode the target "<MAC>.cfg" is written from the golden file.
                    ' Its keys carry the cfg file name, which is why the three fields below have
                    ' the "phone_settings.cfg." prefix.
                    eRet = EditCfgInFileSingleVersion(szGolden1CfgPath, szCfgFilePath, aszExcelCfgName, aszExcelFieldName, aszExcelFieldPrams)
                    If eRet = ErrorCode.Ok Then
                        eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.ConfigVersion", CStr(m_iCfgVersionNum))
                        If eRet = ErrorCode.Ok Then
                            eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.ConfigPath", szMacAddress.ToUpper)
                            If eRet = ErrorCode.Ok Then
                                eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.FactoryDefaultModeEnable", "0")
                            End If
                        End If
                    End If
                End If
            End If
        Else ''Ls series (aszSeries = ModelSeries.LS_Series.ToString)
            ' The first value wins when a field name repeats in the row.
            Dim dicExcelParamToData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            While oLinkedListItem IsNot Nothing
                aszGolden1StrToArray = oLinkedListItem.Value.ToString.Split(New Char() {"="c}, 2)
                szUpdatedAccountNameInGoldenCfgFile = aszGolden1StrToArray(0)
                szUpdatedParamsInGoldenCfgFile = aszGolden1StrToArray(1)

                If Not dicExcelParamToData.ContainsKey(szUpdatedAccountNameInGoldenCfgFile) Then
                    dicExcelParamToData.Add(szUpdatedAccountNameInGoldenCfgFile, szUpdatedParamsInGoldenCfgFile)
                End If

                oLinkedListItem = oLinkedListItem.NextItem
                iAryCount += 1
            End While

            ' The golden LS file is copied to "<MAC>.cfg", replacing an existing file of that
            ' name, and is then rewritten with the row's fields.
            System.IO.File.Copy(szGolden2CfgPath, szSetOfCfgPath & "\" & szMacAddress & ".cfg", True)

            ' EditPhoneCfgTextFile writes the LS form "name = value", one line per field.
            eRet = EditPhoneCfgTextFile(szSetOfCfgPath & "\" & szMacAddress & ".cfg", ModelSeries.LS_Series.ToString, dicExcelParamToData)
        End If

LabelRoutineFinished:
        ' Turns the last ErrorCode into the Boolean that GenerateCfgProc expects; StopRequest and
        ' any failure code give False.
        If eRet = ErrorCode.Ok Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same steps as CreateCfgByMac, keyed by extension: it claims the next extension index, writes
    ''' under "EXT" with names taken from the extension, and uses the extension as ConfigPath. In
    ''' the LS branch it also keeps the row's "sip_account.1.label" value and sets it once more with
    ''' ModifyPhoneCfgFileInSpecificSetting after the file is rewritten.
    ''' </summary>
    Private Function CreateCfgByExtention() As Boolean
        Dim szFullCfgFolderPath As String
        Dim szGolden1CfgPath As String
        Dim szUserSettingExcelPath As String
        Dim szGolden2CfgPath As String
        Dim szFullCfgFolderPathAppName As String
        Dim oCoreCfgNameToFieldName As New LinkedList
        Dim eRet As ErrorCode
        Dim szExtension As String
        Dim szSeries As String
        Dim oLinkedListItem As LinkedListItem
        Dim aszExcelCfgName() As String = Nothing
        Dim aszExcelFieldName() As String = Nothing
        Dim aszExcelFieldPrams() As String = Nothing
        Dim iAryCount As Integer
        Dim aszGolden1StrToArray As String()
        Dim aszFoundedExcelParamsByGenerateExt As String() = Nothing
        Dim szUpdatedAccountNameInGoldenCfgFile As String
        Dim szUpdatedParamsInGoldenCfgFile As String
        Dim szStrIndex As String
        Dim szHsMenuName As String = ""

        szFullCfgFolderPath = txtPhoneConfigFileDirPath.Text
        szGolden1CfgPath = txtPhoneConfigSingleFilePath.Text
        szUserSettingExcelPath = txtUserSettingExcelPath.Text
        szGolden2CfgPath = txtPhoneConfigLsSeriesFilePath.Text

        SyncLock m_oExtensionNumLock
            ' The first claim after a reset turns -1 into 0.
            m_iSipAccount1UserNameIndex += 1
            szStrIndex = CStr(m_iSipAccount1UserNameIndex)
            szExtension = m_dictIndexToExtension.Item(CInt(szStrIndex))
            szSeries = m_dictExtensionToSeries.Item(szExtension)
            oCoreCfgNameToFieldName = m_dictLinkListByExtension.Item(CInt(szStrIndex))
        End SyncLock

        If m_bCfgGenStopRequest = True Then
            eRet = ErrorCode.StopRequest
            GoTo LabelRoutineFinished
        End If

        Dim szSetOfCfgPath As String = ""
        ' "<run folder>\EXT" in single-folder mode, otherwise "<run folder>\EXT\<extension>".
        If m_bGenFilesInSingleFolder Then
            szSetOfCfgPath = m_szCfgGenerateFolderName & "\" & "EXT"
        Else
            szSetOfCfgPath = m_szCfgGenerateFolderName & "\" & "EXT" & "\" & szExtension
        End If

        szFullCfgFolderPathAppName = szFullCfgFolderPath
        Dim oCfgFileFullPath As IO.DirectoryInfo = New IO.DirectoryInfo(szSetOfCfgPath)

        System.IO.Directory.CreateDirectory(szSetOfCfgPath)

        ' Wait until the directory exists
        For iWaitFolderExistedCount As Integer = 0 To 10
            If oCfgFileFullPath.Exists = True Then
                Exit For
            End If

            System.Threading.Thread.Sleep(500)
        Next

        ' The head holds the extension; the items after it hold the row's fields.
        oLinkedListItem = oCoreCfgNameToFieldName.Head
        szExtension = oLinkedListItem.Value.ToString
        oLinkedListItem = oLinkedListItem.NextItem

        If szSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI GEN 1
            If m_bCfgGenStopRequest = True Then
                eRet = ErrorCode.StopRequest
            Else

                iAryCount = 0
                ReDim aszExcelCfgName(iAryCount)
                ReDim aszExcelFieldName(iAryCount)
                ReDim aszExcelFieldPrams(iAryCount)

                While oLinkedListItem IsNot Nothing
                    '' Assign Get-ed Value from LinkedList
                    ReDim Preserve aszExcelCfgName(iAryCount)
                    ReDim Preserve aszExcelFieldName(iAryCount)
                    ReDim Preserve aszExcelFieldPrams(iAryCount)

                    aszGolden1StrToArray = oLinkedListItem.Value.ToString.Split(New Char() {"="c}, 2)
                    szUpdatedAccountNameInGoldenCfgFile = aszGolden1StrToArray(0)
                    szUpdatedParamsInGoldenCfgFile = aszGolden1StrToArray(1)
                    aszFoundedExcelParamsByGenerateExt = szUpdatedAccountNameInGoldenCfgFile.Split("/")

                    aszExcelCfgName(iAryCount) = aszFoundedExcelParamsByGenerateExt(0)
                    aszExcelFieldName(iAryCount) = aszFoundedExcelParamsByGenerateExt(1)
                    aszExcelFieldPrams(iAryCount) = szUpdatedParamsInGoldenCfgFile

                    oLinkedListItem = oLinkedListItem.NextItem
                    iAryCount += 1
                End While

                If optCtmClSeriesGoldenCfgFolderSelect.Checked = True Then
                    Dim astrFiles = System.IO.Directory.GetFiles(szFullCfgFolderPathAppName)
                    For Each strfilename In astrFiles
                        System.IO.File.Copy(strfilename, szSetOfCfgPath & "\" & FileIO.FileSystem.GetName(strfilename), True)
                    Next

                    eRet = EditCfgInFileSet(szSetOfCfgPath, szExtension, aszExcelCfgName, aszExcelFieldName, aszExcelFieldPrams)
                    If eRet = ErrorCode.Ok Then
                        eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "ConfigVersion", CStr(m_iCfgVersionNum))
                        If eRet = ErrorCode.Ok Then
                            ' ConfigPath gets the extension, matching its folder or file name.
                            eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "ConfigPath", szExtension)
                            If eRet = ErrorCode.Ok Then
                                eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & "phone_settings.cfg", ModelSeries.CTM_CL_Series.ToString, "FactoryDefaultModeEnable", "0")
                            End If
                        End If
                    End If
                Else
                    ' In single-file mode the output file is named "<extension>.cfg".
                    Dim szCfgFilePath As String = szSetOfCfgPath & "\" & szExtension & ".cfg"
                    eRet = EditCfgInFileSingleVersion(szGolden1CfgPath, szCfgFilePath, aszExcelCfgName, aszExcelFieldName, aszExcelFieldPrams)
                    If eRet = ErrorCode.Ok Then
                        eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.ConfigVersion", CStr(m_iCfgVersionNum))
                        If eRet = ErrorCode.Ok Then
                            eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.ConfigPath", szExtension)
                            If eRet = ErrorCode.Ok Then
                                eRet = ModifyPhoneCfgFileInSpecificSetting(szCfgFilePath, ModelSeries.CTM_CL_Series.ToString, "phone_settings.cfg.FactoryDefaultModeEnable", "0")
                            End If
                        End If
                    End If
                End If
            End If
        Else ''Ls series (aszSeries = ModelSeries.LS_Series.ToString)
            Dim dicExcelParamToData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            While oLinkedListItem IsNot Nothing
                aszGolden1StrToArray = oLinkedListItem.Value.ToString.Split(New Char() {"="c}, 2)
                szUpdatedAccountNameInGoldenCfgFile = aszGolden1StrToArray(0)
                szUpdatedParamsInGoldenCfgFile = aszGolden1StrToArray(1)

                If Not dicExcelParamToData.ContainsKey(szUpdatedAccountNameInGoldenCfgFile) Then
                    ' If the row has no label field, szHsMenuName stays empty and an empty label
                    ' is written below.
                    If szUpdatedAccountNameInGoldenCfgFile = "sip_account.1.label" Then
                        szHsMenuName = szUpdatedParamsInGoldenCfgFile
                    End If
                    dicExcelParamToData.Add(szUpdatedAccountNameInGoldenCfgFile, szUpdatedParamsInGoldenCfgFile)
                End If

                oLinkedListItem = oLinkedListItem.NextItem
                iAryCount += 1
            End While

            ' Same copy-then-rewrite as the MAC branch, with the file named after the extension.
            System.IO.File.Copy(szGolden2CfgPath, szSetOfCfgPath & "\" & szExtension & ".cfg", True)

            eRet = EditPhoneCfgTextFile(szSetOfCfgPath & "\" & szExtension & ".cfg", ModelSeries.LS_Series.ToString, dicExcelParamToData)
            If eRet = ErrorCode.Ok Then
                ' Runs only after the rewrite succeeded; a label that was quoted in the file keeps
                ' its quotes.
                eRet = ModifyPhoneCfgFileInSpecificSetting(szSetOfCfgPath & "\" & szExtension & ".cfg", ModelSeries.LS_Series.ToString, "sip_account.1.label", szHsMenuName)
            End If
        End If

LabelRoutineFinished:
        ' Same Boolean conversion as in CreateCfgByMac.
        If eRet = ErrorCode.Ok Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function EditCfgInFileSingleVersion(ByVal szSourceFilePath As String, ByVal szTargetFilePath As String, ByVal aszExcelCfgName() As String, ByVal aszExcelFieldName() As String, ByVal aszExcelFieldParams() As String) As ErrorCode
        Dim oStreamReader As IO.StreamReader
        Dim oStreamWriter As IO.StreamWriter
        Dim aszSourceFileCfgFieldParams() As String = Nothing
        Dim dictNewGoldenCfgFieldAndParams As New Dictionary(Of String, String)
        Dim i As Integer
        Dim szCfgName As String
        Dim szNewFieldParams As String
        Dim eRet As ErrorCode

        Try
            oStreamReader = New IO.StreamReader(szSourceFilePath)
            ' Split on line feeds only; carriage returns stay attached until each line is trimmed
            ' below.
            aszSourceFileCfgFieldParams = oStreamReader.ReadToEnd.Split(vbLf)
            oStreamReader.Close()
        Catch ex As Exception
            Call DoShowMsgBox(ex.Message)

            eRet = ErrorCode.FileCannotAccess
            GoTo LabelNoNeedToSave
        End Try


        For i = 0 To aszExcelCfgName.Length - 1
            ' The cfg "phone_settings" and the field "ConfigVersion" give the key
            ' "phone_settings.cfg.ConfigVersion"; the first value for a repeated key is kept.
            szCfgName = aszExcelCfgName(i) & ".cfg." & aszExcelFieldName(i)
            szNewFieldParams = aszExcelFieldParams(i)

            If dictNewGoldenCfgFieldAndParams.ContainsKey(szCfgName) = False Then
                dictNewGoldenCfgFieldAndParams.Add(szCfgName, szNewFieldParams)
            End If
        Next

        'Write data to cfg text file
        Try
            ' CreateText replaces any existing target file.
            oStreamWriter = IO.File.CreateText(szTargetFilePath)
            For i = 0 To aszSourceFileCfgFieldParams.Length - 1
                ' Trimming also drops a trailing carriage return and the spaces around the line.
                aszSourceFileCfgFieldParams(i) = aszSourceFileCfgFieldParams(i).Trim
                ' The last element gets no line feed, so the output ends the way the source does:
                ' a source ending with a line feed yields a final empty element and therefore a
                ' final line feed.
                If aszSourceFileCfgFieldParams(i) = "" Then
                    If i = aszSourceFileCfgFieldParams.Length - 1 Then
                        oStreamWriter.Write(aszSourceFileCfgFieldParams(i))
                    Else
                        oStreamWriter.Write(aszSourceFileCfgFieldParams(i) & vbLf)
                    End If
                ElseIf aszSourceFileCfgFieldParams(i).Substring(0, 2) = "/*" And aszSourceFileCfgFieldParams(i).Substring(aszSourceFileCfgFieldParams(i).Length - 2, 2) = "*/" Then
                    If i = aszSourceFileCfgFieldParams.Length - 1 Then
                        oStreamWriter.Write(aszSourceFileCfgFieldParams(i))
                    Else
                        oStreamWriter.Write(aszSourceFileCfgFieldParams(i) & vbLf)
                    End If
                Else
                    Dim aszSourceLine() As String = aszSourceFileCfgFieldParams(i).Split(New Char() {"="c}, 2)
                    szCfgName = aszSourceLine(0).Trim
                    ' Both sides are trimmed, so a replaced line is written without spaces around
                    ' '='.
                    szNewFieldParams = aszSourceLine(1).Trim

                    If dictNewGoldenCfgFieldAndParams.ContainsKey(szCfgName) Then
                        ' Quotes around the old value are carried over: an old value "old" in
                        ' double quotes, with the new value 101, is written as 101 in double
                        ' quotes.
                        If szNewFieldParams.Substring(0, 1) = """" And szNewFieldParams.Substring(szNewFieldParams.Length - 1, 1) = """" Then
                            szNewFieldParams = """" & dictNewGoldenCfgFieldAndParams(szCfgName) & """"
                        Else
                            szNewFieldParams = dictNewGoldenCfgFieldAndParams(szCfgName)
                        End If
                        ' Same line-feed rule as the other branches, so the last source line stays
                        ' without one.
                        If Not i = aszSourceFileCfgFieldParams.Length - 1 Then
                            oStreamWriter.Write(szCfgName & "=" & szNewFieldParams & vbLf)
                        Else
                            oStreamWriter.Write(szCfgName & "=" & szNewFieldParams)
                        End If
                    Else
                        If i = aszSourceFileCfgFieldParams.Length - 1 Then
                            oStreamWriter.Write(aszSourceFileCfgFieldParams(i))
                        Else
                            oStreamWriter.Write(aszSourceFileCfgFieldParams(i) & vbLf)
                        End If
                    End If
                End If

                ' A stop leaves a partly written target file and returns StopRequest.
                If m_bCfgGenStopRequest = True Then
                    eRet = ErrorCode.StopRequest
                    oStreamWriter.Close()
                    GoTo LabelNoNeedToSave
                End If
            Next

            oStreamWriter.Close()
            eRet = ErrorCode.Ok
        Catch ex As Exception
            ' Any exception while writing ends with FileCannotAccess after the message is shown on
            ' the UI thread.
            Call DoShowMsgBox(ex.Message)
            If oStreamWriter IsNot Nothing Then oStreamWriter.Close()

            eRet = ErrorCode.FileCannotAccess
        End Try

LabelNoNeedToSave:
        Return eRet

    End Function


    ''' <summary>
    ''' Groups the row's fields by cfg name and rewrites "&lt;cfg name&gt;.cfg" in
    ''' szDestinationFolder once per group through EditPhoneCfgTextFile, in CTM/CL format. It stops
    ''' at the first file that fails or when a stop is requested. For example, the cfg names
    ''' "audio_settings_1", "phone_settings" and "audio_settings_1" produce two files, with both
    ''' audio_settings_1 fields in the same file.
    ''' </summary>
    Private Function EditCfgInFileSet(ByVal szDestinationFolder As String, ByVal szKey As String, ByVal aszExcelCfgName() As String, ByVal aszExcelFieldName() As String, ByVal aszExcelFieldParams() As String) As ErrorCode
        Dim i As Integer
        Dim dictCfgChunkNameToIndex As New Dictionary(Of String, Integer)
        Dim oIterator As Object
        Dim szCurrentCfgChunkName As String
        Dim dictUpdatedCfgNameFieldAndParams As Dictionary(Of String, Dictionary(Of String, String))
        Dim eRet As ErrorCode

        ' Collects each distinct cfg name once as a key.
        For i = 0 To aszExcelCfgName.Length - 1
            If dictCfgChunkNameToIndex.ContainsKey(aszExcelCfgName(i)) = False Then
                dictCfgChunkNameToIndex.Add(aszExcelCfgName(i), i)
            End If
        Next

        oIterator = New Object
        dictUpdatedCfgNameFieldAndParams = New Dictionary(Of String, Dictionary(Of String, String))
        oIterator = dictCfgChunkNameToIndex.Keys()
        For Each szCurrentCfgChunkName In oIterator
            Dim dictCfgPair As New Dictionary(Of String, String)
            For i = 0 To aszExcelCfgName.Length - 1
                ' The InStr test together with equal length amounts to an exact, case-sensitive
                ' match of the two names.
                If InStr(szCurrentCfgChunkName, aszExcelCfgName(i)) > 0 And szCurrentCfgChunkName.Length = aszExcelCfgName(i).Length Then
                    ' Within one cfg name, the first value for a repeated field wins.
                    If dictCfgPair.ContainsKey(aszExcelFieldName(i)) = False Then
                        dictCfgPair.Add(aszExcelFieldName(i), aszExcelFieldParams(i))
                    End If
                End If
            Next
            dictUpdatedCfgNameFieldAndParams.Add(szCurrentCfgChunkName, dictCfgPair)
        Next

        'Write all set of updated cfgs
        oIterator = dictUpdatedCfgNameFieldAndParams.Keys()
        For Each szCurrentCfgChunkName In oIterator
            Dim dictTempFieldAndParams As Dictionary(Of String, String) = dictUpdatedCfgNameFieldAndParams.Item(szCurrentCfgChunkName)
            ' A cfg name with no golden file of that name produces a new file holding only the
            ' row's fields.
            eRet = EditPhoneCfgTextFile(szDestinationFolder & "\" & szCurrentCfgChunkName & ".cfg", ModelSeries.CTM_CL_Series.ToString, dictTempFieldAndParams)
            ' After a failure the remaining groups are not written; files written earlier stay in
            ' place.
            If eRet <> ErrorCode.Ok Then GoTo LabelGenerateFinished

            If m_bCfgGenStopRequest = True Then
                eRet = ErrorCode.StopRequest
                GoTo LabelGenerateFinished
            End If

        Next

LabelGenerateFinished:
        Return eRet
    End Function

    ''' <summary>
    ''' Sets one field in a cfg file in place. A CTM/CL file is searched for "name=" and written as
    ''' "name=value"; an LS file is searched for "name =" and written as "name = value". Each
    ''' matching line with a non-empty value is replaced, keeping quotes if the old value had them.
    ''' If no line was replaced, the field is appended as a new last line.
    ''' </summary>
    Function ModifyPhoneCfgFileInSpecificSetting(ByVal szFilePath As String, ByVal szModelSeries As String, ByVal szFieldName As String, ByVal szNewParams As String) As ErrorCode
        Dim oStreamReader As IO.StreamReader
        Dim aszPhoneCfg() As String = Nothing
        Dim eRet As ErrorCode
        Dim bFound As Boolean = False
        Dim oStreamWriter As IO.StreamWriter
        Dim aszLinePhoneCfg() As String
        Dim i As Integer
        Dim szNewLinePhoneCfg As String
        Dim szCfgField As String

        Try
            oStreamReader = New IO.StreamReader(szFilePath)
            ' Split on line feeds only; any carriage returns stay in the lines that are written
            ' back.
            aszPhoneCfg = oStreamReader.ReadToEnd.Split(vbLf)
            oStreamReader.Close()
        Catch ex As Exception
            Call DoShowMsgBox(ex.Message)
            eRet = ErrorCode.FileCannotAccess
            GoTo LabelFinished
        End Try

        ' The match is a substring test, so a line whose name merely ends with szFieldName,
        ' followed by the same separator, also matches.
        If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI GEN 1
            szCfgField = szFieldName & "="
        Else ''UI Ls series
            szCfgField = szFieldName & " ="
        End If

        Try
            oStreamWriter = New IO.StreamWriter(szFilePath)
            ' An empty last element after the split is not copied back, and a last line without a
            ' line feed gets one. EditPhoneCfgTextFile always writes one; single-file output keeps
            ' the ending of its golden file.
            For i = 0 To aszPhoneCfg.Length - 1
                If i = aszPhoneCfg.Length - 1 And aszPhoneCfg(i) = "" Then Exit For
                If InStr(aszPhoneCfg(i), szCfgField) > 0 Then
                    aszLinePhoneCfg = aszPhoneCfg(i).Split(New Char() {"="c}, 2)
                    ' A matching line with an empty value is copied unchanged and does not count
                    ' as found, so the field is then appended with the new value at the end.
                    If Not Trim(aszLinePhoneCfg(1)) = "" Then
                        ' For LS, "sip_account.1.label" with the quoted value "Desk" and the new
                        ' value Lobby is written as sip_account.1.label = "Lobby".
                        If aszLinePhoneCfg(1).Trim.Substring(0, 1) = """" And aszLinePhoneCfg(1).Trim.Substring(aszLinePhoneCfg(1).Trim.Length - 1, 1) = """" Then
                            If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                                szNewLinePhoneCfg = szFieldName & "=""" & szNewParams & """"
                            Else
                                szNewLinePhoneCfg = szFieldName & " = """ & szNewParams & """"
                            End If

                        Else
                            If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                                szNewLinePhoneCfg = szFieldName & "=" & szNewParams
                            Else
                                szNewLinePhoneCfg = szFieldName & " = " & szNewParams
                            End If
                        End If
                        ' Every matching line is rewritten, not only the first.
                        oStreamWriter.Write((szNewLinePhoneCfg) & vbLf)
                        bFound = True
                    Else
                        oStreamWriter.Write((aszPhoneCfg(i)) & vbLf)
                    End If
                Else
                    oStreamWriter.Write((aszPhoneCfg(i)) & vbLf)
                End If
            Next

            If bFound = False Then
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                    szNewLinePhoneCfg = szFieldName & "=" & szNewParams
                Else
                    szNewLinePhoneCfg = szFieldName & " = " & szNewParams
                End If
                oStreamWriter.Write((szNewLinePhoneCfg) & vbLf)
            End If

            ' Ok after a complete write; any read or write exception gives FileCannotAccess
            ' instead.
            oStreamWriter.Close()
            eRet = ErrorCode.Ok

        Catch ex As Exception
            Call DoShowMsgBox(ex.Message)
            eRet = ErrorCode.FileCannotAccess
        End Try

LabelFinished:
        Return eRet
    End Function

    ''' <summary>
    ''' Merges dictExcelFieldNameToParam into a cfg text file and rewrites the file. If the file
    ''' exists, its "name=value" lines (not blank, not starting with '#') are parsed with the first
    ''' occurrence per name winning; the given fields then replace or are added, and the whole file
    ''' is written back with one line per field. If the file does not exist, it is created with only
    ''' the given fields. The line form is "name=value" for CTM/CL and "name = value" for LS.
    ''' </summary>
    Function EditPhoneCfgTextFile(ByVal szFilePath As String, ByVal szModelSeries As String, ByVal dictExcelFieldNameToParam As Dictionary(Of String, String)) As ErrorCode
        Dim oStreamReader As IO.StreamReader
        Dim aszPhoneCfg() As String = Nothing
        Dim eRet As ErrorCode
        Dim i As Integer
        Dim szFieldName As String
        Dim szFieldParam As String
        Dim dictCurrentCfgTxtFieldAndParams As New Dictionary(Of String, String)
        Dim oIterator As Object = New Object
        Dim szIteratorFieldName As String
        Dim oIterator2 As Object = New Object
        Dim szCurrentCfgParam As String
        Dim szNewOutputFieldParam As String
        Dim oStreamWriter As IO.StreamWriter

        If IO.File.Exists(szFilePath) = True Then
            Try
                oStreamReader = New IO.StreamReader(szFilePath)
                ' Carriage returns are removed before splitting, so the parsed lines hold none.
                aszPhoneCfg = oStreamReader.ReadToEnd.Replace(vbCr, "").Split(vbLf)
                oStreamReader.Close()
            Catch ex As Exception
                Call DoShowMsgBox(ex.Message)
                eRet = ErrorCode.FileCannotAccess
                GoTo LabelFinished
            End Try

            ''List every line content
            Dim aszLinePhoneCfgFieldAndParam As String()
            For i = 0 To aszPhoneCfg.Length - 1
                aszPhoneCfg(i) = aszPhoneCfg(i).Trim
                If Not aszPhoneCfg(i) = "" Then
                    ' Comment lines and lines without a name before '=' are not kept, so they are
                    ' absent from the rewritten file.
                    If (aszPhoneCfg(i).IndexOf("=") > 0) And Not aszPhoneCfg(i).StartsWith("#") Then
                        aszLinePhoneCfgFieldAndParam = aszPhoneCfg(i).Split(New Char() {"="c}, 2)
                        ' Only the first occurrence of a name is kept, so duplicate lines collapse
                        ' into one.
                        If Not dictCurrentCfgTxtFieldAndParams.ContainsKey(aszLinePhoneCfgFieldAndParam(0).Trim) Then
                            dictCurrentCfgTxtFieldAndParams.Add(aszLinePhoneCfgFieldAndParam(0).Trim, aszLinePhoneCfgFieldAndParam(1).Trim)
                        End If
                    End If
                End If
            Next

            ''Process Field-Param data
            oIterator = dictExcelFieldNameToParam.Keys()
            For Each szFieldName In oIterator
                If dictCurrentCfgTxtFieldAndParams.ContainsKey(szFieldName) Then
                    szCurrentCfgParam = dictCurrentCfgTxtFieldAndParams.Item(szFieldName)
                    szFieldParam = dictExcelFieldNameToParam.Item(szFieldName)

                    If Not szCurrentCfgParam = "" Then
                        ' Quotes around the old value are carried over: an old value "x" in double
                        ' quotes, with the new value y, is written as "y" in double quotes.
                        If szCurrentCfgParam.Substring(0, 1) = """" And szCurrentCfgParam.Substring(szCurrentCfgParam.Length - 1, 1) = """" Then
                            szNewOutputFieldParam = """" & szFieldParam & """"
                        Else
                            szNewOutputFieldParam = szFieldParam
                        End If
                    Else
                        szNewOutputFieldParam = szFieldParam
                    End If

                    ' Removed and added again to store the new value under the same name.
                    dictCurrentCfgTxtFieldAndParams.Remove(szFieldName)
                    dictCurrentCfgTxtFieldAndParams.Add(szFieldName, szNewOutputFieldParam)

                Else
                    ' A field the file lacks is added to the output.
                    szFieldParam = dictExcelFieldNameToParam.Item(szFieldName)
                    dictCurrentCfgTxtFieldAndParams.Add(szFieldName, szFieldParam)
                End If
            Next

            oIterator2 = dictCurrentCfgTxtFieldAndParams.Keys()

            ''Save data to text file
            Try
                ' The file is overwritten from the dictionary, and every line, including the last,
                ' ends with a line feed.
                oStreamWriter = New IO.StreamWriter(szFilePath)

                For Each szIteratorFieldName In oIterator2
                    If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                        oStreamWriter.Write(szIteratorFieldName & "=" & dictCurrentCfgTxtFieldAndParams.Item(szIteratorFieldName) & vbLf)
                    Else ''modGlobal.ModelSeries.LS_Series.ToString
                        oStreamWriter.Write(szIteratorFieldName & " = " & dictCurrentCfgTxtFieldAndParams.Item(szIteratorFieldName) & vbLf)
                    End If
                Next

                oStreamWriter.Close()
            Catch ex As Exception
                Call DoShowMsgBox(ex.Message)
                eRet = ErrorCode.FileCannotAccess
            End Try

        Else
            ' With no source file, only the given fields are written, in the dictionary's
            ' enumeration order.
            oIterator = dictExcelFieldNameToParam.Keys()

            Try
                oStreamWriter = New IO.StreamWriter(szFilePath)

                For Each szFieldName In oIterator
                    If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                        oStreamWriter.Write(szFieldName & "=" & dictExcelFieldNameToParam.Item(szFieldName) & vbLf)
                    Else ''modGlobal.ModelSeries.LS_Series.ToString
                        oStreamWriter.Write(szFieldName & " = " & dictExcelFieldNameToParam.Item(szFieldName) & vbLf)
                    End If
                Next

                oStreamWriter.Close()
            Catch ex As Exception
                Call DoShowMsgBox(ex.Message)
                eRet = ErrorCode.FileCannotAccess
            End Try
        End If

LabelFinished:
        Return eRet
    End Function

    ''' <summary>
    ''' For each extension index from 0 upward, reads that extension's row from its series sheet and
    ''' stores a LinkedList for it in m_dictLinkListByExtension under the same index. The list holds
    ''' the extension, then one "header=value" item per header in header order. Extension 101 with
    ''' the headers "SIP_account_1/user_name" and "phone_settings/language" and the values 101 and 2
    ''' gives "101", "SIP_account_1/user_name=101", "phone_settings/language=2". The loop stops at
    ''' the first failed read and returns that code.
    ''' </summary>
    Private Function ExcelUserSettingHeaderToParamByExtension(ByVal szMasterFilePath As String, ByVal dictSeriesToHeader As Dictionary(Of String, Array), ByRef szErrorString As String) As ErrorCode
        Dim eRet As ErrorCode
        Dim i, j As Integer
        Dim szOutputString As String = ""
        Dim szExtension As String
        Dim aszReadFieldParam() As String = Nothing
        Dim szNewFieldParam As String
        Dim szSeries As String
        Dim aszHeader() As String = Nothing

        For i = 0 To m_dictIndexToExtension.Count - 1
            szExtension = m_dictIndexToExtension.Item(i)
            szSeries = m_dictExtensionToSeries.Item(szExtension)
            ' The header array is the list that StartGenerateCfgProc stored for the row's series.
            aszHeader = CType(dictSeriesToHeader.Item(szSeries), String())

            ' The key column differs per series: "SIP_account_1/user_name" for CTM/CL and
            ' "sip_account.1.user_id" for LS.
            If szSeries = ModelSeries.CTM_CL_Series.ToString Then ''UI
                eRet = g_SL.ReadExcelCfgParams(szMasterFilePath, szSeries, aszHeader, "SIP_account_1/user_name", szExtension, aszReadFieldParam, szErrorString)
            Else
                eRet = g_SL.ReadExcelCfgParams(szMasterFilePath, szSeries, aszHeader, "sip_account.1.user_id", szExtension, aszReadFieldParam, szErrorString)
            End If

            szOutputString = ""
            If eRet = ErrorCode.Ok Then
                ' aszReadFieldParam(j) is paired with aszHeader(j), so the read has to return one
                ' value per header.
                Dim oNewDataPackage As New LinkedList
                oNewDataPackage.Add(szExtension)
                For j = 0 To aszHeader.Length - 1
                    szNewFieldParam = aszHeader(j) & "=" & aszReadFieldParam(j)
                    oNewDataPackage.Add(szNewFieldParam)
                Next

                ' Stored under the same index as in m_dictIndexToExtension, so the work item that
                ' claims index i finds the list for the same extension.
                m_dictLinkListByExtension.Add(i, oNewDataPackage)

                SyncLock m_oExtensionNumLock
                End SyncLock
            Else
                ' Lists already built stay in the dictionary; the caller treats the failure as
                ' fatal.
                Exit For
            End If
        Next

        Return eRet
    End Function

    ''' <summary>
    ''' MAC counterpart of ExcelUserSettingHeaderToParamByExtension. Rows are located by the
    ''' "MacAddress" column on either series sheet, the list head is the upper-case MAC address, and
    ''' the lists go to m_dictLinkListByMac under the MAC index.
    ''' </summary>
    Private Function ExcelUserSettingHeaderToParamByMac(ByVal szMasterFilePath As String, ByVal dictSeriesToHeader As Dictionary(Of String, Array), ByRef szErrorString As String) As ErrorCode
        Dim eRet As ErrorCode
        Dim i, j As Integer
        Dim szOutputString As String = ""
        Dim szMacAddress As String
        Dim aszReadFieldParam() As String = Nothing
        Dim szNewFieldParam As String
        Dim szSeries As String
        Dim aszHeader() As String = Nothing

        For i = 0 To m_dictIndexToMacAddress.Count - 1
            szMacAddress = m_dictIndexToMacAddress.Item(i)
            szSeries = m_dictMacToSeries.Item(szMacAddress)
            aszHeader = CType(dictSeriesToHeader.Item(szSeries), String())

            ' The stored upper-case MAC address is the lookup value.
            eRet = g_SL.ReadExcelCfgParams(szMasterFilePath, szSeries, aszHeader, "MacAddress", szMacAddress, aszReadFieldParam, szErrorString)
            szOutputString = ""
            If eRet = ErrorCode.Ok Then
                Dim oNewDataPackage As New LinkedList
                oNewDataPackage.Add(szMacAddress)
                For j = 0 To aszHeader.Length - 1
                    szNewFieldParam = aszHeader(j) & "=" & aszReadFieldParam(j)
                    oNewDataPackage.Add(szNewFieldParam)
                Next

                m_dictLinkListByMac.Add(i, oNewDataPackage)

                SyncLock m_oExtensionNumLock
                End SyncLock
            Else
                Exit For
            End If
        Next

        Return eRet
    End Function


    'generate by mac end
#End Region

    ''' <summary>
    ''' Makes sure the parent output folder exists and handles an existing run folder: the user may
    ''' confirm deleting it, otherwise the result is False. The run folder itself is not created
    ''' here; the work items create it when they make their subfolders.
    ''' </summary>
    Private Function CheckOutputFolderExist(ByVal szOutPutDir As String, ByVal szFolderName As String) As Boolean
        Dim oOutPutDirInfo As IO.DirectoryInfo
        Dim oOutPutFolderNameInfo As IO.DirectoryInfo
        Dim iRes As MsgBoxResult

        oOutPutDirInfo = New IO.DirectoryInfo(szOutPutDir)
        oOutPutFolderNameInfo = New IO.DirectoryInfo(szFolderName)

        CheckOutputFolderExist = False

        ' Creates Opt66_Output on first use.
        If oOutPutDirInfo.Exists = False Then
            oOutPutDirInfo.Create()
        End If

        If oOutPutFolderNameInfo.Exists = True Then
            iRes = MsgBox("The folder [" & szFolderName & "] is already exist." & vbNewLine & "Confirm to overwrite it?", MsgBoxStyle.YesNo)
            If iRes = MsgBoxResult.Yes Then
                Try
                    ' Deletes the previous run's files recursively; a file held open elsewhere
                    ' makes the delete fail, and generation is not started.
                    oOutPutFolderNameInfo.Delete(True)
                Catch ex As Exception
                    MsgBox("Error: The process cannot access the directory" & vbNewLine & "'" & szFolderName & "' because it is being used by another process.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                    Exit Function
                End Try
            Else
                ' Answering No leaves the old folder in place and cancels the start.
                Exit Function
            End If
        End If
        ' Reached only when no run folder exists any more, either because none existed or because
        ' the delete succeeded.
        CheckOutputFolderExist = True

    End Function

    ''' <summary>
    ''' Checks the inputs for the enabled series and the workbook, and shows a message and returns
    ''' False at the first problem. The checks for a series apply when its group is enabled or one
    ''' of the options covering it is checked.
    ''' </summary>
    Private Function CheckReadyForGenerate() As Boolean
        CheckReadyForGenerate = False

        If optSelectCtmClSeriesOnly.Checked = True Or optSelectAllSeries.Checked = True Or gpCtmClSeriesConfigFile.Enabled = True Then ''UI
            ' Folder mode needs an existing folder; single-file mode needs an existing file that
            ' CheckCtmClSingleFileIsValid accepts.
            If optCtmClSeriesGoldenCfgFolderSelect.Checked = True Then
                If Not txtPhoneConfigFileDirPath.Text = "" Then
                    Dim oCtmClFileInfo As IO.DirectoryInfo
                    oCtmClFileInfo = New IO.DirectoryInfo(txtPhoneConfigFileDirPath.Text)
                    If Not oCtmClFileInfo.Exists = True Then
                        MsgBox("The golden configuration folder for CTM and CL series does not exist.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                        Exit Function
                    End If
                Else
                    MsgBox("Please input the golden configuration folder for CTM and CL series.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Function
                End If
            Else 'Single file
                If Not txtPhoneConfigSingleFilePath.Text = "" Then
                    If IO.File.Exists(txtPhoneConfigSingleFilePath.Text) = True Then
                        ' Checks the content markers of the file, not only that the file exists.
                        If CheckCtmClSingleFileIsValid(txtPhoneConfigSingleFilePath.Text) = False Then
                            MsgBox("The golden configuration file for CTM and CL series is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                            Exit Function
                        End If
                    Else
                        MsgBox("The golden configuration file for CTM and CL series does not exist.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                        Exit Function
                    End If
                Else
                    MsgBox("Please input the golden configuration file path for CTM and CL series.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Function
                End If
            End If
        End If

        ' LS uses a single golden file, validated by CheckLsSingleFileIsValid.
        If optSelectLsSeriesOnly.Checked = True Or optSelectAllSeries.Checked = True Or gpLsSeriesConfigFile.Enabled = True Then ''UI
            If Not txtPhoneConfigLsSeriesFilePath.Text = "" Then
                If IO.File.Exists(txtPhoneConfigLsSeriesFilePath.Text) = True Then
                    If CheckLsSingleFileIsValid(txtPhoneConfigLsSeriesFilePath.Text) = False Then
                        MsgBox("The golden configuration file for LS series is invalid.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                        Exit Function
                    End If
                Else
                    MsgBox("The golden configuration file for LS series does not exist.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                    Exit Function
                End If
            Else
                MsgBox("Please input the golden configuration file path for LS series.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Function
            End If
        End If

        ' The workbook path is required whichever series are enabled.
        If Not txtUserSettingExcelPath.Text = "" Then
            If IO.File.Exists(txtUserSettingExcelPath.Text) = False Then
                MsgBox("The Phone specific settings excel does not exist.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
                Exit Function
            End If
        Else
            MsgBox("Please input phone settings excel path.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            Exit Function
        End If

        ' Refused while the version box is unlocked, because generation would otherwise use its
        ' unsaved text.
        If cmdEditVersionNum.Text = "Save" Then
            MsgBox("Please save the version number before file generation.", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
            Exit Function
        End If

        CheckReadyForGenerate = True
    End Function

    Private Function CheckCtmClSingleFileIsValid(ByVal szFilePath As String) As Boolean
        Dim objReader As IO.StreamReader
        Dim sLine As String

        Dim bModelNumberFound As Boolean = False
        Dim bSerialNumberFund As Boolean = False
        Dim bMacAddressFound As Boolean = False

        CheckCtmClSingleFileIsValid = False

        '' read all lines in file
        objReader = My.Computer.FileSystem.OpenTextFileReader(szFilePath)
        Do
            sLine = objReader.ReadLine()
            ' At end of file ReadLine returns Nothing, which VB compares as equal to "", so the
            ' body is skipped and the Loop Until test ends the loop.
            If (sLine <> "") AndAlso Not (sLine.TrimStart.StartsWith("/*") Or sLine.TrimStart.StartsWith("//") Or sLine.TrimStart.StartsWith("'")) Then
                ' Because of ElseIf, one line can set only one marker.
                If sLine.IndexOf("appl_version_log.cfg.ModelNumber=") > -1 Then
                    bModelNumberFound = True
                ElseIf sLine.IndexOf("appl_version_log.cfg.SerialNumber=") > -1 Then
                    bSerialNumberFund = True
                ElseIf sLine.IndexOf("appl_version_log.cfg.MAC=") > -1 Then
                    bMacAddressFound = True
                End If

                ' Checked after each accepted line, so reading ends at the line that completes the
                ' set.
                If (bModelNumberFound = True) And (bSerialNumberFund = True) And (bMacAddressFound = True) Then
                    CheckCtmClSingleFileIsValid = True
                    Exit Do
                End If

            End If
        Loop Until sLine Is Nothing
        objReader.Close()
        objReader.Dispose()

    End Function

    ''' <summary>
    ''' Same scan as CheckCtmClSingleFileIsValid, with the LS markers "sip_account.1.label",
    ''' "sip_account.1.dial_plan" and "sip_account.1.authentication_name" matched anywhere in a
    ''' non-comment line.
    ''' </summary>
    Private Function CheckLsSingleFileIsValid(ByVal szFilePath As String) As Boolean
        Dim objReader As IO.StreamReader
        Dim sLine As String

        Dim bLabelFound As Boolean = False
        Dim bDialPlanFound As Boolean = False
        Dim bAuthenticationNameFound As Boolean = False

        CheckLsSingleFileIsValid = False

        '' read all lines in file
        objReader = My.Computer.FileSystem.OpenTextFileReader(szFilePath)
        Do
            sLine = objReader.ReadLine()
            If (sLine <> "") AndAlso Not (sLine.TrimStart.StartsWith("/*") Or sLine.TrimStart.StartsWith("//") Or sLine.TrimStart.StartsWith("'")) Then
                If sLine.IndexOf("sip_account.1.label") > -1 Then
                    bLabelFound = True
                ElseIf sLine.IndexOf("sip_account.1.dial_plan") > -1 Then
                    bDialPlanFound = True
                ElseIf sLine.IndexOf("sip_account.1.authentication_name") > -1 Then
                    bAuthenticationNameFound = True
                End If

                If (bLabelFound = True) And (bDialPlanFound = True) And (bAuthenticationNameFound = True) Then
                    CheckLsSingleFileIsValid = True
                    Exit Do
                End If

            End If
        Loop Until sLine Is Nothing
        objReader.Close()
        objReader.Dispose()
    End Function


    ''' <summary>
    ''' Enables or disables the path, option and command controls together. During a run the active
    ''' generate button is not disabled; its caption becomes "Stop Generate" so the same button can
    ''' request a stop, while the other generate button follows bEnable.
    ''' </summary>
    Private Sub EnableGUI(ByVal bEnable As Boolean)

        optSelectCtmClSeriesOnly.Enabled = bEnable
        optSelectLsSeriesOnly.Enabled = bEnable
        optSelectAllSeries.Enabled = bEnable

        optCtmClSeriesGoldenCfgFolderSelect.Enabled = bEnable
        optCtmClSeriesGoldenCfgSingleSelect.Enabled = bEnable
        cmdPhoneConfigLsSeriesFilePath.Enabled = bEnable
        cmdUserSettingExcelPath.Enabled = bEnable

        cmdEditVersionNum.Enabled = bEnable

        cmdClose.Enabled = bEnable
        cmdViewOption66Folder.Enabled = bEnable
        cmdViewMasterTableFolder.Enabled = bEnable
        cboOutputOption.Enabled = bEnable

        ' check current state
        If m_iState = OperState.CfgGenerate Then
            ' A cfg run keeps its own button enabled; only the master button is toggled.
            cmdMasterConfigFileGenerate.Enabled = bEnable

            If bEnable = True Then
                cmdGenerateCfgFile.Text = "Generate cfg File"
            Else
                cmdGenerateCfgFile.Text = "Stop Generate"
            End If
        ElseIf m_iState = OperState.MasterExcelGenerate Then
            cmdGenerateCfgFile.Enabled = bEnable

            If bEnable = True Then
                cmdMasterConfigFileGenerate.Text = "Generate Master Configuration Lookup Table"
            Else
                cmdMasterConfigFileGenerate.Text = "Stop Generate"
            End If
        ElseIf m_iState = OperState.Idle Then
            ' When idle, both generate buttons follow bEnable.
            cmdMasterConfigFileGenerate.Enabled = bEnable
            cmdGenerateCfgFile.Enabled = bEnable
        End If

        ' The browse buttons come back only for the selected CTM/CL source, matching the option
        ' handlers. The text boxes are made read-only rather than disabled, so the Enabled state
        ' those handlers set is kept.
        If bEnable Then
            If optCtmClSeriesGoldenCfgFolderSelect.Checked = True Then
                cmdPhoneConfigFileDirPath.Enabled = bEnable
            End If
            If optCtmClSeriesGoldenCfgSingleSelect.Checked = True Then
                cmdPhoneConfigSingleFilePath.Enabled = bEnable
            End If
            txtPhoneConfigFileDirPath.ReadOnly = False
            txtPhoneConfigSingleFilePath.ReadOnly = False
            txtPhoneConfigLsSeriesFilePath.ReadOnly = False
            txtUserSettingExcelPath.ReadOnly = False
        Else
            cmdPhoneConfigFileDirPath.Enabled = bEnable
            cmdPhoneConfigSingleFilePath.Enabled = bEnable
            txtPhoneConfigFileDirPath.ReadOnly = True
            txtPhoneConfigSingleFilePath.ReadOnly = True
            txtPhoneConfigLsSeriesFilePath.ReadOnly = True
            txtUserSettingExcelPath.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes a run folder with its contents; a failure only shows a message. The last work item
    ''' calls it after a failed or stopped run.
    ''' </summary>
    Public Sub RemoveOutputFolder(ByVal szOutputDirectory As String)
        Dim oOutPutFolderNameInfo As IO.DirectoryInfo

        oOutPutFolderNameInfo = New IO.DirectoryInfo(szOutputDirectory)

        If oOutPutFolderNameInfo.Exists = True Then
            Try
                oOutPutFolderNameInfo.Delete(True)
            Catch ex As Exception
                MsgBox("Error: The process cannot access the directory" & vbNewLine & "'" & szOutputDirectory & "' because it is being used by another process.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End Try
        End If


    End Sub

#Region "Generate from core and web"

    ''' <summary>
    ''' Splits the collected "&lt;cfg&gt;/&lt;field&gt;" names into core and web sets. Core fields
    ''' come from a fixed list whose entries start with the value "" (two double quotes) and take
    ''' the collected value when one exists; every other name goes to the web set. The results come
    ''' back as two pairs of parallel arrays, and the function returns True.
    ''' </summary>
    Private Function ClassifyCfgAndFieldToParamsFunc(ByVal aszFullCfgToFieldName() As String, ByVal aszFullParams() As String, ByRef aszCoreCfgToFieldName() As String, ByRef aszCoreParams() As String, ByRef aszWebCfgToFieldName() As String, ByRef aszWebParams() As String) As Boolean
        Dim dictAllCoreCfgFieldAndParams As New Dictionary(Of String, String)
        Dim dictAllWebCfgFieldAndParams As New Dictionary(Of String, String)
        Dim oIterator As Object = New Object
        Dim szCurrentCfgField As String
        Dim oIterator2 As Object = New Object
        Dim i As Integer

        'Assign all 'core' Cfg-Name and Field-Name to a new dictionary: dictAllCoreCfgFieldAndParams
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/codec_C46_4", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/codec_C46_5", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/ptime", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/jitter", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/VAD", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/SRTP_mode", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/srtpsuite_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/srtpsuite_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/srtpsuite_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/srtpsuite_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_1/TOS", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/codec_C46_4", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/codec_C46_5", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/ptime", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/jitter", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/VAD", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/SRTP_mode", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/srtpsuite_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/srtpsuite_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/srtpsuite_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/srtpsuite_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("audio_settings_2/TOS", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_1/call_forward_start_time", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_1/call_waiting", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_1/auto_answer", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_1/hide_id", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_1/reject_anonymous", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_2/call_forward_start_time", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_2/call_waiting", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_2/auto_answer", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_2/hide_id", """""")
        dictAllCoreCfgFieldAndParams.Add("call_settings_2/reject_anonymous", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/cordless_device", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/cordless_codec", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/cordless_bypass_codec", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_bs_rfpi", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_carrier_band", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_ipui_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_registered_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_ipui_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_registered_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_ipui_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_registered_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_ipui_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("cordless_devices_settings/dect_hd_registered_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_SendUDP4Byte", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableDirectDial", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_LineModel", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableLCD", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableCordedHS", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnablePredial", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableDevWeb", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableIntercom", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableBuzzer", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableMsgKey", """""")
        dictAllCoreCfgFieldAndParams.Add("development_option/DevOption_EnableSlaveBSKey", """""")
        dictAllCoreCfgFieldAndParams.Add("dial_plans/dp_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("dial_plans/dial_end_tmo", """""")
        dictAllCoreCfgFieldAndParams.Add("dial_plans/dial_end_tmo_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("hotel_user_setting/Username", """""")
        dictAllCoreCfgFieldAndParams.Add("hotel_user_setting/Password", """""")
        dictAllCoreCfgFieldAndParams.Add("model_feature_setting/DirectCallNumber", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings/primary_interface", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings/secondary_interface", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings/IPMode", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings/NetOperationMode", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/primary_interface", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/secondary_interface", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/IP_address", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/subnet_mask", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/default_gateway", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/primary_DNS", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/secondary_DNS", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/DHCP", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/IPMode", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/NetOperationMode", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/vlan_phone", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/vlan_pc", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/prio_phone", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/prio_pc", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/enable8021pq", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/lldp_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/lldp_data_ready_for_SIPHONE", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/lldp_data_wait_timeout", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_ate/lldp_data_loop_check_period", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/IP_address_info", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/subnet_mask_info", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/default_gateway_info", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/primary_DNS_info", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/secondary_DNS_info", """""")
        dictAllCoreCfgFieldAndParams.Add("network_settings_info/DHCP_info", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/RSSFeedEnable", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/RSSFeedTopics", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/InternetRadio", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/NTP_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/NTP_retries", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/NTP_server_address", """""")
        dictAllCoreCfgFieldAndParams.Add("net_applications/presence", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/display_brightness", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/backlight_timeout", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/ring_tone", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/handset_volume", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/headset_volume", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/key_tone_volume", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/call_progress_volume", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/keypad_tone", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/date_year", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/date_month", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/date_day", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/time_hour", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/time_minute", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/time_second", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/time_format", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/time_zone", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/language", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/power_level", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/redialsize", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/autodialsize", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/hookswitchflashtime", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/regattemptlimit", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/numToCountFail", """""")
        ' These core entries include the phone_settings fields that per-phone generation sets for
        ' each output: FactoryDefaultModeEnable, ConfigVersion and ConfigPath.
        dictAllCoreCfgFieldAndParams.Add("phone_settings/FactoryDefaultModeEnable", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/FactoryDefaultModeValidPeriod", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/ConfigVersion", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_settings/ConfigPath", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_name_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_password_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/privilege_levels_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/set_of_config_files_C46_0", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_name_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_password_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/privilege_levels_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/set_of_config_files_C46_1", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_name_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_password_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/privilege_levels_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/set_of_config_files_C46_2", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_name_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/user_password_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/privilege_levels_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("phone_users/set_of_config_files_C46_3", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_running", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_to_server", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_Tftp_server", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_AudioPacket", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_Filter", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file0", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file1", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file2", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file3", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file4", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file5", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file6", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file7", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file8", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_file9", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileA", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileB", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileC", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileD", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileE", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/pCap_fileF", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/port_mirror_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_enable", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_level", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_level_option", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_to", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_file_size", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/syslog_server_ip", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_file_path", """""")
        dictAllCoreCfgFieldAndParams.Add("print_log_settings/print_mask", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/mode", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/DHCP_option", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/URL", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/cert_path", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/verify_server_cert", """""")
        dictAllCoreCfgFieldAndParams.Add("provisioning_settings/verify_server_name", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_account_1/use_account", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_account_2/use_account", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/domain", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/STUN_address", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/STUN_port", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/RTP_port_start", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/RTP_port_stop", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/publicport", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/NAT", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/SessionTimer", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/NAPTR", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/update", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/use_outbound_proxy", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/LocalSipPort", """""")
        dictAllCoreCfgFieldAndParams.Add("SIP_settings/broadsoft_profile", """""")
        dictAllCoreCfgFieldAndParams.Add("timeout_settings/ptimeout", """""")
        dictAllCoreCfgFieldAndParams.Add("timeout_settings/keybacklighttime", """""")
        dictAllCoreCfgFieldAndParams.Add("timeout_settings/absenteetime", """""")
        dictAllCoreCfgFieldAndParams.Add("timeout_settings/redialresettime", """""")
        dictAllCoreCfgFieldAndParams.Add("tr69_setting/serverip", """""")
        dictAllCoreCfgFieldAndParams.Add("tr69_setting/serverport", """""")

        '' Define all CORE Cfg-file to dictionary (Key=Cfg-Name + Field-Name, Value=Field Params)
        For i = 0 To aszFullCfgToFieldName.Length - 1
            ' Each name appears once in the input because it came from dictionary keys, so the web
            ' Add cannot meet a duplicate.
            If dictAllCoreCfgFieldAndParams.ContainsKey(aszFullCfgToFieldName(i)) = True Then
                ' Field is a core field, replace its value
                dictAllCoreCfgFieldAndParams.Remove(aszFullCfgToFieldName(i))
                ' Removed and added again to replace the placeholder value.
                dictAllCoreCfgFieldAndParams.Add(aszFullCfgToFieldName(i), aszFullParams(i))
            Else
                ' Field is not a core field, keep it for the web pages
                dictAllWebCfgFieldAndParams.Add(aszFullCfgToFieldName(i), aszFullParams(i))
            End If
        Next

        '' Convert core and web dictionaries to arrays
        Dim iFieldCount As Integer
        Dim szTempCoreCfgToFieldString As String

        iFieldCount = 0
        ' Converted to arrays with ReDim Preserve in the dictionary's enumeration order, so
        ' element i of the name array pairs with element i of the value array.
        oIterator = dictAllCoreCfgFieldAndParams.Keys()
        For Each szTempCoreCfgToFieldString In oIterator
            ReDim Preserve aszCoreCfgToFieldName(iFieldCount)
            ReDim Preserve aszCoreParams(iFieldCount)
            aszCoreCfgToFieldName(iFieldCount) = szTempCoreCfgToFieldString
            aszCoreParams(iFieldCount) = dictAllCoreCfgFieldAndParams.Item(szTempCoreCfgToFieldString)
            iFieldCount += 1
        Next

        ' Same conversion for the web set; with no web fields these ByRef arrays stay as the
        ' caller passed them.
        iFieldCount = 0
        oIterator2 = dictAllWebCfgFieldAndParams.Keys()
        For Each szCurrentCfgField In oIterator2
            ReDim Preserve aszWebCfgToFieldName(iFieldCount)
            ReDim Preserve aszWebParams(iFieldCount)
            aszWebCfgToFieldName(iFieldCount) = szCurrentCfgField
            aszWebParams(iFieldCount) = dictAllWebCfgFieldAndParams.Item(szCurrentCfgField)
            iFieldCount += 1
        Next

        ClassifyCfgAndFieldToParamsFunc = True

    End Function
#End Region

    ''' <summary>
    ''' Runs on the UI thread through DoShowMsgBox. The form is the owner, so the box is modal to
    ''' it; the caption is the form's Text and the icon is Information.
    ''' </summary>
    Public Function UIThreadMsgBox(ByVal szMsg As String, ByVal oButtons As MsgBoxStyle, ByVal szTitle As String) As Windows.Forms.DialogResult
        UIThreadMsgBox = Windows.Forms.MessageBox.Show(Me, szMsg, Me.Text, CType(oButtons, MessageBoxButtons), MessageBoxIcon.Information)
    End Function

    Private Sub DoIncrementCfgVersionNum()
        'UI THREAD
        If txtVersionNum.InvokeRequired Then
            ' Re-enters this method on the UI thread; Invoke waits until it has run.
            Invoke(New m_delIncrementCfgVersionNum(AddressOf DoIncrementCfgVersionNum))
        Else
            ' Uses the number parsed at the start of the run, so a run with version 7 shows and
            ' saves 8 for the next run.
            txtVersionNum.Text = CStr(m_iCfgVersionNum + 1)
            modGlobal.SaveFileSetting(modGlobal.g_szShpToolFilePath, "CfgVerNum", CStr(m_iCfgVersionNum + 1))
        End If
    End Sub

    ''' <summary>
    ''' Restores every control that EnableGUI(False) disabled. It resets both generate buttons to
    ''' enabled with their start captions whatever m_iState is, and clears read-only on the path
    ''' boxes. From a worker thread, each block hands the whole method to the UI thread through
    ''' Invoke, where all the checks are false; the assignments are the same each time, so the final
    ''' state does not depend on how often it runs.
    ''' </summary>
    Private Sub DoEnableGUI()
        'UI THREAD
        If optSelectCtmClSeriesOnly.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            optSelectCtmClSeriesOnly.Enabled = True
        End If

        'UI THREAD
        If optSelectLsSeriesOnly.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            optSelectLsSeriesOnly.Enabled = True
        End If

        'UI THREAD
        If optSelectAllSeries.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            optSelectAllSeries.Enabled = True
        End If

        'UI THREAD
        If optCtmClSeriesGoldenCfgFolderSelect.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            optCtmClSeriesGoldenCfgFolderSelect.Enabled = True
        End If

        'UI THREAD
        If optCtmClSeriesGoldenCfgSingleSelect.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            optCtmClSeriesGoldenCfgSingleSelect.Enabled = True
        End If

        'UI THREAD
        If cmdPhoneConfigFileDirPath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            If optCtmClSeriesGoldenCfgFolderSelect.Checked = True Then
                cmdPhoneConfigFileDirPath.Enabled = True
            End If
        End If

        'UI THREAD
        If cmdPhoneConfigSingleFilePath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            If optCtmClSeriesGoldenCfgSingleSelect.Checked = True Then
                cmdPhoneConfigSingleFilePath.Enabled = True
            End If

        End If

        'UI THREAD
        If cmdPhoneConfigLsSeriesFilePath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdPhoneConfigLsSeriesFilePath.Enabled = True
        End If

        'UI THREAD
        If cmdUserSettingExcelPath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdUserSettingExcelPath.Enabled = True
        End If

        'UI THREAD
        If cmdEditVersionNum.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdEditVersionNum.Enabled = True
        End If

        'UI THREAD
        If cmdClose.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdClose.Enabled = True
        End If

        'UI THREAD
        If cmdMasterConfigFileGenerate.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            ' Also replaces "Stop Request" or "Stop Generate" with the start caption.
            cmdMasterConfigFileGenerate.Enabled = True
            cmdMasterConfigFileGenerate.Text = "Generate Master Configuration Lookup Table"
        End If

        'UI THREAD
        If cmdGenerateCfgFile.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdGenerateCfgFile.Enabled = True
            cmdGenerateCfgFile.Text = "Generate cfg File"
        End If

        If cmdGenerateCfgFile.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdGenerateCfgFile.Enabled = True
        End If

        If txtPhoneConfigFileDirPath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            txtPhoneConfigFileDirPath.ReadOnly = False
        End If

        If txtPhoneConfigSingleFilePath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            txtPhoneConfigSingleFilePath.ReadOnly = False
        End If

        If txtPhoneConfigLsSeriesFilePath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            txtPhoneConfigLsSeriesFilePath.ReadOnly = False
        End If

        If txtUserSettingExcelPath.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            txtUserSettingExcelPath.ReadOnly = False
        End If

        'UI THREAD
        If cmdViewOption66Folder.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdViewOption66Folder.Enabled = True
        End If

        'UI THREAD
        If cmdViewMasterTableFolder.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cmdViewMasterTableFolder.Enabled = True
        End If

        'UI THREAD
        If cboOutputOption.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoEnableGUI))
        Else
            cboOutputOption.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Delegate types for the Invoke calls in DoEnableGUI and DoIncrementCfgVersionNum.
    ''' </summary>
    Private Delegate Sub m_delEnableButtonGUI()
    Private Delegate Sub m_delIncrementCfgVersionNum()

    ''' <summary>
    ''' Shows a message from any thread; Invoke blocks the caller until the user closes the box.
    ''' </summary>
    Private Sub DoShowMsgBox(ByVal szMsg As String, Optional ByVal oStyle As MessageBoxButtons = MessageBoxButtons.OK)
        'UI THREAD
        Invoke(New UIThreadMsgBoxDelegate(AddressOf UIThreadMsgBox), szMsg, oStyle, g_szMsgBoxTitle)
    End Sub

    Private Delegate Sub UIThreadMsgBoxDelegate(ByVal szMsg As String, ByVal oButtons As MessageBoxButtons, ByVal szTitle As String)


    ''' <summary>
    ''' Keeps m_icboOutputOption in step with the list, so the worker threads read the integer
    ''' rather than the control.
    ''' </summary>
    Private Sub cboOutputOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOutputOption.SelectedIndexChanged
        m_icboOutputOption = cboOutputOption.SelectedIndex
    End Sub

    ''' <summary>
    ''' These three handlers set which series groups are enabled. CheckedChanged is raised both when
    ''' an option becomes checked and when it is cleared, and the handlers do not read Checked.
    ''' </summary>
    Private Sub optSelectCtmClSeriesOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectCtmClSeriesOnly.CheckedChanged
        gpCtmClSeriesConfigFile.Enabled = True
        gpLsSeriesConfigFile.Enabled = False
    End Sub

    Private Sub optSelectLsSeriesOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectLsSeriesOnly.CheckedChanged
        gpCtmClSeriesConfigFile.Enabled = False
        gpLsSeriesConfigFile.Enabled = True
    End Sub

    Private Sub optSelectAllSeries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectAllSeries.CheckedChanged
        gpCtmClSeriesConfigFile.Enabled = True
        gpLsSeriesConfigFile.Enabled = True
    End Sub


    ''' <summary>
    ''' Enables the folder path controls and disables the single-file ones; the next handler does
    ''' the opposite.
    ''' </summary>
    Private Sub optCtmClSeriesGoldenCfgFolderSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCtmClSeriesGoldenCfgFolderSelect.CheckedChanged
        txtPhoneConfigFileDirPath.Enabled = True
        cmdPhoneConfigFileDirPath.Enabled = True

        txtPhoneConfigSingleFilePath.Enabled = False
        cmdPhoneConfigSingleFilePath.Enabled = False
    End Sub

    Private Sub optCtmClSeriesGoldenCfgSingleSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCtmClSeriesGoldenCfgSingleSelect.CheckedChanged
        txtPhoneConfigFileDirPath.Enabled = False
        cmdPhoneConfigFileDirPath.Enabled = False

        txtPhoneConfigSingleFilePath.Enabled = True
        cmdPhoneConfigSingleFilePath.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the global tip text for the LS series; the next handler does the same for CTM/CL.
    ''' </summary>
    Private Sub lblPhoneConfigShowModelList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPhoneConfigShowModelList.Click
        MsgBox(g_szLsSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
    End Sub

    Private Sub lblGen1PhoneConfigShowModelList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGen1PhoneConfigShowModelList.Click
        MsgBox(g_szCtmClSeriesModelListTip, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
    End Sub

    ''' <summary>
    ''' Updates the selected flag of the toggled model and recomputes which series groups and steps
    ''' are enabled. It clears the paths of series that no longer have a selected model.
    ''' </summary>
    Private Sub chklstAllModels_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstAllModels.ItemCheck
        Dim szModelNameToCheck As String
        Dim sCurModel As KeyValuePair(Of String, clsModel)
        Dim bIsGen1ModelExisted As Boolean
        Dim bIsGen2ModelExisted As Boolean

        ' Focus() also moves the focus to the list; the body runs only when that succeeds and an
        ' item is selected, which is not so for the items that Load checks.
        If chklstAllModels.Focus() = True AndAlso chklstAllModels.SelectedItem IsNot Nothing Then
            ' The model name comes from the selected item, not from e.Index.
            szModelNameToCheck = ""
            szModelNameToCheck = CStr(chklstAllModels.SelectedItem)
            ' ItemCheck is raised before the check state changes, so the new state is taken from
            ' e.NewValue.
            If e.NewValue = System.Windows.Forms.CheckState.Checked Then
                g_dicAllModel.Item(szModelNameToCheck).m_bIsSelected = True
            Else
                g_dicAllModel.Item(szModelNameToCheck).m_bIsSelected = False
            End If

            ' Generation 1 models count for CTM/CL and all others for LS, the same split as in
            ' GuiAddAllModelsToCheckedList.
            bIsGen1ModelExisted = False
            bIsGen2ModelExisted = False
            For Each sCurModel In g_dicAllModel
                If sCurModel.Value.m_iGeneration = 1 Then
                    If bIsGen1ModelExisted = False And sCurModel.Value.m_bIsSelected = True Then
                        bIsGen1ModelExisted = True
                    End If

                Else
                    If bIsGen2ModelExisted = False And sCurModel.Value.m_bIsSelected = True Then
                        bIsGen2ModelExisted = True
                    End If
                End If
            Next

            gpCtmClSeriesConfigFile.Enabled = bIsGen1ModelExisted
            gpLsSeriesConfigFile.Enabled = bIsGen2ModelExisted
            gpStep3.Enabled = bIsGen1ModelExisted Or bIsGen2ModelExisted
            gpStep4.Enabled = gpStep3.Enabled

            ' The paths of a series with no selected model are cleared, so selecting it again
            ' starts from empty fields.
            If bIsGen1ModelExisted = False Then
                txtPhoneConfigFileDirPath.Clear()
                txtPhoneConfigSingleFilePath.Clear()
            End If

            If bIsGen2ModelExisted = False Then
                txtPhoneConfigLsSeriesFilePath.Clear()
            End If

            ' The workbook path is cleared only when no model of either series is selected.
            If gpStep3.Enabled = False Then
                txtUserSettingExcelPath.Clear()
            End If

        End If
    End Sub
End Class
