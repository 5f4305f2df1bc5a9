' Holds the tool's shared state and helpers: app.config key names with their default strings, the
' status, error and handset-menu enums, global settings and lock objects, and Win32 interop
' declarations. LoadAllModelListFile fills g_dicAllModel from an embedded list and an optional
' CustomModels.txt beside the executable, and BuildQuickModelListText then turns that dictionary
' into two tooltip strings, so it must run afterwards. SendEvtMsg passes text to another window
' through WM_COPYDATA; GetRunningInstance and InstanceToAppHWnd find that window in a second copy
' of the tool. SaveFileSetting rewrites one key=value line of a settings file in place, adding it
' under [General] when it is missing.
Imports SpreadsheetLight

Public Module modGlobal

    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT that WM_COPYDATA carries: a pointer-sized tag, a byte count
    ''' and a pointer to the bytes. The field order must stay as declared, because SendMessage2
    ''' marshals this structure by reference and the receiver reads it with the native layout.
    ''' </summary>
    Structure COPYDATASTRUCT
        Public dwData As IntPtr
        ''' <summary>
        ''' Byte count of the block at lpData, not a character count; SendEvtMsg fills it with the
        ''' UTF-8 byte length, so "é" counts as 2.
        ''' </summary>
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure
#Region "Constant for app.config file"
    ''' <summary>
    ''' Key names looked up in app.config; each has a default of the same suffix in the DefValue
    ''' block below, for example DebugMode with g_szAppSettingDefValueDebugMode.
    ''' </summary>
    Public Const g_szAppSettingNameDebugMode As String = "DebugMode"
    Public Const g_szAppSettingNameConcurrentThread As String = "ConcurrentThread"
    Public Const g_szAppSettingNameFirmwareAutoMode As String = "FirmwareAutoMode"
    Public Const g_szAppSettingNameEnableFirmware3600TftpMode As String = "EnableFirmware3600TftpMode"
    Public Const g_szAppSettingNameLoginDeviceMethod As String = "LoginDeviceMethod"
    Public Const g_szAppSettingNameCompareDownloadImageMode As String = "CompareDownloadImageMode"

    ''' <summary>
    ''' Timeout keys; their defaults are whole milliseconds written as strings.
    ''' </summary>
    Public Const g_szAppSettingNamePingMillisecondsTimeout As String = "PingMillisecondsTimeout"
    Public Const g_szAppSettingNameTelnetLoginMillisecondsTimeout As String = "TelnetLoginMillisecondsTimeout"
    Public Const g_szAppSettingNameWebPageLoginMillisecondsTimeout As String = "WebPageLoginMillisecondsTimeout"
    Public Const g_szAppSettingNameWebRequestMillisecondsTimeout As String = "WebRequestMillisecondsTimeout"
    Public Const g_szAppSettingNameWebFileUploadMillisecondsTimeout As String = "WebFileUploadMillisecondsTimeout"

    ''' <summary>
    ''' ModelsForAdminLogin holds model names that LoadAllModelListFile matches by substring when it
    ''' marks models as selected.
    ''' </summary>
    Public Const g_szAppSettingNameWebRequestReTry As String = "WebRequestReTry"
    Public Const g_szAppSettingNameConfigSingleParamMode As String = "ConfigSingleParamMode"
    Public Const g_szAppSettingNameConcurrentThreadForUpload As String = "ConcurrentThreadForUpload"
    Public Const g_szAppSettingNameWebScanDeviceApproach As String = "WebScanDeviceApproach"
    Public Const g_szAppSettingNameModelsForAdminLogin As String = "ModelsForAdminLogin"
    Public Const g_szAppSettingNameRebootBeforeUpload As String = "RebootBeforeUpload"
    Public Const g_szAppSettingNameMonitorScanByMac As String = "MonitorScanByMac"
    ''' <summary>
    ''' Grid column keys. The Dp names pair with the DefValueDisplay defaults further down, in the
    ''' same order, from RoomNumber through RemoteMoh.
    ''' </summary>
    Public Const g_szAppSettingDpRoomNumber As String = "GridShowRoomNumber"
    Public Const g_szAppSettingDpLine1Ext As String = "GridShowLine1Ext"
    Public Const g_szAppSettingDpLine2Ext As String = "GridShowLine2Ext"
    Public Const g_szAppSettingDpMacAddress As String = "GridShowMacAddress"
    Public Const g_szAppSettingDpIPAddress As String = "GridShowIPAddress"
    Public Const g_szAppSettingDpStatus As String = "GridShowStatus"
    Public Const g_szAppSettingDpBsFirmware As String = "GridShowBsFirmware"
    Public Const g_szAppSettingDpModel As String = "GridShowModel"
    Public Const g_szAppSettingDpSerialNumber As String = "GridShowSerialNumber"
    Public Const g_szAppSettingDpFrequnecyBand As String = "GridShowFrequencyBand"
    Public Const g_szAppSettingDpDisplayConfig As String = "GridShowConfig"
    Public Const g_szAppSettingDpHs1Firmware As String = "GridShowHs1Firmware"
    Public Const g_szAppSettingDpHs2Firmware As String = "GridShowHs2Firmware"
    Public Const g_szAppSettingDpHs3Firmware As String = "GridShowHs3Firmware"
    Public Const g_szAppSettingDpHs4Firmware As String = "GridShowHs4Firmware"
    Public Const g_szAppSettingDpSyslog As String = "GridShowSyslog"
    Public Const g_szAppSettingDpOperationHistory As String = "GridShowOperationHistory"
    Public Const g_szAppSettingDpTimestamp As String = "GridShowTimestamp"
    Public Const g_szAppSettingDpSeries As String = "GridShowSeries"
    Public Const g_szAppSettingDpHttps As String = "GridShowHttps"
    Public Const g_szAppSettingDpHs1Android As String = "GridShowHs1Android"
    Public Const g_szAppSettingDpHs2Android As String = "GridShowHs2Android"
    Public Const g_szAppSettingDpHs3Android As String = "GridShowHs3Android"
    Public Const g_szAppSettingDpHs4Android As String = "GridShowHs4Android"
    Public Const g_szAppSettingDpRemoteMoh As String = "GridShowRemoteMoh"

    ''' <summary>
    ''' Defaults are stored as strings so they can be compared with, or written back as, the raw
    ''' text of a config value.
    ''' </summary>
    Public Const g_szAppSettingDefValueDebugMode As String = "0"
    Public Const g_szAppSettingDefValueConcurrentThread As String = "20"
    Public Const g_szAppSettingDefValueFirmwareAutoMode As String = "1"
    Public Const g_szAppSettingDefValueEnableFirmware3600TftpMode As String = "0"
    Public Const g_szAppSettingDefValueLoginDeviceMethod As String = "1"
    Public Const g_szAppSettingDefValueCompareDownloadImageMode As String = "1"

    ''' <summary>
    ''' In seconds these are 4, 15, 100, 100 and 1200 (20 minutes), the upload limit being twelve
    ''' times the page and request limits.
    ''' </summary>
    Public Const g_szAppSettingDefValuePingMillisecondsTimeout As String = "4000"
    Public Const g_szAppSettingDefValueTelnetLoginMillisecondsTimeout As String = "15000"
    Public Const g_szAppSettingDefValueWebPageLoginMillisecondsTimeout As String = "100000"
    Public Const g_szAppSettingDefValueWebRequestMillisecondsTimeout As String = "100000"
    Public Const g_szAppSettingDefValueWebFileUploadMillisecondsTimeout As String = "1200000"

    ''' <summary>
    ''' "0" for WebScanDeviceApproach is the value of EWebScanDeviceApproach.Gen2Gen1, which
    ''' g_eWebScanDeviceApproach also starts with.
    ''' </summary>
    Public Const g_szAppSettingDefValueWebRequestReTry As String = "1"
    Public Const g_szAppSettingDefValueConcurrentThreadForUpload As String = "8"
    Public Const g_szAppSettingDefValueWebScanDeviceApproach As String = "0"
    Public Const g_szAppSettingDefValueModelsForAdminLogin As String = ""
    Public Const g_szAppSettingDefValueRebootBeforeUpload As String = "0"
    Public Const g_szAppSettingDefValueMonitorScanByMac As String = "0"
    ''' <summary>
    ''' One string flag, "1" or "0", per grid column; only Syslog and Series default to "0".
    ''' </summary>
    Public Const g_szAppSettingDefValueDisplayRoomNumber As String = "1"
    Public Const g_szAppSettingDefValueDisplayLine1Ext As String = "1"
    Public Const g_szAppSettingDefValueDisplayLine2Ext As String = "1"
    Public Const g_szAppSettingDefValueDisplayMacAddress As String = "1"
    Public Const g_szAppSettingDefValueDisplayIPAddress As String = "1"
    Public Const g_szAppSettingDefValueDisplayStatus As String = "1"
    Public Const g_szAppSettingDefValueDisplayBsFirmware As String = "1"
    Public Const g_szAppSettingDefValueDisplayModel As String = "1"
    Public Const g_szAppSettingDefValueDisplaySerialNumber As String = "1"
    Public Const g_szAppSettingDefValueDisplayFrequencyBand As String = "1"
    Public Const g_szAppSettingDefValueDisplayConfig As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs1Firmware As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs2Firmware As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs3Firmware As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs4Firmware As String = "1"
    Public Const g_szAppSettingDefValueDisplaySyslog As String = "0"
    Public Const g_szAppSettingDefValueDisplayOperationHistory As String = "1"
    Public Const g_szAppSettingDefValueDisplayTimestamp As String = "1"
    Public Const g_szAppSettingDefValueDisplaySeries As String = "0"
    Public Const g_szAppSettingDefValueDisplayHttps As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs1Android As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs2Android As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs3Android As String = "1"
    Public Const g_szAppSettingDefValueDisplayHs4Android As String = "1"
    Public Const g_szAppSettingDefValueDisplayRemoteMoh As String = "1"
#End Region
#Region "Enumeration"

    Public Enum SipConnectionState
        Init
        Ready
        Unknown
    End Enum

    Public Enum CurrentStation
        WriteConfigFile
        ImportConfigFile
        EditConfigFileParam
        LoadFirmware
        MonitorScan
        RebootDevice
        UpdateRootPwd
        UpdateGen2RootPwd
        ConfigPrintLog
        ConfigGen2PrintLog
        configPcapSettings
        HsDetection
    End Enum

    Public Enum OperationHistory
        WriteCfgSuccess
        WriteCfgFail
        ReadCfgSuccess
        ReadCfgFail
        UpdateFirmwareSuccess
        UpdateFirmwareFail
    End Enum

    ''' <summary>
    ''' The nine members name, in declaration order, the first nine fields of MonitorDeviceInfo,
    ''' from szRoomNumber to szBsFirmwareVer.
    ''' </summary>
    Public Enum ReportFieldNumber
        RoomNumber = 0
        Line1Extension = 1
        Line2Extension = 2
        IpAddress = 3
        MacId = 4
        RegisterStatus = 5
        HsInRangeIPEIGroup = 6
        HsOutOfRangeIPEIGroup = 7
        BsFirmwareVersion = 8
    End Enum

    Public Enum EmailTextReportContentSelect
        Full
        FailSetsOnly
    End Enum

    Public Enum SystemLogName
        Send_Test_Email
        Send_Monitoring_Report_Email
    End Enum

    Public Enum LoginProtocol
        Telnet
        Http
        Https
    End Enum

    Public Enum TimeUnit
        Minutes
        Hours
        Days
    End Enum

    Public Enum DebugMode
        User
        Engineer
        Admin
    End Enum

    ''' <summary>
    ''' None is -1, so the two real series take 0 and 1; ToString gives the member name, which is
    ''' how g_szSpreadsheetName gets its default.
    ''' </summary>
    Public Enum ModelSeries
        None = -1
        CTM_CL_Series
        LS_Series
    End Enum

    ''' <summary>
    ''' Login details for one device: credentials, the model series (None until set) and protocol
    ''' flags, with bIsHttps starting False.
    ''' </summary>
    Public Class LoginInfo
        Public szUsername As String
        Public szPwd As String
        Public eModelSeries As ModelSeries = ModelSeries.None
        Public iProtocol As Boolean
        Public bIsHttps As Boolean = False
    End Class

    Public Enum RunTimeMode
        Idle = 0
        IpRefresh = 1
        UpdateDeviceCfg = 2
        EditDeviceCfgParam = 3
        UpdateFirmware = 4
        CfgFileGenerate = 5
        ManualScan = 6
        ScheduleScan = 7
        DeviceReboot = 8
        UpdateRootPwd = 9
        UserSettingExcelGenerate = 10
        ConfigPrintLog = 11
        ConfigPcapSettings = 12
        HsConfigFileGenerate = 13
        RefreshSelectedDevices = 14
    End Enum

    ''' <summary>
    ''' Ok is 0 and every failure is negative. The four explicit starting points are &amp;H80000001,
    ''' &amp;H80010001, &amp;H80020001 and &amp;H80030001. Each unnumbered member is one more than
    ''' the member above it.
    ''' </summary>
    Public Enum ErrorCode
        Ok = 0
        ''' <summary>
        ''' GeneralError is Int32.MinValue + 1; DeviceNotFound is therefore -2147483646 and
        ''' MacInTableNotExist -2147483645.
        ''' </summary>
        GeneralError = -2147483647
        DeviceNotFound
        MacInTableNotExist
        MacRecordInMasterFileNotExist
        MacRecordInMasterFileDuplicated
        FileNotExisted
        ReadExcelFail
        WriteFileFail
        ExcelFieldOutOfLimit
        ExcelFieldDuplicated
        PingFunctionError
        TcpNoConnection
        TcpLoginMsgNotFound
        TcpLoginPwdNotFound
        TcpLoginPromptNotFound
        TcpStringNotFound
        TcpGoToRegisterStatusDirectoryFail
        TcpRegisterStatusFileNotFound
        TcpRegisterStatusMacNotMatched
        TcpWriteStringFail
        TcpCatWriteStringFail
        CfgEditFail
        CfgVerifyFail
        FileFormatFail
        WebStateInteractive
        WebStateLoaded
        WebStateLoading
        WebStateUnInitialized
        WebState401Unauthorized
        WebState501NotImplemented
        WebStringNotFound
        WebGoToUpgradeConfirmPageFail
        WebUpgradeConfirmFail
        WebUpgradeResultFail
        WebFirmwareVersionNotFound
        WebHsFirmwareVersionNotFound
        WebMacAddressNotFound
        WebRebootResultFail
        WebPageShowConnectionProblem
        DeviceWatchDogResetFail
        HistoryLogError
        ToolInitFileNotExisted
        ToolInitFileFieldNotExisted
        FolderCannotAccess
        FileCannotAccess
        StopRequest
        UpdatePasswordFail
        ExtensionInMasterFileNotExist
        ExtensionInMasterFileDuplicated
        ExtensionNotMatched
        SystemLogError
        ''' <summary>
        ''' Starts a second group at &amp;H80010001; the next member is set explicitly to one more.
        ''' </summary>
        ReadShpInitFileFail = -2147418111
        ShpInitFileIpRangeNotFound = -2147418110
        ''' <summary>
        ''' Third group at &amp;H80020001: SendEmailAlertFail is -2147352574 and
        ''' SmtpServerNameError, which follows implicitly, is -2147352573.
        ''' </summary>
        MonitorReportLogError = -2147352575
        SendEmailAlertFail = -2147352574
        SmtpServerNameError
        SmtpServerPortError
        UserNameError
        UserEmailAddressError
        EmailPasswordError
        RecipientEmailAddressError
        ''' <summary>
        ''' Fourth group at &amp;H80030001; the rest of the list counts up from here, so
        ''' TftpFileTransferFail is -2147287038.
        ''' </summary>
        OpenTftpServerFail = -2147287039
        TftpFileTransferFail
        ReadFirmwareVersionFail
        FirmwareVersionNotMatched
        HsFirmwareVersionNotMatched
        ImageFileTypeMisMatched
        SyslogFeatureNotSupport
        CannotRemoveHsSynchronizationStatusReq
        CannotRemoveReportHsSynchronizationStatus
        CannotReadReportHsSynchronizationStatus
        HsSynchronizationStatusReportNotFound
        HsSynchronizationStatusReportFormatError
        ExtColumnInMasterFileNotExist
        WebUnableToConnectToRemoteServer
        WebLoginFail
        WebHsFirmwareSameVerUploadAlready
        CannotSaveBaseSettings
        CannotSaveBaseSettingsCallInProgress
        CannotSaveBaseSettingsConfigFileError
        WebUpgradeResultFailCallInProgress
        WebUpgradeResultFailInvalidBsFirmwareFile
        WebUpgradeResultFailInvalidHsFirmwareFile
        WebUpgradeResultFailInvalidMohFile
        WebLoginReachLimitOfLoginAttempt
        ExtRecordInMasterFileNotExist
        ColumnInMasterFileNotExist
        MacColumnInMasterFileNotExist
        FileOpenByOtherProcess
        IllegalRowContentInExcelSheet
    End Enum

    ''' <summary>
    ''' The order in which a scan tries device generations and protocols; the two-part names try
    ''' both generations in the order written.
    ''' </summary>
    Public Enum EWebScanDeviceApproach
        Gen2Gen1 = 0
        Gen1Gen2 = 1
        Gen1 = 2
        Gen1Http = 3
        Gen1Https = 4
        Gen2 = 5
        Gen2Http = 6
        Gen2Https = 7
    End Enum

    Public Enum EHandsetLinkStatus
        None = 0
        Synchronized = 1
        OutOfRange = 2
    End Enum

    Public Enum EHandsetRegStatus
        None = 0
        Registered = 1
        Unregistered = 2
    End Enum

    ''' <summary>
    ''' Members 0 to 24 follow nearly the same order as the GridShow keys, except that CfgVer (9)
    ''' comes before FrequencyBand (10), where the keys have FrequencyBand before Config. The four
    ''' link-status members, 25 to 28, have no GridShow key.
    ''' </summary>
    Public Enum ESipPhoneStatus
        RoomNumber = 0
        Line1Extension = 1
        Line2Extension = 2
        MacAddress = 3
        IPAddress = 4
        Status = 5
        CurrentFirmware = 6
        ModelNumber = 7
        SerialNumber = 8
        CfgVer = 9
        FrequencyBand = 10
        Hs1Ver = 11
        Hs2Ver = 12
        Hs3Ver = 13
        Hs4Ver = 14
        SyslogStatus = 15
        OperationHistory = 16
        TimeStamp = 17
        ModelSeries = 18
        HttpHttps = 19
        Hs1AndroidVer = 20
        Hs2AndroidVer = 21
        Hs3AndroidVer = 22
        Hs4AndroidVer = 23
        RemoteMOH = 24
        Hs1LinkStatus = 25
        Hs2LinkStatus = 26
        Hs3LinkStatus = 27
        Hs4LinkStatus = 28
    End Enum

    ''' <summary>
    ''' Besides being the message box title, this text is what InstanceToAppHWnd searches for in
    ''' window captions, so renaming it changes which windows that search finds.
    ''' </summary>
    Public Const APP_TITLE As String = "Hotel SIP Phone Administration Tool"
    Public Const ERR_MSG_SELECT_TARGET_DEVICES As String = "Please select target device(s)"
    Public Enum EVENT_MSG
        ShowMainWindow = 1
    End Enum
    ''' <summary>
    ''' Standard Win32 message number (74) used by SendEvtMsg; the receiver gets a COPYDATASTRUCT
    ''' through lParam.
    ''' </summary>
    Public Const WM_COPYDATA As Integer = &H4A
    ''' <summary>
    ''' Win32 power notification message; the PBT values that follow are its wParam codes for a
    ''' suspend query and a resume.
    ''' </summary>
    Public Const WM_POWERBROADCAST As Int32 = &H218
    Public Const PBT_APMQUERYSUSPEND As Integer = 0
    Public Const PBT_APMRESUMESUSPEND As Integer = 7

    ''' <summary>
    ''' uCmd value for GetWindow that steps to the next window in Z order; InstanceToAppHWnd walks
    ''' the window list with it.
    ''' </summary>
    Private Const GW_HWNDNEXT = 2

    Public Enum HsMenuConfigMode
        Option66
        PushConfig
    End Enum

    ''' <summary>
    ''' Station numbers that frmMain.ButtonEnable takes (0 to 10), named after the job or button
    ''' that locks the controls.
    ''' </summary>
    Public Enum eButtonEnableCmd
        cmdStartChangeAllPwd_temp = 6
        cmdStartChangeAllPwd = 7
        cmdPrintLogUpdate = 8
    End Enum

    Public Enum ECurrentButton
        cmdSipPhoneScan = 4
        cmdDeviceReboot = 5
    End Enum

    Public Enum ButtonEnableMode
        DisableAll = 4
    End Enum

    Public Enum DeviceStateGUI
        Cancel = 5
    End Enum

    Public Enum enuSelectedTabPageIndex
        TAB_PAGE_INDEX_IMPORT_CONFIG_IP_RANGE = 1
        TAB_PAGE_INDEX_EDIT_CONFIG_PARAM = 2
    End Enum

    Public Enum HsHotelIconMode
        MMC_HOTEL_ICON_MODE_SMALL = 0
        MMC_HOTEL_ICON_MODE_LARGE = 1
    End Enum

    Public Enum HsHotelInfoMode
        MMC_HOTEL_INFO_MODE_ROSEWOOD = 0
        MMC_HOTEL_INFO_MODE_LORRITRA = 1
        MMC_HOTEL_INFO_MODE_CYNOREL_PALACE = 2
        MMC_HOTEL_INFO_MODE_EMPTY = 254
        MMC_HOTEL_INFO_MODE_NONE = 255
    End Enum

    Public Enum HsInfoKeyMode
        MMC_INFO_KEY_MODE_VOICEMAIL = 0
        MMC_INFO_KEY_MODE_SOS = 1
    End Enum

    Public Enum HsMenuImageID
        MMC_IMAGE_ID_MENU_LIST_AC_1 = 0
        MMC_IMAGE_ID_MENU_LIST_AC_2 = 1
        MMC_IMAGE_ID_MENU_LIST_AC_3 = 2
        MMC_IMAGE_ID_MENU_LIST_AC_4 = 3
        MMC_IMAGE_ID_MENU_LIST_AC_5 = 4
        MMC_IMAGE_ID_MENU_LIST_AC_6 = 5
        MMC_IMAGE_ID_MENU_LIST_AC_7 = 6
        MMC_IMAGE_ID_MENU_LIST_AC_8 = 7
        MMC_IMAGE_ID_MENU_LIST_AC_9 = 8
        MMC_IMAGE_ID_MENU_LIST_AC_10 = 9
        MMC_IMAGE_ID_MENU_LIST_AC_11 = 10
        MMC_IMAGE_ID_MENU_LIST_AC_12 = 11
        MMC_IMAGE_ID_MENU_LIST_AC_13 = 12
        MMC_IMAGE_ID_MENU_LIST_AC_14 = 13
        MMC_IMAGE_ID_MENU_LIST_AC_15 = 14
        MMC_IMAGE_ID_MENU_LIST_AC_16 = 15
        MMC_IMAGE_ID_MENU_LIST_CO_1 = 16
        MMC_IMAGE_ID_MENU_LIST_CO_2 = 17
        MMC_IMAGE_ID_MENU_LIST_CO_3 = 18
        MMC_IMAGE_ID_MENU_LIST_CO_4 = 19
        MMC_IMAGE_ID_MENU_LIST_CO_5 = 20
        MMC_IMAGE_ID_MENU_LIST_CO_6 = 21
        MMC_IMAGE_ID_MENU_LIST_EM_1 = 22
        MMC_IMAGE_ID_MENU_LIST_EM_2 = 23
        MMC_IMAGE_ID_MENU_LIST_EM_3 = 24
        MMC_IMAGE_ID_MENU_LIST_EM_4 = 25
        MMC_IMAGE_ID_MENU_LIST_EM_5 = 26
        MMC_IMAGE_ID_MENU_LIST_EM_6 = 27
        MMC_IMAGE_ID_MENU_LIST_FD_1 = 28
        MMC_IMAGE_ID_MENU_LIST_FD_2 = 29
        MMC_IMAGE_ID_MENU_LIST_FD_3 = 30
        MMC_IMAGE_ID_MENU_LIST_FD_4 = 31
        MMC_IMAGE_ID_MENU_LIST_FD_5 = 32
        MMC_IMAGE_ID_MENU_LIST_FD_6 = 33
        MMC_IMAGE_ID_MENU_LIST_FD_7 = 34
        MMC_IMAGE_ID_MENU_LIST_FD_8 = 35
        MMC_IMAGE_ID_MENU_LIST_FD_9 = 36
        MMC_IMAGE_ID_MENU_LIST_FD_10 = 37
        MMC_IMAGE_ID_MENU_LIST_FD_11 = 38
        MMC_IMAGE_ID_MENU_LIST_FD_12 = 39
        MMC_IMAGE_ID_MENU_LIST_GP_1 = 40
        MMC_IMAGE_ID_MENU_LIST_GP_2 = 41
        MMC_IMAGE_ID_MENU_LIST_GP_3 = 42
        MMC_IMAGE_ID_MENU_LIST_GP_4 = 43
        MMC_IMAGE_ID_MENU_LIST_GP_5 = 44
        MMC_IMAGE_ID_MENU_LIST_GP_6 = 45
        MMC_IMAGE_ID_MENU_LIST_GP_7 = 46
        MMC_IMAGE_ID_MENU_LIST_GP_8 = 47
        MMC_IMAGE_ID_MENU_LIST_GP_9 = 48
        MMC_IMAGE_ID_MENU_LIST_GP_10 = 49
        MMC_IMAGE_ID_MENU_LIST_GP_11 = 50
        MMC_IMAGE_ID_MENU_LIST_GP_12 = 51
        MMC_IMAGE_ID_MENU_LIST_GP_13 = 52
        MMC_IMAGE_ID_MENU_LIST_GP_14 = 53
        MMC_IMAGE_ID_MENU_LIST_GP_15 = 54
        MMC_IMAGE_ID_MENU_LIST_GP_16 = 55
        MMC_IMAGE_ID_MENU_LIST_GP_17 = 56
        MMC_IMAGE_ID_MENU_LIST_HB_1 = 57
        MMC_IMAGE_ID_MENU_LIST_HB_2 = 58
        MMC_IMAGE_ID_MENU_LIST_HB_3 = 59
        MMC_IMAGE_ID_MENU_LIST_HB_4 = 60
        MMC_IMAGE_ID_MENU_LIST_HB_5 = 61
        MMC_IMAGE_ID_MENU_LIST_HB_6 = 62
        MMC_IMAGE_ID_MENU_LIST_HB_7 = 63
        MMC_IMAGE_ID_MENU_LIST_HB_8 = 64
        MMC_IMAGE_ID_MENU_LIST_HB_9 = 65
        MMC_IMAGE_ID_MENU_LIST_HK_1 = 66
        MMC_IMAGE_ID_MENU_LIST_HK_2 = 67
        MMC_IMAGE_ID_MENU_LIST_HK_3 = 68
        MMC_IMAGE_ID_MENU_LIST_HK_4 = 69
        MMC_IMAGE_ID_MENU_LIST_IN_1 = 70
        MMC_IMAGE_ID_MENU_LIST_IN_2 = 71
        MMC_IMAGE_ID_MENU_LIST_IN_3 = 72
        MMC_IMAGE_ID_MENU_LIST_IN_4 = 73
        MMC_IMAGE_ID_MENU_LIST_IN_5 = 74
        MMC_IMAGE_ID_MENU_LIST_IN_6 = 75
        MMC_IMAGE_ID_MENU_LIST_IN_7 = 76
        MMC_IMAGE_ID_MENU_LIST_IN_8 = 77
        MMC_IMAGE_ID_MENU_LIST_IN_9 = 78
        MMC_IMAGE_ID_MENU_LIST_IN_10 = 79
        MMC_IMAGE_ID_MENU_LIST_IN_11 = 80
        MMC_IMAGE_ID_MENU_LIST_IN_12 = 81
        MMC_IMAGE_ID_MENU_LIST_IN_13 = 82
        MMC_IMAGE_ID_MENU_LIST_IN_14 = 83
        MMC_IMAGE_ID_MENU_LIST_IN_15 = 84
        MMC_IMAGE_ID_MENU_LIST_IN_16 = 85
        MMC_IMAGE_ID_MENU_LIST_IN_17 = 86
        MMC_IMAGE_ID_MENU_LIST_IN_18 = 87
        MMC_IMAGE_ID_MENU_LIST_IN_19 = 88
        MMC_IMAGE_ID_MENU_LIST_IN_20 = 89
        MMC_IMAGE_ID_MENU_LIST_IN_21 = 90
        MMC_IMAGE_ID_MENU_LIST_IN_22 = 91
        MMC_IMAGE_ID_MENU_LIST_IN_23 = 92
        MMC_IMAGE_ID_MENU_LIST_MS_1 = 93
        MMC_IMAGE_ID_MENU_LIST_MS_2 = 94
        MMC_IMAGE_ID_MENU_LIST_MS_3 = 95
        MMC_IMAGE_ID_MENU_LIST_MS_4 = 96
        MMC_IMAGE_ID_MENU_LIST_MS_5 = 97
        MMC_IMAGE_ID_MENU_LIST_MS_6 = 98
        MMC_IMAGE_ID_MENU_LIST_MT_1 = 99
        MMC_IMAGE_ID_MENU_LIST_MT_2 = 100
        MMC_IMAGE_ID_MENU_LIST_MT_3 = 101
        MMC_IMAGE_ID_MENU_LIST_OP_1 = 102
        MMC_IMAGE_ID_MENU_LIST_OP_2 = 103
        MMC_IMAGE_ID_MENU_LIST_OP_3 = 104
        MMC_IMAGE_ID_MENU_LIST_OP_4 = 105
        MMC_IMAGE_ID_MENU_LIST_OP_5 = 106
        MMC_IMAGE_ID_MENU_LIST_OP_6 = 107
        MMC_IMAGE_ID_MENU_LIST_OP_7 = 108
        MMC_IMAGE_ID_MENU_LIST_OP_8 = 109
        MMC_IMAGE_ID_MENU_LIST_OP_9 = 110
        MMC_IMAGE_ID_MENU_LIST_OP_10 = 111
        MMC_IMAGE_ID_MENU_LIST_OP_11 = 112
        MMC_IMAGE_ID_MENU_LIST_OP_12 = 113
        MMC_IMAGE_ID_MENU_LIST_OP_13 = 114
        MMC_IMAGE_ID_MENU_LIST_OP_14 = 115
        MMC_IMAGE_ID_MENU_LIST_OP_15 = 116
        MMC_IMAGE_ID_MENU_LIST_RS_1 = 117
        MMC_IMAGE_ID_MENU_LIST_RS_2 = 118
        MMC_IMAGE_ID_MENU_LIST_RS_3 = 119
        MMC_IMAGE_ID_MENU_LIST_RS_4 = 120
        MMC_IMAGE_ID_MENU_LIST_RS_5 = 121
        MMC_IMAGE_ID_MENU_LIST_RS_6 = 122
        MMC_IMAGE_ID_MENU_LIST_RS_7 = 123
        MMC_IMAGE_ID_MENU_LIST_RS_8 = 124
        MMC_IMAGE_ID_MENU_LIST_RS_9 = 125
        MMC_IMAGE_ID_MENU_LIST_RS_10 = 126
        MMC_IMAGE_ID_MENU_LIST_RS_11 = 127
        MMC_IMAGE_ID_MENU_LIST_RS_12 = 128
        MMC_IMAGE_ID_MENU_LIST_RS_13 = 129
        MMC_IMAGE_ID_MENU_LIST_RS_14 = 130
        MMC_IMAGE_ID_MENU_LIST_RS_15 = 131
        MMC_IMAGE_ID_MENU_LIST_RS_16 = 132
        MMC_IMAGE_ID_MENU_LIST_RS_17 = 133
        MMC_IMAGE_ID_MENU_LIST_RS_18 = 134
        MMC_IMAGE_ID_MENU_LIST_RS_19 = 135
        MMC_IMAGE_ID_MENU_LIST_TR_1 = 136
        MMC_IMAGE_ID_MENU_LIST_TR_2 = 137
        MMC_IMAGE_ID_MENU_LIST_TR_3 = 138
        MMC_IMAGE_ID_MENU_LIST_TR_4 = 139
        MMC_IMAGE_ID_MENU_LIST_TR_5 = 140
        MMC_IMAGE_ID_MENU_LIST_TR_6 = 141
        MMC_IMAGE_ID_MENU_LIST_TR_7 = 142
        MMC_IMAGE_ID_MENU_LIST_TR_8 = 143
        MMC_IMAGE_ID_MENU_LIST_TT_11 = 144
        MMC_IMAGE_ID_MENU_LIST_TT_12 = 145
        MMC_IMAGE_ID_MENU_LIST_TT_13 = 146
        MMC_IMAGE_ID_MENU_LIST_TT_14 = 147
        MMC_IMAGE_ID_MENU_LIST_TT_15 = 148
        MMC_IMAGE_ID_MENU_LIST_VA_1 = 149
        MMC_IMAGE_ID_MENU_LIST_VA_2 = 150
        MMC_IMAGE_ID_MENU_LIST_VA_3 = 151
        MMC_IMAGE_ID_MENU_LIST_VA_4 = 152
        MMC_IMAGE_ID_MENU_LIST_VA_5 = 153
        MMC_IMAGE_ID_MENU_LIST_WU_1 = 154
        MMC_IMAGE_ID_MENU_LIST_WU_2 = 155
        MMC_IMAGE_ID_MENU_LIST_WU_3 = 156
        MMC_IMAGE_ID_MENU_LIST_WU_4 = 157
        MMC_IMAGE_ID_MENU_LIST_WU_5 = 158
        ''' <summary>
        ''' Fixed icon IDs start at 16384 (&amp;H4000), well above the menu-list IDs, which run 0 to
        ''' 158 without gaps.
        ''' </summary>
        MMC_IMAGE_ID_HOME = 16384
        MMC_IMAGE_ID_SIGNAL_STATUS_NOTRANGE_IMAGE = 16385
        MMC_IMAGE_ID_SIGNAL_STATUS_VERYLOW_IMAGE = 16386
        MMC_IMAGE_ID_SIGNAL_STATUS_LOW_IMAGE = 16387
        MMC_IMAGE_ID_SIGNAL_STATUS_MEDIUM_IMAGE = 16388
        MMC_IMAGE_ID_SIGNAL_STATUS_FULL_IMAGE = 16389
        MMC_IMAGE_ID_SIGNAL_STATUS_VERY_FULL_IMAGE = 16390
        MMC_IMAGE_ID_HOTEL_L1_BMP = 16391
        MMC_IMAGE_ID_HOTEL_L2_BMP = 16392
        MMC_IMAGE_ID_BATTERY_STATUS_EMPTY_IMAGE = 16393
        MMC_IMAGE_ID_BATTERY_STATUS_EMPTY_ANIICON_IMAGE = 16394
        MMC_IMAGE_ID_BATTERY_STATUS_VERYLOW_IMAGE = 16395
        MMC_IMAGE_ID_BATTERY_STATUS_MEDIUM_IMAGE = 16396
        MMC_IMAGE_ID_BATTERY_STATUS_GOOD_IMAGE = 16397
        MMC_IMAGE_ID_BATTERY_STATUS_FULL_IMAGE = 16398
        MMC_IMAGE_ID_BATTERY_STATUS_CHARGING_IMAGE = 16399
        MMC_IMAGE_ID_WAITING_1 = 16400
        MMC_IMAGE_ID_WAITING_2 = 16401
        MMC_IMAGE_ID_WAITING_3 = 16402
        MMC_IMAGE_ID_VOICEMAIL = 16403
        MMC_IMAGE_ID_MENU_ARROW_UP = 16404
        MMC_IMAGE_ID_MENU_ARROW_DOWN = 16405
        MMC_IMAGE_ID_MENU_ARROW_UP_DOWN = 16406
        MMC_IMAGE_ID_SPEAKER_VOL_1 = 16407
        MMC_IMAGE_ID_SPEAKER_VOL_2 = 16408
        MMC_IMAGE_ID_SPEAKER_VOL_3 = 16409
        MMC_IMAGE_ID_SPEAKER_VOL_4 = 16410
        ''' <summary>
        ''' 65535 is the largest unsigned 16-bit value; HsMenuTextID and HsMenuType use the same
        ''' value for their defaults.
        ''' </summary>
        MMC_IMAGE_ID_DEFAULT = 65535
    End Enum

    Public Enum HsMenuTextID
        MMC_TEXT_ID_HOUSEKEEPING = 1
        MMC_TEXT_ID_IN_ROOM_DINING = 2
        MMC_TEXT_ID_SPA = 3
        MMC_TEXT_ID_CONCIERGE = 4
        MMC_TEXT_ID_FRONT_DESK = 5
        MMC_TEXT_ID_OPERATOR = 6
        MMC_TEXT_ID_MESSAGE = 7
        MMC_TEXT_ID_WAKEUP = 8
        MMC_TEXT_ID_BUTLER_SERVICE = 9
        MMC_TEXT_ID_ROOM_TO_ROOM_CALL = 10
        MMC_TEXT_ID_LOCAL_CALL = 11
        MMC_TEXT_ID_IDD_CALL = 12
        MMC_TEXT_ID_ROSEWOOD_MENU_BUTLER = 13
        MMC_TEXT_ID_ROSEWOOD_MENU_GUEST_SERVICES = 14
        MMC_TEXT_ID_ROSEWOOD_MENU_CONCIERGE = 15
        MMC_TEXT_ID_ROSEWOOD_MENU_IN_ROOM_DINING = 16
        MMC_TEXT_ID_ROSEWOOD_MENU_RECEPTION = 17
        MMC_TEXT_ID_ROSEWOOD_MENU_SERVICE_CENTRE = 18
        MMC_TEXT_ID_ROSEWOOD_MENU_HOTEL_DINING = 19
        MMC_TEXT_ID_ROSEWOOD_MENU_PELRETEC = 20
        MMC_TEXT_ID_CYNOREL_PALACE_MENU_PELRETEC = 21
        MMC_TEXT_ID_SK_NEXT = 22
        MMC_TEXT_ID_SK_OK = 23
        MMC_TEXT_ID_SK_REDIAL = 24
        MMC_TEXT_ID_SK_CALL = 25
        MMC_TEXT_ID_NOTI_ENTER_ROOM_NUMBER = 26
        MMC_TEXT_ID_NOTI_ENTER_PHONE_NUMBER = 27
        MMC_TEXT_ID_NOTI_ENTER_IDD_NUMBER = 28
        MMC_TEXT_ID_NOTI_ENTER_NUMBER = 29
        MMC_TEXT_ID_VOICE_MESSAGE = 30
        MMC_TEXT_ID_TELEPHONE_CALL = 31
        MMC_TEXT_ID_HOTEL_SERVICE = 32
        MMC_TEXT_ID_DINING = 33
        MMC_TEXT_ID_BUTLER_SERVICE_MODE = 34
        MMC_TEXT_ID_VT_HOME = 35
        MMC_TEXT_ID_ALVOLIO_AMICI = 36
        MMC_TEXT_ID_ALVOLIO_DINING = 37
        MMC_TEXT_ID_OK = 38
        MMC_TEXT_ID_SELECT = 39
        MMC_TEXT_ID_VT_MORE = 40
        MMC_TEXT_ID_EMERGENY_CALL = 41
        MMC_TEXT_ID_DEFAULT = 65535
    End Enum

    Public Enum HsMenuType
        MENU_TYPE_NONE = 0
        MENU_TYPE_SUBMENU = 1
        MENU_TYPE_PREDIAL = 2
        MENU_TYPE_PREDIAL_ROOM = 3
        MENU_TYPE_PREDIAL_LOCAL = 4
        MENU_TYPE_PREDIAL_IDD = 5
        MENU_TYPE_RESTAURANTS = 6
        MENU_TYPE_DIAL = 7
        MENU_TYPE_SPDIAL = 8
        MENU_TYPE_VOICE_MESSAGE = 9
        MENU_TYPE_FULLMENU = 10
        MENU_DEFAULT = 65535
    End Enum

    Public Enum HsRestaurantInfoMode
        MMC_RESTAURANTS_INFO_MODE_HANDSET = 0
        MMC_RESTAURANTS_INFO_MODE_BASE = 255
    End Enum

    Public Enum HsSystemLineMode
        MMC_SYSTEM_LINE_MODE_SINGLE = 0
        MMC_SYSTEM_LINE_MODE_MULTIPLE = 255
    End Enum

    Public Delegate Sub g_delGuiSelectionDroppedDown()
#End Region

#Region "Class"
    ''' <summary>
    ''' One monitored device as text fields; nothing here is parsed or checked, so empty or Nothing
    ''' fields are possible.
    ''' </summary>
    Public Class MonitorDeviceInfo
        Public szRoomNumber As String
        Public szLine1Extension As String
        Public szLine2Extension As String
        Public szIpAddress As String
        Public szMac As String
        Public szRegisterStatus As String
        Public szHsInRangeIPEI As String
        Public szHsOutOfRangeIPEI As String
        Public szBsFirmwareVer As String
        Public szBsSerialNumber As String
        Public szBsFrequnecyBand As String
    End Class

#End Region

#Region "Variable"
    ''' <summary>
    ''' Default window for SendEvtMsg when the caller passes handle 0.
    ''' </summary>
    Public g_iMainWindowHandle As Integer
    Public g_oCfgThread As clsCfgThread
    Public g_oFirmwareThread As clsFirmwareThread
    Public g_SL As clsSpreadSheetLight
    ''' <summary>
    ''' SendEvtMsg declares a local of the same name, so that method never touches this module-level
    ''' copy.
    ''' </summary>
    Public oCopyStruct As COPYDATASTRUCT
    Public g_oEmailAlert As clsEmailAlert
    'For checking enable or disable printLog function.
    Public g_bEnableGen1PrintLog As Boolean
    Public g_iStartAndStopScheduleScanShowButtonXPos As Integer
    Public g_iStartAndStopScheduleScanShowButtonYPos As Integer
    Public g_iStartAndStopScheduleScanHideButtonXPos As Integer
    Public g_iStartAndStopScheduleScanHideButtonYPos As Integer
    Public g_oFormState As Object
    ''' <summary>
    ''' Thread counts; their app.config defaults are 20 and 8.
    ''' </summary>
    Public g_iConcurrentThread As Integer
    Public g_iConcurrentThreadForUpload As Integer
    Public g_szOpenFileDialogPath As String
    Public g_szOpenSingleConfigFileDialogPath As String
    Public g_iToolRunTimeStatus As Integer
    Public g_iTextReportContentFormatIndex As Integer
#End Region

#Region "Constant"
    ' Max of thread control
    Public g_iMaxOfCfgThread As Integer
    Public g_iMaxOfRebootThread As Integer
    Public g_iMaxOfDelHsThread As Integer
    Public g_iMaxOfSearchHsThread As Integer
    Public Const Global_iWM_QUIT = &H10 ' End session WM_KILL_SHP_TOOL
    Public g_aszExcelCfgName() As String
    Public g_aszExcelFieldName() As String

    Public g_iPingMillisecondsTimeout As Integer
    Public g_iTelnetLoginMillisecondsTimeout As Integer

    Public g_bConfigSingleParamMode As Boolean
    Public g_bPrintLogEnable As Boolean
    Public g_bLsSeriesPrintLogEnable As Boolean
    Public g_iMaxOfDlThread As Integer

    Public g_iWebPageLoginMillisecondsTimeout As Integer
    Public g_iWebRequestMillisecondsTimeout As Integer
    Public g_iWebFileUploadMillisecondsTimeout As Integer

    Public g_iWebRequestReTry As Integer

    Public g_bScanMasterConfigFileNeed As Boolean

    Public g_bIsWebLogin As Boolean
#End Region

#Region "Variable"
    Public g_bScheduleScanMode As Boolean 'for email alert mode
    Public g_szEmailAlertMode As Boolean
    Public g_szStartTime As String
    Public g_iTimeSlot As Integer
    Public g_szReportStartTime As String
    Public g_szReportEndTime As String
    Public g_szSchedulePrepareIpRangeInReport As String
    Public g_szSummaryReportInTab As String

    'smtp server config
    Public g_szEmailSmtpServer As String
    Public g_iEmailSmtpPort As Integer
    Public g_szEmailUserName As String
    Public g_szEmailFrom As String
    Public g_szEmailPwd As String
    Public g_szEmailTo As String
    Public g_bRequireSSL As Boolean
    Public g_szCurrentLoginId As String 'for login phone
    Public g_szCurrentLoginPwd As String
    Public g_szNewPassword As String
#End Region

    ''' <summary>
    ''' Created unsignaled; each Set releases exactly one waiter, after which the event resets by
    ''' itself.
    ''' </summary>
    Public g_whTextWait As New Threading.AutoResetEvent(False)
    ''' <summary>
    ''' Trim set for text lines. It includes vbLf because the list files are split on the CR only,
    ''' which leaves each following line starting with an LF.
    ''' </summary>
    Public ReadOnly g_acTextLineTrimChars() As Char = New Char() {vbCr, vbLf, vbTab, " "}
    ''' <summary>
    ''' Model name to clsModel; LoadAllModelListFile clears and refills it, and the first entry for
    ''' a name wins.
    ''' </summary>
    Public g_dicAllModel As New Dictionary(Of String, clsModel)

    'HotelMenuConfig
    Public g_iHsMenuConfigMode As Integer

    Public g_frmEnterModelsLoginPwd As frmEnterModelsLoginPwd
    Public g_frmMain As frmMain
    Public g_bDeviceConfigThreadEnd As Boolean = True
    Public g_bSendEmailThreadEnd As Boolean = True
    ''' <summary>
    ''' Devices keyed by string; g_oSipPhoneDictionaryLock and g_oChangeCurrentLoginIdPwd are among
    ''' the lock objects declared next to it.
    ''' </summary>
    Public g_dictSipPhone As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Plain objects used only as SyncLock targets; each guards its own resource, so code touching
    ''' that resource must take the same object.
    ''' </summary>
    Public g_oWriteOperationLogLock As Object = New Object()
    Public g_oWriteMonitorReportLock As Object = New Object()
    Public g_oSyncLockSipPhoneStatusGrid As Object = New Object()
    Public g_oScanDiscoveryPingLock As Object = New Object()
    Public g_oScanDiscoveryIpLock As Object = New Object()
    Public g_oPingLock As Object = New Object()
    Public g_oSipPhoneDictionaryLock As Object = New Object()
    Public g_oWriteCfgLock As Object = New Object()
    Public g_oSipStatusUpdateLock As Object = New Object()
    Public g_oRebootDeviceLock As Object = New Object()
    Public g_oDelHsDeviceLock As Object = New Object()
    Public g_oSearchHsDeviceLock As Object = New Object()
    Public g_oUpdatePwdLock As Object = New Object()
    Public g_oReturnCfgDefaultLineContent As Object = New Object()

    Public g_szSystemLogFolderPath As String = "" 'c:\temp\log
    ''' <summary>
    ''' Fixed en-US culture, so numbers and dates formatted with it do not change with the machine's
    ''' regional settings.
    ''' </summary>
    Public oCIintl As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' Stores a DebugMode value as an Integer and starts at User (0).
    ''' </summary>
    Public g_iDebugMode As Integer = DebugMode.User
    Public g_szMsgBoxTitle As String = APP_TITLE
    Public g_szShpToolFilePath As String = ""
    Public g_szDataPath As String = ""
    Public g_bStopRequest As Boolean = False
    Public g_bNeedRefreshIpTable As Boolean = False
    Public g_oAccessExcelLock As New Object
    Public g_szMasterFilePath As String = ""
    Public g_szGoldenCtmClSeriesCfgFolderPath As String = ""
    Public g_szGoldenLsSeriesCfgFolderPath As String = ""

    Public g_aszExcelDefaultCfgToFieldName As String()
    Public g_aszExcelDefaultParams As String()
    ''' <summary>
    ''' Outer key is a config name; the inner dictionary maps an Integer key to a line of text.
    ''' </summary>
    Public g_dictCtmClSeriesGoldenMasterCfgNameToContent As New Dictionary(Of String, Dictionary(Of Integer, String))

    Public g_dictPrintLogFieldToParams As New Dictionary(Of String, String)
    Public g_dictLsSeriesPrintLogFieldToParams As New Dictionary(Of String, String)

    Public g_szCtmClSeriesFirmwareFilePath As String = ""
    Public g_szLsSeriesFirmwareFilePath As String = ""
    Public g_szLsSeriesHsFirmwareFilePath As String = ""
    Public g_szLsSeriesDskFirmwareFilePath As String = ""
    Public g_szLsSeriesRemoteMohFilePath As String = ""
    Public g_bHttpWebRequestDownloadMode As Boolean = True
    Public g_bEnableFirmware3600TftpMode As Boolean = True
    Public g_bCompareDownloadImageMode As Boolean = True

    Public g_oTftpServerLock As New Object
    Public g_szTftpServerIP As String = ""

    ''' <summary>
    ''' Matches the "0" default of the WebScanDeviceApproach setting.
    ''' </summary>
    Public g_eWebScanDeviceApproach As EWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
    Public g_szModelsForAdminLogin As String = ""
    Public g_bRebootBeforeUpload As Boolean = True
    Public g_bMonitorScanByMac As Boolean = False
    Public g_szScanMasterFilePath As String = ""
    ''' <summary>
    ''' ModelSeries.CTM_CL_Series.ToString yields "CTM_CL_Series", so the default sheet name follows
    ''' the enum member name.
    ''' </summary>
    Public g_szSpreadsheetName As String = ModelSeries.CTM_CL_Series.ToString
    Public g_szLoginLsSeriesAdminId As String = "admin"
    Public g_szLoginLSSeriesAdminPwd As String = ""
    Public g_szLoginCtmClSeriesAdminId As String = "root"
    Public g_szLoginCtmClSeriesAdminPwd As String = ""
    Public g_oChangeCurrentLoginIdPwd As New Object 'to avoid thread conflict with g_dictSipPhone dic.
    ''' <summary>
    ''' Same nested shape as the golden-config dictionary: outer name, then Integer index to string
    ''' value.
    ''' </summary>
    Public g_dictHsMenuNameToIndexValue As New Dictionary(Of String, Dictionary(Of Integer, String))
    Public g_szHsMenuCurrentTag As String = ""
    Public g_szHsMenuLinkupTableFilePath As String = ""
    Public g_szHsMenuFilePath As String = ""
    Public g_szHsCustomMenuForPushConfigFilePath As String = ""
    Public g_szHsCustomMenuForOption66ConfigFilePath As String = ""
    Public g_szHsCustomMenuConfigFolderPath As String = ""

#Region "For model list tip"
    Public g_szCtmClSeriesModelListTip As String = ""
    Public g_szLsSeriesModelListTip As String = ""

#End Region
#Region "regarding web service ip"
    ''' <summary>
    ''' ANSI entry point of the shell's ShellExecute; strings are marshalled as single-byte text.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" ( _
ByVal hwnd As Int32, ByVal lpOperation As String, ByVal lpFile As String, _
ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Int32) As Int32
#End Region

    Public Declare Function GetDesktopWindow Lib "user32.dll" () As Int32
    ''' <summary>
    ''' ANSI FindWindow. Passing Nothing for both class and title matches any window, which
    ''' InstanceToAppHWnd uses to get a first handle to start from.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Int32
    ''' <summary>
    ''' SendMessage with plain Integer parameters; SendMessage2 below is the same export with lParam
    ''' declared ByRef COPYDATASTRUCT.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal Hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Int32
    ''' <summary>
    ''' Auto picks the Unicode or ANSI form of the WinINet call; the option buffer is passed as a
    ''' raw pointer with its byte length.
    ''' </summary>
    Public Declare Auto Function InternetSetOption Lib "wininet.dll" Alias "InternetSetOption" _
    (ByVal hInternet As IntPtr, ByVal dwOption As Integer, _
     ByVal lpBuffer As IntPtr, ByVal dwBufferLength As Integer) As Boolean

    'Declaring a function from USER32.DLL
    Public Declare Function SendMessage2 Lib "User32.dll" _
    Alias "SendMessageA" _
    (ByVal hWnd As Integer, ByVal Msg As Integer, _
    ByVal wParam As Integer, ByRef lParam As COPYDATASTRUCT) _
    As Integer

    ''' <summary>
    ''' The empty body is never run; DllImport binds the call to the user32 export and copies at
    ''' most cch characters into the StringBuilder.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll")> _
    Public Function GetWindowText( _
     ByVal hwnd As Integer, ByVal lpString As  _
     System.Text.StringBuilder, ByVal cch As Integer) As Integer
    End Function
    ''' <summary>
    ''' Returns the caption length in characters, without the terminating null; GetTextFromWinObject
    ''' sizes its buffer from it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", _
        SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Function GetWindowTextLength(ByVal hwnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Fills lpdwProcessId with the id of the process that owns the window; the return value is the
    ''' thread id and is ignored here.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", _
        SetLastError:=True)> _
    Private Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
    ''' <summary>
    ''' Returns IntPtr.Zero when no window is related by uCmd, which ends the loop in
    ''' InstanceToAppHWnd.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", _
    SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Function GetWindow(ByVal hWnd As IntPtr, _
    ByVal uCmd As UInteger) As IntPtr
    End Function
    ''' <summary>
    ''' Reads the resource named szNameSpace &amp; "." &amp; szEmbeddedFileName, decodes it as UTF-8
    ''' into szText and returns True. Any exception, including the NullReferenceException raised
    ''' when the resource does not exist, leaves szText unchanged and returns False.
    ''' </summary>
    Friend Function GetEmbeddedText(szNameSpace As String, szEmbeddedFileName As String, ByRef szText As String) As Boolean
        Try
            Dim s As System.IO.Stream
            Dim i As Integer

            Dim result As Byte() = Nothing

            ' GetEmbeddedFile returns Nothing for a name that is not in the manifest; the s.Length
            ' call below then throws into the Catch.
            s = GetEmbeddedFile(szNameSpace, szEmbeddedFileName)
            ' The array is sized to the whole stream: Length - 1 is the upper bound, so a 100-byte
            ' resource gives indexes 0 to 99.
            result = New Byte(CInt(s.Length - 1)) {}
            ' The first Read fills up to 20 bytes and returns how many it got; the loop starts at
            ' that count and reads the rest one byte at a time. For a 100-byte stream that is 20
            ' bytes in one block, then bytes 20 to 99 singly.
            For i = s.Read(result, 0, 20) To s.Length - 1
                result(i) = Convert.ToByte(s.ReadByte)
            Next
            ' A UTF-8 byte order mark at the start, if present, is decoded too and stays as the
            ' first character of szText.
            szText = System.Text.Encoding.UTF8.GetString(result)
            s = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Manifest resource names are the namespace, a dot and the file name, for example
    ''' "CynoRel._AllModels.txt".
    ''' </summary>
    Friend Function GetEmbeddedFile(szNameSpace As String, strName As String) As System.IO.Stream
        ' Names are case-sensitive, and Nothing comes back when no resource matches.
        Return System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(szNameSpace & "." & strName)
    End Function
    ''' <summary>
    ''' Sends szText as UTF-8 bytes to a window in a WM_COPYDATA message, with eSpEvtMsg as the tag,
    ''' to iWindowHandle or to g_iMainWindowHandle when that is 0. SendMessage returns only after
    ''' the receiver has handled the message, which is why the buffer can be freed right after.
    ''' </summary>
    Public Sub SendEvtMsg(ByVal eSpEvtMsg As EVENT_MSG, Optional ByVal szText As String = "", Optional ByVal iWindowHandle As Integer = 0, Optional bWaitOne As Boolean = True)
        Dim oCopyStruct As COPYDATASTRUCT

        ' An empty szText gives a zero-length array, so cbData is 0 and the receiver gets only the
        ' tag.
        Dim iBuffer() As Byte = System.Text.Encoding.UTF8.GetBytes(szText)
        ' The bytes are copied to unmanaged memory because the receiving window may be in another
        ' process and must read a fixed native address.
        Dim iPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iBuffer.Length)
        System.Runtime.InteropServices.Marshal.Copy(iBuffer, 0, iPtr, iBuffer.Length)

        ' The enum value goes in the pointer-sized tag field; ShowMainWindow arrives as 1.
        oCopyStruct.dwData = eSpEvtMsg
        oCopyStruct.cbData = iBuffer.Length
        oCopyStruct.lpData = iPtr

        ' Handle 0 means no target was given, so the module's main window handle is used.
        If iWindowHandle = 0 Then
            SendMessage2(g_iMainWindowHandle, WM_COPYDATA, IntPtr.Zero, oCopyStruct)
        Else
            SendMessage2(iWindowHandle, WM_COPYDATA, IntPtr.Zero, oCopyStruct)
        End If

        ' Freed only after SendMessage2 has returned; the receiver must copy any data it keeps
        ' while it handles the message.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
    End Sub

    ''' <summary>
    ''' Returns another running process with the given name, or Nothing when only the current
    ''' process has that name.
    ''' </summary>
    Public Function GetRunningInstance(szProcessName As String) As Process
        Dim Procs As Process() = Process.GetProcessesByName(szProcessName)
        For Each proc As Process In Procs
            ' Skips the caller's own process, so with two copies of the tool running, each finds
            ' the other.
            If (proc.Id <> Process.GetCurrentProcess().Id) Then 'Diff Process but same name 
                Return proc
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a window's caption, or "" for a zero handle, an empty caption or any exception.
    ''' </summary>
    Private Function GetTextFromWinObject(hWnd As IntPtr) As String
        Try
            ' CInt on a handle that does not fit in 32 bits throws, and the Catch then returns "".
            If CInt(hWnd) = 0 Then
                Return ""
            End If
            Dim length As Integer = GetWindowTextLength(hWnd)
            If length = 0 Then
                Return ""
            End If
            ' The capacity is the caption length; the + 1 passed below leaves room for the
            ' terminating null, so a 12-character caption asks for 13.
            Dim txt As System.Text.StringBuilder = New System.Text.StringBuilder("", length)
            ' The return count is ignored; the text is whatever the StringBuilder holds
            ' afterwards.
            GetWindowText(hWnd, txt, txt.Capacity + 1)
            Return txt.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Searches the top-level windows for one owned by target_pid whose caption contains APP_TITLE
    ''' and returns its handle, or 0 if the walk ends without a match.
    ''' </summary>
    Public Function InstanceToAppHWnd(target_pid As Integer) As Integer
        Dim pid As Integer
        Dim hwnd As Integer
        ' With no class or title given, FindWindow returns the first top-level window it finds,
        ' which is where the walk starts.
        hwnd = FindWindow(Nothing, Nothing)
        While (hwnd <> 0)
            GetWindowThreadProcessId(hwnd, pid)
            If (pid = target_pid) Then
                ' A process can own several windows; only one whose caption contains the tool
                ' title counts, so hidden helper windows are skipped.
                If GetTextFromWinObject(hwnd).IndexOf(APP_TITLE) >= 0 Then
                    Return hwnd
                End If
            End If
            ' Moves to the next window in Z order; 0 means the last one has been checked.
            hwnd = GetWindow(hwnd, GW_HWNDNEXT)
        End While
        Return 0
    End Function
    ''' <summary>
    ''' Rebuilds g_dicAllModel from the embedded "name,generation" list and then from the optional
    ''' CustomModels.txt. g_szModelsForAdminLogin must already hold its value, because it decides
    ''' each model's m_bIsSelected as the model is added.
    ''' </summary>
    Public Sub LoadAllModelListFile()
        Dim data As String = ""
        Dim strs() As String
        Dim file As String = ""
        Dim recStrings() As String = Nothing
        Dim oModel As clsModel
        'load the embeded file
        modGlobal.GetEmbeddedText("CynoRel", "_AllModels.txt", data)

        ' vbCrLf becomes a single Char here, its first character (the CR), so lines are split on
        ' CR and the LF stays at the start of the next piece until it is trimmed.
        strs = data.Split(New Char() {vbCrLf})
        ' Cleared before loading, so a second call starts over rather than adding to the old
        ' entries.
        g_dicAllModel.Clear()

        'load the built-in model entries
        For Each file In strs
            Try
                'trim spaces off front and back
                file = file.Trim(modGlobal.g_acTextLineTrimChars)

                ' Blank lines, "#" comment lines and lines without a comma are skipped; because of
                ' the comma test, recStrings always has an index 1 below.
                If file = "" Or file.StartsWith("#") Or (file.Contains(",") = False) Then
                    Continue For
                End If

                ' Only the first two fields are read; any later comma-separated fields are
                ' ignored.
                recStrings = file.Split(New Char() {","c})

                'array are 0-based, make sure first element is at least 1 character long
                recStrings(0) = recStrings(0).Trim(modGlobal.g_acTextLineTrimChars)
                recStrings(1) = recStrings(1).Trim(modGlobal.g_acTextLineTrimChars)

                ' The generation must be numerically between 1 and 2; "3" is skipped, and text
                ' such as "x" makes CDbl throw, so the line is dropped in the Catch. "ABC-1, 2"
                ' passes with name "ABC-1" and generation 2.
                If recStrings(0).Length = 0 Or (CDbl(recStrings(1)) < 1 Or CDbl(recStrings(1)) > 2) Then
                    Continue For
                End If

                ' CInt rounds; a generation of "1.5" passes the range check and becomes 2 under
                ' banker's rounding.
                oModel = New clsModel(recStrings(0), CInt(recStrings(1)))
                ' The first line for a name wins; later duplicates in the embedded list are
                ' dropped without notice.
                If g_dicAllModel.ContainsKey(recStrings(0)) = False Then
                    ' This is a substring test against the whole setting string, so a name
                    ' contained inside a longer listed name is also marked selected.
                    If g_szModelsForAdminLogin.Contains(recStrings(0)) Then oModel.m_bIsSelected = True
                    g_dicAllModel.Add(recStrings(0), oModel)
                End If


            Catch ex As Exception
            End Try
        Next

        'add any custom models after the built-ins
        Try
            ' The custom list is read from the executable's folder. A missing or unreadable file
            ' throws into the outer Catch, so only the built-in models remain.
            Dim szCustomModels As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\CustomModels.txt"
            ' Read as ASCII, so any byte above 127 is decoded as "?", which then fails the
            ' character check below.
            Dim modelsText As String = My.Computer.FileSystem.ReadAllText(szCustomModels, System.Text.Encoding.ASCII)

            ' Split on CR only, the same as the embedded list; the trim that follows removes the
            ' leftover LF.
            strs = modelsText.Split(New Char() {vbCrLf})
            Dim formatError As Boolean = False
            Dim duplicated As Boolean = False

            For Each file In strs
                Try
                    'trim spaces off front and back
                    file = file.Trim(modGlobal.g_acTextLineTrimChars)
                    'if blank or starting with "#" (comment) then ignore
                    If file = "" Or file.StartsWith("#") Then
                        Continue For
                    End If

                    Dim lCharIndex As Long
                    Dim szValidChars As String
                    ' Each allowed character is removed from this copy in turn; anything left over
                    ' is a character outside the set, such as the inner space in "LS 200".
                    Dim szRemainChars As String = file
                    szValidChars = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890-_"
                    Dim szGeneration As String
                    Dim oCustomModel As clsModel

                    'only letters, digits, "-" and "_" are allowed in a model name
                    For lCharIndex = 1 To Len(szValidChars)
                        ' Mid is 1-based, so lCharIndex runs from 1 to the length of szValidChars.
                        szRemainChars = Replace(szRemainChars, Mid(szValidChars, CInt(lCharIndex), 1), "")
                    Next

                    ' An invalid line is skipped, and one message box is shown after the loop
                    ' however many lines failed.
                    If szRemainChars <> "" Then
                        formatError = True
                        Continue For
                    End If

                    ' Custom models are always generation 2, so BuildQuickModelListText lists them
                    ' in the LS series tip.
                    szGeneration = "2"
                    If file.Length = 0 Then
                        Continue For
                    End If

                    oCustomModel = New clsModel(file, CInt(szGeneration))
                    ' A name already loaded, built-in or from an earlier custom line, is not
                    ' replaced; only the duplicate flag is set.
                    If g_dicAllModel.ContainsKey(file) = False Then
                        If g_szModelsForAdminLogin.Contains(file) Then oCustomModel.m_bIsSelected = True
                        g_dicAllModel.Add(file, oCustomModel)
                    Else
                        duplicated = True
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Both messages appear only after all lines are processed, one for each kind of
            ' problem.
            If formatError = True Then
                MsgBox(szCustomModels & " had format error.")
            End If
            If duplicated = True Then
                MsgBox(szCustomModels & " had duplicate model numbers.")
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both tooltip strings from g_dicAllModel, so it must run after LoadAllModelListFile.
    ''' Each model name is placed on its own line below a header.
    ''' </summary>
    Public Sub BuildQuickModelListText()

        g_szCtmClSeriesModelListTip = "CTM and CL series include:" & vbCrLf & vbCrLf
        g_szLsSeriesModelListTip = "CTM(Gen2) and LS series include:" & vbCrLf & vbCrLf

        For Each kvp As KeyValuePair(Of String, clsModel) In g_dicAllModel
            ' Generation 1 goes to the CTM/CL tip; every other generation, including all custom
            ' models, goes to the LS tip.
            If kvp.Value.m_iGeneration = 1 Then
                g_szCtmClSeriesModelListTip = g_szCtmClSeriesModelListTip + kvp.Value.m_szName & vbCrLf
            Else
                g_szLsSeriesModelListTip = g_szLsSeriesModelListTip + kvp.Value.m_szName & vbCrLf
            End If
        Next
    End Sub


    ''' <summary>
    ''' Shows the folder in a file manager window: Explorer on Windows, xdg-open elsewhere (Mono
    ''' cannot shell-open a folder), with the backslashes of the data paths made slashes.
    ''' </summary>
    Public Sub OpenFolder(ByVal szFolderPath As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' The whole path is wrapped in double quotes so that a path with spaces reaches
            ' xdg-open as one argument.
            Process.Start("xdg-open", """" & szFolderPath.Replace("\", "/") & """")
        Else
            ' A folder path given to Process.Start is opened through the shell's default handler
            ' rather than run as a program.
            Process.Start(szFolderPath)
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the file cannot be opened for read and write. Any failure counts, whether a
    ''' sharing lock, missing rights or a bad path.
    ''' </summary>
    Public Function IsOpenByOtherApp(ByVal szFileFullPath As String) As Boolean
        Try
            ' File.Open with no FileShare argument asks for exclusive access, so it fails while
            ' another process has the file open. OpenOrCreate creates an empty file when none
            ' exists, and the method then returns False.
            Dim oFilestream As IO.FileStream = IO.File.Open(szFileFullPath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            oFilestream.Dispose()
        Catch Ex As Exception
            ' Every exception is reported the same way, so True does not prove that another
            ' program holds the file.
            Return True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets szTarget to szValue in a key=value text file by reading every line and writing the
    ''' whole file back. A missing key is added under each "[General]" line. Returns True when the
    ''' key was found or added, and False when the file does not exist or has neither the key nor a
    ''' [General] line.
    ''' </summary>
    Public Function SaveFileSetting(szFilePath As String, szTarget As String, szValue As String) As Boolean
        Dim szContects() As String = New String() {}
        Dim i As Integer = 0
        Dim aszParam() As String
        Dim j As Integer
        Dim bTargetfound As Boolean = False

        Dim streadFile As IO.StreamReader
        Dim szGetParam() As String = Nothing

        ' Assigning to the function name sets the return value; the explicit Return at the end
        ' decides the result.
        SaveFileSetting = False
        'loads the file into an array of lines and trims each 

        If IO.File.Exists(szFilePath) Then
            streadFile = New IO.StreamReader(szFilePath)
            While Not streadFile.EndOfStream
                ' The array grows by one element for each line read, keeping the earlier lines.
                ReDim Preserve szContects(i)
                szContects(i) = streadFile.ReadLine
                ' In this first pass a line counts as the key only when splitting it on "=" gives
                ' exactly two parts and the left part, trimmed, equals szTarget.
                If szContects(i).Contains("=") Then
                    szGetParam = szContects(i).Split("=")
                    ' Lines such as "a=b=c" split into three parts and never count as a match in
                    ' this first pass.
                    If szGetParam.Length = 2 Then
                        If szGetParam(0).Trim = szTarget Then
                            bTargetfound = True
                        End If
                    End If
                End If
                i += 1
            End While

            streadFile.Close()
            streadFile.Dispose()

            ' The file is reopened with FileMode.Create, which empties it, and every line is then
            ' written back in its original order.
            If bTargetfound = True Then
                ' Lines containing ";" are written unchanged; the others are checked for the key.
                Dim stWriteFile As New IO.StreamWriter(IO.File.Open(szFilePath, IO.FileMode.Create, IO.FileAccess.Write))
                For j = 0 To szContects.Length - 1
                    ' Ignores lines that are commented
                    If InStr(szContects(j), ";") = 0 Then
                        'Looks for a line with the parent
                        If InStr(szContects(j), szTarget) > 0 Then
                            ' InStr only filters lines that contain the key text; the trimmed left
                            ' side must still equal szTarget, so "DebugModeX=1" is copied
                            ' unchanged when the key is "DebugMode".
                            aszParam = szContects(j).Split("=")
                            'Looks for line with the child
                            If aszParam(0).Trim = szTarget Then
                                ' The untrimmed key is kept and only the value is replaced:
                                ' "DebugMode = 0" with value "1" becomes "DebugMode =1".
                                stWriteFile.WriteLine(aszParam(0) & "=" & szValue)
                                bTargetfound = True
                            Else
                                stWriteFile.WriteLine(szContects(j))
                            End If
                        Else
                            stWriteFile.WriteLine(szContects(j))
                        End If
                    Else
                        stWriteFile.WriteLine(szContects(j))
                    End If
                Next j

                stWriteFile.Close()
            Else 'targetname not found
                ' Key not found: the file is rewritten and a new line is inserted after each line
                ' containing "[General]"; without such a line the content is written back
                ' unchanged and the method returns False.
                Dim stWriteFile As New IO.StreamWriter(IO.File.Open(szFilePath, IO.FileMode.Create, IO.FileAccess.Write))
                For j = 0 To szContects.Length - 1
                    ' Ignores lines that are commented
                    If InStr(szContects(j), ";") = 0 Then
                        'Looks for a line with the parent
                        If InStr(szContects(j), "[General]") > 0 Then
                            ' The section header is written first, then the new key, so the key
                            ' becomes the section's first entry.
                            stWriteFile.WriteLine(szContects(j))
                            stWriteFile.WriteLine(szTarget & "=" & szValue)
                            bTargetfound = True
                        Else
                            stWriteFile.WriteLine(szContects(j))
                        End If
                    Else
                        stWriteFile.WriteLine(szContects(j))
                    End If
                Next j
                stWriteFile.Close()

            End If
        End If

        ' True means the value was written, either by replacing the key's line or by adding it
        ' under [General].
        If bTargetfound = True Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
