''' <summary>
''' Holds what is known about one SIP phone in a room: two line extensions, network, firmware and
''' hardware details, plus per-handset data in five parallel arrays sharing one slot index.
''' </summary>
Public Class clsSipPhone
    '---Public member---
    Public m_szRoomNumber As String = ""
    Public m_szLine1Extension As String = ""
    Public m_szLine2Extension As String = ""
    Public m_szMac As String = ""
    Public m_szIp As String = ""
    Public m_szStatus As String = ""
    Public m_szFirmwareVersion As String = ""
    Public m_szModelNumber As String = ""
    Public m_szSerialNumber As String = ""
    Public m_szFrequnecyBand As String = ""
    Public m_szFlashSize As String = ""
    Public m_szCfgVer As String = ""
    ''' <summary>
    ''' An upper bound of 3 gives four elements, slots 0 to 3, in each handset array.
    ''' </summary>
    Public m_aszHsVer(3) As String
    Public m_aszHsIpei(3) As String
    Public m_aszAndroidVer(3) As String
    Public m_aeHsRegStatus(3) As EHandsetRegStatus
    Public m_aeHsLinkStatus(3) As EHandsetLinkStatus
    Public m_szSyslogStatus As String = ""
    Public m_eModelSeries As ModelSeries = ModelSeries.None
    Public m_bHttps As Boolean = False
    Public m_bRemoteMOH As Boolean = False
    Public m_szOperationHistory As String = ""
    Public m_szTimeStamp As String = ""
    ''' <summary>
    ''' Starts as GeneralError until other code assigns another value.
    ''' </summary>
    Public m_eErrorCode As ErrorCode = modGlobal.ErrorCode.GeneralError

    Public Sub New()
        ' Fills every slot so handset strings start empty, not Nothing, and statuses start at
        ' None.
        For i As Integer = 0 To 3
            m_aszHsVer(i) = ""
            m_aszHsIpei(i) = ""
            m_aszAndroidVer(i) = ""
            m_aeHsLinkStatus(i) = EHandsetLinkStatus.None
            m_aeHsRegStatus(i) = EHandsetRegStatus.None
        Next
    End Sub

End Class
