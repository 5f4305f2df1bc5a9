' A form that builds a master spreadsheet: the user picks a source workbook and a target path, and
' a background worker reads default values from the source, copies a template workbook to the
' target and writes those values into it. Generate disables the inputs and starts a thread that
' only launches GenerateMasterFile on a second background thread. That worker reads the text boxes
' through Invoke, validates them, does the read, copy and write under oAccessExcelLock, and then
' re-enables the controls. It skips re-enabling when m_bFormClosed is set, which cancel and
' closing both do.
Imports System.IO
Imports SpreadsheetLight
Imports System.Threading
Public Class frmMasterFileGenerate
    ''' <summary>
    ''' Parameterless delegate that lets DoMasterFileGenEnableButtonGUI re-run itself on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub m_delEnableButtonGUI()
    Private m_bCfgGenStopRequest As Boolean = False
    ''' <summary>
    ''' Set by Cancel or closing and cleared on each Generate; the worker checks it at the end so it
    ''' does not touch a closed form.
    ''' </summary>
    Private m_bFormClosed As Boolean = False
    ''' <summary>
    ''' Held across the source read, template copy and target write so runs started from this form
    ''' cannot interleave on the files.
    ''' </summary>
    Dim oAccessExcelLock As New Object

    ''' <summary>
    ''' Flags are set here because a worker may still be running when the form closes.
    ''' </summary>
    Private Sub frmMasterFileGenerate_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_bCfgGenStopRequest = True
        m_bFormClosed = True
    End Sub

    Private Sub frmMasterFileGenerate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "New Master File"
        txtSourceExcelFilePath.Text = ""
        txtGenMasterFileTo.Text = ""

        ' Starts with every button enabled and both paths editable.
        EnableGenMasterFileButton(True)
    End Sub

    Private Sub cmdGenMasterFileCancel_Click(sender As Object, e As EventArgs) Handles cmdGenMasterFileCancel.Click
        m_bCfgGenStopRequest = True
        m_bFormClosed = True
        Close()
    End Sub

    Private Sub cmdSelectSourceExcelPath_Click(sender As Object, e As EventArgs) Handles cmdSelectSourceExcelPath.Click
        objOpenSourceFileDialog.InitialDirectory = "C:\"
        objOpenSourceFileDialog.Title = "Select a Source Excel File"
        objOpenSourceFileDialog.Filter = "All(*.*)|*.*"
        If objOpenSourceFileDialog.ShowDialog() = DialogResult.OK Then
            txtSourceExcelFilePath.Text = objOpenSourceFileDialog.FileName
        End If

    End Sub

    Private Sub cmdMasterFileDir_Click(sender As Object, e As EventArgs) Handles cmdMasterFileDir.Click
        objSaveMasterDialog.Filter = "Excel (*.xlsx)|*.xlsx|All (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 preselects the "All (*.*)" entry rather than Excel.
        objSaveMasterDialog.FilterIndex = 2
        objSaveMasterDialog.RestoreDirectory = True

        If objSaveMasterDialog.ShowDialog() = DialogResult.OK Then
            txtGenMasterFileTo.Text = objSaveMasterDialog.FileName
        End If

    End Sub

    Private Sub cmdGenMasterGenerate_Click(sender As Object, e As EventArgs) Handles cmdGenMasterGenerate.Click
        m_bCfgGenStopRequest = False
        m_bFormClosed = False
        ' Inputs stay locked until GenerateMasterFile reaches EnableButtons, which keeps a second
        ' click from starting a parallel run.
        EnableGenMasterFileButton(False)
        Dim tThread As Thread = New Thread(AddressOf StartGenerateMasterFile)

        tThread.IsBackground = True
        tThread.Start()
    End Sub

    ''' <summary>
    ''' Returns as soon as the worker thread starts. Both threads are background threads, so neither
    ''' keeps the process alive after the form exits.
    ''' </summary>
    Private Sub StartGenerateMasterFile()
        Dim ProcessThread As Thread
        ProcessThread = New Thread(AddressOf GenerateMasterFile)
        ProcessThread.IsBackground = True
        ProcessThread.Start()
    End Sub

    Private Sub GenerateMasterFile()
        Dim szSource As String
        Dim szTarget As String
        Dim RetCode As ErrorCode
        Dim arrValue() As String = Nothing
        Dim arrItem() As String = Nothing
        Dim strMsg As String = ""

        'The master files should be saved when the users press Generate button.
        szSource = Me.Invoke(New Func(Of String)(Function() txtSourceExcelFilePath.Text))
        ' Controls belong to the UI thread, so each text box is read by invoking a lambda there;
        ' Invoke returns Object, which is converted to String.
        szTarget = Me.Invoke(New Func(Of String)(Function() txtGenMasterFileTo.Text))

        ' The source is checked first, so with both boxes empty only the source message appears
        ' and RetCode is FileNotExisted.
        If szSource = "" Then
            MsgBox("Please select the source excel file path.")
            RetCode = ErrorCode.FileNotExisted
            GoTo EnableButtons
        Else
            If szTarget = "" Then
                MsgBox("Please enter the output master file path.")
                RetCode = ErrorCode.GeneralError
                GoTo EnableButtons
            End If
        End If

        If Not File.Exists(szSource) Then
            MsgBox("The source excel dose not exist.")
            RetCode = ErrorCode.FileNotExisted
            GoTo EnableButtons
        End If

        SyncLock oAccessExcelLock
            ' Fills arrValue and arrItem from the source, passing the enum member's name as a
            ' string; both arrays go unchanged to WriteExcelAll.
            RetCode = g_SL.ReadExcelDefaultPage(szSource, ModelSeries.CTM_CL_Series.ToString, arrValue, arrItem, strMsg)
            If RetCode <> ErrorCode.Ok Then
                ' GoTo out of SyncLock still releases the lock, because the block always exits
                ' through its implicit Finally.
                MsgBox(String.Concat("Error: [", RetCode.ToString, "] Create master file fail."), MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                GoTo EnableButtons
            End If

            'Copy master file template to target folder. And update text 'DefaultValues$' data to target excel
            Try
                ' Overwrites any existing target only after the source has been read. If the write
                ' below fails, the target is left holding the bare template.
                File.Copy(g_szDataPath + "\SIP_Config_Parameter.xls", szTarget, True)
            Catch ex As Exception
                ' Every copy failure is reported with its own message.
                MsgBox("Error: " + ex.Message)
                GoTo EnableButtons
            End Try

            ' Writes the same value and item arrays into the "DefaultValues" sheet of the copied
            ' template.
            RetCode = g_SL.WriteExcelAll(szTarget, "DefaultValues", arrValue, arrItem, strMsg)
            If RetCode <> ErrorCode.Ok Then
                MsgBox(String.Concat("Error: [", RetCode.ToString, "] Write spreadsheet 'DefaultValues$' fail."), MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            End If

        End SyncLock

' Every path ends here, whether the run succeeded or failed.
EnableButtons:
        ' The form can still be disposed between this check and the Invoke, so those two
        ' exceptions are swallowed.
        If m_bFormClosed = False Then
            Try
                DoMasterFileGenEnableButtonGUI()
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Called only on the UI thread, from Load and the Generate click; text boxes turn read-only
    ''' while the buttons are disabled.
    ''' </summary>
    Private Sub EnableGenMasterFileButton(bEnable As Boolean)
        cmdGenMasterFileCancel.Enabled = bEnable
        cmdGenMasterGenerate.Enabled = bEnable
        cmdSelectSourceExcelPath.Enabled = bEnable
        cmdMasterFileDir.Enabled = bEnable

        If bEnable = True Then
            txtSourceExcelFilePath.ReadOnly = False
            txtGenMasterFileTo.ReadOnly = False
        Else
            txtSourceExcelFilePath.ReadOnly = True
            txtGenMasterFileTo.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Off the UI thread the first check is true, so the method invokes itself and sets all six
    ''' controls there. The remaining checks are also true on the worker, so the whole method runs
    ''' six times; this is harmless because each run sets the same values.
    ''' </summary>
    Private Sub DoMasterFileGenEnableButtonGUI()
        If cmdGenMasterFileCancel.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            cmdGenMasterFileCancel.Enabled = True
        End If

        If cmdGenMasterGenerate.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            cmdGenMasterGenerate.Enabled = True
        End If

        If cmdSelectSourceExcelPath.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            cmdSelectSourceExcelPath.Enabled = True
        End If

        If cmdMasterFileDir.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            cmdMasterFileDir.Enabled = True
        End If

        If txtSourceExcelFilePath.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            txtSourceExcelFilePath.ReadOnly = False
        End If

        If txtGenMasterFileTo.InvokeRequired Then
            Dim d As New m_delEnableButtonGUI(AddressOf DoMasterFileGenEnableButtonGUI)
            Me.Invoke(d)
        Else
            txtGenMasterFileTo.ReadOnly = False
        End If

    End Sub

End Class
