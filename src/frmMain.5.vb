' Reads the tool's settings file at startup and turns each raw text value into a typed global or
' into the visibility of one device-grid column. The values cover thread counts, timeouts, the
' retry count, mode flags, the scan approach and the admin-login models. It then chooses the
' admin, engineer or user interface. FormInit builds an ordered key list, lets
' UpdateSHPToolIniFileParamsIfMissing run, and then hands the keys to ReadSHPToolIniFile, whose
' values come back by the same index. Each value has its own default for empty or unparsable text.
' Afterwards it fixes the window's minimum size, sets the starting state of controls, loads IP
' ranges and other setting groups, and marks the tool idle. Option Strict Off is relied on where a
' Boolean is stored into a String local and that String is later tested in an If.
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
    ''' Sets up the form's startup state. g_iToolRunTimeStatus is set to Idle only after every
    ''' control and setting group has been prepared, so that status appears only once the rest of
    ''' this method has run.
    ''' </summary>
    Private Sub FormInit()

        ' These locals hold raw text from the file. The parsed results go to the g_i, g_b and g_e
        ' fields, and these locals are gone when the method returns.
        Dim szUserLevel As String
        Dim szConcurrentThread As String
        Dim szConcurrentThreadForUpload As String
        Dim szHttpWebRequestDownloadMode As String
        Dim szEnableFirmware3600TftpMode As String
        Dim szIsWebLogin As String
        Dim szCompareDownloadImageMode As String
        Dim szPingMillisecondsTimeout As String
        Dim szTelnetLoginMillisecondsTimeout As String
        Dim szWebPageLoginMillisecondsTimeout As String
        Dim szWebRequestMillisecondsTimeout As String
        Dim szWebFileUploadMillisecondsTimeout As String
        Dim szWebRequestReTry As String
        Dim szConfigSingleParamMode As String
        Dim szWebScanDeviceApproach As String
        Dim szModelsForAdminLogin As String
        Dim szRebootBeforeUpload As String
        Dim szGridShowRoomNumber As String
        Dim szGridShowLine1Ext As String
        Dim szGridShowLine2Ext As String
        Dim szGridShowMacAddress As String
        Dim szGridShowIPAddress As String
        Dim szGridShowStatus As String
        Dim szGridShowBsFirmware As String
        Dim szGridShowModel As String
        Dim szGridShowSerialNumber As String
        Dim szGridShowConfig As String
        Dim szGridShowFrequencyBand As String
        Dim szGridShowHs1Firmware As String
        Dim szGridShowHs2Firmware As String
        Dim szGridShowHs3Firmware As String
        Dim szGridShowHs4Firmware As String
        Dim szGridShowSyslog As String
        Dim szGridShowOperationHistory As String
        Dim szGridShowTimestamp As String
        Dim szGridShowSeries As String
        Dim szGridShowHttps As String
        Dim szGridShowHs1Android As String
        Dim szGridShowHs2Android As String
        Dim szGridShowHs3Android As String
        Dim szGridShowHs4Android As String
        Dim szGridShowRemoteMOH As String

        ' Key order here must match the value indexes read in the success branch below. Index 0 is
        ' the key "DebugMode", yet its value decides the user level. Adding a key means raising the
        ' upper bound and adding a matching value line at the same index.
        Dim cszShpToolIniFileReadParams(0 To 41) As String
        ' Starts as Nothing and is indexed only when the read returns Ok. The read must then supply
        ' at least 42 entries, or the indexing in that branch throws IndexOutOfRangeException.
        Dim cszShpToolIniFileReadValues() As String = Nothing
        Dim lIniFileParamsCount As Long

        ' These strings, not the local variable names, are the keys looked up in the file, and the
        ' two do not always match. Index 2 "FirmwareAutoMode" feeds szHttpWebRequestDownloadMode,
        ' index 4 "LoginDeviceMethod" feeds szIsWebLogin, and index 41 "GridShowRemoteMoh" feeds
        ' szGridShowRemoteMOH.
        cszShpToolIniFileReadParams(0) = "DebugMode"
        cszShpToolIniFileReadParams(1) = "ConcurrentThread"
        cszShpToolIniFileReadParams(2) = "FirmwareAutoMode"
        cszShpToolIniFileReadParams(3) = "EnableFirmware3600TftpMode"
        cszShpToolIniFileReadParams(4) = "LoginDeviceMethod"
        cszShpToolIniFileReadParams(5) = "CompareDownloadImageMode"
        cszShpToolIniFileReadParams(6) = "PingMillisecondsTimeout"
        cszShpToolIniFileReadParams(7) = "TelnetLoginMillisecondsTimeout"
        cszShpToolIniFileReadParams(8) = "WebPageLoginMillisecondsTimeout"
        cszShpToolIniFileReadParams(9) = "WebRequestMillisecondsTimeout"
        cszShpToolIniFileReadParams(10) = "WebFileUploadMillisecondsTimeout"
        cszShpToolIniFileReadParams(11) = "WebRequestReTry"
        cszShpToolIniFileReadParams(12) = "ConfigSingleParamMode"
        ' The upload thread count sits at index 13, between unrelated keys. Its value line below
        ' must stay at index 13 too.
        cszShpToolIniFileReadParams(13) = "ConcurrentThreadForUpload"
        cszShpToolIniFileReadParams(14) = "WebScanDeviceApproach"
        cszShpToolIniFileReadParams(15) = "ModelsForAdminLogin"
        cszShpToolIniFileReadParams(16) = "RebootBeforeUpload"
        cszShpToolIniFileReadParams(17) = "GridShowRoomNumber"
        cszShpToolIniFileReadParams(18) = "GridShowLine1Ext"
        cszShpToolIniFileReadParams(19) = "GridShowLine2Ext"
        cszShpToolIniFileReadParams(20) = "GridShowMacAddress"
        cszShpToolIniFileReadParams(21) = "GridShowIPAddress"
        cszShpToolIniFileReadParams(22) = "GridShowStatus"
        cszShpToolIniFileReadParams(23) = "GridShowBsFirmware"
        cszShpToolIniFileReadParams(24) = "GridShowModel"
        cszShpToolIniFileReadParams(25) = "GridShowSerialNumber"
        cszShpToolIniFileReadParams(26) = "GridShowConfig"
        cszShpToolIniFileReadParams(27) = "GridShowFrequencyBand"
        cszShpToolIniFileReadParams(28) = "GridShowHs1Firmware"
        cszShpToolIniFileReadParams(29) = "GridShowHs2Firmware"
        cszShpToolIniFileReadParams(30) = "GridShowHs3Firmware"
        cszShpToolIniFileReadParams(31) = "GridShowHs4Firmware"
        cszShpToolIniFileReadParams(32) = "GridShowSyslog"
        cszShpToolIniFileReadParams(33) = "GridShowOperationHistory"
        cszShpToolIniFileReadParams(34) = "GridShowTimestamp"
        cszShpToolIniFileReadParams(35) = "GridShowSeries"
        cszShpToolIniFileReadParams(36) = "GridShowHttps"
        cszShpToolIniFileReadParams(37) = "GridShowHs1Android"
        cszShpToolIniFileReadParams(38) = "GridShowHs2Android"
        cszShpToolIniFileReadParams(39) = "GridShowHs3Android"
        cszShpToolIniFileReadParams(40) = "GridShowHs4Android"
        cszShpToolIniFileReadParams(41) = "GridShowRemoteMoh"

        ' Runs before the read, so anything it changes in the settings file is already in place
        ' when ReadSHPToolIniFile looks up the keys.
        UpdateSHPToolIniFileParamsIfMissing()

        ' On any result other than Ok, only the user level and three flags are set. Thread counts,
        ' timeouts, retry count, scan approach, admin models, reboot flag and compare flag keep
        ' whatever values they already had. Grid columns keep their designer visibility. This
        ' branch sets g_bHttpWebRequestDownloadMode to True, while an empty value in the success
        ' branch gives False.
        If ReadSHPToolIniFile(g_szShpToolFilePath, cszShpToolIniFileReadParams, cszShpToolIniFileReadValues) <> ErrorCode.Ok Then
            ' Same order as in the success branch: the interface method runs first, and
            ' g_iDebugMode is updated only after it returns.
            UserModeInterface()
            g_iDebugMode = DebugMode.User
            g_bHttpWebRequestDownloadMode = True
            g_bEnableFirmware3600TftpMode = False
            g_bIsWebLogin = False
        Else
            ' Each raw value is taken by the same index as its key above. A value that comes back
            ' empty follows the default path of its own block further down.
            szUserLevel = cszShpToolIniFileReadValues(0)
            szConcurrentThread = cszShpToolIniFileReadValues(1)
            szHttpWebRequestDownloadMode = cszShpToolIniFileReadValues(2)
            szEnableFirmware3600TftpMode = cszShpToolIniFileReadValues(3)
            szIsWebLogin = cszShpToolIniFileReadValues(4)
            szCompareDownloadImageMode = cszShpToolIniFileReadValues(5)
            szPingMillisecondsTimeout = cszShpToolIniFileReadValues(6)
            szTelnetLoginMillisecondsTimeout = cszShpToolIniFileReadValues(7)
            szWebPageLoginMillisecondsTimeout = cszShpToolIniFileReadValues(8)
            szWebRequestMillisecondsTimeout = cszShpToolIniFileReadValues(9)
            szWebFileUploadMillisecondsTimeout = cszShpToolIniFileReadValues(10)
            szWebRequestReTry = cszShpToolIniFileReadValues(11)
            szConfigSingleParamMode = cszShpToolIniFileReadValues(12)
            szConcurrentThreadForUpload = cszShpToolIniFileReadValues(13)
            szWebScanDeviceApproach = cszShpToolIniFileReadValues(14)
            szModelsForAdminLogin = cszShpToolIniFileReadValues(15)
            szRebootBeforeUpload = cszShpToolIniFileReadValues(16)
            szGridShowRoomNumber = cszShpToolIniFileReadValues(17)
            szGridShowLine1Ext = cszShpToolIniFileReadValues(18)
            szGridShowLine2Ext = cszShpToolIniFileReadValues(19)
            szGridShowMacAddress = cszShpToolIniFileReadValues(20)
            szGridShowIPAddress = cszShpToolIniFileReadValues(21)
            szGridShowStatus = cszShpToolIniFileReadValues(22)
            szGridShowBsFirmware = cszShpToolIniFileReadValues(23)
            szGridShowModel = cszShpToolIniFileReadValues(24)
            szGridShowSerialNumber = cszShpToolIniFileReadValues(25)
            szGridShowConfig = cszShpToolIniFileReadValues(26)
            szGridShowFrequencyBand = cszShpToolIniFileReadValues(27)
            szGridShowHs1Firmware = cszShpToolIniFileReadValues(28)
            szGridShowHs2Firmware = cszShpToolIniFileReadValues(29)
            szGridShowHs3Firmware = cszShpToolIniFileReadValues(30)
            szGridShowHs4Firmware = cszShpToolIniFileReadValues(31)
            szGridShowSyslog = cszShpToolIniFileReadValues(32)
            szGridShowOperationHistory = cszShpToolIniFileReadValues(33)
            szGridShowTimestamp = cszShpToolIniFileReadValues(34)
            szGridShowSeries = cszShpToolIniFileReadValues(35)
            szGridShowHttps = cszShpToolIniFileReadValues(36)
            szGridShowHs1Android = cszShpToolIniFileReadValues(37)
            szGridShowHs2Android = cszShpToolIniFileReadValues(38)
            szGridShowHs3Android = cszShpToolIniFileReadValues(39)
            szGridShowHs4Android = cszShpToolIniFileReadValues(40)
            szGridShowRemoteMOH = cszShpToolIniFileReadValues(41)

            ' Spaces are removed before parsing, so "2 0" becomes 20. Text such as "abc" or "20.5"
            ' makes Convert.ToInt32 throw, and the catch falls back to 20, as does an empty value.
            ' No range check is made, so "0" or "-3" is stored as given.
            If szConcurrentThread <> "" Then
                Try
                    szConcurrentThread = szConcurrentThread.Replace(" ", "")
                    g_iConcurrentThread = Convert.ToInt32(szConcurrentThread)
                Catch ex As Exception
                    g_iConcurrentThread = 20
                End Try
            Else
                g_iConcurrentThread = 20
            End If

            ' Same parsing rules as the thread count above, with 8 as the fallback for empty or
            ' unparsable text.
            If szConcurrentThreadForUpload <> "" Then
                Try
                    szConcurrentThreadForUpload = szConcurrentThreadForUpload.Replace(" ", "")
                    g_iConcurrentThreadForUpload = Convert.ToInt32(szConcurrentThreadForUpload)
                Catch ex As Exception
                    g_iConcurrentThreadForUpload = 8
                End Try
            Else
                g_iConcurrentThreadForUpload = 8
            End If

            ' Only the exact text "1" turns this on. A value of " 1", "true" or an empty string
            ' gives False, because nothing is trimmed before the comparison.
            If szHttpWebRequestDownloadMode = "1" Then
                g_bHttpWebRequestDownloadMode = True
            Else
                g_bHttpWebRequestDownloadMode = False
            End If

            ' Same exact-"1" rule without trimming. This differs from RebootBeforeUpload and the
            ' grid flags, which trim first.
            If szEnableFirmware3600TftpMode = "1" Then
                g_bEnableFirmware3600TftpMode = True
            Else
                g_bEnableFirmware3600TftpMode = False
            End If

            ' The key for this value is "LoginDeviceMethod". Any text other than "1", including a
            ' method name, leaves g_bIsWebLogin False.
            If szIsWebLogin = "1" Then
                g_bIsWebLogin = True
            Else
                g_bIsWebLogin = False
            End If

            ' The failed-read branch never assigns g_bCompareDownloadImageMode, so on that path it
            ' keeps its earlier value.
            If szCompareDownloadImageMode = "1" Then
                g_bCompareDownloadImageMode = True
            Else
                g_bCompareDownloadImageMode = False
            End If

            ' Fallback is 5000 ms, that is 5 seconds. Spaces are stripped as with the thread
            ' counts, so "5 000" parses to 5000.
            If szPingMillisecondsTimeout <> "" Then
                Try
                    szPingMillisecondsTimeout = szPingMillisecondsTimeout.Replace(" ", "")
                    g_iPingMillisecondsTimeout = Convert.ToInt32(szPingMillisecondsTimeout)
                Catch ex As Exception
                    g_iPingMillisecondsTimeout = 5000
                End Try
            Else
                g_iPingMillisecondsTimeout = 5000
            End If

            ' Fallback is 8000 ms, that is 8 seconds, used for empty or unparsable text.
            If szTelnetLoginMillisecondsTimeout <> "" Then
                Try
                    szTelnetLoginMillisecondsTimeout = szTelnetLoginMillisecondsTimeout.Replace(" ", "")
                    g_iTelnetLoginMillisecondsTimeout = Convert.ToInt32(szTelnetLoginMillisecondsTimeout)
                Catch ex As Exception
                    g_iTelnetLoginMillisecondsTimeout = 8000
                End Try
            Else
                g_iTelnetLoginMillisecondsTimeout = 8000
            End If

            ' Fallback is 100000 ms, that is 100 seconds. The web request timeout below uses the
            ' same default.
            If szWebPageLoginMillisecondsTimeout <> "" Then
                Try
                    szWebPageLoginMillisecondsTimeout = szWebPageLoginMillisecondsTimeout.Replace(" ", "")
                    g_iWebPageLoginMillisecondsTimeout = Convert.ToInt32(szWebPageLoginMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebPageLoginMillisecondsTimeout = 100000
                End Try
            Else
                g_iWebPageLoginMillisecondsTimeout = 100000
            End If

            ' Parsed like the other timeouts. A value of "0" or a negative number is stored
            ' without any check.
            If szWebRequestMillisecondsTimeout <> "" Then
                Try
                    szWebRequestMillisecondsTimeout = szWebRequestMillisecondsTimeout.Replace(" ", "")
                    g_iWebRequestMillisecondsTimeout = Convert.ToInt32(szWebRequestMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebRequestMillisecondsTimeout = 100000
                End Try
            Else
                g_iWebRequestMillisecondsTimeout = 100000
            End If

            ' The upload timeout falls back to 900000 ms. That is 900 seconds, or 15 minutes, far
            ' longer than the other web timeouts.
            If szWebFileUploadMillisecondsTimeout <> "" Then
                Try
                    szWebFileUploadMillisecondsTimeout = szWebFileUploadMillisecondsTimeout.Replace(" ", "")
                    g_iWebFileUploadMillisecondsTimeout = Convert.ToInt32(szWebFileUploadMillisecondsTimeout)
                Catch ex As Exception
                    g_iWebFileUploadMillisecondsTimeout = 900000
                End Try
            Else
                g_iWebFileUploadMillisecondsTimeout = 900000
            End If

            ' VB's And evaluates both sides, but IsNumeric("") is False, so an empty value still
            ' reaches the Else branch. IsNumeric accepts text that Convert.ToInt16 rejects. For
            ' example, "1.5" raises FormatException and "40000" raises OverflowException, and both
            ' are caught and fall back to Gen2Gen1. A whole number in Int16 range that matches no
            ' enum member is stored as is. Storing Int16 into the enum is allowed because Option
            ' Strict is off.
            If szWebScanDeviceApproach <> "" And IsNumeric(szWebScanDeviceApproach) Then
                Try
                    g_eWebScanDeviceApproach = Convert.ToInt16(szWebScanDeviceApproach)
                Catch ex As Exception
                    g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
                End Try
            Else
                g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
            End If

            ' Only leading and trailing white space is removed. An empty value leaves
            ' g_szModelsForAdminLogin unchanged, with no default assigned, and the failed-read
            ' branch does not touch it either.
            If szModelsForAdminLogin <> "" Then
                Try
                    g_szModelsForAdminLogin = szModelsForAdminLogin.Trim
                Catch ex As Exception
                    g_szModelsForAdminLogin = ""
                End Try
            End If

            ' After trimming, only "1" gives True. So "0", "2" or "yes" give False, while an empty
            ' value gives True. This is the reverse of the grid flags, where only "0" switches a
            ' column off.
            If szRebootBeforeUpload <> "" Then
                Try
                    g_bRebootBeforeUpload = IIf(szRebootBeforeUpload.Trim = "1", True, False)
                Catch ex As Exception
                    g_bRebootBeforeUpload = True
                End Try
            Else
                g_bRebootBeforeUpload = True
            End If

            ' IIf returns a Boolean as Object, and assigning it to this String local stores "True"
            ' or "False". After trimming, only "0" hides the column. Any other text, including
            ' "false" or "no", shows it, and so does an empty value. For example, " 0 " becomes
            ' "False", and the column is hidden.
            If szGridShowRoomNumber <> "" Then
                Try
                    szGridShowRoomNumber = IIf(szGridShowRoomNumber.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowRoomNumber = True
                End Try
            Else
                szGridShowRoomNumber = True
            End If

            ' The String "True" or "False" is converted back to Boolean by the If. This implicit
            ' conversion needs Option Strict Off. At this point the local can hold only one of
            ' those two strings, so the conversion succeeds.
            If szGridShowRoomNumber Then
                colSipRoomNum.Visible = True
            Else
                colSipRoomNum.Visible = False
            End If

            ' Each grid flag below repeats the pattern above for its own column. Only a trimmed
            ' "0" hides the column, and an empty or missing value shows it.
            If szGridShowLine1Ext <> "" Then
                Try
                    szGridShowLine1Ext = IIf(szGridShowLine1Ext.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowLine1Ext = True
                End Try
            Else
                szGridShowLine1Ext = True
            End If

            If szGridShowLine1Ext Then
                colSipLine1Extension.Visible = True
            Else
                colSipLine1Extension.Visible = False
            End If

            If szGridShowLine2Ext <> "" Then
                Try
                    szGridShowLine2Ext = IIf(szGridShowLine2Ext.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowLine2Ext = True
                End Try
            Else
                szGridShowLine2Ext = True
            End If

            If szGridShowLine2Ext Then
                colSipLine2Extension.Visible = True
            Else
                colSipLine2Extension.Visible = False
            End If

            If szGridShowMacAddress <> "" Then
                Try
                    szGridShowMacAddress = IIf(szGridShowMacAddress.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowMacAddress = True
                End Try
            Else
                szGridShowMacAddress = True
            End If

            If szGridShowMacAddress Then
                colSipMac.Visible = True
            Else
                colSipMac.Visible = False
            End If

            If szGridShowIPAddress <> "" Then
                Try
                    szGridShowIPAddress = IIf(szGridShowIPAddress.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowIPAddress = True
                End Try
            Else
                szGridShowIPAddress = True
            End If

            If szGridShowIPAddress Then
                colSipIP.Visible = True
            Else
                colSipIP.Visible = False
            End If

            If szGridShowStatus <> "" Then
                Try
                    szGridShowStatus = IIf(szGridShowStatus.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowStatus = True
                End Try
            Else
                szGridShowStatus = True
            End If

            If szGridShowStatus Then
                colSipStatus.Visible = True
            Else
                colSipStatus.Visible = False
            End If

            If szGridShowBsFirmware <> "" Then
                Try
                    szGridShowBsFirmware = IIf(szGridShowBsFirmware.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowBsFirmware = True
                End Try
            Else
                szGridShowBsFirmware = True
            End If

            If szGridShowBsFirmware Then
                colFirmwareVersion.Visible = True
            Else
                colFirmwareVersion.Visible = False
            End If

            If szGridShowModel <> "" Then
                Try
                    szGridShowModel = IIf(szGridShowModel.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowModel = True
                End Try
            Else
                szGridShowModel = True
            End If

            If szGridShowModel Then
                colModelNumber.Visible = True
            Else
                colModelNumber.Visible = False
            End If

            If szGridShowSerialNumber <> "" Then
                Try
                    szGridShowSerialNumber = IIf(szGridShowSerialNumber.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowSerialNumber = True
                End Try
            Else
                szGridShowSerialNumber = True
            End If

            If szGridShowSerialNumber Then
                colSnNumber.Visible = True
            Else
                colSnNumber.Visible = False
            End If

            ' The frequency-band value (index 27) is handled before the config value (index 26).
            ' The order is harmless because each block reads only its own local and sets only its
            ' own column.
            If szGridShowFrequencyBand <> "" Then
                Try
                    szGridShowFrequencyBand = IIf(szGridShowFrequencyBand.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowFrequencyBand = True
                End Try
            Else
                szGridShowFrequencyBand = True
            End If

            If szGridShowFrequencyBand Then
                colFrequencyBand.Visible = True
            Else
                colFrequencyBand.Visible = False
            End If

            If szGridShowConfig <> "" Then
                Try
                    szGridShowConfig = IIf(szGridShowConfig.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowConfig = True
                End Try
            Else
                szGridShowConfig = True
            End If

            If szGridShowConfig Then
                colSipConfigVer.Visible = True
            Else
                colSipConfigVer.Visible = False
            End If

            If szGridShowHs1Firmware <> "" Then
                Try
                    szGridShowHs1Firmware = IIf(szGridShowHs1Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs1Firmware = True
                End Try
            Else
                szGridShowHs1Firmware = True
            End If

            If szGridShowHs1Firmware Then
                colHs1Firmware.Visible = True
            Else
                colHs1Firmware.Visible = False
            End If

            If szGridShowHs2Firmware <> "" Then
                Try
                    szGridShowHs2Firmware = IIf(szGridShowHs2Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs2Firmware = True
                End Try
            Else
                szGridShowHs2Firmware = True
            End If

            If szGridShowHs2Firmware Then
                colHs2Firmware.Visible = True
            Else
                colHs2Firmware.Visible = False
            End If

            If szGridShowHs3Firmware <> "" Then
                Try
                    szGridShowHs3Firmware = IIf(szGridShowHs3Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs3Firmware = True
                End Try
            Else
                szGridShowHs3Firmware = True
            End If

            If szGridShowHs3Firmware Then
                colHs3Firmware.Visible = True
            Else
                colHs3Firmware.Visible = False
            End If

            If szGridShowHs4Firmware <> "" Then
                Try
                    szGridShowHs4Firmware = IIf(szGridShowHs4Firmware.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs4Firmware = True
                End Try
            Else
                szGridShowHs4Firmware = True
            End If

            If szGridShowHs4Firmware Then
                colHs4Firmware.Visible = True
            Else
                colHs4Firmware.Visible = False
            End If

            If szGridShowSyslog <> "" Then
                Try
                    szGridShowSyslog = IIf(szGridShowSyslog.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowSyslog = True
                End Try
            Else
                szGridShowSyslog = True
            End If

            If szGridShowSyslog Then
                colSyslogStatus.Visible = True
            Else
                colSyslogStatus.Visible = False
            End If

            If szGridShowOperationHistory <> "" Then
                Try
                    szGridShowOperationHistory = IIf(szGridShowOperationHistory.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowOperationHistory = True
                End Try
            Else
                szGridShowOperationHistory = True
            End If

            If szGridShowOperationHistory Then
                colOperHistory.Visible = True
            Else
                colOperHistory.Visible = False
            End If

            If szGridShowTimestamp <> "" Then
                Try
                    szGridShowTimestamp = IIf(szGridShowTimestamp.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowTimestamp = True
                End Try
            Else
                szGridShowTimestamp = True
            End If

            If szGridShowTimestamp Then
                colTimeStamp.Visible = True
            Else
                colTimeStamp.Visible = False
            End If

            If szGridShowSeries <> "" Then
                Try
                    szGridShowSeries = IIf(szGridShowSeries.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowSeries = True
                End Try
            Else
                szGridShowSeries = True
            End If

            If szGridShowSeries Then
                colModelSeries.Visible = True
            Else
                colModelSeries.Visible = False
            End If

            If szGridShowHttps <> "" Then
                Try
                    szGridShowHttps = IIf(szGridShowHttps.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHttps = True
                End Try
            Else
                szGridShowHttps = True
            End If

            If szGridShowHttps Then
                colHttps.Visible = True
            Else
                colHttps.Visible = False
            End If

            If szGridShowHs1Android <> "" Then
                Try
                    szGridShowHs1Android = IIf(szGridShowHs1Android.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs1Android = True
                End Try
            Else
                szGridShowHs1Android = True
            End If

            If szGridShowHs1Android Then
                colHS1Android.Visible = True
            Else
                colHS1Android.Visible = False
            End If

            If szGridShowHs2Android <> "" Then
                Try
                    szGridShowHs2Android = IIf(szGridShowHs2Android.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs2Android = True
                End Try
            Else
                szGridShowHs2Android = True
            End If

            If szGridShowHs2Android Then
                colHS2Android.Visible = True
            Else
                colHS2Android.Visible = False
            End If

            If szGridShowHs3Android <> "" Then
                Try
                    szGridShowHs3Android = IIf(szGridShowHs3Android.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs3Android = True
                End Try
            Else
                szGridShowHs3Android = True
            End If

            If szGridShowHs3Android Then
                colHS3Android.Visible = True
            Else
                colHS3Android.Visible = False
            End If

            If szGridShowHs4Android <> "" Then
                Try
                    szGridShowHs4Android = IIf(szGridShowHs4Android.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowHs4Android = True
                End Try
            Else
                szGridShowHs4Android = True
            End If

            If szGridShowHs4Android Then
                colHS4Android.Visible = True
            Else
                colHS4Android.Visible = False
            End If

            ' Last grid flag. It controls colRemoteMOH, whose key in the list is spelled
            ' "GridShowRemoteMoh".
            If szGridShowRemoteMOH <> "" Then
                Try
                    szGridShowRemoteMOH = IIf(szGridShowRemoteMOH.Trim = "0", False, True)
                Catch ex As Exception
                    szGridShowRemoteMOH = True
                End Try
            Else
                szGridShowRemoteMOH = True
            End If

            If szGridShowRemoteMOH Then
                colRemoteMOH.Visible = True
            Else
                colRemoteMOH.Visible = False
            End If

            ' The retry count falls back to 1 when empty or unparsable. A parsed 0 or negative
            ' value is kept as given.
            If szWebRequestReTry <> "" Then
                Try
                    szWebRequestReTry = szWebRequestReTry.Replace(" ", "")
                    g_iWebRequestReTry = Convert.ToInt32(szWebRequestReTry)
                Catch ex As Exception
                    g_iWebRequestReTry = 1
                End Try
            Else
                g_iWebRequestReTry = 1
            End If

            ' Exact "1" only, untrimmed, like the other switches read earlier in this branch.
            If szConfigSingleParamMode = "1" Then
                g_bConfigSingleParamMode = True
            Else
                g_bConfigSingleParamMode = False
            End If

            ' Reads the value stored under the key "DebugMode". The exact, case-sensitive text
            ' "AdminMode" gives Admin and "1" gives Engineer. Anything else, such as "0",
            ' "adminmode" or an empty value, gives User. The interface method runs before
            ' g_iDebugMode changes, so during that call g_iDebugMode still holds its previous
            ' value.
            If szUserLevel = "AdminMode" Then
                AdminModeInterface()
                g_iDebugMode = DebugMode.Admin
            ElseIf szUserLevel = "1" Then
                EngineerModeInterface()
                g_iDebugMode = DebugMode.Engineer
            Else
                UserModeInterface()
                g_iDebugMode = DebugMode.User
            End If

        End If

        Dim iWidth As Integer
        Dim iHeight As Integer

        ' The floor comes from the form's size at this moment, after the interface method above
        ' has run. The user can enlarge the window but cannot shrink it below this startup size.
        iHeight = Me.Size.Height
        iWidth = Me.Size.Width
        Me.MinimumSize = New Size(iWidth, iHeight)

        ' Starting state with no devices listed: the summary box is read-only, and the actions on
        ' devices, handsets or selected rows start disabled.
        txtScanSummary.ReadOnly = True
        cmdClearIpRange.Enabled = False
        cmdRefreshSipStatusGrid.Enabled = False
        cmdDeviceReboot.Enabled = False
        cmdDeviceDeleteAllHs.Enabled = False
        cmdHandsetStatus.Enabled = False
        cmdRemoveSelected.Enabled = False
        cmdRefreshSelected.Enabled = False
        ' The stop-reminder labels, scan counters, schedule timestamp, progress label and progress
        ' bar all start hidden.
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
        ' The IP-range grid is emptied before ReadIPRangeFromFile runs, so whatever that load puts
        ' into the grid is not cleared afterwards.
        dgvShowIpRange.Rows.Clear()
        objStripStatusLabel.Text = ""

        ' Runs after the interface method and the control setup above, so the button positions are
        ' set on the form in its current state.
        SetButtonStartupPosition()

        ReadIPRangeFromFile()

        ' Requests a phone config file by default.
        chkNeedPhoneCfgFile.Checked = True

        ' The file-set option is preselected and then disabled together with the single-file
        ' option. The choice therefore stays fixed until code enables these controls again.
        optPushConfigFileSetSelect.Checked = True
        optPushConfigFileSetSelect.Enabled = False

        ' The folder and single-file path controls start disabled, matching the disabled options
        ' above.
        txtLoadCfgFolderPath.Enabled = False

        cmdLoadCfgFolder.Enabled = False

        optPushConfigFileSingleSelect.Enabled = False
        txtLoadSingleCfgFilePath.Enabled = False
        cmdLoadSingleCfgFile.Enabled = False

        ' For LS_Series SHP_Tool Functions Init
        txtLoadLsSeriesSingleCfgFilePath.Enabled = False
        ' Each path box below is both disabled and read-only, and its load button is disabled too.
        ' A path can therefore not be typed in, and appears only when code sets it.
        txtLoadLsSeriesSingleCfgFilePath.ReadOnly = True
        cmdLoadLsSeriesSingleCfgFile.Enabled = False
        chkEnableHsMenuConfig.Enabled = False

        ' The same disabled, read-only pattern is used for each firmware path box, the Remote MOH
        ' path box and their load buttons.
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

        ' All password boxes start disabled and read-only, and the button that starts the change
        ' of all passwords is disabled as well.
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

        ' The capture, print-log and LS-series print-log settings are initialised here, after the
        ' grid columns and controls above have their starting state.
        PcapSettingInit()

        PrintLogSettingInit()
        LsSeriesPrintLogSettingInit()

        ' Loads the scheduled-scan settings after lblScheduleScanTimestand was hidden earlier in
        ' this method.
        ScheduleScanSettingLoad()

        ' Set only after every step above has finished, marking the tool as idle.
        g_iToolRunTimeStatus = RunTimeMode.Idle

        ' Records the window state as it stands at the end of setup, after the minimum size and
        ' all control states are in place.
        g_oFormState = Me.WindowState

    End Sub

End Class
