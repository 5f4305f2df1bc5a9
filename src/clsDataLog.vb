' Appends text lines to log files for each device under a dated OperationLog folder, and also
' writes monitoring-report files and a daily system log. Every writer follows the same steps:
' build the path, take a lock, create the folder if it is missing, open a StreamWriter in append
' mode, write, close, and turn any exception into an ErrorCode instead of throwing. OpenLog and
' OpenDiscoveryLog build a session header by calling OperationLog, and HtmlLog when asked, once
' for each line. Each of those calls locks on its own, so another thread's line can land between
' header lines.
Imports System
Imports System.IO

Imports System.Net.NetworkInformation
Imports System.Net
Imports System.Net.Sockets

Public Class clsDataLog

    ''' <summary>
    ''' Used only by WriteSystemLog. Because it is Shared, it orders system-log writes across every
    ''' instance of the class.
    ''' </summary>
    Private Shared ReadOnly m_oWriteSystemLogLock As New Object

#Region "Write Log"

    ''****************************************************************
    '' Purpose  : write log to file 
    ''
    '' Remarks  : none.
    '' 
    Public Function OperationLog(ByVal szIpAddress As String, ByVal szTextLog As String) As ErrorCode
        Dim sFileName As String = ""
        Dim sFullName As String
        Dim sFolderPath As String = ""
        Dim swLogWriter As StreamWriter

        ' The folder is rebuilt from the current date on every call, so a session that runs past
        ' midnight starts writing into the next day's folder. For example, an IP string X gives
        ' <data path>\OperationLog\yyyyMMdd\X.txt.
        sFolderPath = g_szDataPath + "\OperationLog\" + Date.Now.ToString("yyyyMMdd")
        sFileName = szIpAddress + ".txt"
        sFullName = sFolderPath + "\" + sFileName

        '' Enter Critical Section 
        SyncLock (g_oWriteOperationLogLock)
            Try

                ' Dir returns an empty string when the folder is absent. The check and MkDir both
                ' run inside the lock, so two threads cannot race to create the same folder.
                If Dir(sFolderPath, FileAttribute.Directory) = "" Then
                    MkDir(sFolderPath)
                End If

                ' Append mode adds to an existing file and creates a new file on the first write
                ' of the day.
                swLogWriter = New StreamWriter(sFullName, True)
                ' Only the time is stamped on each line, because the date is already in the folder
                ' name.
                swLogWriter.WriteLine(Format(Now, "HH:mm:ss") + "  " + szTextLog)
                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                ' The exception is dropped and only this code reports the failure, so a caller
                ' that ignores the result loses the line silently.
                Return ErrorCode.HistoryLogError
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same steps as OperationLog, but writes to X.html.txt next to the plain log. It uses the same
    ''' lock, so writes to both files for a device are serialized together.
    ''' </summary>
    Public Function HtmlLog(ByVal szIpAddress As String, ByVal szTextLog As String) As ErrorCode
        Dim sFileName As String = ""
        Dim sFullName As String
        Dim sFolderPath As String = ""
        Dim swLogWriter As StreamWriter

        sFolderPath = g_szDataPath + "\OperationLog\" + Now.ToString("yyyyMMdd")
        sFileName = szIpAddress + ".html.txt"
        sFullName = sFolderPath + "\" + sFileName

        '' Enter Critical Section 
        SyncLock (g_oWriteOperationLogLock)
            Try

                If Dir(sFolderPath, FileAttribute.Directory) = "" Then
                    MkDir(sFolderPath)
                End If

                swLogWriter = New StreamWriter(sFullName, True)
                swLogWriter.WriteLine(Format(Now, "HH:mm:ss") + "  " + szTextLog)
                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                Return ErrorCode.HistoryLogError
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Writes into the same X.txt file as OperationLog, but with no time prefix. This suits
    ''' continuation lines or separators.
    ''' </summary>
    Public Function LogLineFeed(ByVal szIpAddress As String, ByVal szTextLog As String) As ErrorCode
        Dim sFileName As String = ""
        Dim sFullName As String
        Dim sFolderPath As String = ""
        Dim swLogWriter As StreamWriter

        sFolderPath = g_szDataPath + "\OperationLog\" + Date.Now.ToString("yyyyMMdd")
        sFileName = szIpAddress + ".txt"
        sFullName = sFolderPath + "\" + sFileName

        '' Enter Critical Section 
        SyncLock (g_oWriteOperationLogLock)
            Try

                If Dir(sFolderPath, FileAttribute.Directory) = "" Then
                    MkDir(sFolderPath)
                End If

                swLogWriter = New StreamWriter(sFullName, True)
                swLogWriter.WriteLine(szTextLog)
                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                Return ErrorCode.HistoryLogError
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' The untimed counterpart of HtmlLog, writing into the X.html.txt file.
    ''' </summary>
    Public Function HtmlLogLineFeed(ByVal szIpAddress As String, ByVal szTextLog As String) As ErrorCode
        Dim sFileName As String = ""
        Dim sFullName As String
        Dim sFolderPath As String = ""
        Dim swLogWriter As StreamWriter

        sFolderPath = g_szDataPath + "\OperationLog\" + Date.Now.ToString("yyyyMMdd")
        sFileName = szIpAddress + ".html.txt"
        sFullName = sFolderPath + "\" + sFileName

        '' Enter Critical Section 
        SyncLock (g_oWriteOperationLogLock)
            Try

                If Dir(sFolderPath, FileAttribute.Directory) = "" Then
                    MkDir(sFolderPath)
                End If

                swLogWriter = New StreamWriter(sFullName, True)
                swLogWriter.WriteLine(szTextLog)
                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                Return ErrorCode.HistoryLogError
            End Try
        End SyncLock
    End Function

    Public Function OpenLog(ByVal szIpAddress As String, ByVal szMac As String, ByVal szLine1Extension As String, ByVal szLine2Extension As String, ByVal szState As String, ByVal szStation As String, Optional ByVal bNeedHtmlLog As Boolean = False) As ErrorCode
        ' The time is taken once, so every header line shows the same start time. The oCIintl
        ' culture decides how the month abbreviation from MMM is spelled.
        Dim sTime As String = Now.ToString("dd/MMM/yyyy HH:mm:ss", oCIintl)

        OperationLog(szIpAddress, "========================================================")
        OperationLog(szIpAddress, "Station: " + szStation)
        ' The version is read from the file of the executing assembly on every call. It is looked
        ' up again for the HTML copy.
        OperationLog(szIpAddress, "Tool Version: " + System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion)
        OperationLog(szIpAddress, "IP Address: " + szIpAddress)
        OperationLog(szIpAddress, "MAC: " + szMac)
        OperationLog(szIpAddress, "Line1 Extension: " + szLine1Extension)
        OperationLog(szIpAddress, "Line2 Extension: " + szLine2Extension)
        OperationLog(szIpAddress, "Device State: " + szState)
        OperationLog(szIpAddress, "Start Time: " + sTime)


        ' The HTML copy repeats the same header lines word for word, but only when the caller asks
        ' for it.
        If bNeedHtmlLog = True Then
            HtmlLog(szIpAddress, "========================================================")
            HtmlLog(szIpAddress, "Station: " + szStation)
            HtmlLog(szIpAddress, "Tool Version: " + System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion)
            HtmlLog(szIpAddress, "IP Address: " + szIpAddress)
            HtmlLog(szIpAddress, "MAC: " + szMac)
            HtmlLog(szIpAddress, "Line1 Extension: " + szLine1Extension)
            HtmlLog(szIpAddress, "Line2 Extension: " + szLine2Extension)
            HtmlLog(szIpAddress, "Device State: " + szState)
            HtmlLog(szIpAddress, "Start Time: " + sTime)
        End If

        ' This is an exact string match on the station name. Only that station gets the list of PC
        ' addresses.
        If szStation = "Firmware upload" Then
            Dim oIPs() As IPAddress

            ' Passing an empty host name to GetHostAddresses returns the addresses of the local
            ' machine. These are written only to the plain log, not the HTML log.
            oIPs = Dns.GetHostAddresses("")

            If oIPs.Length > 0 Then
                For Each oIP As IPAddress In oIPs
                    OperationLog(szIpAddress, "PC network interface: " + oIP.ToString)
                Next
            End If
        End If
    End Function

    Public Function OpenDiscoveryLog(ByVal szIpAddress As String, ByVal szStation As String, Optional ByVal bNeedHtmlLog As Boolean = False) As ErrorCode
        ' The header is shorter than in OpenLog: there is no MAC, no extension and no device
        ' state, just station, version, IP and start time.
        Dim sTime As String = Now.ToString("dd/MMM/yyyy HH:mm:ss", oCIintl)

        OperationLog(szIpAddress, "========================================================")
        OperationLog(szIpAddress, "Station: " + szStation)
        OperationLog(szIpAddress, "Tool Version: " + System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion)
        OperationLog(szIpAddress, "IP Address: " + szIpAddress)
        OperationLog(szIpAddress, "Start Time: " + sTime)


        If bNeedHtmlLog = True Then
            HtmlLog(szIpAddress, "========================================================")
            HtmlLog(szIpAddress, "Station: " + szStation)
            HtmlLog(szIpAddress, "Tool Version: " + System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion)
            HtmlLog(szIpAddress, "IP Address: " + szIpAddress)
            HtmlLog(szIpAddress, "Start Time: " + sTime)
        End If

    End Function

    ''****************************************************************
    '' Purpose  : write log to file 
    ''
    '' Remarks  : none.
    '' 

    Public Function WriteMonitorReport(ByVal szFileName As String, ByVal szTextLog As String) As ErrorCode
        ' The caller picks the file name, and the file sits directly in Monitoring_Report with no
        ' date folder and no timestamp. A file therefore keeps growing across days until the
        ' caller changes szFileName.
        Dim sMonitorReportPath As String = ""
        Dim sFullName As String
        Dim swLogWriter As StreamWriter

        sMonitorReportPath = g_szDataPath + "\Monitoring_Report"
        sFullName = sMonitorReportPath + "\" + szFileName

        '' Enter Critical Section 
        SyncLock (g_oWriteMonitorReportLock)
            Try

                If Dir(sMonitorReportPath, FileAttribute.Directory) = "" Then
                    MkDir(sMonitorReportPath)
                End If

                swLogWriter = New StreamWriter(sFullName, True)
                swLogWriter.WriteLine(szTextLog)
                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                ' The error code is different from the one the operation-log writers return, so
                ' callers can tell which kind of write failed.
                Return ErrorCode.MonitorReportLogError
            End Try
        End SyncLock
    End Function

    Public Function WriteSystemLog(ByVal szLogName As String, ByVal szTextLog As String) As ErrorCode
        Dim sFullName As String
        Dim swLogWriter As StreamWriter

        ' One file per day in the system log folder. This one uses its own lock, separate from
        ' the other writers.
        sFullName = g_szSystemLogFolderPath + "\" + Now.ToString("yyyyMMdd") + ".txt"
        SyncLock (m_oWriteSystemLogLock)
            Try
                If Dir(g_szSystemLogFolderPath, FileAttribute.Directory) = "" Then
                    MkDir(g_szSystemLogFolderPath)
                End If

                swLogWriter = New StreamWriter(sFullName, True)
                ' Each entry is a block of name, time, a Details heading and the text, followed by
                ' two blank lines that separate it from the next entry. If szLogName is Nothing,
                ' calling ToString throws, and the catch turns that into SystemLogError.
                swLogWriter.WriteLine("Log Name: " + szLogName.ToString)
                swLogWriter.WriteLine("Log Time: " + Format(Now, "HH:mm:ss"))
                swLogWriter.WriteLine("Details:")
                swLogWriter.WriteLine(szTextLog)
                swLogWriter.WriteLine("")
                swLogWriter.WriteLine("")

                swLogWriter.Close()

                Return ErrorCode.Ok
            Catch oException As Exception
                ' A failure anywhere after the file opens can leave a partial block in the day's
                ' file before this code is returned.
                Return ErrorCode.SystemLogError
            End Try
        End SyncLock
    End Function

#End Region

End Class
