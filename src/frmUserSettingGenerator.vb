' Lets the user pick which phone setting headers become columns in an Excel workbook for the
' selected phone models, then writes that workbook on a background thread. On load, InitListBox
' fills four list boxes: a general header list, two series-specific lists (CTM/CL and LS), and the
' ordered column list. It also records their initial contents, and the mapping dictionaries are
' then built from those lists. The user moves headers between the source lists and the column
' list, and checking models in the model list decides which series lists are enabled. Generate
' copies the column list into an array, clears the old output file and starts a worker. The worker
' translates the headers per series through HeaderFilter, builds the sheets, and returns to the UI
' thread through Invoke for messages and for re-enabling the controls.
Option Explicit On

Imports System.Threading.Thread
Imports SpreadsheetLight
Imports System.Runtime.InteropServices
Imports System.IO
''' <summary>
''' Every list box holds plain strings, and headers are found, removed and routed by value. Each
''' header name should therefore appear at most once across the four lists and the two config
''' parameter arrays.
''' </summary>
Public Class frmUserSettingGenerator
    ''' <summary>
    ''' Worker started by cmdGenerate_Click. FormClosing checks IsAlive on it so a user close is
    ''' refused while it runs; it stays Nothing until the first generate.
    ''' </summary>
    Private m_tStartGenerateExcel As System.Threading.Thread
    ''' <summary>
    ''' Both paths are set in Load from g_szDataPath, and the file path sits inside the directory
    ''' path, so cmdGenerate_Click can create the folder and then write the file into it.
    ''' </summary>
    Private m_szUserExcelOutputDirectory As String = ""
    Private m_szOutputExcelFile As String = ""
    ''' <summary>
    ''' Copy of the column list taken on the UI thread just before the worker starts, so the worker
    ''' reads the column order from this array and not from lstNewHeaderList.
    ''' </summary>
    Private m_aszNewHeader() As String
    ''' <summary>
    ''' Snapshots of each source list's initial sorted content, keyed by position 0..n-1.
    ''' cmdRemoveHeader_Click tests their values to send a header back to its home list, and
    ''' ReloadListbox uses them to refill the lists.
    ''' </summary>
    Private m_dictInitGeneralSettings As New Dictionary(Of Integer, String)
    Private m_dictInitCtmClSettings As New Dictionary(Of Integer, String)
    Private m_dictInitLsSettings As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps a header as shown in the lists to the name written as a column in the sheet of that
    ''' series; keys not found here are dropped from that series' sheet by HeaderFilter.
    ''' </summary>
    Private m_dictGeneralSettings As New Dictionary(Of String, String)
    Private m_dictCtmClSettings As New Dictionary(Of String, String)
    Private m_dictLsSettings As New Dictionary(Of String, String)
    Private m_iGeneralIndex As Integer = 0
    Private m_iCtmClIndex As Integer = 0
    Private m_iLsIndex As Integer = 0
    ''' <summary>
    ''' Used by DoShowMsgBox to run UIThreadMsgBox on the UI thread; the function's MsgBoxResult is
    ''' discarded by this Sub signature.
    ''' </summary>
    Private Delegate Sub UIThreadMsgBoxDelegate(ByVal szMsg As String)
    ''' <summary>
    ''' Lets DoExcelGenEnableButtonGUI marshal itself onto the UI thread when the worker calls it.
    ''' </summary>
    Private Delegate Sub m_delEnableButtonGUI()
    Private Delegate Sub m_delReadNewHeaderListBox()
    ''' <summary>
    ''' Fills every list and dictionary the other handlers depend on. The dictionaries are cleared
    ''' first because InitListBox and the loops below use Dictionary.Add, which throws on a key
    ''' already present.
    ''' </summary>
    Private Sub frmUserSettingGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iIndex As Integer
        ' Output folder and workbook path, fixed for the form's lifetime; cmdGenerate_Click
        ' deletes any workbook left at this path before the worker writes a new one.
        m_szUserExcelOutputDirectory = g_szDataPath & "\Phone_Setting_Excel_Output"
        m_szOutputExcelFile = g_szDataPath & "\Phone_Setting_Excel_Output\Phone_Settings_Config.xlsx"
        ' InitListBox below disables both series lists again, so which list is enabled after Load
        ' comes from GuiAddAllModelsToCheckedList at the end, not from this option.
        optCtmClUserSettings.Checked = True
        m_dictGeneralSettings.Clear()
        m_dictCtmClSettings.Clear()
        m_dictLsSettings.Clear()
        m_dictInitGeneralSettings.Clear()
        m_dictInitCtmClSettings.Clear()
        m_dictInitLsSettings.Clear()
        ' Must run before the loops below, which read the freshly filled list boxes to build the
        ' mapping dictionaries.
        InitListBox()
        Me.Text = "Phone Specific Settings Excel Generator"
        '*Initial
        For iIndex = 0 To lstOriginalHeaderList.Items.Count - 1
            ' General headers map to themselves; within the shown code this dictionary is only
            ' filled, and HeaderFilter never reads it.
            m_dictGeneralSettings.Add(CStr(lstOriginalHeaderList.Items.Item(iIndex)), CStr(lstOriginalHeaderList.Items.Item(iIndex)))
        Next
        ' Each CTM/CL key comes from the default columns, the general headers or the CTM/CL list.
        ' The first two are translated, so "room_number" becomes "hotel_user_setting/RoomNumber".
        ' CTM/CL parameters keep their own name, so a name appearing in two of these lists would
        ' make Add throw.
        For iIndex = 0 To lstNewHeaderList.Items.Count - 1
            m_dictCtmClSettings.Add(CStr(lstNewHeaderList.Items.Item(iIndex)), ConvertToSpecificName(ModelSeries.CTM_CL_Series.ToString, CStr(lstNewHeaderList.Items.Item(iIndex))))
        Next
        For iIndex = 0 To lstOriginalHeaderList.Items.Count - 1
            m_dictCtmClSettings.Add(CStr(lstOriginalHeaderList.Items.Item(iIndex)), ConvertToSpecificName(ModelSeries.CTM_CL_Series.ToString, CStr(lstOriginalHeaderList.Items.Item(iIndex))))
        Next
        For iIndex = 0 To lstCtmClHeaderList.Items.Count - 1
            m_dictCtmClSettings.Add(CStr(lstCtmClHeaderList.Items.Item(iIndex)), CStr(lstCtmClHeaderList.Items.Item(iIndex)))
        Next
        ' Same three sources for LS, so "room_number" maps to "sip_account.1.label" here. CTM/CL
        ' parameters are not keys, which keeps them out of the LS sheet.
        For iIndex = 0 To lstNewHeaderList.Items.Count - 1
            m_dictLsSettings.Add(CStr(lstNewHeaderList.Items.Item(iIndex)), ConvertToSpecificName(ModelSeries.LS_Series.ToString, CStr(lstNewHeaderList.Items.Item(iIndex))))
        Next
        For iIndex = 0 To lstOriginalHeaderList.Items.Count - 1
            m_dictLsSettings.Add(CStr(lstOriginalHeaderList.Items.Item(iIndex)), ConvertToSpecificName(ModelSeries.LS_Series.ToString, CStr(lstOriginalHeaderList.Items.Item(iIndex))))
        Next
        For iIndex = 0 To lstLsHeaderList.Items.Count - 1
            m_dictLsSettings.Add(CStr(lstLsHeaderList.Items.Item(iIndex)), CStr(lstLsHeaderList.Items.Item(iIndex)))
        Next
        ' Runs last so its enabling of the series lists is not undone by InitListBox.
        GuiAddAllModelsToCheckedList()
    End Sub
    ''' <summary>
    ''' Rebuilds the model checklist from g_dicAllModel in dictionary order. It checks each model
    ''' already flagged selected and enables the series list of its generation: generation 1 enables
    ''' CTM/CL and any other value enables LS. It never disables a list, so it relies on InitListBox
    ''' having disabled both first.
    ''' </summary>
    Private Sub GuiAddAllModelsToCheckedList()
        chklstAllModels.Items.Clear()
        For Each dicModels As KeyValuePair(Of String, clsModel) In g_dicAllModel
            chklstAllModels.Items.Add(dicModels.Value.m_szName)
            If dicModels.Value.m_bIsSelected Then
                ' This raises ItemCheck; the handler's guard on the selected item keeps it from
                ' reacting during this fill.
                chklstAllModels.SetItemChecked(chklstAllModels.Items.Count - 1, True)
                If dicModels.Value.m_iGeneration = 1 Then
                    lblGen1.Enabled = True
                    lstCtmClHeaderList.Enabled = True
                Else
                    lblGen2.Enabled = True
                    lstLsHeaderList.Enabled = True
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Restricts the form to the LS series by checking its option and hiding every CTM/CL control.
    ''' </summary>
    Private Sub LockMmiFunc()
        ' Checking this option raises its CheckedChanged, which reloads the lists and leaves only
        ' the LS list enabled.
        optLsUserSettings.Checked = True
        lblGen1.Visible = False
        lstCtmClHeaderList.Visible = False
        optCtmClUserSettings.Visible = False
        optAllUserSettings.Visible = False
    End Sub
    ''' <summary>
    ''' Moves every selected header from the three source lists to the end of the column list, in
    ''' the order general, CTM/CL, then LS. The total selection count sizes the buffer. A count of
    ''' zero returns before ReDim, which would otherwise receive -1.
    ''' </summary>
    Private Sub cmdLoadHeader_Click(sender As Object, e As EventArgs) Handles cmdLoadHeader.Click
        Dim iTotalSelectdItem As Integer = 0
        Dim iListboxItem As Integer = 0
        Dim aszSelectedItem() As String
        Dim arrRemoveList As New ArrayList
        Dim iIndex As Integer
        If lstOriginalHeaderList.SelectedItems.Count > 0 Then
            iTotalSelectdItem += lstOriginalHeaderList.SelectedItems.Count
        End If
        If lstCtmClHeaderList.SelectedItems.Count > 0 Then
            iTotalSelectdItem += lstCtmClHeaderList.SelectedItems.Count
        End If
        If lstLsHeaderList.SelectedItems.Count > 0 Then
            iTotalSelectdItem += lstLsHeaderList.SelectedItems.Count
        End If
        If iTotalSelectdItem <= 0 Then Return
        ' Sized once for all three lists; iListboxItem keeps running across the three blocks, so
        ' with 2 general and 1 LS selected the slots used are 0, 1 and 2.
        ReDim aszSelectedItem(iTotalSelectdItem - 1)
        If lstOriginalHeaderList.SelectedItems.Count > 0 Then
            arrRemoveList.Clear()
            ' Items are only collected here and removed in a second loop, because removing during
            ' this loop would shrink SelectedItems and skip or overrun entries.
            For iIndex = 0 To lstOriginalHeaderList.SelectedItems.Count - 1
                aszSelectedItem(iListboxItem) = CStr(lstOriginalHeaderList.SelectedItems.Item(iIndex))
                lstNewHeaderList.Items.Add(aszSelectedItem(iListboxItem))
                arrRemoveList.Add(aszSelectedItem(iListboxItem))
                iListboxItem += 1
            Next
            For iIndex = 0 To arrRemoveList.Count - 1
                lstOriginalHeaderList.Items.Remove(arrRemoveList.Item(iIndex))
            Next
        End If
        If lstCtmClHeaderList.SelectedItems.Count > 0 Then
            arrRemoveList.Clear()
            For iIndex = 0 To lstCtmClHeaderList.SelectedItems.Count - 1
                aszSelectedItem(iListboxItem) = CStr(lstCtmClHeaderList.SelectedItems.Item(iIndex))
                lstNewHeaderList.Items.Add(aszSelectedItem(iListboxItem))
                arrRemoveList.Add(aszSelectedItem(iListboxItem))
                iListboxItem += 1
            Next
            For iIndex = 0 To arrRemoveList.Count - 1
                lstCtmClHeaderList.Items.Remove(arrRemoveList.Item(iIndex))
            Next
        End If
        If lstLsHeaderList.SelectedItems.Count > 0 Then
            arrRemoveList.Clear()
            For iIndex = 0 To lstLsHeaderList.SelectedItems.Count - 1
                aszSelectedItem(iListboxItem) = CStr(lstLsHeaderList.SelectedItems.Item(iIndex))
                lstNewHeaderList.Items.Add(aszSelectedItem(iListboxItem))
                arrRemoveList.Add(aszSelectedItem(iListboxItem))
                iListboxItem += 1
            Next
            For iIndex = 0 To arrRemoveList.Count - 1
                lstLsHeaderList.Items.Remove(arrRemoveList.Item(iIndex))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sends each selected column back to the list it came from, deciding by membership in the
    ''' initial snapshots rather than by current list content. Headers in neither series snapshot,
    ''' including the default columns, go to the general list.
    ''' </summary>
    Private Sub cmdRemoveHeader_Click(sender As Object, e As EventArgs) Handles cmdRemoveHeader.Click
        Dim iIndex As Integer
        ' If this header is among the selection, the whole removal is refused and no other
        ' selected header moves either.
        If lstNewHeaderList.SelectedItems.Contains("line1_extension") Then 'Main column
            MsgBox("Warning: 'line1_extension' is a main column of excel.", , g_szMsgBoxTitle)
            Return
        End If
        ' With nothing selected the bound is -1, giving an empty array, so both loops do nothing.
        Dim aszSelectedItem(lstNewHeaderList.SelectedItems.Count - 1) As String
        For iIndex = 0 To lstNewHeaderList.SelectedItems.Count - 1
            aszSelectedItem(iIndex) = CStr(lstNewHeaderList.SelectedItems.Item(iIndex))
            ' A header found in the CTM/CL init map goes back to the CTM/CL list, then the LS
            ' init map is tried, and anything else returns to the general list. Each target list
            ' is re-sorted after the add.
            If m_dictInitCtmClSettings.ContainsValue(aszSelectedItem(iIndex)) Then
                lstCtmClHeaderList.Items.Add(aszSelectedItem(iIndex))
                lstCtmClHeaderList.Sorted = True
            ElseIf m_dictInitLsSettings.ContainsValue(aszSelectedItem(iIndex)) Then
                lstLsHeaderList.Items.Add(aszSelectedItem(iIndex))
                lstLsHeaderList.Sorted = True
            Else
                lstOriginalHeaderList.Items.Add(aszSelectedItem(iIndex))
                lstOriginalHeaderList.Sorted = True
            End If
        Next
        ' Removal happens after all routing for the same reason as in cmdLoadHeader_Click:
        ' removing inside the first loop would change SelectedItems while it is being indexed.
        For iIndex = 0 To aszSelectedItem.Length - 1
            lstNewHeaderList.Items.Remove(aszSelectedItem(iIndex))
        Next
    End Sub
    Private Sub cmdMoveUp_Click(sender As Object, e As EventArgs) Handles cmdMoveUp.Click
        Dim iNewIndex As Integer = 0
        ' ListBox.Items.Insert cannot place an item at a chosen index while Sorted is True, so
        ' sorting is turned off before any reordering. Once off, the column list keeps the user's
        ' order.
        lstNewHeaderList.Sorted = False
        If lstNewHeaderList.SelectedIndex > 0 Then
            iNewIndex = lstNewHeaderList.SelectedIndex - 1
            ' The copy is inserted one row above, the original (now two rows below it) is removed,
            ' and the selection moves to the copy. For example, with index 3 selected, the item ends up at index 2.
            lstNewHeaderList.Items.Insert(iNewIndex, lstNewHeaderList.SelectedItem)
            lstNewHeaderList.Items.RemoveAt(iNewIndex + 2)
            lstNewHeaderList.SelectedIndex = iNewIndex
        End If

    End Sub
    ''' <summary>
    ''' Moves the selected column one row down by inserting a copy two rows below and removing the
    ''' original. With index 2 selected, the copy goes in at 4, the original at 2 is removed, the
    ''' copy shifts to 3, and 3 is selected. The last row and no selection are excluded by the
    ''' condition.
    ''' </summary>
    Private Sub cmdMoveDown_Click(sender As Object, e As EventArgs) Handles cmdMoveDown.Click
        Dim iNewIndex As Integer
        lstNewHeaderList.Sorted = False
        If lstNewHeaderList.SelectedIndex > -1 AndAlso _
            lstNewHeaderList.SelectedIndex < lstNewHeaderList.Items.Count - 1 Then
            iNewIndex = lstNewHeaderList.SelectedIndex + 2
            lstNewHeaderList.Items.Insert(iNewIndex, lstNewHeaderList.SelectedItem)
            ' The insert is below the selection, so SelectedIndex still points at the original
            ' when this runs.
            lstNewHeaderList.Items.RemoveAt(lstNewHeaderList.SelectedIndex)
            lstNewHeaderList.SelectedIndex = iNewIndex - 1
        End If
    End Sub
    ''' <summary>
    ''' Shows the output folder, creating it first when missing; the folder path is rebuilt here
    ''' from g_szDataPath rather than taken from m_szUserExcelOutputDirectory.
    ''' </summary>
    Private Sub cmdViewUserSettingOutputFolder_Click(sender As Object, e As EventArgs) Handles cmdViewUserSettingOutputFolder.Click
        Dim szUserExcelOutputDirectory As String = g_szDataPath & "\Phone_Setting_Excel_Output"
        ' Dir returns an empty string when the folder does not exist. The folder is created so
        ' that OpenFolder opens an existing folder.
        If Dir(szUserExcelOutputDirectory, FileAttribute.Directory) = "" Then
            MkDir(szUserExcelOutputDirectory)
        End If
        ' The buttons stay disabled only for the duration of the OpenFolder call and are
        ' re-enabled right after it.
        EnableGui(False)
        OpenFolder(szUserExcelOutputDirectory)
        EnableGui(True)
    End Sub
    ''' <summary>
    ''' Runs on the UI thread up to starting the worker, which then owns re-enabling the controls.
    ''' Every early exit after EnableGui(False) must go through FuncErrorEnd, or the form stays
    ''' locked.
    ''' </summary>
    Private Sub cmdGenerate_Click(sender As Object, e As EventArgs) Handles cmdGenerate.Click
        Dim directoryInfo As New DirectoryInfo(m_szUserExcelOutputDirectory)
        ' Both lists disabled means no model is checked. This return comes before
        ' EnableGui(False), so nothing needs re-enabling.
        If lstCtmClHeaderList.Enabled = False And lstLsHeaderList.Enabled = False Then
            MsgBox("Please select target model(s)", , g_szMsgBoxTitle)
            Return
        End If
        If lstNewHeaderList.Items.Count <= 0 Then
            MsgBox("Error: Please add new headers", , g_szMsgBoxTitle)
            GoTo FuncErrorEnd
        End If
        Dim iSleepRoundIndex As Integer
        ' The copy keeps the user's row order, which becomes the column order in each sheet.
        ReDim m_aszNewHeader(lstNewHeaderList.Items.Count - 1)
        For iSleepRoundIndex = 0 To m_aszNewHeader.Length - 1
            m_aszNewHeader(iSleepRoundIndex) = CStr(lstNewHeaderList.Items.Item(iSleepRoundIndex))
        Next
        EnableGui(False)

        ' An existing workbook is deleted first. A deletion that throws, for example because the
        ' file is open elsewhere, shows a message and ends here with the controls re-enabled.
        If directoryInfo.Exists = True Then
            If File.Exists(m_szOutputExcelFile) Then
                Try
                    File.Delete(m_szOutputExcelFile)
                    Threading.Thread.Sleep(1000)
                Catch ex As Exception
                    MsgBox("The process cannot access the Excel file." & vbCrLf _
                           & "'" & m_szOutputExcelFile & "' because it is being used by another process.", , g_szMsgBoxTitle)
                    GoTo FuncErrorEnd
                End Try
            End If
        Else
            ' The new directory is polled up to six times, one second apart, before going on. The
            ' worker starts even if the folder never shows up.
            Directory.CreateDirectory(m_szUserExcelOutputDirectory)
            For iSleepRoundIndex = 0 To 5
                directoryInfo.Refresh()
                If directoryInfo.Exists Then
                    Exit For
                End If
                Threading.Thread.Sleep(1000)
            Next
        End If

        m_tStartGenerateExcel = New Threading.Thread(New Threading.ThreadStart(AddressOf StartGenerateExcelProc))
        ' As a background thread it does not keep the process alive once the form's foreground
        ' threads end.
        m_tStartGenerateExcel.IsBackground = True
        m_tStartGenerateExcel.Start()
        ' Returning here skips FuncErrorEnd on purpose: the controls stay disabled until the
        ' worker calls DoExcelGenEnableButtonGUI.
        directoryInfo = Nothing
        Return

FuncErrorEnd:
        directoryInfo = Nothing
        EnableGui(True)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only a close started by the user is refused; other close reasons such as shutdown are let
    ''' through even while the worker is alive.
    ''' </summary>
    Private Sub frmUserSettingGenerator_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' As with the disabled Close button, the user cannot close the form while the worker
        ' thread is still generating.
        If e.CloseReason = CloseReason.UserClosing AndAlso m_tStartGenerateExcel IsNot Nothing AndAlso m_tStartGenerateExcel.IsAlive Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Switches the three options and all buttons together; the list boxes and the model checklist
    ''' are left as they are. DoExcelGenEnableButtonGUI is the cross-thread counterpart for the True
    ''' case.
    ''' </summary>
    Private Sub EnableGui(ByVal bEnable As Boolean)
        optCtmClUserSettings.Enabled = bEnable
        optLsUserSettings.Enabled = bEnable
        optAllUserSettings.Enabled = bEnable
        cmdGenerate.Enabled = bEnable
        cmdLoadHeader.Enabled = bEnable
        cmdRemoveHeader.Enabled = bEnable
        cmdMoveUp.Enabled = bEnable
        cmdMoveDown.Enabled = bEnable
        cmdClose.Enabled = bEnable
        cmdViewUserSettingOutputFolder.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' Worker body. Which series lists are enabled decides which sheet gets real headers; each
    ''' branch calls CreateExcelSheet, AddSheet or AddBlankSheet, then SelectSheet on the file. Any
    ''' result other than Ok reports the step and jumps to FuncErrorEnd, skipping the rest.
    ''' </summary>
    Private Sub StartGenerateExcelProc()
        Dim szOutputExcelFile As String = m_szOutputExcelFile
        Dim aszHeaderList() As String
        Dim ResultMsg As String = ""
        Dim iRet As ErrorCode
        ' Both series: the CTM/CL sheet is created with its filtered headers, the LS sheet is
        ' added with its own, and the CTM/CL sheet is selected last.
        If lstCtmClHeaderList.Enabled And lstLsHeaderList.Enabled Then
            aszHeaderList = HeaderFilter(ModelSeries.CTM_CL_Series.ToString, m_aszNewHeader)
            iRet = g_SL.CreateExcelSheet(szOutputExcelFile, ModelSeries.CTM_CL_Series.ToString, aszHeaderList, ResultMsg)
            If iRet <> ErrorCode.Ok Then
                DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Create spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "' fail.")
                GoTo FuncErrorEnd
            Else
                ' The same column snapshot is filtered again for LS, so one header can become a
                ' different column name in each sheet.
                aszHeaderList = HeaderFilter(ModelSeries.LS_Series.ToString, m_aszNewHeader)
                iRet = g_SL.AddSheet(szOutputExcelFile, ModelSeries.LS_Series.ToString, aszHeaderList, ResultMsg)
                If iRet <> ErrorCode.Ok Then
                    DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Add spreadsheet '" & ModelSeries.LS_Series.ToString.ToString & "' fail.")
                    GoTo FuncErrorEnd
                Else
                    iRet = g_SL.SelectSheet(szOutputExcelFile, ModelSeries.CTM_CL_Series.ToString, ResultMsg)
                    If iRet <> ErrorCode.Ok Then
                        DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Select spreadsheet '" & ModelSeries.CTM_CL_Series.ToString.ToString & "' fail.")
                        GoTo FuncErrorEnd
                    End If
                End If
            End If
        ElseIf lstCtmClHeaderList.Enabled Then
            aszHeaderList = HeaderFilter(ModelSeries.CTM_CL_Series.ToString, m_aszNewHeader)
            iRet = g_SL.CreateExcelSheet(szOutputExcelFile, ModelSeries.CTM_CL_Series.ToString, aszHeaderList, ResultMsg)
            If iRet <> ErrorCode.Ok Then
                DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Create spreadsheet '" & ModelSeries.CTM_CL_Series.ToString & "' fail.")
                GoTo FuncErrorEnd
            Else
                iRet = g_SL.AddBlankSheet(szOutputExcelFile, ModelSeries.LS_Series.ToString, ResultMsg)
                If iRet <> ErrorCode.Ok Then
                    DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Add spreadsheet '" & ModelSeries.LS_Series.ToString.ToString & "' fail.")
                    GoTo FuncErrorEnd
                Else
                    iRet = g_SL.SelectSheet(szOutputExcelFile, ModelSeries.CTM_CL_Series.ToString, ResultMsg)
                    If iRet <> ErrorCode.Ok Then
                        DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Select spreadsheet '" & ModelSeries.CTM_CL_Series.ToString.ToString & "' fail.")
                        GoTo FuncErrorEnd
                    End If
                End If
            End If
        ElseIf lstLsHeaderList.Enabled Then
            aszHeaderList = HeaderFilter(ModelSeries.LS_Series.ToString, m_aszNewHeader)
            iRet = g_SL.CreateExcelSheet(szOutputExcelFile, ModelSeries.LS_Series.ToString, aszHeaderList, ResultMsg)
            If iRet <> ErrorCode.Ok Then
                DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Create spreadsheet '" & ModelSeries.LS_Series.ToString & "' fail.")
                GoTo FuncErrorEnd
            Else
                iRet = g_SL.AddBlankSheet(szOutputExcelFile, ModelSeries.CTM_CL_Series.ToString, ResultMsg)
                If iRet <> ErrorCode.Ok Then
                    DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Add spreadsheet '" & ModelSeries.CTM_CL_Series.ToString.ToString & "' fail.")
                    GoTo FuncErrorEnd
                Else
                    iRet = g_SL.SelectSheet(szOutputExcelFile, ModelSeries.LS_Series.ToString, ResultMsg)
                    If iRet <> ErrorCode.Ok Then
                        DoShowMsgBox("Error: " & "[" & iRet.ToString & "] " & "Select spreadsheet '" & ModelSeries.LS_Series.ToString.ToString & "' fail.")
                        GoTo FuncErrorEnd
                    End If
                End If
            End If
        End If
        ' Reached only when every call in the taken branch returned Ok, since each failure jumps
        ' past this line.
        If iRet = ErrorCode.Ok Then
            DoShowMsgBox("Operation Finished." & vbCrLf _
                         & "[" & szOutputExcelFile & "] is created.")
        End If
' Success and failure both end here, so the controls are re-enabled exactly once per worker run.
FuncErrorEnd:
        DoExcelGenEnableButtonGUI()
    End Sub
    ''' <summary>
    ''' Re-enables the same controls as EnableGui(True) and restores the Generate caption. Each
    ''' block checks InvokeRequired; on a thread other than the UI thread it runs this method
    ''' through Invoke, and on the UI thread it sets its control directly.
    ''' </summary>
    Private Sub DoExcelGenEnableButtonGUI()
        If cmdGenerate.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdGenerate.Text = "Generate"
            cmdGenerate.Enabled = True
        End If
        If optCtmClUserSettings.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            optCtmClUserSettings.Enabled = True
        End If
        If optLsUserSettings.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            optLsUserSettings.Enabled = True
        End If
        If optAllUserSettings.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            optAllUserSettings.Enabled = True
        End If
        If cmdLoadHeader.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdLoadHeader.Enabled = True
        End If
        If cmdRemoveHeader.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdRemoveHeader.Enabled = True
        End If
        If cmdMoveUp.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdMoveUp.Enabled = True
        End If
        If cmdMoveDown.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdMoveDown.Enabled = True
        End If
        If cmdClose.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdClose.Enabled = True
        End If
        If cmdViewUserSettingOutputFolder.InvokeRequired Then
            Invoke(New m_delEnableButtonGUI(AddressOf DoExcelGenEnableButtonGUI))
        Else
            cmdViewUserSettingOutputFolder.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Invoke is synchronous, so the worker waits here until the user closes the message box on the
    ''' UI thread.
    ''' </summary>
    Private Sub DoShowMsgBox(ByVal szMsg As String)
        Invoke(New UIThreadMsgBoxDelegate(AddressOf UIThreadMsgBox), szMsg)
    End Sub
    ''' <summary>
    ''' Shows the message with the shared title; DoShowMsgBox's delegate ignores the result.
    ''' </summary>
    Private Function UIThreadMsgBox(ByVal szMsg As String) As MsgBoxResult
        UIThreadMsgBox = MsgBox(szMsg, , g_szMsgBoxTitle)
    End Function
    ''' <summary>
    ''' Any key clears the selection in the other three lists, and Escape also clears this list. The
    ''' Load, Remove and Move buttons then act only on the list the user last used.
    ''' </summary>
    Private Sub lstOriginalHeaderList_KeyDown(sender As Object, e As KeyEventArgs) Handles lstOriginalHeaderList.KeyDown
        If e.KeyCode = Keys.Escape Then
            lstOriginalHeaderList.SelectedItems.Clear()
        End If
        ' These three clears run for every key, not just Escape.
        lstCtmClHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub
    Private Sub lstCtmClHeaderList_KeyDown(sender As Object, e As KeyEventArgs) Handles lstCtmClHeaderList.KeyDown
        If e.KeyCode = Keys.Escape Then
            lstCtmClHeaderList.SelectedItems.Clear()
        End If
        lstOriginalHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub
    Private Sub lstLsHeaderList_KeyDown(sender As Object, e As KeyEventArgs) Handles lstLsHeaderList.KeyDown
        If e.KeyCode = Keys.Escape Then
            lstLsHeaderList.SelectedItems.Clear()
        End If
        lstOriginalHeaderList.SelectedItems.Clear()
        lstCtmClHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub
    Private Sub lstNewHeaderList_KeyDown(sender As Object, e As KeyEventArgs) Handles lstNewHeaderList.KeyDown
        If e.KeyCode = Keys.Escape Then
            lstNewHeaderList.SelectedItems.Clear()
        End If
        lstOriginalHeaderList.SelectedItems.Clear()
        lstCtmClHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
    End Sub
    ''' <summary>
    ''' A click clears the selections of the other lists so a multi-list selection does not build up
    ''' before Load or Remove.
    ''' </summary>
    Private Sub lstOriginalHeaderList_MouseDown(sender As Object, e As MouseEventArgs) Handles lstOriginalHeaderList.MouseDown
        lstCtmClHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub

    Private Sub lstCtmClHeaderList_MouseDown(sender As Object, e As MouseEventArgs) Handles lstCtmClHeaderList.MouseDown
        lstOriginalHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub

    Private Sub lstLsHeaderList_MouseDown(sender As Object, e As MouseEventArgs) Handles lstLsHeaderList.MouseDown
        lstOriginalHeaderList.SelectedItems.Clear()
        lstCtmClHeaderList.SelectedItems.Clear()
        lstNewHeaderList.SelectedItems.Clear()
    End Sub

    Private Sub lstNewHeaderList_MouseDown(sender As Object, e As MouseEventArgs) Handles lstNewHeaderList.MouseDown
        lstOriginalHeaderList.SelectedItems.Clear()
        lstCtmClHeaderList.SelectedItems.Clear()
        lstLsHeaderList.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the option being unchecked and the one being checked, so
    ''' ReloadListbox runs twice per switch. Only the newly checked option sets the Enabled states.
    ''' </summary>
    Private Sub optCtmClUserSettings_CheckedChanged(sender As Object, e As EventArgs) Handles optCtmClUserSettings.CheckedChanged
        ReloadListbox()
        If optCtmClUserSettings.Checked Then
            lstCtmClHeaderList.Enabled = True
            lstLsHeaderList.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' LS only: the CTM/CL list is disabled, so the worker builds a blank CTM/CL sheet.
    ''' </summary>
    Private Sub optLsUserSettings_CheckedChanged(sender As Object, e As EventArgs) Handles optLsUserSettings.CheckedChanged
        ReloadListbox()
        If optLsUserSettings.Checked Then
            lstCtmClHeaderList.Enabled = False
            lstLsHeaderList.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Both lists enabled makes the worker fill both sheets with headers.
    ''' </summary>
    Private Sub optAllUserSettings_CheckedChanged(sender As Object, e As EventArgs) Handles optAllUserSettings.CheckedChanged
        ReloadListbox()
        If optAllUserSettings.Checked Then
            lstCtmClHeaderList.Enabled = True
            lstLsHeaderList.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Translates the column headers to the names of one series, keeping their order and skipping
    ''' headers that are not keys of that series' dictionary. For LS, ["room_number",
    ''' "line1_extension"] becomes ["sip_account.1.label", "sip_account.1.user_id"]. Any series
    ''' string other than the CTM/CL one uses the LS map.
    ''' </summary>
    Private Function HeaderFilter(ByVal szModelSeries As String, ByVal aszHeader() As String) As Array
        ' Starts with one slot; the first match fills slot 0 and each later match grows the array
        ' by one. Since line1_extension cannot leave the column list, at least one header matches
        ' in either series.
        Dim aszFilteredHeader(0) As String
        Dim iMatchIndex As Integer = 0
        Dim i As Integer
        If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
            For i = 0 To aszHeader.Length - 1
                If m_dictCtmClSettings.ContainsKey(aszHeader(i)) Then
                    ' ReDim Preserve keeps the matches already stored while making room at index
                    ' iMatchIndex.
                    ReDim Preserve aszFilteredHeader(iMatchIndex)
                    aszFilteredHeader(iMatchIndex) = m_dictCtmClSettings.Item(aszHeader(i))
                    iMatchIndex += 1
                End If
            Next
        Else
            For i = 0 To aszHeader.Length - 1
                If m_dictLsSettings.ContainsKey(aszHeader(i)) Then
                    ReDim Preserve aszFilteredHeader(iMatchIndex)
                    aszFilteredHeader(iMatchIndex) = m_dictLsSettings.Item(aszHeader(i))
                    iMatchIndex += 1
                End If
            Next
        End If
        Return aszFilteredHeader
    End Function
    ''' <summary>
    ''' Maps a general header name to the setting key of the given series. The CTM/CL string selects
    ''' the first name, and any other series string gets the second. MacAddress is the same in both.
    ''' </summary>
    Private Function ConvertToSpecificName(ByVal szModelSeries As String, ByVal szGeneralName As String) As String
        Select Case szGeneralName
            Case "MacAddress"
                ConvertToSpecificName = "MacAddress"
            Case "room_number"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "hotel_user_setting/RoomNumber"
                Else
                    ConvertToSpecificName = "sip_account.1.label"
                End If
            Case "line1_extension"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_1/user_name"
                Else
                    ConvertToSpecificName = "sip_account.1.user_id"
                End If
            Case "line1_authentication_name"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_1/user_id"
                Else
                    ConvertToSpecificName = "sip_account.1.authentication_name"
                End If
            Case "line1_authentication_password"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_1/user_password"
                Else
                    ConvertToSpecificName = "sip_account.1.authentication_access_password"
                End If
            Case "line2_extension"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_2/user_name"
                Else
                    ConvertToSpecificName = "sip_account.2.user_id"
                End If
            Case "line2_authentication_name"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_2/user_id"
                Else
                    ConvertToSpecificName = "sip_account.2.authentication_name"
                End If
            Case "line2_authentication_password"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "SIP_account_2/user_password"
                Else
                    ConvertToSpecificName = "sip_account.2.authentication_access_password"
                End If
            Case "key1_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_1"
                Else
                    ConvertToSpecificName = "pfk.1.quick_dial"
                End If
            Case "key2_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_2"
                Else
                    ConvertToSpecificName = "pfk.2.quick_dial"
                End If
            Case "key3_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_3"
                Else
                    ConvertToSpecificName = "pfk.3.quick_dial"
                End If
            Case "key4_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_4"
                Else
                    ConvertToSpecificName = "pfk.4.quick_dial"
                End If
            Case "key5_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_5"
                Else
                    ConvertToSpecificName = "pfk.5.quick_dial"
                End If
            Case "key6_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_6"
                Else
                    ConvertToSpecificName = "pfk.6.quick_dial"
                End If
            Case "key7_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_7"
                Else
                    ConvertToSpecificName = "pfk.7.quick_dial"
                End If
            Case "key8_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_8"
                Else
                    ConvertToSpecificName = "pfk.8.quick_dial"
                End If
            Case "key9_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_9"
                Else
                    ConvertToSpecificName = "pfk.9.quick_dial"
                End If
            Case "key10_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_10"
                Else
                    ConvertToSpecificName = "pfk.10.quick_dial"
                End If
            Case "key11_speed_dial"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "autodial_settings/autodial_11"
                Else
                    ConvertToSpecificName = "pfk.11.quick_dial"
                End If
            Case "net_8021x_identity"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_security/md5_identity"
                Else
                    ConvertToSpecificName = "network.eapol.identity"
                End If
            Case "net_8021x_password"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_security/md5_password"
                Else
                    ConvertToSpecificName = "network.eapol.access_password"
                End If
            Case "net_8021x_enable"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_security/Net8021x"
                Else
                    ConvertToSpecificName = "network.eapol.enable"
                End If
            Case "phone_static_ip_address"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_settings/IP_address"
                Else
                    ConvertToSpecificName = "network.ip.static_ip_addr"
                End If
            Case "phone_subnet_mask"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_settings/subnet_mask"
                Else
                    ConvertToSpecificName = "network.ip.subnet_mask"
                End If
            Case "phone_default_gateway"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_settings/default_gateway"
                Else
                    ConvertToSpecificName = "network.ip.gateway_addr"
                End If
            Case "phone_DHCP"
                If szModelSeries = ModelSeries.CTM_CL_Series.ToString Then
                    ConvertToSpecificName = "network_settings/DHCP"
                Else
                    ConvertToSpecificName = "network.ip.mode"
                End If
            ' Headers without a case map to an empty string, which is what the CTM/CL and LS maps
            ' would get for such a name.
            Case Else
                ConvertToSpecificName = ""
        End Select
    End Function
    ''' <summary>
    ''' Builds the four lists and the three initial snapshots. The snapshots are filled with Add, so
    ''' this must follow a Clear of m_dictInitGeneralSettings, m_dictInitCtmClSettings and
    ''' m_dictInitLsSettings, as Load does; a second call without it throws on key 0.
    ''' </summary>
    Private Sub InitListBox()
        Dim iIndex As Integer
        lstOriginalHeaderList.Items.Clear()
        lstCtmClHeaderList.Items.Clear()
        lstLsHeaderList.Items.Clear()
        lstNewHeaderList.Items.Clear()
        ' The seven default columns, in the order they first appear in the workbook.
        lstNewHeaderList.Items.Add("room_number")
        lstNewHeaderList.Items.Add("line1_authentication_name")
        lstNewHeaderList.Items.Add("line1_extension")
        lstNewHeaderList.Items.Add("line1_authentication_password")
        lstNewHeaderList.Items.Add("line2_authentication_name")
        lstNewHeaderList.Items.Add("line2_extension")
        lstNewHeaderList.Items.Add("line2_authentication_password")
        ' The 19 general headers; each of them has a case in ConvertToSpecificName.
        lstOriginalHeaderList.Items.Add("MacAddress")
        lstOriginalHeaderList.Items.Add("key1_speed_dial")
        lstOriginalHeaderList.Items.Add("key2_speed_dial")
        lstOriginalHeaderList.Items.Add("key3_speed_dial")
        lstOriginalHeaderList.Items.Add("key4_speed_dial")
        lstOriginalHeaderList.Items.Add("key5_speed_dial")
        lstOriginalHeaderList.Items.Add("key6_speed_dial")
        lstOriginalHeaderList.Items.Add("key7_speed_dial")
        lstOriginalHeaderList.Items.Add("key8_speed_dial")
        lstOriginalHeaderList.Items.Add("key9_speed_dial")
        lstOriginalHeaderList.Items.Add("key10_speed_dial")
        lstOriginalHeaderList.Items.Add("key11_speed_dial")
        lstOriginalHeaderList.Items.Add("net_8021x_identity")
        lstOriginalHeaderList.Items.Add("net_8021x_password")
        lstOriginalHeaderList.Items.Add("net_8021x_enable")
        lstOriginalHeaderList.Items.Add("phone_static_ip_address")
        lstOriginalHeaderList.Items.Add("phone_subnet_mask")
        lstOriginalHeaderList.Items.Add("phone_default_gateway")
        lstOriginalHeaderList.Items.Add("phone_DHCP")
        ' Sorting happens before the snapshot below, so snapshot key 0 is the first name in sorted
        ' order, not the first one added.
        lstOriginalHeaderList.Sorted = True
        '*Initial
        For iIndex = 0 To lstOriginalHeaderList.Items.Count - 1
            m_dictInitGeneralSettings.Add(iIndex, CStr(lstOriginalHeaderList.Items.Item(iIndex)))
        Next
        ' The CTM/CL list is filled from the generation 1 parameter array and sorted before its
        ' snapshot, like the general list.
        For iIndex = 0 To clsModel.c_aszGen1ConfigParams.Length - 1
            lstCtmClHeaderList.Items.Add(clsModel.c_aszGen1ConfigParams(iIndex))
        Next
        lstCtmClHeaderList.Sorted = True
        For iIndex = 0 To lstCtmClHeaderList.Items.Count - 1
            m_dictInitCtmClSettings.Add(iIndex, CStr(lstCtmClHeaderList.Items.Item(iIndex)))
        Next
        For iIndex = 0 To clsModel.c_aszGen2ConfigParams.Length - 1
            lstLsHeaderList.Items.Add(clsModel.c_aszGen2ConfigParams(iIndex))
        Next
        lstLsHeaderList.Sorted = True
        For iIndex = 0 To lstLsHeaderList.Items.Count - 1
            m_dictInitLsSettings.Add(iIndex, CStr(lstLsHeaderList.Items.Item(iIndex)))
        Next
        ' Both series lists start disabled; GuiAddAllModelsToCheckedList or the option handlers
        ' enable them afterwards.
        lblGen1.Enabled = False
        lstCtmClHeaderList.Enabled = False
        lblGen2.Enabled = False
        lstLsHeaderList.Enabled = False
    End Sub
    ''' <summary>
    ''' This resets the Excel column list to the seven default columns. It also returns to each
    ''' source list every initial item it no longer holds, so headers the user had added go back
    ''' where they came from. Membership is tested by value, so each item is restored once. A
    ''' default column that a removal put in the general list is taken out of it.
    ''' </summary>
    Private Sub ReloadListbox()
        ' Reused for each source list to record what that list holds now, so only missing snapshot
        ' entries are added back.
        Dim dictAlreadyAddedItem As New Dictionary(Of Integer, String)
        Dim value As Object = New Object
        Dim strValue As String
        Dim iIndex As Integer
        lstNewHeaderList.Items.Clear()
        lstNewHeaderList.Items.Add("room_number")
        lstNewHeaderList.Items.Add("line1_authentication_name")
        lstNewHeaderList.Items.Add("line1_extension")
        lstNewHeaderList.Items.Add("line1_authentication_password")
        lstNewHeaderList.Items.Add("line2_authentication_name")
        lstNewHeaderList.Items.Add("line2_extension")
        lstNewHeaderList.Items.Add("line2_authentication_password")
        '*load original list box
        For iIndex = 0 To lstNewHeaderList.Items.Count - 1
            lstOriginalHeaderList.Items.Remove(lstNewHeaderList.Items.Item(iIndex))
        Next
        For iIndex = 0 To lstOriginalHeaderList.Items.Count - 1
            dictAlreadyAddedItem.Add(iIndex, CStr(lstOriginalHeaderList.Items.Item(iIndex)))
        Next
        ' Values is iterated through an Object variable, so each element is late-bound and
        ' converted to String for strValue.
        value = m_dictInitGeneralSettings.Values
        For Each strValue In value
            If dictAlreadyAddedItem.ContainsValue(strValue) = False Then
                lstOriginalHeaderList.Items.Add(strValue)
            End If
        Next
        lstOriginalHeaderList.Sorted = True

        dictAlreadyAddedItem.Clear()
        '*load CTM CL list box
        For iIndex = 0 To lstCtmClHeaderList.Items.Count - 1
            dictAlreadyAddedItem.Add(iIndex, CStr(lstCtmClHeaderList.Items.Item(iIndex)))
        Next
        value = m_dictInitCtmClSettings.Values
        For Each strValue In value
            If dictAlreadyAddedItem.ContainsValue(strValue) = False Then
                lstCtmClHeaderList.Items.Add(strValue)
            End If
        Next
        lstCtmClHeaderList.Sorted = True


        dictAlreadyAddedItem.Clear()
        '*load LS List box
        For iIndex = 0 To lstLsHeaderList.Items.Count - 1
            dictAlreadyAddedItem.Add(iIndex, CStr(lstLsHeaderList.Items.Item(iIndex)))
        Next
        value = m_dictInitLsSettings.Values
        For Each strValue In value
            If dictAlreadyAddedItem.ContainsValue(strValue) = False Then
                lstLsHeaderList.Items.Add(strValue)
            End If
        Next
        lstLsHeaderList.Sorted = True
    End Sub

    ''' <summary>
    ''' Shows the LS model list text in a message box.
    ''' </summary>
    Private Sub lblUserSettingsShowModelList_Click(sender As Object, e As EventArgs) Handles lblUserSettingsShowModelList.Click
        MsgBox(g_szLsSeriesModelListTip, , g_szMsgBoxTitle)
    End Sub

    ''' <summary>
    ''' Shows the CTM/CL model list text in a message box.
    ''' </summary>
    Private Sub lblGen1UserSettingsShowModelList_Click(sender As Object, e As EventArgs) Handles lblGen1UserSettingsShowModelList.Click
        MsgBox(g_szCtmClSeriesModelListTip, , g_szMsgBoxTitle)
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so the new state is taken from e.NewValue
    ''' rather than read back from the list. The model flag is written first so that the scan below
    ''' sees the new state. The items that Load checks are not selected, and are skipped.
    ''' </summary>
    Private Sub chklstAllModels_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chklstAllModels.ItemCheck
        ' Focus here is the method call, so the handler also moves focus to the checklist; the
        ' body runs only if that succeeds and an item is selected, and it takes the model from
        ' SelectedItem rather than from e.Index.
        If chklstAllModels.Focus AndAlso chklstAllModels.SelectedItem IsNot Nothing Then
            Dim szSelectedModel As String = ""
            Dim bIsGen1Selected As Boolean = False
            Dim bIsGen2Selected As Boolean = False
            Dim bLoopFlag As Boolean = True
            szSelectedModel = CStr(chklstAllModels.SelectedItem)
            If e.NewValue = CheckState.Checked Then
                g_dicAllModel.Item(szSelectedModel).m_bIsSelected = True
            Else
                g_dicAllModel.Item(szSelectedModel).m_bIsSelected = False
            End If
            ' Any selected model of generation 1 enables CTM/CL, and any selected model of another
            ' generation enables LS, matching GuiAddAllModelsToCheckedList.
            For Each dicModels As KeyValuePair(Of String, clsModel) In g_dicAllModel
                If dicModels.Value.m_iGeneration = 1 Then
                    If bIsGen1Selected = False And dicModels.Value.m_bIsSelected = True Then
                        bIsGen1Selected = True
                    End If
                Else
                    If bIsGen2Selected = False And dicModels.Value.m_bIsSelected = True Then
                        bIsGen2Selected = True
                    End If
                End If
            Next
            ' Both lists are set from the scan each time, so unchecking the last model of a
            ' generation disables its list.
            lblGen1.Enabled = bIsGen1Selected
            lstCtmClHeaderList.Enabled = bIsGen1Selected
            lblGen2.Enabled = bIsGen2Selected
            lstLsHeaderList.Enabled = bIsGen2Selected

            ' Parameters of a generation with no selected model left are moved out of the column
            ' list back to that series list.
            If e.NewValue = CheckState.Unchecked Then
                If bIsGen1Selected = False Then
                    ' For Each cannot go on after its collection changes, so each pass moves at
                    ' most one parameter, exits, and starts over. A pass that finds none ends the
                    ' loop; with two such parameters, three passes run.
                    Do
                        bLoopFlag = True
                        For Each szNewHeaderItem As String In lstNewHeaderList.Items
                            If Array.IndexOf(clsModel.c_aszGen1ConfigParams, szNewHeaderItem) >= 0 Then
                                lstNewHeaderList.Items.Remove(szNewHeaderItem)
                                lstCtmClHeaderList.Items.Add(szNewHeaderItem)
                                lstCtmClHeaderList.Sorted = True
                                bLoopFlag = False
                                Exit For
                            End If
                        Next
                    Loop While bLoopFlag = False
                End If
                If bIsGen2Selected = False Then
                    Do
                        bLoopFlag = True
                        For Each szNewHeaderItem As String In lstNewHeaderList.Items
                            If Array.IndexOf(clsModel.c_aszGen2ConfigParams, szNewHeaderItem) >= 0 Then
                                lstNewHeaderList.Items.Remove(szNewHeaderItem)
                                lstLsHeaderList.Items.Add(szNewHeaderItem)
                                lstLsHeaderList.Sorted = True
                                bLoopFlag = False
                                Exit For
                            End If
                        Next
                    Loop While bLoopFlag = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double click on either series list acts like the Load button and moves the selected
    ''' headers to the column list.
    ''' </summary>
    Private Sub lstCtmClHeaderList_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lstLsHeaderList.MouseDoubleClick, lstCtmClHeaderList.MouseDoubleClick
        cmdLoadHeader_Click(Nothing, Nothing)
    End Sub
End Class
