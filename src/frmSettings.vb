''' <summary>
''' A settings dialog for choosing how devices are scanned for. On load it copies the global
''' g_eWebScanDeviceApproach into a snapshot and checks the matching radio button. Apply writes the
''' checked option back to that global and clears nine option checkboxes on the parent form. It
''' raises m_bIsApplyClicked only when the approach differs from the snapshot. Cancel and Escape
''' close the dialog without touching the global.
''' </summary>
Public Class frmSettings
    ''' <summary>
    ''' Parent form whose checkboxes Apply clears; the constructor sets it, so Apply relies on a
    ''' non-null parent.
    ''' </summary>
    Public m_frmMain As frmMain = Nothing
    ''' <summary>
    ''' Stays False after Cancel, after Escape, or after an Apply that keeps the same approach.
    ''' </summary>
    Public m_bIsApplyClicked As Boolean = False
    ''' <summary>
    ''' Value of the global when the dialog opened, compared against the new value in Apply.
    ''' </summary>
    Private m_eCurrentScanApproach As EWebScanDeviceApproach

    Public Sub New(ByVal parent As frmMain)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_frmMain = parent
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lblDesc.Text = _
            "Select CynoRel SIP device series running in current network and corresponding data transfer protocol will speed up device discovering time:"
        ' The snapshot is taken before any button is set, so Apply can tell whether the choice
        ' really changed.
        m_eCurrentScanApproach = g_eWebScanDeviceApproach

        ' Each enum value maps to exactly one radio button; a value outside these eight leaves the
        ' designer's default selection.
        Select Case g_eWebScanDeviceApproach
            Case EWebScanDeviceApproach.Gen2Gen1
                optDeviceScanApproach0.Checked = True
            Case EWebScanDeviceApproach.Gen1Gen2
                optDeviceScanApproach1.Checked = True
            Case EWebScanDeviceApproach.Gen1
                optDeviceScanApproach2.Checked = True
            Case EWebScanDeviceApproach.Gen1Http
                optDeviceScanApproach3.Checked = True
            Case EWebScanDeviceApproach.Gen1Https
                optDeviceScanApproach4.Checked = True
            Case EWebScanDeviceApproach.Gen2
                optDeviceScanApproach5.Checked = True
            Case EWebScanDeviceApproach.Gen2Http
                optDeviceScanApproach6.Checked = True
            Case EWebScanDeviceApproach.Gen2Https
                optDeviceScanApproach7.Checked = True
            Case Else
        End Select
    End Sub

    Private Sub frmSettings_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' close form when user press key "Esc" 
        If e.KeyCode = Keys.Escape Then
            ' Escape takes the same path as Cancel, so the global setting is left as it was.
            cmdCancel_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.Click
        ' The first checked button wins; if none is checked, the global keeps its previous value.
        If optDeviceScanApproach0.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Gen1
        ElseIf optDeviceScanApproach1.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Gen2
        ElseIf optDeviceScanApproach2.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1
        ElseIf optDeviceScanApproach3.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Http
        ElseIf optDeviceScanApproach4.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen1Https
        ElseIf optDeviceScanApproach5.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2
        ElseIf optDeviceScanApproach6.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Http
        ElseIf optDeviceScanApproach7.Checked = True Then
            g_eWebScanDeviceApproach = EWebScanDeviceApproach.Gen2Https
        End If

        ' These checkboxes are cleared on every Apply, even when the approach is unchanged.
        m_frmMain.chkEnableCtmClPushConfig.Checked = False
        m_frmMain.chkEnableLsPushConfig.Checked = False
        m_frmMain.chkPushCfgByMac.Checked = False
        m_frmMain.chkEnableCtmClSeriesFirmwareUpdate.Checked = False
        m_frmMain.chkEnableLsSeriesFirmwareUpdate.Checked = False
        m_frmMain.chkEnableLsSeriesHsFirmwareUpdate.Checked = False
        m_frmMain.chkEnableLsSeriesRemoteMOH.Checked = False
        m_frmMain.chkEnableCtmClPwdChange.Checked = False
        m_frmMain.chkEnableLsSeriesPwdChange.Checked = False

        ' For example, if the dialog opened on Gen1 and Gen1 is applied, the flag stays False;
        ' choosing Gen2 sets it to True.
        If Not g_eWebScanDeviceApproach = m_eCurrentScanApproach Then
            m_bIsApplyClicked = True
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
