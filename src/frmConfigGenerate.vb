' Builds one folder of .cfg files per extension number from an Excel master file, under
' g_szDataPath\Opt66_Output. The Generate click checks the inputs, recreates that folder and
' starts StartGenerateCfgProc on a background thread. That thread reads the extension column into
' m_dictSipAccount1UserName, turns each row into a list in m_dictLinkList, loads the DefaultValues
' sheet and then queues one GenerateCfgProc work item per extension. Each worker claims the next
' index under m_oExtensionNumLock and writes its files through CreateConfigFile; whichever worker
' finishes last reports the result and restores the buttons. Stop and close only set flags that
' the threads check between steps, and the Do* helpers re-invoke themselves on the UI thread.
Imports System.IO
Imports System.Threading

Public Class frmConfigGenerate
    ''' <summary>
    ''' Maps a row position in the extension column to its extension number. A duplicate aborts the
    ''' whole run, so after a complete read the keys run 0..n-1 without gaps, and the workers can
    ''' read them through a shared counter.
    ''' </summary>
    Private m_dictSipAccount1UserName As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Guards the extension dictionary and the index and completion counters, and keeps progress
    ''' bar calls from pool threads one at a time.
    ''' </summary>
    Private m_oExtensionNumLock As New Object
    Private m_oAccessLock As New Object
    ''' <summary>
    ''' GenerateAndStopButtonGUI compares an Integer argument against these members.
    ''' </summary>
    Private Enum GenerateAndStop
        CAN_START_GENERATE
        CAN_STOP_GENERATE
    End Enum
    ''' <summary>
    ''' Starts at -1 so that the first worker's pre-increment in GenerateCfgProc lands on key 0.
    ''' </summary>
    Private m_iSipAccount1UserNameIndex As Integer
    ''' <summary>
    ''' The Show position is where the Generate button sits at load and the Hide position is where
    ''' the Stop button sits. The two buttons trade these positions when the form switches between
    ''' starting and stopping.
    ''' </summary>
    Private m_iGenerateAndStopShowButtonXPos As Integer
    Private m_iGenerateAndStopShowButtonYPos As Integer
    Private m_iGenerateAndStopHideButtonXPos As Integer
    Private m_iGenerateAndStopHideButtonYPos As Integer
    ''' <summary>
    ''' The background and pool threads check this flag between steps. Stop, Cancel and closing the
    ''' form set it, and so does a worker whose file creation fails, so the remaining workers skip
    ''' their work.
    ''' </summary>
    Private m_bCfgGenStopRequest As Boolean = False
    ''' <summary>
    ''' When set, the threads do not restore the buttons, because the form may already be gone.
    ''' </summary>
    Private m_bFormClosed As Boolean = False
    ''' <summary>
    ''' Uses the same keys as m_dictSipAccount1UserName. Each list holds the extension number first,
    ''' then one "cfg/field=value" string per header column.
    ''' </summary>
    Private m_dictLinkList As New Dictionary(Of Integer, LinkedList)
    ''' <summary>
    ''' Maps each "cfg/field" header of the DefaultValues sheet to its default value.
    ''' CreateConfigFile uses it only to decide whether a value is quoted.
    ''' </summary>
    Private m_dictDefaultCfgNameAndParams As New Dictionary(Of String, String)
    ''' <summary>
    ''' Counts finished workers. When it equals the extension count, that worker does the final
    ''' report.
    ''' </summary>
    Private m_iGenerateThreadIndexCount As Integer

    ''' <summary>
    ''' Delegates that the Do* helpers use to re-enter themselves on the UI thread.
    ''' </summary>
    Private Delegate Sub m_delEnableButtonGUI()
    Private Delegate Sub m_delInitGenerateProgressBar(ByVal iMaximum As Integer)
    Private Delegate Sub m_delIncrementGenerateProgressBar()
    Private Delegate Sub m_delProgressBarLabel(ByVal szTile As String)

    Private Sub frmConfigGenerate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_bCfgGenStopRequest = True
        m_bFormClosed = True
    End Sub

    ''' <summary>
    ''' The positions must be recorded before EnableCfgGenButton runs, because it places the buttons
    ''' at the recorded coordinates. Before recording they are all zero.
    ''' </summary>
    Private Sub frmConfigGenerate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "Config File Generator (DHCP Option 66)"
        txtCfgGenMasterFilePath.Text = ""
        txtCfgGenOutputDirectory.Text = ""
        GetInitGenerateAndStopButtonPosition()
        EnableCfgGenButton(True)
    End Sub

    Private Sub cmdCfgGenCancel_Click(sender As Object, e As EventArgs) Handles cmdCfgGenCancel.Click
        m_bCfgGenStopRequest = True
        m_bFormClosed = True
        Close()
    End Sub

    Private Sub cmdCfgGenLoadMasterFilePath_Click(sender As Object, e As EventArgs) Handles cmdCfgGenLoadMasterFilePath.Click
        With objCfgGenOpenFileDialog
            .InitialDirectory = "C:\"
            .Title = "Select a Master File"
            .Filter = "Excel (*.xlsx)|*.xlsx"
            If .ShowDialog() = DialogResult.OK Then
                txtCfgGenMasterFilePath.Text = .FileName
            End If
        End With
    End Sub

    Private Sub cmdCfgGenLoadOutputDirectory_Click(sender As Object, e As EventArgs) Handles cmdCfgGenLoadOutputDirectory.Click
        With objCfgGenFolderBrowserDialog
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = "C:\"
            .Description = "Select an output directory:"
            If (.ShowDialog() = DialogResult.OK) Then
                txtCfgGenOutputDirectory.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Resets every piece of shared state before a run, because the workers rely on empty
    ''' dictionaries and on an index that starts at -1. The output path comes from g_szDataPath, and
    ''' the text of txtCfgGenOutputDirectory is not read here.
    ''' </summary>
    Private Sub cmdCfgGenConfigFileGenerate_Click(sender As Object, e As EventArgs) Handles cmdCfgGenConfigFileGenerate.Click
        Dim szMasterFilePath As String
        Dim szOutputDirectory As String

        m_dictLinkList.Clear()
        m_dictDefaultCfgNameAndParams.Clear()
        m_bCfgGenStopRequest = False
        m_bFormClosed = False
        m_iSipAccount1UserNameIndex = -1
        m_iGenerateThreadIndexCount = 0
        EnableCfgGenButton(False)
        ' Lets the disabled controls repaint before the directory work below blocks the UI thread.
        Application.DoEvents()
        szMasterFilePath = txtCfgGenMasterFilePath.Text
        szOutputDirectory = g_szDataPath & "\Opt66_Output"
        If szMasterFilePath = "" Then
            MsgBox("Please select the master file path.", , g_szMsgBoxTitle)
        Else
            If szOutputDirectory = "" Then
                MsgBox("Please select the output file directory.", , g_szMsgBoxTitle)
            Else
                If Not IO.File.Exists(szMasterFilePath) Then
                    MsgBox("The master file dose not exist.", , g_szMsgBoxTitle)
                Else
                    Dim ThreadOutputFolder As Thread
                    Dim DirectoryInfoCheck As DirectoryInfo = New DirectoryInfo(szOutputDirectory)

                    ' An existing output folder is deleted with its contents and then recreated,
                    ' so files from an earlier run do not remain. If deletion fails, for example
                    ' because a file inside is open, the handler jumps to re-enable the buttons.
                    If (DirectoryInfoCheck.Exists) Then
                        Try
                            DirectoryInfoCheck.Delete(True)
                            DirectoryInfoCheck.Create()
                        Catch ex As Exception
                            MsgBox("Error: The process cannot access the directory" & vbCrLf & "'" & szOutputDirectory & "' because it is being used by another process.", , g_szMsgBoxTitle)
                            GoTo Error_TryGenerateCfg
                        End Try
                    Else
                        DirectoryInfoCheck.Create()
                    End If
                    ' A background thread does not keep the process alive after the form closes.
                    ' Exit Sub leaves the buttons disabled; the thread code restores them later.
                    ThreadOutputFolder = New Thread(New ThreadStart(AddressOf StartGenerateCfgProc))
                    ThreadOutputFolder.IsBackground = True
                    ThreadOutputFolder.Start()
                    Exit Sub
                End If
            End If
        End If
' Reached by every validation failure and by a failed delete, so the form returns to the Generate
' state.
Error_TryGenerateCfg:
        EnableCfgGenButton(True)
    End Sub

    ''' <summary>
    ''' Only raises the flag. The threads finish their current step first, and the next
    ''' EnableCfgGenButton call re-enables this button.
    ''' </summary>
    Private Sub cmdCfgGenStopFileGenerate_Click(sender As Object, e As EventArgs) Handles cmdCfgGenStopFileGenerate.Click
        m_bCfgGenStopRequest = True
        cmdCfgGenStopFileGenerate.Enabled = False
    End Sub

    ''' <summary>
    ''' For each extension, reads that extension's values for all header columns and stores them as
    ''' a linked list in m_dictLinkList. For example, cfg "A", field "B" and value 201 become the
    ''' entry "A/B=201". It stops at the first read error or when a stop is requested, and returns
    ''' that code.
    ''' </summary>
    Private Function ExcelMasterHeaderToParam(ByVal szMasterFilePath As String, ByVal aszExcelCfgName() As String,
                                               ByVal aszExcelFieldName() As String, ByRef szErrorString As String) As ErrorCode
        Dim iCount As Integer
        Dim iHeaderCount As Integer
        Dim iErrorCode As ErrorCode = ErrorCode.Ok
        Dim szExtensionNum As String
        Dim szWriteString As String = ""
        Dim aszCfgWriteLine() As String = Nothing
        Dim aszExcelHeaderArgsTemp(0) As String

        ' One progress step per extension row in this phase.
        SyncLock m_oExtensionNumLock
            DoWriteBarLabel("Read Master Config File:")
            DoInitGenerateProgressBar(m_dictSipAccount1UserName.Count)
        End SyncLock

        ' Builds the "cfg/field" keys passed to ReadExcelCfgParams. The two name arrays are read
        ' at the same positions, so they must be the same length.
        For iHeaderCount = 0 To aszExcelCfgName.Length - 1

            ReDim Preserve aszExcelHeaderArgsTemp(iHeaderCount)
            aszExcelHeaderArgsTemp(iHeaderCount) = aszExcelCfgName(iHeaderCount) & "/" & aszExcelFieldName(iHeaderCount)
        Next

        For iCount = 0 To m_dictSipAccount1UserName.Count - 1

            ' Using iCount as the key works because the keys run 0..n-1.
            szExtensionNum = m_dictSipAccount1UserName(iCount)
            ' Looks up the row whose "SIP_account_1/user_name" cell equals this extension. The
            ' loop below reads aszCfgWriteLine by the same positions as the headers.
            iErrorCode = g_SL.ReadExcelCfgParams(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, aszExcelHeaderArgsTemp, _
                                                 "SIP_account_1/user_name", szExtensionNum, aszCfgWriteLine, szErrorString)
            szWriteString = ""
            If iErrorCode <> ErrorCode.Ok Then
                Exit For
            Else
                ' The list layout is the extension number, then the "cfg/field=value" entries in
                ' header order; GenerateCfgProc relies on this order when it reads the list back.
                Dim LinkListOperation As LinkedList = New LinkedList()
                LinkListOperation.Add(szExtensionNum)
                For iHeaderCount = 0 To aszExcelCfgName.Length - 1
                    szWriteString = aszExcelCfgName(iHeaderCount) & "/" & aszExcelFieldName(iHeaderCount) & "=" & aszCfgWriteLine(iHeaderCount)
                    LinkListOperation.Add(szWriteString)
                Next
                ' Add throws if the key already exists, which is why the click handler clears this
                ' dictionary first.
                m_dictLinkList.Add(iCount, LinkListOperation)
            End If
            SyncLock m_oExtensionNumLock
                DoIncrementGenerateProgressBar()
            End SyncLock
            ' The row is stored and counted before the stop check, so a stop takes effect after
            ' the current row.
            If m_bCfgGenStopRequest Then
                iErrorCode = ErrorCode.StopRequest
                szErrorString = "Stop is requested"
                Exit For
            End If
        Next
        Return iErrorCode
    End Function

    ''' <summary>
    ''' Loads the DefaultValues sheet into m_dictDefaultCfgNameAndParams. A header that appears
    ''' twice ends the load with ReadExcelFail. The entries already added stay in the dictionary.
    ''' </summary>
    Private Function ExcelDefaultHeaderToParam(ByVal szMasterFilePath As String, ByRef szError As String) As ErrorCode
        Dim iErrorCode As ErrorCode
        Dim iCount As Integer
        Dim aszCfgHeader() As String = Nothing
        Dim aszCfgDefaultParams() As String = Nothing

        iErrorCode = g_SL.ReadExcelDefaultPage(szMasterFilePath, "DefaultValues", aszCfgHeader, aszCfgDefaultParams, szError)
        If iErrorCode = ErrorCode.Ok Then
            For iCount = 0 To aszCfgHeader.Length - 1
                If Not m_dictDefaultCfgNameAndParams.ContainsKey(aszCfgHeader(iCount)) Then
                    m_dictDefaultCfgNameAndParams.Add(aszCfgHeader(iCount), aszCfgDefaultParams(iCount))
                    ' Cleared after each accepted entry, so a successful load returns an empty
                    ' error text.
                    szError = ""
                Else
                    iErrorCode = ErrorCode.ReadExcelFail
                    szError = "'DefaultValues$' sheet in master file has duplicated header"
                    Exit For
                End If
            Next
        End If
        Return iErrorCode
    End Function

    ''' <summary>
    ''' Runs on the background thread. Its phases are: read the extensions, read the headers, build
    ''' the per-extension lists, load the defaults, then hand off to pool workers. Every error or
    ''' stop path falls through to the cleanup at the end, and only the hand-off path leaves early.
    ''' </summary>
    Private Sub StartGenerateCfgProc()
        Dim iCount As Integer
        Dim szMasterFilePath As String
        Dim szOutputDirectory As String
        Dim aszExtensionNum() As String = Nothing
        Dim aszExcelCfgName() As String = Nothing
        Dim aszExcelfieldName() As String = Nothing
        Dim iErrorCode As ErrorCode
        Dim szErrorString As String = ""

        ' The path here must match the one in the click handler, because both the cleanup and the
        ' workers use it.
        szMasterFilePath = txtCfgGenMasterFilePath.Text
        szOutputDirectory = g_szDataPath & "\Opt66_Output"
        ' A stop requested before this thread starts skips straight to cleanup.
        If Not m_bCfgGenStopRequest Then
            SyncLock m_oExtensionNumLock
                m_dictSipAccount1UserName.Clear()
            End SyncLock

            iErrorCode = g_SL.ReadExcelColumn(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, "SIP_account_1/user_name", aszExtensionNum, szErrorString)
            If iErrorCode = ErrorCode.Ok Then
                If aszExtensionNum IsNot Nothing Then
                    For iCount = 0 To aszExtensionNum.Length - 1
                        ' ContainsValue scans every stored value. A duplicate aborts the run,
                        ' because both rows would write into the same extension folder.
                        If Not m_dictSipAccount1UserName.ContainsValue(aszExtensionNum(iCount)) Then
                            SyncLock m_oExtensionNumLock
                                m_dictSipAccount1UserName.Add(iCount, aszExtensionNum(iCount))
                            End SyncLock

                        Else
                            MsgBox("Error: Extension number (" & aszExtensionNum(iCount) & ") in the master Excel file is duplicated.", , g_szMsgBoxTitle)
                            GoTo Error_CfgProcess
                        End If
                        ' The stop flag is checked after each extension is read.
                        If m_bCfgGenStopRequest Then
                            GoTo Error_CfgProcess
                        End If
                    Next
                Else
                    MsgBox("Error: [" & ErrorCode.GeneralError.ToString & "] No extension number exist in Excel file.", , g_szMsgBoxTitle)
                    GoTo Error_CfgProcess
                End If
            Else
                MsgBox("Error: [" & iErrorCode.ToString & "] Read extension number from Excel file fail.", , g_szMsgBoxTitle)
                GoTo Error_CfgProcess
            End If
            ' Splits the master header into parallel cfg-name and field-name arrays.
            iErrorCode = g_SL.GetCfgAndFieldNameFromExcelHeader(szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, aszExcelCfgName, _
                                                                aszExcelfieldName, Nothing, szErrorString)
            If iErrorCode <> ErrorCode.Ok Then
                MsgBox("Error: [" & iErrorCode.ToString & "] Read master excel header fail.", , g_szMsgBoxTitle)
                GoTo Error_CfgProcess
            Else
                If Not m_bCfgGenStopRequest Then
                    iErrorCode = ExcelMasterHeaderToParam(szMasterFilePath, aszExcelCfgName, aszExcelfieldName, szErrorString)
                    If iErrorCode <> ErrorCode.Ok Then
                        If Not m_bCfgGenStopRequest Then
                            MsgBox("Error: [" & iErrorCode.ToString & "] " & szErrorString & ".", , g_szMsgBoxTitle)
                        End If
                    Else
                        If Not m_bCfgGenStopRequest Then
                            SyncLock m_oExtensionNumLock
                                DoWriteBarLabel("Create .cfg Files:")
                                ' The second phase has two steps plus one per worker. For example,
                                ' 3 extensions give a maximum of 5: one step here, one after the
                                ' defaults load, and three from the workers.
                                DoInitGenerateProgressBar(m_dictSipAccount1UserName.Count + 2)
                                DoIncrementGenerateProgressBar()
                            End SyncLock
                            iErrorCode = ExcelDefaultHeaderToParam(szMasterFilePath, szErrorString)
                            If iErrorCode <> ErrorCode.Ok Then
                                If Not m_bCfgGenStopRequest Then
                                    MsgBox("Error: [" & iErrorCode.ToString & "] " & szErrorString & ".", , g_szMsgBoxTitle)
                                End If
                            Else
                                If Not m_bCfgGenStopRequest Then
                                    SyncLock m_oExtensionNumLock
                                        DoIncrementGenerateProgressBar()
                                    End SyncLock
                                    ' iCount is passed as the work item's state, but
                                    ' GenerateCfgProc takes no parameter. Each worker takes its
                                    ' index from the shared counter instead, in the order the
                                    ' workers claim it. Exit Sub hands the final report to the
                                    ' last worker.
                                    For iCount = 0 To m_dictSipAccount1UserName.Count - 1
                                        ThreadPool.QueueUserWorkItem(AddressOf GenerateCfgProc, iCount)
                                    Next
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                End If
            End If
' Every failure or stop path reaches this label and then the cleanup below.
Error_CfgProcess:
        End If
        ' Removes the partly written output folder before reporting the stop.
        Call RemoveOutputFolder(szOutputDirectory)
        MsgBox("Operation Stopped.", , g_szMsgBoxTitle)
        ' Skipped after a close. The catches cover a form that is disposed, or has no handle,
        ' while the Invoke is in progress.
        If Not m_bFormClosed Then
            Try
                DoCfgGenEnableButtonGUI()
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
        End If
        g_iToolRunTimeStatus = RunTimeMode.Idle
    End Sub

    ''' <summary>
    ''' Pool worker for one extension. It reads that extension's list back into parallel arrays and
    ''' writes the extension's folder. It always counts itself as finished, even when it skipped
    ''' work because of a stop, so that the final report still happens.
    ''' </summary>
    Private Sub GenerateCfgProc()
        Dim szMasterFilePath As String
        Dim szOutputDirectory As String
        Dim szExcelCfgName() As String = Nothing
        Dim szExcelfieldName() As String = Nothing
        Dim szExcelFieldParams() As String = Nothing
        Dim aszGenUniqueExcelCfgName() As String = Nothing
        Dim iErrorCode As ErrorCode
        Dim szSipAccount1UserName As String
        Dim szDictItem() As String = Nothing
        Dim szCfgName As String
        Dim szFieldName As String
        Dim szFieldNameAndParams() As String = Nothing
        Dim LinkListOperation As LinkedList = New LinkedList()
        Dim ItemOperation As LinkedListItem
        Dim iLinkListItemCnt As Integer = 0

        szMasterFilePath = txtCfgGenMasterFilePath.Text
        szOutputDirectory = g_szDataPath & "\Opt66_Output"
        ' The increment and both reads happen under one lock, so no two workers claim the same
        ' index. With 3 extensions the workers get 0, 1 and 2.
        SyncLock m_oExtensionNumLock
            m_iSipAccount1UserNameIndex += 1
            szSipAccount1UserName = m_dictSipAccount1UserName(m_iSipAccount1UserNameIndex)
            LinkListOperation = m_dictLinkList(m_iSipAccount1UserNameIndex)
        End SyncLock

        If Not m_bCfgGenStopRequest Then
            ' The list head holds the extension number and replaces the value just read. Every
            ' entry after it is one "cfg/field=value" string.
            ItemOperation = LinkListOperation.Head
            szSipAccount1UserName = ItemOperation.Value.ToString
            ItemOperation = ItemOperation.NextItem
            ReDim szExcelCfgName(iLinkListItemCnt)
            ReDim szExcelfieldName(iLinkListItemCnt)
            ReDim szExcelFieldParams(iLinkListItemCnt)
            While Not (ItemOperation Is Nothing)
                ReDim Preserve szExcelCfgName(iLinkListItemCnt)
                ReDim Preserve szExcelfieldName(iLinkListItemCnt)
                ReDim Preserve szExcelFieldParams(iLinkListItemCnt)
                ' Split with a count of 2 cuts only at the first "=", so "A/B=x=y" gives "A/B" and
                ' "x=y". szFieldName receives the "cfg/field" part and szCfgName the value.
                szDictItem = ItemOperation.Value.ToString().Split(New Char() {"="c}, 2)
                szFieldName = szDictItem(0)
                szCfgName = szDictItem(1)
                ' Part 0 is the cfg name and part 1 the field name. Any text after a second "/" is
                ' dropped.
                szFieldNameAndParams = szFieldName.Split("/"c)
                szExcelCfgName(iLinkListItemCnt) = szFieldNameAndParams(0)
                szExcelfieldName(iLinkListItemCnt) = szFieldNameAndParams(1)
                szExcelFieldParams(iLinkListItemCnt) = szCfgName
                ItemOperation = ItemOperation.NextItem
                iLinkListItemCnt += 1
            End While
            If Not m_bCfgGenStopRequest Then
                ' Fills aszGenUniqueExcelCfgName. CreateConfigFile matches its entries against
                ' each cfg name plus ".cfg".
                g_oCfgThread.UnifyExcelCfgName(szExcelCfgName, aszGenUniqueExcelCfgName)
                ' An empty extension number creates no folder, but the worker still counts toward
                ' completion.
                If szSipAccount1UserName <> "" And (m_bCfgGenStopRequest = False) Then
                    If Not m_bCfgGenStopRequest Then
                        iErrorCode = CreateConfigFile(szMasterFilePath, szOutputDirectory, szExcelCfgName, szExcelfieldName, _
                                                      szExcelFieldParams, aszGenUniqueExcelCfgName, szSipAccount1UserName)
                        If Not m_bCfgGenStopRequest Then
                            If iErrorCode <> ErrorCode.Ok Then
                                ' Setting the flag makes the remaining workers skip their work and
                                ' turns the final report into "Operation Stopped". The message
                                ' appears only if no stop was requested before this worker
                                ' finished.
                                m_bCfgGenStopRequest = True
                                MsgBox("Error: [" & iErrorCode.ToString & "]" & vbCrLf & "Extension number: (" & _
                                       szSipAccount1UserName & ")" & vbCrLf & "Create CFG files fail.", , g_szMsgBoxTitle)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Every worker takes this step. The worker that brings the counter up to the extension
        ' count clears the shared data and reports the result; with 3 extensions, that is the
        ' third worker to finish.
        SyncLock m_oExtensionNumLock
            DoIncrementGenerateProgressBar()
            m_iGenerateThreadIndexCount += 1
            If m_dictSipAccount1UserName.Count = m_iGenerateThreadIndexCount Then
                m_dictLinkList.Clear()
                m_dictDefaultCfgNameAndParams.Clear()
                ' Uses this worker's own error code together with the flag, so a failure in an
                ' earlier worker shows up here through the stop flag it set.
                If iErrorCode = ErrorCode.Ok And (Not m_bCfgGenStopRequest) Then
                    MsgBox("Operation Finished." & vbCrLf & "[" & szOutputDirectory & "] is created.", , g_szMsgBoxTitle)
                Else
                    Call RemoveOutputFolder(szOutputDirectory)
                    MsgBox("Operation Stopped.", , g_szMsgBoxTitle)
                End If
                If Not m_bFormClosed Then
                    Try
                        DoCfgGenEnableButtonGUI()
                    Catch ex As ObjectDisposedException
                    Catch ex As InvalidOperationException
                    End Try
                End If
                g_iToolRunTimeStatus = RunTimeMode.Idle
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Recreates the extension's folder, writes each field into the file named after its cfg name,
    ''' then adds seven fixed files. It returns FolderCannotAccess if the old folder cannot be
    ''' deleted, ReadExcelFail if a field has no DefaultValues entry, and FileCannotAccess if a
    ''' fixed file cannot be created.
    ''' </summary>
    Private Function CreateConfigFile(ByVal szMasterFilePath As String, ByVal szOutputDirectory As String,
                                          ByVal aszExcelCfgName() As String, ByVal aszExcelFieldName() As String,
                                          ByVal aszExcelFieldParams() As String, ByVal aszGenUniqueExcelCfgName() As String,
                                          ByVal szSipAccount1UserName As String) As ErrorCode
        Dim szFolderPath As String
        Dim iCount As Integer
        Dim iHeaderCount As Integer
        Dim szWriteString As String
        Dim szExcelFieldParams As String

        szFolderPath = szOutputDirectory & "\" & szSipAccount1UserName

        ' Dir returns "" when the folder is absent. An existing folder is deleted and recreated so
        ' that the append writes below start from empty files.
        If Dir(szFolderPath, FileAttribute.Directory) = "" Then
            MkDir(szFolderPath)
        Else
            Try
                Directory.Delete(szFolderPath, True)
            Catch ex As Exception
                Return ErrorCode.FolderCannotAccess
            End Try
            MkDir(szFolderPath)
        End If
        ' Scans every field for each unique file name. The file is opened in append mode for each
        ' matching field, so with fields A/x, B/y and A/z, A.cfg receives the x line and then the
        ' z line.
        For iCount = 0 To aszGenUniqueExcelCfgName.Length - 1
            For iHeaderCount = 0 To aszExcelFieldParams.Length - 1
                If aszGenUniqueExcelCfgName(iCount) = aszExcelCfgName(iHeaderCount) & ".cfg" Then

                    Dim swCfgFile = New IO.StreamWriter(szFolderPath & "\" & aszGenUniqueExcelCfgName(iCount), True)
                    szWriteString = aszExcelFieldName(iHeaderCount)
                    ' Field names in the sheet carry "_C46_" where the written key has a dot.
                    szWriteString = szWriteString.Replace("_C46_", ".")
                    ' The DefaultValues entry for the same "cfg/field" decides quoting. If that
                    ' entry starts with a double quote, the value is written in quotes, so 201
                    ' becomes "201". Every field in the master sheet needs a DefaultValues entry
                    ' under this key. An absent entry ends this file with ReadExcelFail.
                    If Not m_dictDefaultCfgNameAndParams.ContainsKey(aszExcelCfgName(iHeaderCount) & "/" & aszExcelFieldName(iHeaderCount)) Then
                        swCfgFile.Close()
                        Return ErrorCode.ReadExcelFail
                    End If
                    If (InStr(m_dictDefaultCfgNameAndParams(aszExcelCfgName(iHeaderCount) & "/" & aszExcelFieldName(iHeaderCount)), """") = 1) Then
                        szExcelFieldParams = """" & aszExcelFieldParams(iHeaderCount) & """"
                    Else
                        szExcelFieldParams = aszExcelFieldParams(iHeaderCount)
                    End If
                    ' Lines end with LF only and take the form key=value.
                    swCfgFile.Write(szWriteString & "=" & szExcelFieldParams & vbLf)
                    swCfgFile.Close()
                End If
            Next
        Next

        ' Opening in append mode creates each fixed file if it is missing and keeps any lines that
        ' a sheet field already wrote under the same name.
        Try
            Dim swApplVersionLogCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\appl_version_log.cfg", True)
            swApplVersionLogCfgFile.Close()
            Dim swDhcpSvrCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\dhcp_server.cfg", True)
            swDhcpSvrCfgFile.Close()
            Dim swHostsCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\hosts.cfg", True)
            swHostsCfgFile.Close()
            Dim swPrintLogSetCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\print_log_settings.cfg", True)
            swPrintLogSetCfgFile.Close()
            Dim swStarCodeCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\star_codes.cfg", True)
            swStarCodeCfgFile.Close()
            Dim swSubScribeSetCfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\subscribe_settings.cfg", True)
            swSubScribeSetCfgFile.Close()
            Dim swTr69CfgFile As IO.StreamWriter = New IO.StreamWriter(szFolderPath & "\tr69_setting.cfg", True)
            swTr69CfgFile.Close()
        Catch ex As Exception
            Return ErrorCode.FileCannotAccess
        End Try
        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Shows one of Generate and Stop and swaps their recorded positions, so the visible button
    ''' always sits at the Show position.
    ''' </summary>
    Private Sub GenerateAndStopButtonGUI(ByVal iState As Integer)
        If iState = GenerateAndStop.CAN_START_GENERATE Then
            cmdCfgGenConfigFileGenerate.Visible = True
            cmdCfgGenStopFileGenerate.Visible = False
            cmdCfgGenConfigFileGenerate.Location = New Point(m_iGenerateAndStopShowButtonXPos, m_iGenerateAndStopShowButtonYPos)
            cmdCfgGenStopFileGenerate.Location = New Point(m_iGenerateAndStopHideButtonXPos, m_iGenerateAndStopHideButtonYPos)
        Else
            cmdCfgGenConfigFileGenerate.Visible = False
            cmdCfgGenStopFileGenerate.Visible = True
            cmdCfgGenConfigFileGenerate.Location = New Point(m_iGenerateAndStopHideButtonXPos, m_iGenerateAndStopHideButtonYPos)
            cmdCfgGenStopFileGenerate.Location = New Point(m_iGenerateAndStopShowButtonXPos, m_iGenerateAndStopShowButtonYPos)
        End If
    End Sub

    ''' <summary>
    ''' Switches the form between its idle state and its running state. The Stop button is
    ''' re-enabled in both states, because a Stop click disables it.
    ''' </summary>
    Private Sub EnableCfgGenButton(ByVal bEnable As Boolean)
        cmdCfgGenCancel.Enabled = bEnable
        cmdCfgGenConfigFileGenerate.Enabled = bEnable
        cmdCfgGenLoadMasterFilePath.Enabled = bEnable
        cmdCfgGenLoadOutputDirectory.Enabled = bEnable
        If bEnable Then
            txtCfgGenMasterFilePath.ReadOnly = False
            txtCfgGenOutputDirectory.ReadOnly = False
            Call GenerateAndStopButtonGUI(GenerateAndStop.CAN_START_GENERATE)
            lblProgress.Visible = False
            oGenerateProgressBar.Visible = False
        Else
            txtCfgGenMasterFilePath.ReadOnly = True
            txtCfgGenOutputDirectory.ReadOnly = True
            Call GenerateAndStopButtonGUI(GenerateAndStop.CAN_STOP_GENERATE)
            lblProgress.Text = "Progress:"
            lblProgress.Visible = True
            oGenerateProgressBar.Value = 0
            oGenerateProgressBar.Visible = True
        End If
        cmdCfgGenStopFileGenerate.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores the idle layout from any thread. Called from a pool thread, the first block invokes
    ''' the whole method on the UI thread, and each later block in the calling thread invokes it
    ''' again, which repeats the same assignments. Invoke waits for the UI thread, so the caller
    ''' blocks until the controls are updated.
    ''' </summary>
    Private Sub DoCfgGenEnableButtonGUI()
        If (cmdCfgGenCancel.InvokeRequired) Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenCancel.Enabled = True
        End If

        If cmdCfgGenConfigFileGenerate.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenConfigFileGenerate.Enabled = True
        End If

        If cmdCfgGenLoadMasterFilePath.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenLoadMasterFilePath.Enabled = True
        End If

        If cmdCfgGenLoadOutputDirectory.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenLoadOutputDirectory.Enabled = True
        End If

        If txtCfgGenMasterFilePath.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            txtCfgGenMasterFilePath.ReadOnly = False
        End If

        If txtCfgGenOutputDirectory.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            txtCfgGenOutputDirectory.ReadOnly = False
        End If

        If cmdCfgGenConfigFileGenerate.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenConfigFileGenerate.Visible = True
            cmdCfgGenConfigFileGenerate.Location = New Point(m_iGenerateAndStopShowButtonXPos, m_iGenerateAndStopShowButtonYPos)
        End If

        If cmdCfgGenStopFileGenerate.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            cmdCfgGenStopFileGenerate.Visible = False
            cmdCfgGenStopFileGenerate.Location = New Point(m_iGenerateAndStopHideButtonXPos, m_iGenerateAndStopHideButtonYPos)
        End If

        If (lblProgress.InvokeRequired) Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            lblProgress.Visible = False
        End If

        If oGenerateProgressBar.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoCfgGenEnableButtonGUI)
            Invoke(d)
        Else
            oGenerateProgressBar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Invoke waits for the UI thread, and workers call this while holding m_oExtensionNumLock. The
    ''' bar is therefore updated before the lock is released.
    ''' </summary>
    Private Sub DoInitGenerateProgressBar(ByVal iMaximum As Integer)
        If oGenerateProgressBar.InvokeRequired Then
            Dim d As New m_delInitGenerateProgressBar(AddressOf DoInitGenerateProgressBar)
            Invoke(d, New Object() {iMaximum})
        Else
            oGenerateProgressBar.Maximum = iMaximum
            oGenerateProgressBar.Minimum = 0
            oGenerateProgressBar.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Value may not exceed Maximum. The counts set in StartGenerateCfgProc make each phase reach
    ''' its maximum exactly.
    ''' </summary>
    Private Sub DoIncrementGenerateProgressBar()
        If oGenerateProgressBar.InvokeRequired Then
            Dim d As New m_delIncrementGenerateProgressBar(AddressOf DoIncrementGenerateProgressBar)
            Invoke(d)
        Else
            oGenerateProgressBar.Value += 1
        End If
    End Sub

    Private Sub DoWriteBarLabel(ByVal szTile As String)
        If lblProgress.InvokeRequired Then
            Dim d As New m_delProgressBarLabel(AddressOf DoWriteBarLabel)
            Invoke(d, New Object() {szTile})
        Else
            lblProgress.Text = szTile
        End If
    End Sub

    ''' <summary>
    ''' Captures the design-time positions. This must run before the first button swap, or the
    ''' swapped positions would be recorded instead.
    ''' </summary>
    Private Sub GetInitGenerateAndStopButtonPosition()
        m_iGenerateAndStopShowButtonXPos = cmdCfgGenConfigFileGenerate.Location.X
        m_iGenerateAndStopShowButtonYPos = cmdCfgGenConfigFileGenerate.Location.Y
        m_iGenerateAndStopHideButtonXPos = cmdCfgGenStopFileGenerate.Location.X
        m_iGenerateAndStopHideButtonYPos = cmdCfgGenStopFileGenerate.Location.Y
    End Sub

    ''' <summary>
    ''' Deletes the whole output tree. A failure only shows a message, and the caller carries on.
    ''' </summary>
    Public Sub RemoveOutputFolder(ByVal szOutputDirectory As String)
        Dim DirectoryInfoCheck As DirectoryInfo = New DirectoryInfo(szOutputDirectory)

        If (DirectoryInfoCheck.Exists) Then
            Try
                DirectoryInfoCheck.Delete(True)
            Catch ex As Exception
                MsgBox("Error: The process cannot access the directory" & vbCrLf & "'" & szOutputDirectory & "' because it is being used by another process.", , g_szMsgBoxTitle)
            End Try
        End If
    End Sub
End Class
