Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents chkEnableLsSeriesFirmwareUpdate As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableCtmClSeriesFirmwareUpdate As System.Windows.Forms.CheckBox
    Public WithEvents chkPushCfgByMac As System.Windows.Forms.CheckBox
    Public WithEvents chkEnableCtmClPushConfig As System.Windows.Forms.CheckBox
End Class
