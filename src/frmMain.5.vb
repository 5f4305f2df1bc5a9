Option Strict Off
Option Explicit On

Imports System
Imports System.IO.Ports
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports SpreadsheetLight
Imports System.Web
Imports System.Web.UI

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the tool settings file and applies thread limits, timeouts, login, download and scan
    ''' modes, column visibility and user level. Then it sets the main screen controls to their
    ''' starting state. The status becomes TOOL_INIT only at the end.
    ''' </summary>
    Private Sub FormInit()

        ' Despite the g_ prefix these are locals of this method holding raw text from the file.
        ' The parsed results go to the g_i, g_b and g_e fields, and these locals are gone when the
        ' method returns.
        Dim g_szUserLevel As String
        Dim g_szConcurrentThread As String
        Dim g_szConcurrentThreadForUpload As String
        Dim g_szHttpWebRequestDownloadMode As String
        Dim g_szEnableFirmware3600TftpMode As String
        Dim g_szIsWebLogin As String
        Dim g_szCompareDownloadImageMode As String
        Dim g_szPingMillisecondsTimeout As String
        Dim g_szTelnetLoginMillisecondsTimeout As String
        Dim g_szWebPageLoginMillisecondsTimeout As String
        Dim g_szWebRequestMillisecondsTimeout As String
        Dim g_szWebFileUploadMillisecondsTimeout As String
        Dim g_szWebRequestReTry As String
        Dim g_szConfigSingleParamMode As String
        Dim g_WebScanDeviceApproach As String
        Dim szModelsForAdminLogin As String
        Dim g_szRebootBeforeUpload As String
        Dim g_szGridShowRoomNumber As String
        Dim g_szGridShowLine1Ext As String
        Dim g_szGridShowLine2Ext As String
        Dim g_szGridShowMacAddress As String
        Dim g_szGridShowIPAddress As String
        Dim g_szGridShowStatus As String
        Dim g_szGridShowBsFirmware As String
        Dim g_szGridShowModel As String
        Dim g_szGridShowSerialNumber As String
        Dim g_szGridShowConfig As String
        Dim g_szGridShowFrequencyBand As String
        Dim g_szGridShowHs1Firmware As String
        Dim g_szGridShowHs2Firmware As String
        Dim g_szGridShowHs3Firmware As String
        Dim g_szGridShowHs4Firmware As String
        Dim g_szGridShowSyslog As String
        Dim g_szGridShowOperationHistory As String
        Dim g_szGridShowTimestamp As String
        Dim g_szGridShowSeries As String
        Dim g_szGridShowHttps As String
        Dim g_szGridShowHs1Android As String
        Dim g_szGridShowHs2Android As String
        Dim g_szGridShowHs3Android As String
        Dim g_szGridShowHs4Android As String
        Dim g_szGridShowRemoteMOH As String

        ' Key order here must match the value indexes read at 121-162. Index 0 is the key
        ' "DebugMode", yet its value decides the user level. Adding a key means raising the upper
        ' bound and adding a matching value line at the same index.
        Dim g_cszShpToolIniFileReadParams(0 To 41) As String
        ' Starts as Nothing and is indexed only when the read returns 0. The read must then supply
        ' at least 42 entries, or the indexing at 121-162 throws IndexOutOfRangeException.
        Dim g_cszShpToolIniFileReadValues() As String = Nothing
        Dim g_lINiFileParamsCount As Long

        g_cszShpToolIniFileReadParams(0) = "DebugMode"
        g_cszShpToolIniFileReadParams(1) = "ConcurrentThread"
        g_cszShpToolIniFileReadParams(2) = "FirmwareAutoMode"
        g_cszShpToolIniFileReadParams(3) = "EnableFirmware3600TftpMode"
        g_cszShpToolIniFileReadParams(4) = "LoginDeviceMethod"
        g_cszShpToolIniFileReadParams(5) = "CompareDownloadImageMode"
        g_cszShpToolIniFileReadParams(6) = "PingMillisecondsTimeout"
        g_cszShpToolIniFileReadParams(7) = "TelnetLoginMillisecondsTimeout"
        g_cszShpToolIniFileReadParams(8) = "WebPageLoginMillisecondsTimeout"
        g_cszShpToolIniFileReadParams(9) = "WebRequestMillisecondsTimeout"
        g_cszShpToolIniFileReadParams(10) = "WebFileUploadMillisecondsTimeout"
        g_cszShpToolIniFileReadParams(11) = "WebRequestReTry"
        g_cszShpToolIniFileReadParams(12) = "ConfigSingleParamMode"
        g_cszShpToolIniFileReadParams(13) = "ConcurrentThreadForUpload"
        g_cszShpToolIniFileReadParams(14) = "WebScanDeviceApproach"
        g_cszShpToolIniFileReadParams(15) = "ModelsForAdminLogin"
        g_cszShpToolIniFileReadParams(16) = "RebootBeforeUpload"
        g_cszShpToolIniFileReadParams(17) = "GridShowRoomNumber"
        g_cszShpToolIniFileReadParams(18) = "GridShowLine1Ext"
        g_cszShpToolIniFileReadParams(19) = "GridShowLine2Ext"
        g_cszShpToolIniFileReadParams(20) = "GridShowMacAddress"
        g_cszShpToolIniFileReadParams(21) = "GridShowIPAddress"
        g_cszShpToolIniFileReadParams(22) = "GridShowStatus"
        g_cszShpToolIniFileReadParams(23) = "GridShowBsFirmware"
        g_cszShpToolIniFileReadParams(24) = "GridShowModel"
        g_cszShpToolIniFileReadParams(25) = "GridShowSerialNumber"
        g_cszShpToolIniFileReadParams(26) = "GridShowConfig"
        g_cszShpToolIniFileReadParams(27) = "GridShowFrequencyBand"
        g_cszShpToolIniFileReadParams(28) = "GridShowHs1Firmware"
        g_cszShpToolIniFileReadParams(29) = "GridShowHs2Firmware"
        g_cszShpToolIniFileReadParams(30) = "GridShowHs3Firmware"
        g_cszShpToolIniFileReadParams(31) = "GridShowHs4Firmware"
        g_cszShpToolIniFileReadParams(32) = "GridShowSyslog"
        g_cszShpToolIniFileReadParams(33) = "GridShowOperationHistory"
        g_cszShpToolIniFileReadParams(34) = "GridShowTimestamp"
        g_cszShpToolIniFileReadParams(35) = "GridShowSeries"
        g_cszShpToolIniFileReadParams(36) = "GridShowHttps"
        g_cszShpToolIniFileReadParams(37) = "GridShowHs1Android"
        g_cszShpToolIniFileReadParams(38) = "GridShowHs2Android"
        g_cszShpToolIniFileReadParams(39) = "GridShowHs3Android"
        g_cszShpToolIniFileReadParams(40) = "GridShowHs4Android"
        g_cszShpToolIniFileReadParams(41) = "GridShowRemoteMoh"

        ' Runs before the read, so the read below sees the file as this call leaves it.
        UpdateSHPToolIniFileParamsIfMissing()

        ' A nonzero return sends the form into user mode with fixed flags only. Thread counts,
        ' timeouts, retry count, admin-login models and column visibility are not assigned on this
        ' path. They keep their prior values, and columns keep their designer visibility.
        If ReadSHPToolIniFile(g_szShpToolFilePath, g_cszShpToolIniFileReadParams, g_cszShpToolIniFileReadValues) <> 0 Then
            UserModeInterface()
            g_iDebugMode = 0
            ' This is True on this path. In the success branch any value other than exactly "1"
            ' gives False.
            g_bHttpWebRequestDownloadMode = True
            g_bEnableFirmware3600TftpMode = False
            g_bIsWebLogin = False
        Else
            g_szUserLevel = g_cszShpToolIniFileReadValues(0)
            g_szConcurrentThread = g_cszShpToolIniFileReadValues(1)
            g_szHttpWebRequestDownloadMode = g_cszShpToolIniFileReadValues(2)
            g_szEnableFirmware3600TftpMode = g_cszShpToolIniFileReadValues(3)
            g_szIsWebLogin = g_cszShpToolIniFileReadValues(4)
            g_szCompareDownloadImageMode = g_cszShpToolIniFileReadValues(5)
            g_szPingMillisecondsTimeout = g_cszShpToolIniFileReadValues(6)
            g_szTelnetLoginMillisecondsTimeout = g_cszShpToolIniFileReadValues(7)
            g_szWebPageLoginMillisecondsTimeout = g_cszShpToolIniFileReadValues(8)
            g_szWebRequestMillisecondsTimeout = g_cszShpToolIniFileReadValues(9)
            g_szWebFileUploadMillisecondsTimeout = g_cszShpToolIniFileReadValues(10)
            g_szWebRequestReTry = g_cszShpToolIniFileReadValues(11)
            g_szConfigSingleParamMode = g_cszShpToolIniFileReadValues(12)
            g_szConcurrentThreadForUpload = g_cszShpToolIniFileReadValues(13)
            g_WebScanDeviceApproach = g_cszShpToolIniFileReadValues(14)
            szModelsForAdminLogin = g_cszShpToolIniFileReadValues(15)
            g_szRebootBeforeUpload = g_cszShpToolIniFileReadValues(16)
            g_szGridShowRoomNumber = g_cszShpToolIniFileReadValues(17)
            g_szGridShowLine1Ext = g_cszShpToolIniFileReadValues(18)
            g_szGridShowLine2Ext = g_cszShpToolIniFileReadValues(19)
            g_szGridShowMacAddress = g_cszShpToolIniFileReadValues(20)
            g_szGridShowIPAddress = g_cszShpToolIniFileReadValues(21)
            g_szGridShowStatus = g_cszShpToolIniFileReadValues(22)
            g_szGridShowBsFirmware = g_cszShpToolIniFileReadValues(23)
            g_szGridShowModel = g_cszShpToolIniFileReadValues(24)
            g_szGridShowSerialNumber = g_cszShpToolIniFileReadValues(25)
            g_szGridShowConfig = g_cszShpToolIniFileReadValues(26)
            g_szGridShowFrequencyBand = g_cszShpToolIniFileReadValues(27)
            g_szGridShowHs1Firmware = g_cszShpToolIniFileReadValues(28)
            g_szGridShowHs2Firmware = g_cszShpToolIniFileReadValues(29)
            g_szGridShowHs3Firmware = g_cszShpToolIniFileReadValues(30)
            g_szGridShowHs4Firmware = g_cszShpToolIniFileReadValues(31)
            g_szGridShowSyslog = g_cszShpToolIniFileReadValues(32)
            g_szGridShowOperationHistory = g_cszShpToolIniFileReadValues(33)
            g_szGridShowTimestamp = g_cszShpToolIniFileReadValues(34)
            g_szGridShowSeries = g_cszShpToolIniFileReadValues(35)
            g_szGridShowHttps = g_cszShpToolIniFileReadValues(36)
            g_szGridShowHs1Android = g_cszShpToolIniFileReadValues(37)
            g_szGridShowHs2Android = g_cszShpToolIniFileReadValues(38)
            g_szGridShowHs3Android = g_cszShpToolIniFileReadValues(39)
            g_szGridShowHs4Android = g_cszShpToolIniFileReadValues(40)
            g_szGridShowRemoteMOH = g_cszShpToolIniFileReadValues(41)

            ' Only spaces are stripped, so " 2 0" becomes 20. Non-numeric text throws
            ' FormatException, and values beyond Int32 throw OverflowException. Both fall back to
            ' 20, the same as an empty value. No range check follows, so 0 or a negative count is
            ' kept as written.
            If g_szConcurrentThread <> "" Then
                Try
                    g_szConcurrentThread = g_szConcurrentThread.Replace(" ", "")
                    g_iConcurrentThread = Convert.ToInt32(g_szConcurrentThread)
                Catch ex As Exception
                    g_iConcurrentThread = 20
                End Try
            Else
                g_iConcurrentThread = 20
            End If

            ' Same parsing as the general thread count, with a fallback of 8 for empty,
            ' non-numeric or overflowing text.
            If g_szConcurrentThreadForUpload <> "" Then
                Try
                    g_szConcurrentThreadForUpload = g_szConcurrentThreadForUpload.Replace(" ", "")
                    g_iConcurrentThreadForUpload = Convert.ToInt32(g_szConcurrentThreadForUpload)
                Catch ex As Exception
                    g_iConcurrentThreadForUpload = 8
                End Try
            Else
                g_iConcurrentThreadForUpload = 8
            End If

            ' The flags in this branch are True only for the exact text "1". Nothing is trimmed,
            ' so " 1", "true" or "yes" all give False.
            If g_szHttpWebRequestDownloadMode = "1" Then
                g_bHttpWebRequestDownloadMode = True
            Else
                g_bHttpWebRequestDownloadMode = False
            End If

            If g_szEnableFirmware3600TftpMode = "1" Then
                g_bEnableFirmware3600TftpMode = True
            Else
                g_bEnableFirmware3600TftpMode = False
            End If

            If g_szIsWebLogin = "1" Then
                g_bIsWebLogin = True
            Else
                g_bIsWebLogin = False
            End If

            If g_szCompareDownloadImageMode = "1" Then
                g_bCompareDownloadImageMode = True
            Else
                g_bCompareDownloadImageMode = False
            End If

            ' All timeouts are in milliseconds. The ping fallback of 5000 is 5 s. Spaces are
            ' stripped and bad or overflowing text falls back as for the thread counts.
            If g_szPingMillisecondsTimeout <> "" Then
                Try
                    g_szPingMillisecondsTimeout = g_szPingMillisecondsTimeout.Replace(" ", "")
                    g_iPingMillisecondsTimeout = Convert.ToInt32(g_szPingMillisecondsTimeout)
                Catch ex As Exception
                    g_iPingMillisecondsTimeout = 5000
                End Try
            Else
                g_iPingMillisecondsTimeout = 5000
            End If

            ' The fallback of 8000 ms is 8 s.
            If g_szTelnetLoginMillisecondsTimeout <> "" Then
                Try
                    g_szTelnetLoginMillisecondsTimeout = g_szTelnetLoginMillisecondsTimeout.Replace(" ", "")
                    g_iTelnetLoginMillisecondsTimeout = Convert.ToInt32(g_szTelnetLoginMillisecondsTimeout)
                Catch ex As Exception
                    g_iTelnetLoginMillisecondsTimeout = 8000
                End Try
            Else
                g_iTelnetLoginMillisecondsTimeout = 8000
            End If

            ' The fallback of 100000 ms is 100 s. The general web request timeout below uses the
            ' same figure.
            If g_szWebPageLoginMillisecondsTimeout <> "" Then
                Try
                    g_szWebPageLoginMillisecondsTimeout = g_szWebPageLoginMillisecondsTimeout.Replace(" ", "")
                    g_iWebPageLoginMillisecondsTimeout = Convert.ToInt32(g_szWebPageLoginMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebPageLoginMillisecondsTimeout = 100000
                End Try
            Else
                g_iWebPageLoginMillisecondsTimeout = 100000
            End If

            If g_szWebRequestMillisecondsTimeout <> "" Then
                Try
                    g_szWebRequestMillisecondsTimeout = g_szWebRequestMillisecondsTimeout.Replace(" ", "")
                    g_iWebRequestMillisecondsTimeout = Convert.ToInt32(g_szWebRequestMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebRequestMillisecondsTimeout = 100000
                End Try
            Else
                g_iWebRequestMillisecondsTimeout = 100000
            End If

            ' The fallback of 900000 ms is 15 minutes. That is nine times the web request timeout,
            ' so an upload may run far longer than an ordinary request.
            If g_szWebFileUploadMillisecondsTimeout <> "" Then
                Try
                    g_szWebFileUploadMillisecondsTimeout = g_szWebFileUploadMillisecondsTimeout.Replace(" ", "")
                    g_iWebFileUploadMillisecondsTimeout = Convert.ToInt32(g_szWebFileUploadMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebFileUploadMillisecondsTimeout = 900000
                End Try
            Else
                g_iWebFileUploadMillisecondsTimeout = 900000
            End If

            ' IsNumeric accepts text such as "1.5" or "1e3", but Convert.ToInt16 throws on those.
            ' They land in the catch and fall back to Gen2Gen1, as does "40000", which overflows
            ' Int16. An in-range number is stored in the enum even if it matches no defined
            ' member.
            If g_WebScanDeviceApproach <> "" And IsNumeric(g_WebScanDeviceApproach) Then
                Try
                    g_eWebScanDeviceApproach = Convert.ToInt16(g_WebScanDeviceApproach)
                Catch ex As Exception
                    g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
                End Try
            Else
                g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
            End If

            ' When the value is empty, g_szModelsForAdminLogin is not assigned and keeps whatever
            ' it held before. Trim removes whitespace only at the ends, not around separators
            ' inside the list.
            If szModelsForAdminLogin <> "" Then
                Try
                    g_szModelsForAdminLogin = szModelsForAdminLogin.Trim
                Catch ex As Exception
                    g_szModelsForAdminLogin = ""
                End Try
            End If

            ' Here the text is trimmed, so " 1 " gives True. An empty value also gives True. Any
            ' other nonempty text, including "0", "yes" or "true", gives False.
            If g_szRebootBeforeUpload <> "" Then
                Try
                    g_bRebootBeforeUpload = IIf(g_szRebootBeforeUpload.Trim = "1", True, False)
                Catch ex As Exception
                    g_bRebootBeforeUpload = True
                End Try
            Else
                g_bRebootBeforeUpload = True
            End If

            ' Each grid flag reuses its String variable to hold the Boolean result of IIf. Under
            ' Option Strict Off this stores "True" or "False". Only a value that trims to "0"
            ' hides the column. Empty, "1", "yes" or any other text shows it.
            If g_szGridShowRoomNumber <> "" Then
                Try
                    g_szGridShowRoomNumber = IIf(g_szGridShowRoomNumber.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowRoomNumber = True
                End Try
            Else
                g_szGridShowRoomNumber = True
            End If

            ' The variable now holds "True" or "False" and is converted back to Boolean here. Any
            ' edit to the parse step above must keep it one of those two strings, or this
            ' conversion throws.
            If g_szGridShowRoomNumber Then
                colSipRoomNum.Visible = True
            Else
                colSipRoomNum.Visible = False
            End If

            If g_szGridShowLine1Ext <> "" Then
                Try
                    g_szGridShowLine1Ext = IIf(g_szGridShowLine1Ext.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowLine1Ext = True
                End Try
            Else
                g_szGridShowLine1Ext = True
            End If

            If g_szGridShowLine1Ext Then
                colSipLine1Extension.Visible = True
            Else
                colSipLine1Extension.Visible = False
            End If

            If g_szGridShowLine2Ext <> "" Then
                Try
                    g_szGridShowLine2Ext = IIf(g_szGridShowLine2Ext.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowLine2Ext = True
                End Try
            Else
                g_szGridShowLine2Ext = True
            End If

            If g_szGridShowLine2Ext Then
                colSipLine2Extension.Visible = True
            Else
                colSipLine2Extension.Visible = False
            End If

            If g_szGridShowMacAddress <> "" Then
                Try
                    g_szGridShowMacAddress = IIf(g_szGridShowMacAddress.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowMacAddress = True
                End Try
            Else
                g_szGridShowMacAddress = True
            End If

            If g_szGridShowMacAddress Then
                colSipMac.Visible = True
            Else
                colSipMac.Visible = False
            End If

            If g_szGridShowIPAddress <> "" Then
                Try
                    g_szGridShowIPAddress = IIf(g_szGridShowIPAddress.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowIPAddress = True
                End Try
            Else
                g_szGridShowIPAddress = True
            End If

            If g_szGridShowIPAddress Then
                colSipIP.Visible = True
            Else
                colSipIP.Visible = False
            End If

            If g_szGridShowStatus <> "" Then
                Try
                    g_szGridShowStatus = IIf(g_szGridShowStatus.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowStatus = True
                End Try
            Else
                g_szGridShowStatus = True
            End If

            If g_szGridShowStatus Then
                colSipStatus.Visible = True
            Else
                colSipStatus.Visible = False
            End If

            If g_szGridShowBsFirmware <> "" Then
                Try
                    g_szGridShowBsFirmware = IIf(g_szGridShowBsFirmware.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowBsFirmware = True
                End Try
            Else
                g_szGridShowBsFirmware = True
            End If

            If g_szGridShowBsFirmware Then
                colFirmwareVersion.Visible = True
            Else
                colFirmwareVersion.Visible = False
            End If

            If g_szGridShowModel <> "" Then
                Try
                    g_szGridShowModel = IIf(g_szGridShowModel.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowModel = True
                End Try
            Else
                g_szGridShowModel = True
            End If

            If g_szGridShowModel Then
                colModelNumber.Visible = True
            Else
                colModelNumber.Visible = False
            End If

            If g_szGridShowSerialNumber <> "" Then
                Try
                    g_szGridShowSerialNumber = IIf(g_szGridShowSerialNumber.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowSerialNumber = True
                End Try
            Else
                g_szGridShowSerialNumber = True
            End If

            If g_szGridShowSerialNumber Then
                colSnNumber.Visible = True
            Else
                colSnNumber.Visible = False
            End If

            If g_szGridShowFrequencyBand <> "" Then
                Try
                    g_szGridShowFrequencyBand = IIf(g_szGridShowFrequencyBand.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowFrequencyBand = True
                End Try
            Else
                g_szGridShowFrequencyBand = True
            End If

            If g_szGridShowFrequencyBand Then
                colFrequencyBand.Visible = True
            Else
                colFrequencyBand.Visible = False
            End If

            If g_szGridShowConfig <> "" Then
                Try
                    g_szGridShowConfig = IIf(g_szGridShowConfig.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowConfig = True
                End Try
            Else
                g_szGridShowConfig = True
            End If

            If g_szGridShowConfig Then
                colSipConfigVer.Visible = True
            Else
                colSipConfigVer.Visible = False
            End If

            If g_szGridShowHs1Firmware <> "" Then
                Try
                    g_szGridShowHs1Firmware = IIf(g_szGridShowHs1Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs1Firmware = True
                End Try
            Else
                g_szGridShowHs1Firmware = True
            End If

            If g_szGridShowHs1Firmware Then
                colHs1Firmware.Visible = True
            Else
                colHs1Firmware.Visible = False
            End If

            If g_szGridShowHs2Firmware <> "" Then
                Try
                    g_szGridShowHs2Firmware = IIf(g_szGridShowHs2Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs2Firmware = True
                End Try
            Else
                g_szGridShowHs2Firmware = True
            End If

            If g_szGridShowHs2Firmware Then
                colHs2Firmware.Visible = True
            Else
                colHs2Firmware.Visible = False
            End If

            If g_szGridShowHs3Firmware <> "" Then
                Try
                    g_szGridShowHs3Firmware = IIf(g_szGridShowHs3Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs3Firmware = True
                End Try
            Else
                g_szGridShowHs3Firmware = True
            End If

            If g_szGridShowHs3Firmware Then
                colHs3Firmware.Visible = True
            Else
                colHs3Firmware.Visible = False
            End If

            If g_szGridShowHs4Firmware <> "" Then
                Try
                    g_szGridShowHs4Firmware = IIf(g_szGridShowHs4Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs4Firmware = True
                End Try
            Else
                g_szGridShowHs4Firmware = True
            End If

            If g_szGridShowHs4Firmware Then
                colHs4Firmware.Visible = True
            Else
                colHs4Firmware.Visible = False
            End If

            If g_szGridShowSyslog <> "" Then
                Try
                    g_szGridShowSyslog = IIf(g_szGridShowSyslog.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowSyslog = True
                End Try
            Else
                g_szGridShowSyslog = True
            End If

            If g_szGridShowSyslog Then
                colSyslogStatus.Visible = True
            Else
                colSyslogStatus.Visible = False
            End If

            If g_szGridShowOperationHistory <> "" Then
                Try
                    g_szGridShowOperationHistory = IIf(g_szGridShowOperationHistory.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowOperationHistory = True
                End Try
            Else
                g_szGridShowOperationHistory = True
            End If

            If g_szGridShowOperationHistory Then
                colOperHistory.Visible = True
            Else
                colOperHistory.Visible = False
            End If

            If g_szGridShowTimestamp <> "" Then
                Try
                    g_szGridShowTimestamp = IIf(g_szGridShowTimestamp.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowTimestamp = True
                End Try
            Else
                g_szGridShowTimestamp = True
            End If

            If g_szGridShowTimestamp Then
                colTimeStamp.Visible = True
            Else
                colTimeStamp.Visible = False
            End If

            If g_szGridShowSeries <> "" Then
                Try
                    g_szGridShowSeries = IIf(g_szGridShowSeries.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowSeries = True
                End Try
            Else
                g_szGridShowSeries = True
            End If

            If g_szGridShowSeries Then
                colModelSeries.Visible = True
            Else
                colModelSeries.Visible = False
            End If

            If g_szGridShowHttps <> "" Then
                Try
                    g_szGridShowHttps = IIf(g_szGridShowHttps.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHttps = True
                End Try
            Else
                g_szGridShowHttps = True
            End If

            If g_szGridShowHttps Then
                colHttps.Visible = True
            Else
                colHttps.Visible = False
            End If

            If g_szGridShowHs1Android <> "" Then
                Try
                    g_szGridShowHs1Android = IIf(g_szGridShowHs1Android.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs1Android = True
                End Try
            Else
                g_szGridShowHs1Android = True
            End If

            If g_szGridShowHs1Android Then
                colHS1Android.Visible = True
            Else
                colHS1Android.Visible = False
            End If

            If g_szGridShowHs2Android <> "" Then
                Try
                    g_szGridShowHs2Android = IIf(g_szGridShowHs2Android.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs2Android = True
                End Try
            Else
                g_szGridShowHs2Android = True
            End If

            If g_szGridShowHs2Android Then
                colHS2Android.Visible = True
            Else
                colHS2Android.Visible = False
            End If

            If g_szGridShowHs3Android <> "" Then
                Try
                    g_szGridShowHs3Android = IIf(g_szGridShowHs3Android.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs3Android = True
                End Try
            Else
                g_szGridShowHs3Android = True
            End If

            If g_szGridShowHs3Android Then
                colHS3Android.Visible = True
            Else
                colHS3Android.Visible = False
            End If

            If g_szGridShowHs4Android <> "" Then
                Try
                    g_szGridShowHs4Android = IIf(g_szGridShowHs4Android.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowHs4Android = True
                End Try
            Else
                g_szGridShowHs4Android = True
            End If

            If g_szGridShowHs4Android Then
                colHS4Android.Visible = True
            Else
                colHS4Android.Visible = False
            End If

            If g_szGridShowRemoteMOH <> "" Then
                Try
                    g_szGridShowRemoteMOH = IIf(g_szGridShowRemoteMOH.Trim = "0", False, True)
                Catch ex As Exception
                    g_szGridShowRemoteMOH = True
                End Try
            Else
                g_szGridShowRemoteMOH = True
            End If

            If g_szGridShowRemoteMOH Then
                colRemoteMOH.Visible = True
            Else
                colRemoteMOH.Visible = False
            End If

            ' An empty, non-numeric or overflowing value gives 1. A 0 or negative value from the
            ' file is kept unchanged.
            If g_szWebRequestReTry <> "" Then
                Try
                    g_szWebRequestReTry = g_szWebRequestReTry.Replace(" ", "")
                    g_iWebRequestReTry = Convert.ToInt32(g_szWebRequestReTry)
                Catch ex As Exception
                    g_iWebRequestReTry = 1
                End Try
            Else
                g_iWebRequestReTry = 1
            End If

            If g_szConfigSingleParamMode = "1" Then
                g_bConfigSingleParamMode = True
            Else
                g_bConfigSingleParamMode = False
            End If

            ' Only the exact text "AdminMode" gives admin mode with debug level 2, and "1" gives
            ' engineer mode with level 1. Anything else, including an empty value, gives user mode
            ' with level 0. The value comes from the "DebugMode" key.
            If g_szUserLevel = "AdminMode" Then
                AdminModeInterface()
                g_iDebugMode = 2
            ElseIf g_szUserLevel = "1" Then
                EngineerModeInterface()
                g_iDebugMode = 1
            Else
                UserModeInterface()
                g_iDebugMode = 0
            End If

        End If

        Dim iWidth As Integer
        Dim iHeight As Integer

        iHeight = Me.Size.Height
        iWidth = Me.Size.Width
        ' The minimum size is the size the form has when this runs. Settings applied above do not
        ' change it, and the user can never shrink the window below it.
        Me.MinimumSize = New Size(iWidth, iHeight)

        txtScanSummary.ReadOnly = True
        cmdClearIpRange.Enabled = False
        cmdRefreshSipStatusGrid.Enabled = False
        cmdDeviceReboot.Enabled = False
        cmdDeviceDeleteAllHs.Enabled = False
        cmdHandsetStatus.Enabled = False
        cmdRemoveSelected.Enabled = False
        cmdRefreshSelected.Enabled = False
        lblFirmwareStopRemind.Visible = False
        lblPushCfgStopRemind.Visible = False
        lblImportCfgStopRemind.Visible = False
        lblEditCfgStopRemind.Visible = False
        lblPrintLogStopRemind.Visible = False
        lblScheduleScanTimestand.Visible = False
        lblOnlineUnitNum.Visible = False
        lblLostUnitNum.Visible = False
        lblProgressShow.Visible = False
        oScanProgressBar.Visible = False
        ' The grid is cleared before ReadIPRangeFromFile runs, so any rows that call adds are
        ' kept.
        dgvShowIpRange.Rows.Clear()
        objStripStatusLabel.Text = ""

        SetButtonStartupPosition()

        ' Must stay after the Rows.Clear above. Moving it earlier would let the clear discard what
        ' it loads.
        ReadIPRangeFromFile()

        chkNeedPhoneCfgFile.Checked = True

        ' The option is checked before it is disabled. The push mode starts as the folder set even
        ' though the user cannot change it yet.
        optPushConfigFileSetSelect.Checked = True
        optPushConfigFileSetSelect.Enabled = False

        txtLoadCfgFolderPath.Enabled = False

        cmdLoadCfgFolder.Enabled = False

        optPushConfigFileSingleSelect.Enabled = False
        txtLoadSingleCfgFilePath.Enabled = False
        cmdLoadSingleCfgFile.Enabled = False

        ' For LS_Series SHP_Tool Functions Init
        txtLoadLsSeriesSingleCfgFilePath.Enabled = False
        ' These boxes are read-only as well as disabled. If the controls are enabled later, typing
        ' is still blocked until ReadOnly is cleared too.
        txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
        cmdLoadLsSeriesSingleCfgFile.Enabled = False
        chkEnableHsMenuConfig.Enabled = False

        txtLoadCtmClSeriesFirmwareFilePath.ReadOnly = True
        txtLoadCtmClSeriesFirmwareFilePath.Enabled = False
        cmdLoadCtmClSeriesFirmwareFile.Enabled = False

        txtLoadLsSeriesFirmwareFilePath.ReadOnly = True
        txtLoadLsSeriesFirmwareFilePath.Enabled = False
        cmdLoadLsSeriesFirmwareFile.Enabled = False

        txtLoadLsSeriesHsFirmwareFilePath.ReadOnly = True
        txtLoadLsSeriesHsFirmwareFilePath.Enabled = False
        cmdLoadLsSeriesHsFirmwareFile.Enabled = False

        txtLoadLsSeriesDskFirmwareFilePath.ReadOnly = True
        txtLoadLsSeriesDskFirmwareFilePath.Enabled = False
        cmdLoadLsSeriesDskFirmwareFile.Enabled = False

        txtLoadLsSeriesRemoteMOH.ReadOnly = True
        txtLoadLsSeriesRemoteMOH.Enabled = False
        cmdLoadLsSeriesRemoteMOH.Enabled = False

        ' The password boxes are both disabled and read-only. Enabling them alone does not allow
        ' input.
        txtFirstPwd.Enabled = False
        txtFirstPwd.ReadOnly = True
        txtSecondPwd.Enabled = False
        txtSecondPwd.ReadOnly = True
        txtLsSeriesOldPwd.Enabled = False
        txtLsSeriesOldPwd.ReadOnly = True
        txtLsSeriesNewPwd.Enabled = False
        txtLsSeriesNewPwd.ReadOnly = True
        txtLsSeriesConfirmPwd.Enabled = False
        txtLsSeriesConfirmPwd.ReadOnly = True
        cmdStartChangeAllPwd.Enabled = False

        PcapSettingInit()

        PrintLogSettingInit()
        LsSeriesPrintLogSettingInit()

        ScheduleScanSettingLoad()

        ' The run status is set last, after all settings are parsed and all controls are in their
        ' starting state.
        g_iToolRunTimeStatus = RunTimeMode.Idle

        ' Records the window state as it is after setup, for later comparison with the form's
        ' state.
        g_oFormState = Me.WindowState

    End Sub

End Class
