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
    ''' This delegate takes no arguments and returns nothing, so only parameterless Subs can be bound
    ''' to it.
    ''' </summary>
    Private Delegate Sub m_delGuiSelectMonitorScanIpRangeTableRow()

End Class
