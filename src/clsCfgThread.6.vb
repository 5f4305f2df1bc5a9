' Checks the master config spreadsheet, prepares the config content for each enabled model series,
' and then writes that config to the devices in the IP pool using several worker threads that all
' run WriteDeviceCfgProc. First the sheet headers are checked. Next comes either the golden cfg
' content and a fresh LS config folder, or the DefaultValues page when phone cfg files are not
' used. Only after that are the workers started and joined. Every failure jumps to one exit label,
' which re-enables the GUI, sets the tool back to idle and raises the config-thread-end flag.
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread
Imports SpreadsheetLight
Imports System.Runtime.InteropServices
Imports System.Web
Imports CynoRel.modGlobal

Partial Public Class clsCfgThread

    '''<summary>
    ''' Start writing the configuration to the devices
    ''' in the IP pool.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartWriteCfgProc()

        '1. Check whether the device whitelist contain column of 'MacAddress';
        Dim eErr As ErrorCode
        ' The header reads set these flags, but they only matter when pushing by MAC is checked.
        Dim bCtmClContainMacAddr, bLsContainMacAddr As Boolean
        Dim aszLsSeriesExcelHeader As String() = Nothing
        Dim szErrorMsg As String = ""
        ' The copy helpers fill this local dictionary, keyed by cfg name. It is then merged into
        ' the shared global dictionary.
        Dim dictMasterCtmClPhoneCfgContent As New Dictionary(Of String, Dictionary(Of Integer, String))

        If myForm.chkEnableCtmClPushConfig.Checked Then
            ' Besides reporting whether a MacAddress column exists, this call fills the global
            ' g_aszExcelCfgName and g_aszExcelFieldName arrays.
            eErr = g_SL.GetCfgAndFieldNameFromExcelHeader(g_szMasterFilePath, ModelSeries.CTM_CL_Series.ToString, g_aszExcelCfgName, _
                                                      g_aszExcelFieldName, bCtmClContainMacAddr, szErrorMsg)
            If eErr <> ErrorCode.OK Then
                DoShowMsgBox("Error: [" & eErr.ToString & "]" & " Read the excel header of CTM & CL series table fail.", MessageBoxButtons.OK)
                GoTo FinallyEnableButton
            Else
                If myForm.chkPushCfgByMac.Checked AndAlso bCtmClContainMacAddr = False Then
                    eErr = ErrorCode.MacRecordInMasterFileNotExist
                    DoShowMsgBox("Error: [" & eErr.ToString & "]" & vbNewLine & "Master config excel in CTM and CL series does not contain column [MacAddress].", _
                                 MessageBoxButtons.OK)
                    GoTo FinallyEnableButton
                End If
            End If
        End If

        '2. Check whether the LS series sheet has 'MacAddress' column;
        If myForm.chkEnableLsPushConfig.Checked Then
            ' This overwrites szErrorMsg from the CTM & CL check when both series are
            ' enabled.
            eErr = g_SL.CheckExcelHeaderNameExisted(g_szMasterFilePath, ModelSeries.LS_Series.ToString, "MacAddress", aszLsSeriesExcelHeader, _
                                                    bLsContainMacAddr, szErrorMsg)
            If eErr <> ErrorCode.OK Then
                DoShowMsgBox("Error: [" & eErr.ToString & "]" & " Read the excel header of LS series table fail.", MessageBoxButtons.OK)
                GoTo FinallyEnableButton

            Else
                If myForm.chkPushCfgByMac.Checked AndAlso bLsContainMacAddr = False Then
                    eErr = ErrorCode.MacRecordInMasterFileNotExist
                    DoShowMsgBox("Error: [" & eErr.ToString & "]" & vbNewLine & "Master config excel in LS series does not contain column [MacAddress].", _
                                 MessageBoxButtons.OK)
                    GoTo FinallyEnableButton
                End If

            End If
        End If


        Dim i, iThreadNumber As Integer

        If eErr = ErrorCode.OK Then

            ' When phone cfg files are used, the content comes from the golden folder. Without
            ' them, the spreadsheet's DefaultValues page must supply the full settings.
            If myForm.chkNeedPhoneCfgFile.Checked Then
                If myForm.chkEnableCtmClPushConfig.Checked Then
                    '1. Read the folder of golden config, each file has a cfgname;
                    'Use the config set folder or not
                    If myForm.optPushConfigFileSetSelect.Checked Then
                        eErr = CopyGoldenCfgSetContents(g_szGoldenCtmClSeriesCfgFolderPath, dictMasterCtmClPhoneCfgContent)
                    Else
                        eErr = CopySingleGoldenCfgContents(g_szGoldenCtmClSeriesCfgFolderPath, dictMasterCtmClPhoneCfgContent)
                    End If
                    If eErr <> ErrorCode.OK Then
                        DoShowMsgBox("Read master cfg folder fail in CTM and CL series.", MessageBoxButtons.OK)
                        GoTo FinallyEnableButton

                    End If
                    ' The merge is done under g_oWriteCfgLock. Dictionary.Add throws if a cfg name
                    ' is already present in the global dictionary.
                    SyncLock g_oWriteCfgLock
                        Dim oEnumerate
                        Dim szKey As String
                        oEnumerate = New Object
                        oEnumerate = dictMasterCtmClPhoneCfgContent.Keys
                        For Each szKey In oEnumerate
                            g_dictCtmClSeriesGoldenMasterCfgNameToContent.Add(szKey, dictMasterCtmClPhoneCfgContent(szKey))
                        Next
                    End SyncLock
                End If

                If myForm.chkEnableLsPushConfig.Checked Then
                    ' The LS config folder is deleted and recreated so that each run starts from
                    ' an empty directory.
                    m_szLsConfigFileDirectory = g_szDataPath & "\Config"
                    If System.IO.Directory.Exists(m_szLsConfigFileDirectory) Then
                        Try
                            System.IO.Directory.Delete(m_szLsConfigFileDirectory, True)
                            Thread.Sleep(1000) ' Sleep for 1 sec
                        Catch oExcp As Exception
                            ' If the delete fails, for example because files are in use, the whole
                            ' run stops.
                            DoShowMsgBox("The process cannot access folder." & vbNewLine & "'" & m_szLsConfigFileDirectory & "' " & _
                                         "because it is being used by another process.", MessageBoxButtons.OK)
                            GoTo FinallyEnableButton

                        End Try

                    End If
                    System.IO.Directory.CreateDirectory(m_szLsConfigFileDirectory)

                    ' Checks for the directory up to 11 times, 500 ms apart (about 5.5 s in
                    ' total), and continues whether or not it appears.
                    For i = 0 To 10
                        If System.IO.Directory.Exists(m_szLsConfigFileDirectory) Then
                            Exit For
                        End If
                        Thread.Sleep(500)
                    Next

                End If
            Else
                ' Both arrays are cleared first so that a Nothing result after the read reliably
                ' means the page was not loaded.
                g_aszExcelDefaultCfgToFieldName = Nothing
                g_aszExcelDefaultParams = Nothing

                eErr = g_SL.ReadExcelDefaultPage(g_szMasterFilePath, "DefaultValues", g_aszExcelDefaultCfgToFieldName, _
                                                 g_aszExcelDefaultParams, szErrorMsg)

                ' Whether to stop depends only on the field-name array. The eErr from the read
                ' still decides whether the finish messages are shown at the exit label.
                If g_aszExcelDefaultCfgToFieldName Is Nothing Then
                    DoShowMsgBox("This master config file is not a full settings for configuration." & vbNewLine & _
                                 "Please load the phone cfg files also.", MessageBoxButtons.OK)
                    GoTo FinallyEnableButton
                End If

            End If

        Else
            eErr = ErrorCode.ReadExcelFail
            DoShowMsgBox("Error: [" & eErr.ToString & "]" & vbNewLine & "Read 'SipCfgParams' spreadsheet in master config file fail.", _
                         MessageBoxButtons.OK)

            GoTo FinallyEnableButton
        End If

        ' Reads the pool by integer keys 0 through Count-1, growing the copy by one element on
        ' each pass. A missing key would throw.
        Dim szQueueCopy() As String = Nothing
        For i = 0 To m_dictWriteCfgIPPool.Count - 1
            ReDim Preserve szQueueCopy(i)
            szQueueCopy(i) = m_dictWriteCfgIPPool.Item(i)
        Next
        ShowDeviceQueue(szQueueCopy)

        ' The thread count is the smaller of the pool size and g_iMaxOfCfgThread. For example, 25
        ' devices with a maximum of 8 gives 8 threads, and 3 devices gives 3. An empty pool gives
        ' 0, an empty thread array, and no workers.
        If m_dictWriteCfgIPPool.Count >= g_iMaxOfCfgThread Then
            iThreadNumber = g_iMaxOfCfgThread
        Else
            iThreadNumber = m_dictWriteCfgIPPool.Count
        End If

        Dim cfgThdPool(iThreadNumber - 1) As Thread
        For i = 0 To iThreadNumber - 1
            ' Every worker runs the same WriteDeviceCfgProc and is named by its index. As
            ' background threads, they do not keep the process alive.
            cfgThdPool(i) = New Thread(AddressOf WriteDeviceCfgProc)
            cfgThdPool(i).Name = i.ToString
            cfgThdPool(i).IsBackground = True
            cfgThdPool(i).Start()
        Next

        ' Joining every worker holds this thread until all writing has ended, so the finish
        ' message comes after the work.
        For i = 0 To iThreadNumber - 1
            cfgThdPool(i).Join()

        Next

' This is the single exit for both success and every failure path.
FinallyEnableButton:

        ' Messages appear only on success. g_bNeedRefreshIpTable is not set in this method.
        If eErr = ErrorCode.OK Then
            If g_bNeedRefreshIpTable Then
                DoShowMsgBox("Some devices are unreachable, please refresh the device IP table.", MessageBoxButtons.OK)
            End If
            DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)

        End If
        DoEnableButtonGUI()

        ' These run on every exit, returning the tool to idle and signalling that the config
        ' thread has ended.
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True

    End Sub

End Class
