Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents chkEnableLsSeriesHsFirmwareUpdate As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableLsSeriesRemoteMOH As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This checkbox is Public like the other enable checkboxes, unlike the Friend controls around
    ''' it.
    ''' </summary>
    Public WithEvents chkEnableLsSeriesDskFirmwareUpdate As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both delegates take no arguments and return nothing, so only parameterless Subs can be bound
    ''' to them.
    ''' </summary>
    Private Delegate Sub m_delGuiSelectMonitorScanIpRangeTableRow()
    Private Delegate Sub m_delGuiShowMainWindow()

End Class
