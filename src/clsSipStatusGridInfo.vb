''' <summary>
''' Plain data holder with only public fields and no methods, so callers set and read every value
''' directly.
''' </summary>
Public Class clsSipStatusGridInfo
    Public m_iGridIndex As Integer

    Public m_szRoomNumber As String
    Public m_szLine1Extension As String
    Public m_szLine2Extension As String
    Public m_szMac As String
    Public m_szIp As String
    Public m_szStatus As String
    Public m_szFirmwareVersion As String
    Public m_szModelNumber As String
    Public m_szCfgVer As String

    ''' <summary>
    ''' The bound 3 is the upper index in Visual Basic, so each of these three arrays has four
    ''' slots, 0 through 3, and each slot is Nothing until it is assigned.
    ''' </summary>
    Public m_aszHsVer(3) As String
    Public m_aszHsIpei(3) As String
    Public m_aszAndroidVer(3) As String

    Public m_szSyslogStatus As String
    Public m_szOperationHistory As String
    Public m_szTimestamp As String
    Public m_szModelSeries As String
    Public m_szHttpHttps As String

End Class
