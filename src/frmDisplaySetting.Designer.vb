<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplaySetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChkBoxSerialNumber = New System.Windows.Forms.CheckBox()
        Me.ChkBoxRoomNumber = New System.Windows.Forms.CheckBox()
        Me.ChkBoxLine1Ext = New System.Windows.Forms.CheckBox()
        Me.ChkBoxLine2Ext = New System.Windows.Forms.CheckBox()
        Me.ChkBoxMacAddress = New System.Windows.Forms.CheckBox()
        Me.ChkBoxIPAddress = New System.Windows.Forms.CheckBox()
        Me.ChkBoxStatus = New System.Windows.Forms.CheckBox()
        Me.ChkBoxBsFirmware = New System.Windows.Forms.CheckBox()
        Me.ChkBoxModel = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs3Firmware = New System.Windows.Forms.CheckBox()
        Me.ChkBoxConfig = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs1Firmware = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs2Firmware = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs4Firmware = New System.Windows.Forms.CheckBox()
        Me.ChkBoxSyslog = New System.Windows.Forms.CheckBox()
        Me.ChkBoxOperationHistory = New System.Windows.Forms.CheckBox()
        Me.ChkBoxTimestamp = New System.Windows.Forms.CheckBox()
        Me.ChkBoxSeries = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHttps = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs1Android = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs2Android = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs3Android = New System.Windows.Forms.CheckBox()
        Me.ChkBoxHs4Android = New System.Windows.Forms.CheckBox()
        Me.ChkBoxRemoteMoh = New System.Windows.Forms.CheckBox()
        Me.ChkBoxFrequencyBand = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ChkBoxSerialNumber
        '
        Me.ChkBoxSerialNumber.AutoSize = True
        Me.ChkBoxSerialNumber.Location = New System.Drawing.Point(131, 35)
        Me.ChkBoxSerialNumber.Name = "ChkBoxSerialNumber"
        Me.ChkBoxSerialNumber.Size = New System.Drawing.Size(126, 17)
        Me.ChkBoxSerialNumber.TabIndex = 0
        Me.ChkBoxSerialNumber.Text = "ChkBoxSerialNumber"
        Me.ChkBoxSerialNumber.UseVisualStyleBackColor = True
        '
        'ChkBoxRoomNumber
        '
        Me.ChkBoxRoomNumber.AutoSize = True
        Me.ChkBoxRoomNumber.Location = New System.Drawing.Point(12, 12)
        Me.ChkBoxRoomNumber.Name = "ChkBoxRoomNumber"
        Me.ChkBoxRoomNumber.Size = New System.Drawing.Size(128, 17)
        Me.ChkBoxRoomNumber.TabIndex = 1
        Me.ChkBoxRoomNumber.Text = "ChkBoxRoomNumber"
        Me.ChkBoxRoomNumber.UseVisualStyleBackColor = True
        '
        'ChkBoxLine1Ext
        '
        Me.ChkBoxLine1Ext.AutoSize = True
        Me.ChkBoxLine1Ext.Location = New System.Drawing.Point(12, 35)
        Me.ChkBoxLine1Ext.Name = "ChkBoxLine1Ext"
        Me.ChkBoxLine1Ext.Size = New System.Drawing.Size(104, 17)
        Me.ChkBoxLine1Ext.TabIndex = 2
        Me.ChkBoxLine1Ext.Text = "ChkBoxLine1Ext"
        Me.ChkBoxLine1Ext.UseVisualStyleBackColor = True
        '
        'ChkBoxLine2Ext
        '
        Me.ChkBoxLine2Ext.AutoSize = True
        Me.ChkBoxLine2Ext.Location = New System.Drawing.Point(12, 58)
        Me.ChkBoxLine2Ext.Name = "ChkBoxLine2Ext"
        Me.ChkBoxLine2Ext.Size = New System.Drawing.Size(104, 17)
        Me.ChkBoxLine2Ext.TabIndex = 3
        Me.ChkBoxLine2Ext.Text = "ChkBoxLine2Ext"
        Me.ChkBoxLine2Ext.UseVisualStyleBackColor = True
        '
        'ChkBoxMacAddress
        '
        Me.ChkBoxMacAddress.AutoSize = True
        Me.ChkBoxMacAddress.Location = New System.Drawing.Point(12, 81)
        Me.ChkBoxMacAddress.Name = "ChkBoxMacAddress"
        Me.ChkBoxMacAddress.Size = New System.Drawing.Size(122, 17)
        Me.ChkBoxMacAddress.TabIndex = 4
        Me.ChkBoxMacAddress.Text = "ChkBoxMacAddress"
        Me.ChkBoxMacAddress.UseVisualStyleBackColor = True
        '
        'ChkBoxIPAddress
        '
        Me.ChkBoxIPAddress.AutoSize = True
        Me.ChkBoxIPAddress.Location = New System.Drawing.Point(12, 104)
        Me.ChkBoxIPAddress.Name = "ChkBoxIPAddress"
        Me.ChkBoxIPAddress.Size = New System.Drawing.Size(111, 17)
        Me.ChkBoxIPAddress.TabIndex = 5
        Me.ChkBoxIPAddress.Text = "ChkBoxIPAddress"
        Me.ChkBoxIPAddress.UseVisualStyleBackColor = True
        '
        'ChkBoxStatus
        '
        Me.ChkBoxStatus.AutoSize = True
        Me.ChkBoxStatus.Location = New System.Drawing.Point(12, 127)
        Me.ChkBoxStatus.Name = "ChkBoxStatus"
        Me.ChkBoxStatus.Size = New System.Drawing.Size(93, 17)
        Me.ChkBoxStatus.TabIndex = 6
        Me.ChkBoxStatus.Text = "ChkBoxStatus"
        Me.ChkBoxStatus.UseVisualStyleBackColor = True
        '
        'ChkBoxBsFirmware
        '
        Me.ChkBoxBsFirmware.AutoSize = True
        Me.ChkBoxBsFirmware.Location = New System.Drawing.Point(12, 150)
        Me.ChkBoxBsFirmware.Name = "ChkBoxBsFirmware"
        Me.ChkBoxBsFirmware.Size = New System.Drawing.Size(117, 17)
        Me.ChkBoxBsFirmware.TabIndex = 7
        Me.ChkBoxBsFirmware.Text = "ChkBoxBsFirmware"
        Me.ChkBoxBsFirmware.UseVisualStyleBackColor = True
        '
        'ChkBoxModel
        '
        Me.ChkBoxModel.AutoSize = True
        Me.ChkBoxModel.Location = New System.Drawing.Point(131, 12)
        Me.ChkBoxModel.Name = "ChkBoxModel"
        Me.ChkBoxModel.Size = New System.Drawing.Size(92, 17)
        Me.ChkBoxModel.TabIndex = 8
        Me.ChkBoxModel.Text = "ChkBoxModel"
        Me.ChkBoxModel.UseVisualStyleBackColor = True
        '
        'ChkBoxHs3Firmware
        '
        Me.ChkBoxHs3Firmware.AutoSize = True
        Me.ChkBoxHs3Firmware.Location = New System.Drawing.Point(131, 150)
        Me.ChkBoxHs3Firmware.Name = "ChkBoxHs3Firmware"
        Me.ChkBoxHs3Firmware.Size = New System.Drawing.Size(124, 17)
        Me.ChkBoxHs3Firmware.TabIndex = 9
        Me.ChkBoxHs3Firmware.Text = "ChkBoxHs3Firmware"
        Me.ChkBoxHs3Firmware.UseVisualStyleBackColor = True
        '
        'ChkBoxConfig
        '
        Me.ChkBoxConfig.AutoSize = True
        Me.ChkBoxConfig.Location = New System.Drawing.Point(131, 81)
        Me.ChkBoxConfig.Name = "ChkBoxConfig"
        Me.ChkBoxConfig.Size = New System.Drawing.Size(93, 17)
        Me.ChkBoxConfig.TabIndex = 10
        Me.ChkBoxConfig.Text = "ChkBoxConfig"
        Me.ChkBoxConfig.UseVisualStyleBackColor = True
        '
        'ChkBoxHs1Firmware
        '
        Me.ChkBoxHs1Firmware.AutoSize = True
        Me.ChkBoxHs1Firmware.Location = New System.Drawing.Point(131, 104)
        Me.ChkBoxHs1Firmware.Name = "ChkBoxHs1Firmware"
        Me.ChkBoxHs1Firmware.Size = New System.Drawing.Size(124, 17)
        Me.ChkBoxHs1Firmware.TabIndex = 11
        Me.ChkBoxHs1Firmware.Text = "ChkBoxHs1Firmware"
        Me.ChkBoxHs1Firmware.UseVisualStyleBackColor = True
        '
        'ChkBoxHs2Firmware
        '
        Me.ChkBoxHs2Firmware.AutoSize = True
        Me.ChkBoxHs2Firmware.Location = New System.Drawing.Point(131, 127)
        Me.ChkBoxHs2Firmware.Name = "ChkBoxHs2Firmware"
        Me.ChkBoxHs2Firmware.Size = New System.Drawing.Size(124, 17)
        Me.ChkBoxHs2Firmware.TabIndex = 12
        Me.ChkBoxHs2Firmware.Text = "ChkBoxHs2Firmware"
        Me.ChkBoxHs2Firmware.UseVisualStyleBackColor = True
        '
        'ChkBoxHs4Firmware
        '
        Me.ChkBoxHs4Firmware.AutoSize = True
        Me.ChkBoxHs4Firmware.Location = New System.Drawing.Point(244, 12)
        Me.ChkBoxHs4Firmware.Name = "ChkBoxHs4Firmware"
        Me.ChkBoxHs4Firmware.Size = New System.Drawing.Size(124, 17)
        Me.ChkBoxHs4Firmware.TabIndex = 13
        Me.ChkBoxHs4Firmware.Text = "ChkBoxHs4Firmware"
        Me.ChkBoxHs4Firmware.UseVisualStyleBackColor = True
        '
        'ChkBoxSyslog
        '
        Me.ChkBoxSyslog.AutoSize = True
        Me.ChkBoxSyslog.Location = New System.Drawing.Point(244, 35)
        Me.ChkBoxSyslog.Name = "ChkBoxSyslog"
        Me.ChkBoxSyslog.Size = New System.Drawing.Size(94, 17)
        Me.ChkBoxSyslog.TabIndex = 14
        Me.ChkBoxSyslog.Text = "ChkBoxSyslog"
        Me.ChkBoxSyslog.UseVisualStyleBackColor = True
        '
        'ChkBoxOperationHistory
        '
        Me.ChkBoxOperationHistory.AutoSize = True
        Me.ChkBoxOperationHistory.Location = New System.Drawing.Point(244, 58)
        Me.ChkBoxOperationHistory.Name = "ChkBoxOperationHistory"
        Me.ChkBoxOperationHistory.Size = New System.Drawing.Size(141, 17)
        Me.ChkBoxOperationHistory.TabIndex = 15
        Me.ChkBoxOperationHistory.Text = "ChkBoxOperationHistory"
        Me.ChkBoxOperationHistory.UseVisualStyleBackColor = True
        '
        'ChkBoxTimestamp
        '
        Me.ChkBoxTimestamp.AutoSize = True
        Me.ChkBoxTimestamp.Location = New System.Drawing.Point(244, 81)
        Me.ChkBoxTimestamp.Name = "ChkBoxTimestamp"
        Me.ChkBoxTimestamp.Size = New System.Drawing.Size(114, 17)
        Me.ChkBoxTimestamp.TabIndex = 16
        Me.ChkBoxTimestamp.Text = "ChkBoxTimestamp"
        Me.ChkBoxTimestamp.UseVisualStyleBackColor = True
        '
        'ChkBoxSeries
        '
        Me.ChkBoxSeries.AutoSize = True
        Me.ChkBoxSeries.Location = New System.Drawing.Point(244, 104)
        Me.ChkBoxSeries.Name = "ChkBoxSeries"
        Me.ChkBoxSeries.Size = New System.Drawing.Size(92, 17)
        Me.ChkBoxSeries.TabIndex = 17
        Me.ChkBoxSeries.Text = "ChkBoxSeries"
        Me.ChkBoxSeries.UseVisualStyleBackColor = True
        '
        'ChkBoxHttps
        '
        Me.ChkBoxHttps.AutoSize = True
        Me.ChkBoxHttps.Location = New System.Drawing.Point(244, 127)
        Me.ChkBoxHttps.Name = "ChkBoxHttps"
        Me.ChkBoxHttps.Size = New System.Drawing.Size(88, 17)
        Me.ChkBoxHttps.TabIndex = 18
        Me.ChkBoxHttps.Text = "ChkBoxHttps"
        Me.ChkBoxHttps.UseVisualStyleBackColor = True
        '
        'ChkBoxHs1Android
        '
        Me.ChkBoxHs1Android.AutoSize = True
        Me.ChkBoxHs1Android.Location = New System.Drawing.Point(244, 150)
        Me.ChkBoxHs1Android.Name = "ChkBoxHs1Android"
        Me.ChkBoxHs1Android.Size = New System.Drawing.Size(118, 17)
        Me.ChkBoxHs1Android.TabIndex = 19
        Me.ChkBoxHs1Android.Text = "ChkBoxHs1Android"
        Me.ChkBoxHs1Android.UseVisualStyleBackColor = True
        '
        'ChkBoxHs2Android
        '
        Me.ChkBoxHs2Android.AutoSize = True
        Me.ChkBoxHs2Android.Location = New System.Drawing.Point(367, 12)
        Me.ChkBoxHs2Android.Name = "ChkBoxHs2Android"
        Me.ChkBoxHs2Android.Size = New System.Drawing.Size(118, 17)
        Me.ChkBoxHs2Android.TabIndex = 20
        Me.ChkBoxHs2Android.Text = "ChkBoxHs2Android"
        Me.ChkBoxHs2Android.UseVisualStyleBackColor = True
        '
        'ChkBoxHs3Android
        '
        Me.ChkBoxHs3Android.AutoSize = True
        Me.ChkBoxHs3Android.Location = New System.Drawing.Point(367, 35)
        Me.ChkBoxHs3Android.Name = "ChkBoxHs3Android"
        Me.ChkBoxHs3Android.Size = New System.Drawing.Size(118, 17)
        Me.ChkBoxHs3Android.TabIndex = 21
        Me.ChkBoxHs3Android.Text = "ChkBoxHs3Android"
        Me.ChkBoxHs3Android.UseVisualStyleBackColor = True
        '
        'ChkBoxHs4Android
        '
        Me.ChkBoxHs4Android.AutoSize = True
        Me.ChkBoxHs4Android.Location = New System.Drawing.Point(367, 58)
        Me.ChkBoxHs4Android.Name = "ChkBoxHs4Android"
        Me.ChkBoxHs4Android.Size = New System.Drawing.Size(118, 17)
        Me.ChkBoxHs4Android.TabIndex = 22
        Me.ChkBoxHs4Android.Text = "ChkBoxHs4Android"
        Me.ChkBoxHs4Android.UseVisualStyleBackColor = True
        '
        'ChkBoxRemoteMoh
        '
        Me.ChkBoxRemoteMoh.AutoSize = True
        Me.ChkBoxRemoteMoh.Location = New System.Drawing.Point(367, 81)
        Me.ChkBoxRemoteMoh.Name = "ChkBoxRemoteMoh"
        Me.ChkBoxRemoteMoh.Size = New System.Drawing.Size(121, 17)
        Me.ChkBoxRemoteMoh.TabIndex = 23
        Me.ChkBoxRemoteMoh.Text = "ChkBoxRemoteMoh"
        Me.ChkBoxRemoteMoh.UseVisualStyleBackColor = True
        '
        'ChkBoxFrequencyBand
        '
        Me.ChkBoxFrequencyBand.AutoSize = True
        Me.ChkBoxFrequencyBand.Location = New System.Drawing.Point(131, 58)
        Me.ChkBoxFrequencyBand.Name = "ChkBoxFrequencyBand"
        Me.ChkBoxFrequencyBand.Size = New System.Drawing.Size(138, 17)
        Me.ChkBoxFrequencyBand.TabIndex = 24
        Me.ChkBoxFrequencyBand.Text = "ChkBoxFrequencyBand"
        Me.ChkBoxFrequencyBand.UseVisualStyleBackColor = True
        '
        'frmDisplaySetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(484, 181)
        Me.Controls.Add(Me.ChkBoxFrequencyBand)
        Me.Controls.Add(Me.ChkBoxRemoteMoh)
        Me.Controls.Add(Me.ChkBoxHs4Android)
        Me.Controls.Add(Me.ChkBoxHs3Android)
        Me.Controls.Add(Me.ChkBoxHs2Android)
        Me.Controls.Add(Me.ChkBoxHs1Android)
        Me.Controls.Add(Me.ChkBoxHttps)
        Me.Controls.Add(Me.ChkBoxSeries)
        Me.Controls.Add(Me.ChkBoxTimestamp)
        Me.Controls.Add(Me.ChkBoxOperationHistory)
        Me.Controls.Add(Me.ChkBoxSyslog)
        Me.Controls.Add(Me.ChkBoxHs4Firmware)
        Me.Controls.Add(Me.ChkBoxHs2Firmware)
        Me.Controls.Add(Me.ChkBoxHs1Firmware)
        Me.Controls.Add(Me.ChkBoxConfig)
        Me.Controls.Add(Me.ChkBoxHs3Firmware)
        Me.Controls.Add(Me.ChkBoxModel)
        Me.Controls.Add(Me.ChkBoxBsFirmware)
        Me.Controls.Add(Me.ChkBoxStatus)
        Me.Controls.Add(Me.ChkBoxIPAddress)
        Me.Controls.Add(Me.ChkBoxMacAddress)
        Me.Controls.Add(Me.ChkBoxLine2Ext)
        Me.Controls.Add(Me.ChkBoxLine1Ext)
        Me.Controls.Add(Me.ChkBoxRoomNumber)
        Me.Controls.Add(Me.ChkBoxSerialNumber)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDisplaySetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "View Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChkBoxSerialNumber As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxRoomNumber As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxLine1Ext As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxLine2Ext As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxMacAddress As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxIPAddress As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxStatus As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxBsFirmware As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxModel As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs3Firmware As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxConfig As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs1Firmware As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs2Firmware As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs4Firmware As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxSyslog As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxOperationHistory As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxTimestamp As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxSeries As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHttps As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs1Android As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs2Android As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs3Android As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxHs4Android As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxRemoteMoh As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBoxFrequencyBand As System.Windows.Forms.CheckBox
End Class
