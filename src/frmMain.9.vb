Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports SpreadsheetLight
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Principal

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each tick of the schedule timer. A scan starts only when the current time is more
    ''' than one second past the saved start time in g_szStartTime and CanScheduleScan reports idle
    ''' schedule mode. Both conditions are evaluated on every tick, because VB's And does not
    ''' short-circuit.
    ''' </summary>
    Private Sub ScheduleScanTimer_Tick(sender As Object, e As EventArgs) Handles ScheduleScanTimer.Tick

        If DateDiff(DateInterval.Second, ConvertStringToDateTime(g_szStartTime), Now()) > 0 And CanScheduleScan() = True Then

            ' The scan needs at least one selected IP range row. With none selected, scheduled
            ' mode is stopped rather than retried on the next tick.
            If dgvMonitorIpRange.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                ' When a master config file is required, a missing file stops the whole schedule.
                ' This check runs before the run-time status changes, so the tool is still Idle
                ' when the message box appears.
                If g_bScanMasterConfigFileNeed = True Then
                    If CheckFileExist(g_szScanMasterFilePath) = False Then
                        StopScheduleScanFunc()
                        MsgBox(Chr(39) & g_szScanMasterFilePath & Chr(39) & ChrW(13) & ChrW(10) & "File not found. The operation of scheduled scan is stopped!", 0, g_szMsgBoxTitle)
                        Exit Sub
                    End If
                End If
                ' Switching the status away from Idle makes CanScheduleScan return False on later
                ' ticks. That keeps the timer from starting a second scan while this one runs.
                g_iToolRunTimeStatus = RunTimeMode.ScheduleScan
                ' An empty time slot means the scan does not repeat, so the timer stops after this
                ' single run. With a slot set, the timer keeps ticking and the Idle check gates
                ' the next run.
                If txtTimeSlot.Text = "" Then
                    ScheduleScanTimer.Stop()
                End If
                txtScanSummary.Text = ""
                g_bStopRequest = False
                ButtonEnable(False, ECurrentButton.cmdSipPhoneScan)
                lblScannedDeviceCount.Text = "0 unit(s)"
                ' The selected IP range rows are saved before the scan is prepared, so the config
                ' file records which ranges the scheduled scan used.
                SaveIpRangeSelectionIndex()
                PrepareIpElementScan(RunTimeMode.ScheduleScan)
            Else
                'Show Error
                StopScheduleScanFunc()
                MsgBox("Please select row(s) in IP range table.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when scheduled-scan mode is on and no other operation is running. In every
    ''' other case it returns False.
    ''' </summary>
    Private Function CanScheduleScan() As Boolean

        If g_bScheduleScanMode = True Then
            If g_iToolRunTimeStatus = RunTimeMode.Idle Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes every schedule and e-mail setting to the tool config file and copies each value into
    ''' its matching global, so the running schedule matches what was saved. When the config file
    ''' does not exist, nothing is written, no global changes, and FileNotExisted is returned.
    ''' </summary>
    Private Function SaveScheduleSettings() As ErrorCode

        Dim szTempDateTimeString As String
        'Check file existed
        If CheckFileExist(g_szShpToolFilePath) Then
            SaveFileSetting(g_szShpToolFilePath, "ScheduleScanMode", "1")
            g_bScheduleScanMode = True

            'Save Schedule master config file path
            SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFilePath", txtScanMasterConfigFilePath.Text)
            g_szScanMasterFilePath = txtScanMasterConfigFilePath.Text

            'save e-mail alert enable
            If chkEnableEmailAlert.Checked = True Then
                SaveFileSetting(g_szShpToolFilePath, "EmailAlertMode", "1")
                g_szEmailAlertMode = True
            Else
                SaveFileSetting(g_szShpToolFilePath, "EmailAlertMode", "0")
                g_szEmailAlertMode = False

            End If

            'Save schedule start time
            szTempDateTimeString = CreateFullDateTimeString(txtScheduleScanStartTime.Text)
            SaveFileSetting(g_szShpToolFilePath, "ScheduleStartTime", szTempDateTimeString)
            ' The same value is written as both the configured start time and the next start time.
            SaveFileSetting(g_szShpToolFilePath, "NextStartTime", szTempDateTimeString)
            g_szStartTime = szTempDateTimeString

            'save timeslot
            SaveFileSetting(g_szShpToolFilePath, "TimeSlot", txtTimeSlot.Text)
            g_iTimeSlot = TranslateTimeAsMinutes(txtTimeSlot.Text)

            'save time scale
            If cboTimeRangeUnit.SelectedIndex = 0 Then
                SaveFileSetting(g_szShpToolFilePath, "SlotUnit", "minutes")
            ElseIf cboTimeRangeUnit.SelectedIndex = 1 Then
                SaveFileSetting(g_szShpToolFilePath, "SlotUnit", "hours")
            ElseIf cboTimeRangeUnit.SelectedIndex = 2 Then
                SaveFileSetting(g_szShpToolFilePath, "SlotUnit", "days")
            End If

            'Save email related settings
            If chkEnableEmailAlert.Checked = True Then
                'Save fail set notify flag
                If chkFailSetAlertOnly.Checked = True Then
                    SaveFileSetting(g_szShpToolFilePath, "EmailFalseAlert", "1")
                Else
                    SaveFileSetting(g_szShpToolFilePath, "EmailFalseAlert", "0")
                End If


                'Save smtp server
                SaveFileSetting(g_szShpToolFilePath, "SmtpServer", txtEmailSmptServer.Text)
                g_szEmailSmtpServer = txtEmailSmptServer.Text

                'Save smtp port
                SaveFileSetting(g_szShpToolFilePath, "SmtpPort", txtEmailSmtpPort.Text)
                ' The port global changes only when the box holds text. An empty box keeps the
                ' previous port in memory, while the empty string is still written to the file.
                If txtEmailSmtpPort.Text <> "" Then
                    g_iEmailSmtpPort = txtEmailSmtpPort.Text
                End If

                'Save user email name
                SaveFileSetting(g_szShpToolFilePath, "UserEmailName", txtEmailUserName.Text)
                g_szEmailUserName = txtEmailUserName.Text

                'Save user email address
                SaveFileSetting(g_szShpToolFilePath, "UserEmailAddress", txtEmailUserMailAddress.Text)
                g_szEmailFrom = txtEmailUserMailAddress.Text

                'Save user email password
                SaveFileSetting(g_szShpToolFilePath, "UserEmailPwd", TextToBase64HexString(txtEmailPwd.Text))
                g_szEmailPwd = txtEmailPwd.Text

                'Save recipient email list
                Dim szRecipientList As String
                ' The config file holds one setting per line. CR characters are dropped and each
                ' LF becomes a marker, so a multi-line recipient list fits on one line, and the
                ' global keeps the original multi-line text.
                szRecipientList = txtEmailRecipientMailAddress.Text.Trim
                szRecipientList = szRecipientList.Replace(ChrW(13), "")
                szRecipientList = szRecipientList.Replace(ChrW(10), "_#C13#_")
                SaveFileSetting(g_szShpToolFilePath, "RecipientEmailAddress", szRecipientList)
                g_szEmailTo = txtEmailRecipientMailAddress.Text

                'Save SSL setted flag
                If chkRequireSsl.Checked = True Then
                    SaveFileSetting(g_szShpToolFilePath, "RequireSSL", "1")
                    g_bRequireSSL = True
                Else
                    SaveFileSetting(g_szShpToolFilePath, "RequireSSL", "0")
                    g_bRequireSSL = False
                End If

            End If

            'If timeslot=0, it means no repeat scheduled scan required in later scheduled scan time. 
            If txtTimeSlot.Text = "" Then
                'Remove the file inside the reg
                RemoveAutoRunAtStartup()
            Else
                'Add the tool into Windows autoRun registry when starting next time
                'Then ,check the schedule scan clock
                CreateAutoRunAtStartup()
            End If

            Return ErrorCode.Ok
        Else
            Return ErrorCode.FileNotExisted
        End If

    End Function

    ''' <summary>
    ''' Adds a value named after the running executable under the current user's Run key, pointing
    ''' at that file name inside g_szDataPath. CreateSubKey opens the key if it exists or creates it
    ''' if not. Any failure shows a message box and returns False.
    ''' </summary>
    Private Function CreateAutoRunAtStartup() As Boolean

        'To add an entry into the registry, so the program will open automatically.

        Try
            Dim szReg As String = Reflection.Assembly.GetExecutingAssembly().GetName.Name + ".exe"
            Dim oReg As RegistryKey

            oReg = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            oReg.SetValue(szReg, (g_szDataPath + "\" + szReg))
            oReg.Close()


            Return True

        Catch ex As Exception
            MsgBox("Error: Set auto-startup value fail.")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the executable's Run value for the current user. Passing False to DeleteValue means
    ''' a missing value is not an error, so calling this when autorun was never set still returns
    ''' True.
    ''' </summary>
    Public Function RemoveAutoRunAtStartup() As Boolean

        'Remove the settig from registry to let the program no opening automatically.

        Try
            Dim szReg As String = Reflection.Assembly.GetExecutingAssembly().GetName.Name + ".exe"
            Dim oReg As RegistryKey

            oReg = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            oReg.DeleteValue(szReg, False)
            oReg.Close()


            Return True

        Catch ex As Exception
            MsgBox("Error: Remove auto-startup value fail.")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds "yyyy/MM/dd HH:mm" from today's date plus szHourMinutes, which must already be in
    ''' HH:mm form, as StartTimeFormatCheck requires.
    ''' </summary>
    Private Function CreateFullDateTimeString(szHourMinutes As String) As String

        Dim szDateTime As String = Now().ToString("yyyy/MM/dd ") & szHourMinutes
        ' Fixed offsets pick the parts out of "yyyy/MM/dd HH:mm": year at 0, month at 5, day at 8,
        ' hour at 11, minute at 14. Each two- or four-character piece is converted implicitly to
        ' Integer.
        Dim dtyear As Integer = szDateTime.Substring(0, 4)
        Dim dtmonth As Integer = szDateTime.Substring(5, 2)
        Dim dtDate As Integer = szDateTime.Substring(8, 2)
        Dim dtHour As Integer = szDateTime.Substring(11, 2)
        Dim dtMinute As Integer = szDateTime.Substring(14, 2)
        Dim oDateAndTime As DateTime = New DateTime(dtyear, dtmonth, dtDate, dtHour, dtMinute, 0)

        Dim szResult As String
        ' A negative minute difference means the target time is already past. For example, at
        ' 14:30 an input of "09:15" gives tomorrow at 09:15, while "16:00" gives today at 16:00. A
        ' time in the current minute gives 0 and stays on today.
        If DateDiff(DateInterval.Minute, Now(), oDateAndTime) < 0 Then
            'It means start time default is smaller than current time, so add 1 day
            szResult = (oDateAndTime.AddDays(1)).ToString("yyyy/MM/dd HH:mm")
        Else
            szResult = oDateAndTime.ToString("yyyy/MM/dd HH:mm")
        End If

        Return szResult

    End Function

    ''' <summary>
    ''' Parses the "yyyy/MM/dd HH:mm" layout written by CreateFullDateTimeString, using the same
    ''' fixed offsets, into a DateTime with zero seconds. The string must be at least 16 characters
    ''' long, or Substring throws.
    ''' </summary>
    Public Function ConvertStringToDateTime(szDateTime As String) As DateTime

        Dim dtyear As Integer = szDateTime.Substring(0, 4)
        Dim dtmonth As Integer = szDateTime.Substring(5, 2)
        Dim dtDate As Integer = szDateTime.Substring(8, 2)
        Dim dtHour As Integer = szDateTime.Substring(11, 2)
        Dim dtMinute As Integer = szDateTime.Substring(14, 2)
        Dim oDateAndTime As DateTime = New DateTime(dtyear, dtmonth, dtDate, dtHour, dtMinute, 0)
        ' The date is formatted back to text and converted again with CType, so the returned value
        ' keeps minute precision.
        Dim dtResult As DateTime = CType(oDateAndTime.ToString("yyyy/MM/dd HH:mm"), DateTime)
        Return dtResult

    End Function

    ''' <summary>
    ''' Accepts exactly five characters shaped as two digits, a colon and two digits, such as
    ''' "11:23". Only the shape is checked: hour and minute ranges are left to the DateTime
    ''' constructor in CreateFullDateTimeString.
    ''' </summary>
    Private Function StartTimeFormatCheck(szTimeString As String) As Boolean

        'Check time format: hour:minutes -> 11:23
        If szTimeString.Length = 5 Then
            If szTimeString.Substring(2, 1) = ":" Then
                If Not (Asc(szTimeString.Substring(0, 1)) < Asc("0") Or Asc(szTimeString.Substring(0, 1)) > Asc("9")) Then
                    If Not (Asc(szTimeString.Substring(1, 1)) < Asc("0") Or Asc(szTimeString.Substring(1, 1)) > Asc("9")) Then
                        If Not (Asc(szTimeString.Substring(3, 1)) < Asc("0") Or Asc(szTimeString.Substring(3, 1)) > Asc("9")) Then
                            If Not (Asc(szTimeString.Substring(4, 1)) < Asc("0") Or Asc(szTimeString.Substring(4, 1)) > Asc("9")) Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Validates the repeat interval against the selected unit: 1 to 60 minutes, 1 to 24 hours, or
    ''' 1 to 7 days. Empty text, zero and negative values fail. Text that is not an integer makes
    ''' CType throw, which the Catch turns into False.
    ''' </summary>
    Private Function TimeSlotFormatCheck(szTimeString As String) As Boolean


        Try

            If szTimeString <> "" Then
                Dim i As Integer = CType(szTimeString, Integer)
                If i >= 1 Then

                    If cboTimeRangeUnit.SelectedIndex = 0 Then
                        'minutes
                        If i <= 60 Then
                            Return True
                        Else
                            Return False
                        End If

                    ElseIf cboTimeRangeUnit.SelectedIndex = 1 Then
                        'hours
                        If i <= 24 Then
                            Return True
                        Else
                            Return False
                        End If

                    ElseIf cboTimeRangeUnit.SelectedIndex = 2 Then
                        'days
                        If i <= 7 Then
                            Return True
                        Else
                            Return False
                        End If

                    End If
                    ' Reached only when no unit index from 0 to 2 is selected. In that case any
                    ' integer of 1 or more is accepted.
                    Return True

                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the config file line by line and returns the text after the first '=' on the first
    ''' usable line that contains szTarget. The key is matched anywhere in the line, so the first
    ''' line containing it wins. For example, "SmtpPort=25" with target "SmtpPort" returns "25". A
    ''' missing key returns an empty string.
    ''' </summary>
    Public Function GetFileSetting(ByVal szFilePath As String, ByVal szTarget As String) As String

        Dim readfile As StreamReader = New StreamReader(szFilePath)
        Dim szlines As String = ""
        Dim szContenctArray() As String
        Dim szData As String = ""

        While readfile.EndOfStream <> True

            szlines = readfile.ReadLine

            ' Any line containing ';' is skipped entirely, even one that also holds the target
            ' key.
            If InStr(szlines, ";") = 0 Then

                If InStr(szlines, szTarget) > 0 Then
                    szContenctArray = szlines.Split("=")
                    ' Index 1 is only the text between the first and second '='. A value that
                    ' itself contains '=' comes back truncated at that character.
                    szData = szContenctArray(1)
                    Exit While
                Else
                    szData = ""
                End If
            End If
        End While

        readfile.Close()
        readfile.Dispose()

        Return szData

    End Function

    ''' <summary>
    ''' Saves the selected IP range rows as a comma-separated list in ascending order. For example,
    ''' rows selected in the order 3, 0, 5 are stored as "0,3,5", and an empty selection stores an
    ''' empty string.
    ''' </summary>
    Private Function SaveIpRangeSelectionIndex() As Boolean

        'Save the ip range selection index to config
        Dim listSelectedIndex As New List(Of Integer)
        Dim szTempSelectedIndexString As String = ""

        For Each SelectedIndex As DataGridViewRow In dgvShowIpRange.SelectedRows
            listSelectedIndex.Add(SelectedIndex.Index)
        Next
        ' SelectedRows follows selection order rather than row order, so sorting makes the stored
        ' string stable.
        listSelectedIndex.Sort()

        For iCount As Integer = 0 To listSelectedIndex.Count - 1
            If iCount < listSelectedIndex.Count - 1 Then
                szTempSelectedIndexString = szTempSelectedIndexString & listSelectedIndex(iCount) & ","
            Else
                szTempSelectedIndexString = szTempSelectedIndexString & listSelectedIndex(iCount)
            End If
        Next
        SaveFileSetting(g_szShpToolFilePath, "IpRangeIndex", szTempSelectedIndexString)

    End Function

    Private Sub chkEnableEmailAlert_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableEmailAlert.CheckedChanged

        If chkEnableEmailAlert.Checked = True Then
            EnableEmailAlertMMI(True)
        Else
            EnableEmailAlertMMI(False)
        End If

    End Sub

    ''' <summary>
    ''' When the alert checkbox itself is disabled, every e-mail control is disabled whatever its
    ''' checked state. When it is enabled again, the controls follow the checked state.
    ''' </summary>
    Private Sub chkEnableEmailAlert_EnabledChanged(sender As Object, e As EventArgs) Handles chkEnableEmailAlert.EnabledChanged

        If chkEnableEmailAlert.Enabled = True Then
            If chkEnableEmailAlert.Checked = True Then
                EnableEmailAlertMMI(True)
            Else
                EnableEmailAlertMMI(False)
            End If
        Else
            EnableEmailAlertMMI(False)
        End If

    End Sub

    ''' <summary>
    ''' Sends a test mail using the values currently typed in the form, not the saved globals. Those
    ''' values are checked by EmailAlertFormatCheck first, and the send is handed to g_oEmailAlert's
    ''' SendMailThread.
    ''' </summary>
    Private Sub cmdScheduleSendTestMail_Click(sender As Object, e As EventArgs) Handles cmdScheduleSendTestMail.Click

        If EmailAlertFormatCheck() = ErrorCode.Ok Then
            g_oEmailAlert.SendMailThread(txtEmailSmptServer.Text, txtEmailSmtpPort.Text, txtEmailUserName.Text, txtEmailUserMailAddress.Text, txtEmailPwd.Text, txtEmailRecipientMailAddress.Text, chkRequireSsl.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Enables or disables every e-mail field, label, the SSL and fail-only checkboxes, and the
    ''' test-mail button together as one group.
    ''' </summary>
    Private Sub EnableEmailAlertMMI(bEnable As Boolean)

        If bEnable = True Then
            txtEmailSmptServer.Enabled = True
            txtEmailSmtpPort.Enabled = True
            txtEmailUserName.Enabled = True
            txtEmailUserMailAddress.Enabled = True
            txtEmailPwd.Enabled = True
            txtEmailRecipientMailAddress.Enabled = True
            lblEmailSmtpServer.Enabled = True
            lblEmailSmtpPort.Enabled = True
            lblEmailUserName.Enabled = True
            lblEmailUserMailAddress.Enabled = True
            lblEmailPwd.Enabled = True
            lblEmailRecipientMailAddress.Enabled = True
            lblEmailRecipientMailComment.Enabled = True
            chkRequireSsl.Enabled = True
            chkFailSetAlertOnly.Enabled = True
            cmdScheduleSendTestMail.Enabled = True

        Else
            txtEmailSmptServer.Enabled = False
            txtEmailSmtpPort.Enabled = False
            txtEmailUserName.Enabled = False
            txtEmailUserMailAddress.Enabled = False
            txtEmailPwd.Enabled = False
            txtEmailRecipientMailAddress.Enabled = False
            lblEmailSmtpServer.Enabled = False
            lblEmailSmtpPort.Enabled = False
            lblEmailUserName.Enabled = False
            lblEmailUserMailAddress.Enabled = False
            lblEmailPwd.Enabled = False
            lblEmailRecipientMailAddress.Enabled = False
            lblEmailRecipientMailComment.Enabled = False
            chkRequireSsl.Enabled = False
            chkFailSetAlertOnly.Enabled = False
            cmdScheduleSendTestMail.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' The change is written to the config file at once, without waiting for SaveScheduleSettings.
    ''' A failed write shows an error naming the config file.
    ''' </summary>
    Private Sub chkMonitorHsDetection_CheckedChanged(sender As Object, e As EventArgs) Handles chkMonitorHsDetection.CheckedChanged

        Dim bResult As Boolean
        If chkMonitorHsDetection.Checked = True Then
            bResult = SaveFileSetting(g_szShpToolFilePath, "HsSynchronizationEnable", "1")
        Else
            bResult = SaveFileSetting(g_szShpToolFilePath, "HsSynchronizationEnable", "0")
        End If

        If bResult = False Then
            MsgBox("Error: Config 'SHPTool.txt' file error!", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If


    End Sub

    ''' <summary>
    ''' Saves the need flag, updates the global and enables or disables the path box, load button
    ''' and MAC checkbox. The path text is saved on both branches.
    ''' </summary>
    Private Sub chkScanMasterConfigFileNeed_CheckedChanged(sender As Object, e As EventArgs) Handles chkScanMasterConfigFileNeed.CheckedChanged

        Dim bResult As Boolean

        If chkScanMasterConfigFileNeed.Checked = True Then
            bResult = SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFileNeed", "1")
            g_bScanMasterConfigFileNeed = True
            txtScanMasterConfigFilePath.Enabled = True
            txtScanMasterConfigFilePath.ReadOnly = False
            cmdScanMasterConfigFileLoad.Enabled = True
            chkMonitorByMac.Enabled = True
        Else
            bResult = SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFileNeed", "0")
            g_bScanMasterConfigFileNeed = False
            txtScanMasterConfigFilePath.Enabled = False
            txtScanMasterConfigFilePath.ReadOnly = True
            cmdScanMasterConfigFileLoad.Enabled = False
            chkMonitorByMac.Enabled = False
        End If

        SaveFileSetting(g_szShpToolFilePath, "ScheduleMasterConfigFilePath", txtScanMasterConfigFilePath.Text)

        ' bResult reflects only the write of the need flag. The result of the path write is not
        ' checked.
        If bResult = False Then
            MsgBox("Error: Config 'SHPTool.txt' file error!", MsgBoxStyle.Exclamation, g_szMsgBoxTitle)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the checked handler's control states without writing to the file. When the checkbox
    ''' is disabled, the dependent controls are disabled too.
    ''' </summary>
    Private Sub chkScanMasterConfigFileNeed_EnabledChanged(sender As Object, e As EventArgs) Handles chkScanMasterConfigFileNeed.EnabledChanged

        ' Check ScanMasterConfigFileNedd checkBox's status then chang the status of other controls.
        If chkScanMasterConfigFileNeed.Enabled = True Then
            If chkScanMasterConfigFileNeed.Checked = True Then
                txtScanMasterConfigFilePath.Enabled = True
                txtScanMasterConfigFilePath.ReadOnly = False
                cmdScanMasterConfigFileLoad.Enabled = True
                chkMonitorByMac.Enabled = True
            Else
                txtScanMasterConfigFilePath.Enabled = False
                txtScanMasterConfigFilePath.ReadOnly = True
                cmdScanMasterConfigFileLoad.Enabled = False
                chkMonitorByMac.Enabled = False
            End If
        Else
            txtScanMasterConfigFilePath.Enabled = False
            txtScanMasterConfigFilePath.ReadOnly = True
            cmdScanMasterConfigFileLoad.Enabled = False
            chkMonitorByMac.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Encodes the text's ASCII bytes as Base64 and then writes each Base64 character as hex. For
    ''' example, "ab" becomes "YWI=" and then "5957493D". Every Base64 character is at least 0x10,
    ''' so Hex always gives two digits per character.
    ''' </summary>
    Private Function TextToBase64HexString(ByVal szString As String) As String

        ' Convert normal txt to base64 and then make it hex format for being saved as string.
        Dim TheFinalHexString As String = ""

        Dim MyString As String = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(szString))

        Dim ByteData() As Byte = System.Text.Encoding.ASCII.GetBytes(MyString)

        For i As Integer = 0 To ByteData.Length - 1
            TheFinalHexString += Hex(ByteData(i)).ToString()
        Next

        Return TheFinalHexString
    End Function

    ''' <summary>
    ''' Reverses TextToBase64HexString. It reads the input two hex digits at a time, rebuilds the
    ''' Base64 text and decodes it to ASCII. The input is expected to have an even length.
    ''' </summary>
    Private Function Base64HexStringToText(ByVal szString As String) As String

        ' Convert Hex txt to base64 to normal txt.
        Dim OriginalHexString As String = ""

        Dim i As Integer

        Dim IntLength As Integer = szString.Length
        Dim ByteHexData(IntLength / 2 - 1) As String
        For i = 0 To IntLength / 2 - 1
            ' The "&h" prefix lets Chr's implicit string-to-Integer conversion read each pair as a
            ' hex number.
            ByteHexData(i) = "&h" + szString.Substring(i * 2, 2)
        Next

        For i = 0 To ByteHexData.Length - 1
            OriginalHexString += Chr(ByteHexData(i)).ToString()
        Next


        Return System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(OriginalHexString))
    End Function

    ''' <summary>
    ''' Shows a message box owned by this form, with the Information icon, and returns the button
    ''' the user clicked.
    ''' </summary>
    Public Function UIThreadMsgBox(szMsg As String, oButtons As MessageBoxButtons, szTitle As String) As DialogResult
        Return MessageBox.Show(Me, szMsg, szTitle, oButtons, MessageBoxIcon.Information)
    End Function

    ''' <summary>
    ''' Shows the tray balloon tip only when the form is minimized. While the window is visible the
    ''' tip is not shown.
    ''' </summary>
    Public Sub UIThreadBalloonTip(iTimeout As Integer, szTitle As String, szText As String, oIcon As ToolTipIcon)

        If Me.WindowState = FormWindowState.Minimized Then
            objNotifyIcon.ShowBalloonTip(iTimeout, szTitle, szText, oIcon)
        Else
            'Do nothing
        End If

    End Sub

    Private Sub cboTextReportContentFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTextReportContentFormat.SelectedIndexChanged

        ' The selected report format index is kept in the global and written to the config file
        ' straight away.
        g_iTextReportContentFormatIndex = cboTextReportContentFormat.SelectedIndex
        SaveFileSetting(g_szShpToolFilePath, "TextReportContentIndex", g_iTextReportContentFormatIndex)

        'Save MMI selected item to tool setting

    End Sub

    ''' <summary>
    ''' The button text doubles as state. "Reboot" starts a reboot of the selected devices, and any
    ''' other text sends a stop request to the reboot already running.
    ''' </summary>
    Private Sub cmdDeviceReboot_Click(sender As Object, e As EventArgs) Handles cmdDeviceReboot.Click

        Dim bNonLSModelIsChecked As Boolean = False
        Dim bModelLSIsChecked As Boolean = False
        Dim listDeviceIp As String()

        If cmdDeviceReboot.Text = "Reboot" Then

            Dim iCheckedDeviceCount As Integer = 0
            ' Counts the selected rows that have an IP address and notes whether they include
            ' LS-series models, non-LS models or both. The count sizes the IP array below.
            For Each row As DataGridViewRow In dgvSipPhone.SelectedRows
                'Check if Ip Address having a Ip format data
                If row.Cells(ESipPhoneStatus.IPAddress).Value.ToString() <> "" Then
                    iCheckedDeviceCount = iCheckedDeviceCount + 1
                    If row.Cells(ESipPhoneStatus.ModelSeries).Value.ToString() = ModelSeries.LS_Series.ToString Then
                        bModelLSIsChecked = True
                    Else
                        bNonLSModelIsChecked = True
                    End If
                End If
            Next

            ' And binds tighter than Or, so the password dialog opens when non-LS devices are
            ' selected with no non-LS admin password, or LS devices are selected with no LS admin
            ' password. Cancelling the dialog ends the whole operation.
            If bNonLSModelIsChecked = True And g_szLoginCtmClSeriesAdminPwd = "" Or bModelLSIsChecked = True And g_szLoginLSSeriesAdminPwd = "" Then

                If g_frmEnterModelsLoginPwd.ShowDialog() <> DialogResult.Cancel Then

                    'enterpasswor clicked 'OK', its also writting password to SIP-hub config file.

                Else
                    Exit Sub
                    'enterpasswor clicked 'Cancel', does nothing.
                End If
            End If

            If iCheckedDeviceCount = 0 Then
                Exit Sub
            Else
                Dim listReturnCode(iCheckedDeviceCount - 1) As String
                Dim iCount As Integer = 0
                g_iToolRunTimeStatus = RunTimeMode.DeviceReboot
                g_bStopRequest = False

                If dgvSipPhone.Rows.Count > 0 Then
                    If dgvSipPhone.SelectedRows.Count > 0 Then

                        ' CheckIPAddressExist confirms that every selected row has an IP. That
                        ' makes iCheckedDeviceCount equal to the number of selected rows, so the
                        ' loop that fills listRow stays inside its bounds.
                        If CheckIPAddressExist() = True Then
                            If MsgBox("Reboot selected device(s)?", vbYesNo, g_szMsgBoxTitle) = vbYes Then

                                'Start work
                                ButtonEnable(False, ECurrentButton.cmdDeviceReboot)
                                Dim listRow As String()
                                ReDim listRow(iCheckedDeviceCount - 1)

                                For Each row As DataGridViewRow In Me.dgvSipPhone.SelectedRows
                                    listRow(iCount) = row.Cells(ESipPhoneStatus.IPAddress).Value
                                    iCount = iCount + 1
                                Next

                                cmdDeviceReboot.Text = "Stop"
                                objStripStatusLabel.Text = "Rebooting device(s)... please wait"
                                ' RebootDevice is called with the collected IPs, while the button
                                ' now reads "Stop", so a second click takes the stop branch.
                                g_oCfgThread.RebootDevice(listRow)

                            End If
                        Else
                            MsgBox("The selected rows contain unreachable devices." & vbNewLine & "Please refresh the table or unselect the unreachable devices to continue.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                            Exit Sub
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
        Else
            'Button text is "Stop", to pure selection of device list.
            cmdDeviceReboot.Text = "Stop Request ..."
            ' The button stays disabled after a stop request, so the request cannot be sent twice.
            ' g_bStopRequest is the flag set here for the running reboot to see.
            cmdDeviceReboot.Enabled = False
            g_bStopRequest = True
            objStripStatusLabel.Text = "Stop request ... please wait"
            ChangeStopRequestState()

        End If

    End Sub

    ''' <summary>
    ''' Returns False as soon as any selected row's IP cell is empty, and True when all of them hold
    ''' a value or no row is selected.
    ''' </summary>
    Private Function CheckIPAddressExist() As Boolean

        For Each row In dgvSipPhone.SelectedRows
            If row.Cells(ESipPhoneStatus.IPAddress).Value = "" Then
                Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' The line-1 extension and SIP status columns can no longer be sorted by clicking their
    ''' headers.
    ''' </summary>
    Private Sub DisableDataGridViewSortMode()

        dgvSipPhone.Columns("colSipLine1Extension").SortMode() = DataGridViewColumnSortMode.NotSortable
        dgvSipPhone.Columns("colSipStatus").SortMode() = DataGridViewColumnSortMode.NotSortable

    End Sub

End Class
