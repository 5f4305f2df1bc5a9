' Opens a SIP phone's web portal in a new browser window, and saves and restores where the
' schedule Set and Stop buttons sit. The positions live in shared globals, so
' GetButtonStartupPosition must run before SetButtonStartupPosition.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Custom Sub and Functions"


#Region "Start SIP Phone Scheduler Scan"
    ''' <summary>
    ''' Copies the address, model series and HTTPS flag into a new browser form, shows the form,
    ''' then opens the page.
    ''' </summary>
    Private Sub ShowSipPhoneWebPortal(ByVal szIpAddress As String, ByVal oSipPhone As clsSipPhone)
        Dim oforms As New frmWebBrowser
        oforms.m_szIP = szIpAddress
        oforms.m_eModelSeries = oSipPhone.m_eModelSeries
        oforms.m_bHttps = oSipPhone.m_bHttps
        oforms.Show()
        oforms.OpenWebBrowser()
    End Sub

#End Region

#Region "Start and Stop Schedule Scan"
    Private Sub GetButtonStartupPosition()
        g_iStartAndStopScheduleScanShowButtonXPos = cmdScheduleSet.Location.X
        g_iStartAndStopScheduleScanShowButtonYPos = cmdScheduleSet.Location.Y

        g_iStartAndStopScheduleScanHideButtonXPos = cmdScheduleStop.Location.X
        g_iStartAndStopScheduleScanHideButtonYPos = cmdScheduleStop.Location.Y
    End Sub

    ''' <summary>
    ''' Puts both buttons back at their saved spots, leaving Set visible and Stop hidden.
    ''' </summary>
    Private Sub SetButtonStartupPosition()
        cmdScheduleSet.Visible = True
        cmdScheduleSet.Location = New System.Drawing.Point(g_iStartAndStopScheduleScanShowButtonXPos, g_iStartAndStopScheduleScanShowButtonYPos)

        cmdScheduleStop.Visible = False
        cmdScheduleStop.Location = New System.Drawing.Point(g_iStartAndStopScheduleScanHideButtonXPos, g_iStartAndStopScheduleScanHideButtonYPos)
    End Sub

#End Region


#End Region


End Class
