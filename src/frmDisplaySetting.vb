''' <summary>
''' Lets the user choose which of 25 columns on frmMain are shown, using one checkbox per column. On
''' Load, each checkbox takes its caption from its column's HeaderText. On Shown, each checkbox's
''' Checked state is set from its column's Visible flag. After that, each CheckedChanged handler
''' copies the checkbox state straight back to that column's Visible property, so changes reach
''' frmMain at once with no apply or cancel step. Adding a column takes a caption line in Load, a
''' block in Shown and a handler here.
''' </summary>
Public Class frmDisplaySetting

    ''' <summary>
    ''' Every handler follows this shape. The Handles clause ties it to one checkbox, and the box's
    ''' new Checked value is copied onto one column's Visible, so the column hides or shows as soon
    ''' as the box is clicked.
    ''' </summary>
    Private Sub ChkBoxRoomNumber_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxRoomNumber.CheckedChanged

        ' The If/Else has the same effect as assigning Checked to Visible. Both branches must name
        ' the same column, or the box and the column drift apart.
        If ChkBoxRoomNumber.Checked = True Then
            frmMain.colSipRoomNum.Visible = True
        Else
            frmMain.colSipRoomNum.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Drives colSipLine1Extension only. Its starting state comes from the matching block in
    ''' frmDisplaySetting_Shown.
    ''' </summary>
    Private Sub ChkBoxLine1Ext_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxLine1Ext.CheckedChanged

        If ChkBoxLine1Ext.Checked = True Then
            frmMain.colSipLine1Extension.Visible = True
        Else
            frmMain.colSipLine1Extension.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Toggles colSipLine2Extension only, so the Line1 and Line2 boxes never affect each other's
    ''' columns.
    ''' </summary>
    Private Sub ChkBoxLine2Ext_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxLine2Ext.CheckedChanged

        If ChkBoxLine2Ext.Checked = True Then
            frmMain.colSipLine2Extension.Visible = True
        Else
            frmMain.colSipLine2Extension.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' ChkBoxMacAddress pairs with colSipMac. The checkbox and column names differ, so match pairs
    ''' by the column named in the handler body.
    ''' </summary>
    Private Sub ChkBoxMacAddress_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxMacAddress.CheckedChanged

        If ChkBoxMacAddress.Checked = True Then
            frmMain.colSipMac.Visible = True
        Else
            frmMain.colSipMac.Visible = False
        End If
    End Sub

    Private Sub ChkBoxIPAddress_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxIPAddress.CheckedChanged

        If ChkBoxIPAddress.Checked = True Then
            frmMain.colSipIP.Visible = True
        Else
            frmMain.colSipIP.Visible = False
        End If
    End Sub

    Private Sub ChkBoxStatus_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxStatus.CheckedChanged

        If ChkBoxStatus.Checked = True Then
            frmMain.colSipStatus.Visible = True
        Else
            frmMain.colSipStatus.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' ChkBoxBsFirmware drives colFirmwareVersion, which has no Bs in its name. When tracing this
    ''' pair, search by the column name rather than the checkbox name.
    ''' </summary>
    Private Sub ChkBoxBsFirmware_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxBsFirmware.CheckedChanged

        If ChkBoxBsFirmware.Checked = True Then
            frmMain.colFirmwareVersion.Visible = True
        Else
            frmMain.colFirmwareVersion.Visible = False
        End If
    End Sub

    Private Sub ChkBoxModel_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxModel.CheckedChanged

        If ChkBoxModel.Checked = True Then
            frmMain.colModelNumber.Visible = True
        Else
            frmMain.colModelNumber.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The method name starts with CheckBox, while the control is ChkBoxSerialNumber. Only the
    ''' Handles clause decides which control raises this event, so renaming the method changes
    ''' nothing, but renaming the control means editing the Handles clause.
    ''' </summary>
    Private Sub CheckBoxSerialNumber_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxSerialNumber.CheckedChanged

        If ChkBoxSerialNumber.Checked = True Then
            frmMain.colSnNumber.Visible = True
        Else
            frmMain.colSnNumber.Visible = False
        End If
    End Sub

    Private Sub ChkBoxFrequencyBand_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxFrequencyBand.CheckedChanged

        If ChkBoxFrequencyBand.Checked = True Then
            frmMain.colFrequencyBand.Visible = True
        Else
            frmMain.colFrequencyBand.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' ChkBoxConfig pairs with colSipConfigVer. The same pair must appear in Shown and Load.
    ''' </summary>
    Private Sub ChkBoxConfig_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxConfig.CheckedChanged

        If ChkBoxConfig.Checked = True Then
            frmMain.colSipConfigVer.Visible = True
        Else
            frmMain.colSipConfigVer.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Each of the four Hs firmware handlers (1 to 4) drives only its own numbered column. None of
    ''' them touches colFirmwareVersion.
    ''' </summary>
    Private Sub ChkBoxHs1Firmware_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs1Firmware.CheckedChanged

        If ChkBoxHs1Firmware.Checked = True Then
            frmMain.colHs1Firmware.Visible = True
        Else
            frmMain.colHs1Firmware.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs2Firmware_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs2Firmware.CheckedChanged

        If ChkBoxHs2Firmware.Checked = True Then
            frmMain.colHs2Firmware.Visible = True
        Else
            frmMain.colHs2Firmware.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs3Firmware_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs3Firmware.CheckedChanged

        If ChkBoxHs3Firmware.Checked = True Then
            frmMain.colHs3Firmware.Visible = True
        Else
            frmMain.colHs3Firmware.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs4Firmware_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs4Firmware.CheckedChanged

        If ChkBoxHs4Firmware.Checked = True Then
            frmMain.colHs4Firmware.Visible = True
        Else
            frmMain.colHs4Firmware.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Hiding colSyslogStatus here only changes its Visible flag. Nothing in this form changes the
    ''' column's contents.
    ''' </summary>
    Private Sub ChkBoxSyslog_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxSyslog.CheckedChanged

        If ChkBoxSyslog.Checked = True Then
            frmMain.colSyslogStatus.Visible = True
        Else
            frmMain.colSyslogStatus.Visible = False
        End If
    End Sub

    Private Sub ChkBoxOperationHistory_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxOperationHistory.CheckedChanged

        If ChkBoxOperationHistory.Checked = True Then
            frmMain.colOperHistory.Visible = True
        Else
            frmMain.colOperHistory.Visible = False
        End If
    End Sub

    Private Sub ChkBoxTimestamp_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxTimestamp.CheckedChanged

        If ChkBoxTimestamp.Checked = True Then
            frmMain.colTimeStamp.Visible = True
        Else
            frmMain.colTimeStamp.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' ChkBoxSeries drives colModelSeries and is independent of ChkBoxModel, which drives
    ''' colModelNumber.
    ''' </summary>
    Private Sub ChkBoxSeries_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxSeries.CheckedChanged

        If ChkBoxSeries.Checked = True Then
            frmMain.colModelSeries.Visible = True
        Else
            frmMain.colModelSeries.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHttps_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHttps.CheckedChanged

        If ChkBoxHttps.Checked = True Then
            frmMain.colHttps.Visible = True
        Else
            frmMain.colHttps.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The columns are spelled colHS1Android and the checkboxes Hs1Android. Visual Basic
    ''' identifiers are case-insensitive, so the difference in capitals has no effect on binding or
    ''' lookup.
    ''' </summary>
    Private Sub ChkBoxHs1Android_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs1Android.CheckedChanged
        If ChkBoxHs1Android.Checked = True Then
            frmMain.colHS1Android.Visible = True
        Else
            frmMain.colHS1Android.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs2Android_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs2Android.CheckedChanged
        If ChkBoxHs2Android.Checked = True Then
            frmMain.colHS2Android.Visible = True
        Else
            frmMain.colHS2Android.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs3Android_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs3Android.CheckedChanged
        If ChkBoxHs3Android.Checked = True Then
            frmMain.colHS3Android.Visible = True
        Else
            frmMain.colHS3Android.Visible = False
        End If
    End Sub

    Private Sub ChkBoxHs4Android_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxHs4Android.CheckedChanged
        If ChkBoxHs4Android.Checked = True Then
            frmMain.colHS4Android.Visible = True
        Else
            frmMain.colHS4Android.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' ChkBoxRemoteMoh is the last of the 25 checkbox and column pairs. Each pair appears once in
    ''' the handlers, once in Shown and once in Load.
    ''' </summary>
    Private Sub ChkBoxRemoteMoh_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBoxRemoteMoh.CheckedChanged
        If ChkBoxRemoteMoh.Checked = True Then
            frmMain.colRemoteMOH.Visible = True
        Else
            frmMain.colRemoteMOH.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs after Load. Form.Shown is raised only the first time a given form instance is
    ''' displayed, so the checkboxes are synced from frmMain once per instance. Setting Checked
    ''' raises CheckedChanged only when the value actually changes. When it does, the matching
    ''' handler writes that same value back to Visible, so this sync leaves frmMain's columns
    ''' unchanged.
    ''' </summary>
    Private Sub frmDisplaySetting_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' For example, suppose colSipRoomNum is hidden and ChkBoxRoomNumber starts checked from
        ' the designer. This sets Checked to False, ChkBoxRoomNumber_CheckedChanged fires and
        ' assigns False to a column that is already hidden. If both already agree, no event fires
        ' at all.
        If frmMain.colSipRoomNum.Visible = True Then
            ChkBoxRoomNumber.Checked = True
        Else
            ChkBoxRoomNumber.Checked = False
        End If

        If frmMain.colSipLine1Extension.Visible = True Then
            ChkBoxLine1Ext.Checked = True
        Else
            ChkBoxLine1Ext.Checked = False
        End If

        If frmMain.colSipLine2Extension.Visible = True Then
            ChkBoxLine2Ext.Checked = True
        Else
            ChkBoxLine2Ext.Checked = False
        End If


        ' The blank-line grouping here carries no meaning. Each block reads only its own column
        ' and writes only its own checkbox, so the order of blocks does not matter.
        If frmMain.colSipMac.Visible = True Then
            ChkBoxMacAddress.Checked = True
        Else
            ChkBoxMacAddress.Checked = False
        End If


        If frmMain.colSipIP.Visible = True Then
            ChkBoxIPAddress.Checked = True
        Else
            ChkBoxIPAddress.Checked = False
        End If


        If frmMain.colSipStatus.Visible = True Then
            ChkBoxStatus.Checked = True
        Else
            ChkBoxStatus.Checked = False
        End If


        If frmMain.colFirmwareVersion.Visible = True Then
            ChkBoxBsFirmware.Checked = True
        Else
            ChkBoxBsFirmware.Checked = False
        End If


        If frmMain.colModelNumber.Visible = True Then
            ChkBoxModel.Checked = True
        Else
            ChkBoxModel.Checked = False
        End If


        If frmMain.colSnNumber.Visible = True Then
            ChkBoxSerialNumber.Checked = True
        Else
            ChkBoxSerialNumber.Checked = False
        End If

        If frmMain.colFrequencyBand.Visible = True Then
            ChkBoxFrequencyBand.Checked = True
        Else
            ChkBoxFrequencyBand.Checked = False
        End If


        If frmMain.colSipConfigVer.Visible = True Then
            ChkBoxConfig.Checked = True
        Else
            ChkBoxConfig.Checked = False
        End If


        ' The four Hs firmware blocks mirror the four Hs firmware handlers one for one. Each
        ' numbered checkbox reads only the column with the same number.
        If frmMain.colHs1Firmware.Visible = True Then
            ChkBoxHs1Firmware.Checked = True
        Else
            ChkBoxHs1Firmware.Checked = False
        End If


        If frmMain.colHs2Firmware.Visible = True Then
            ChkBoxHs2Firmware.Checked = True
        Else
            ChkBoxHs2Firmware.Checked = False
        End If


        If frmMain.colHs3Firmware.Visible = True Then
            ChkBoxHs3Firmware.Checked = True
        Else
            ChkBoxHs3Firmware.Checked = False
        End If


        If frmMain.colHs4Firmware.Visible = True Then
            ChkBoxHs4Firmware.Checked = True
        Else
            ChkBoxHs4Firmware.Checked = False
        End If


        If frmMain.colSyslogStatus.Visible = True Then
            ChkBoxSyslog.Checked = True
        Else
            ChkBoxSyslog.Checked = False
        End If


        If frmMain.colOperHistory.Visible = True Then
            ChkBoxOperationHistory.Checked = True
        Else
            ChkBoxOperationHistory.Checked = False
        End If


        If frmMain.colTimeStamp.Visible = True Then
            ChkBoxTimestamp.Checked = True
        Else
            ChkBoxTimestamp.Checked = False
        End If


        If frmMain.colModelSeries.Visible = True Then
            ChkBoxSeries.Checked = True
        Else
            ChkBoxSeries.Checked = False
        End If


        If frmMain.colHttps.Visible = True Then
            ChkBoxHttps.Checked = True
        Else
            ChkBoxHttps.Checked = False
        End If

        ' The Android blocks follow the same rule as the firmware ones. A checkbox whose column is
        ' hidden ends up unchecked, and a checked box always means a visible column.
        If frmMain.colHS1Android.Visible = True Then
            ChkBoxHs1Android.Checked = True
        Else
            ChkBoxHs1Android.Checked = False
        End If

        If frmMain.colHS2Android.Visible = True Then
            ChkBoxHs2Android.Checked = True
        Else
            ChkBoxHs2Android.Checked = False
        End If

        If frmMain.colHS3Android.Visible = True Then
            ChkBoxHs3Android.Checked = True
        Else
            ChkBoxHs3Android.Checked = False
        End If

        If frmMain.colHS4Android.Visible = True Then
            ChkBoxHs4Android.Checked = True
        Else
            ChkBoxHs4Android.Checked = False
        End If

        ' Every checkbox needs a block like this. Without one, its box would keep the designer's
        ' default Checked value instead of reflecting the column's real visibility, and the first
        ' click could appear to do nothing.
        If frmMain.colRemoteMOH.Visible = True Then
            ChkBoxRemoteMoh.Checked = True
        Else
            ChkBoxRemoteMoh.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Load runs before the form is first displayed and before Shown, so every caption is in place
    ''' before the boxes are synced. The captions come from frmMain's HeaderText, so changing a
    ''' column header there changes its checkbox label with no edit in this form.
    ''' </summary>
    Private Sub frmDisplaySetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ChkBoxRoomNumber.Text = frmMain.colSipRoomNum.HeaderText
        ChkBoxLine1Ext.Text = frmMain.colSipLine1Extension.HeaderText
        ChkBoxLine2Ext.Text = frmMain.colSipLine2Extension.HeaderText
        ChkBoxMacAddress.Text = frmMain.colSipMac.HeaderText
        ChkBoxIPAddress.Text = frmMain.colSipIP.HeaderText
        ChkBoxStatus.Text = frmMain.colSipStatus.HeaderText
        ChkBoxBsFirmware.Text = frmMain.colFirmwareVersion.HeaderText
        ChkBoxModel.Text = frmMain.colModelNumber.HeaderText
        ChkBoxSerialNumber.Text = frmMain.colSnNumber.HeaderText
        ChkBoxFrequencyBand.Text = frmMain.colFrequencyBand.HeaderText
        ChkBoxConfig.Text = frmMain.colSipConfigVer.HeaderText
        ' The Hs1 to Hs4 firmware captions come from their own columns, so each box reads exactly
        ' as frmMain labels that column rather than as this form's designer does.
        ChkBoxHs1Firmware.Text = frmMain.colHs1Firmware.HeaderText
        ChkBoxHs2Firmware.Text = frmMain.colHs2Firmware.HeaderText
        ChkBoxHs3Firmware.Text = frmMain.colHs3Firmware.HeaderText
        ChkBoxHs4Firmware.Text = frmMain.colHs4Firmware.HeaderText
        ChkBoxSyslog.Text = frmMain.colSyslogStatus.HeaderText
        ChkBoxOperationHistory.Text = frmMain.colOperHistory.HeaderText
        ChkBoxTimestamp.Text = frmMain.colTimeStamp.HeaderText
        ChkBoxSeries.Text = frmMain.colModelSeries.HeaderText
        ChkBoxHttps.Text = frmMain.colHttps.HeaderText
        ChkBoxHs1Android.Text = frmMain.colHS1Android.HeaderText
        ChkBoxHs2Android.Text = frmMain.colHS2Android.HeaderText
        ChkBoxHs3Android.Text = frmMain.colHS3Android.HeaderText
        ChkBoxHs4Android.Text = frmMain.colHS4Android.HeaderText
        ' Each of the 25 checkboxes gets its caption in this method. One left out would keep
        ' whatever text the designer gave it.
        ChkBoxRemoteMoh.Text = frmMain.colRemoteMOH.HeaderText
    End Sub



End Class
