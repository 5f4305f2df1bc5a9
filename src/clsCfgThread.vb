' Each device operation loads its batch of IP address strings into a dictionary keyed by array
' position, and worker code then reads entries back by index through the matching Get function,
' which returns "" for a position outside the pool. Refresh, discovery and manual scan queue one
' thread-pool work item per address and return at once. Reboot, handset delete and handset search
' instead start one background coordinator thread. That thread runs up to a configured number of
' worker threads, joins them all, then shows a completion message, re-enables the buttons, sets
' the tool Idle and sets g_bDeviceConfigThreadEnd. Each entry point resets its index counter and
' rebuilds its pool before any worker starts.
Imports System.Net.Sockets

Partial Public Class clsCfgThread
    Private myForm As frmMain
    Private oDataLog As clsDataLog = New clsDataLog
    ''' <summary>
    ''' Every IP pool maps a zero-based position to an address string; its Init routine rebuilds it
    ''' from an array, and its Get routine reads one entry by that position.
    ''' </summary>
    Private m_dictPingIPPool As New Dictionary(Of Integer, String)   '批量Configuration
    Private m_dictWriteCfgIPPool As New Dictionary(Of Integer, String)   '批量Write
    Private m_dictScanIPPool As New Dictionary(Of Integer, String)   'Scan IP
    Private m_dictScanDiscoveryIPPool As New Dictionary(Of Integer, String)   'Scan IP
    Private m_dictRebootDeviceIPPool As New Dictionary(Of Integer, String)
    Private m_dictDelHsIPPool As New Dictionary(Of Integer, String)
    Private m_dictSearchlHsIPPool As New Dictionary(Of Integer, String)
    Private m_dictUpdateIPPool As New Dictionary(Of Integer, String)
    Private m_dictMonitorDeviceInfo As New Dictionary(Of String, MonitorDeviceInfo) '单个Scan Device
    Private m_dictMonitorExcelTargetIdentity As New Dictionary(Of Integer, String)
    Private m_dictMonitorDeviceExtension As New Dictionary(Of String, String)
    Private m_dictMonitorDeviceRegisterStatus As New Dictionary(Of String, String)
    Private m_dictScanDiscoveryIpRegisterStatus As New Dictionary(Of String, String)
    Private m_dictDeviceInfoFromExcel As New Dictionary(Of String, String)
    ''' <summary>
    ''' The public entry points set these per-operation index counters to -1 before each batch.
    ''' </summary>
    Private m_iPingThreadIndex As Integer
    Private m_iWriteCfgThreadIndex As Integer
    Private m_iEditCfgParamThreadIndex As Integer
    Private m_iConfigPrintLogThreadIndex As Integer
    Private m_iConfigPcapThreadIndex As Integer
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0.
    ''' </summary>
    Private m_iThreadIndexCount As Integer = Nothing
    Public m_iScanIpThreadIndex As Integer         'For Scan Device In g_dictSipPhone
    Public m_iScanIpThreadIndexCount As Integer
    Public m_iScanDeviceMacIndex As Integer
    Public m_oScanIpLock As New Object()
    Public m_oScanThreadCountLock As New Object()
    Private m_iScanDiscoveryIpThreadIndex As Integer         'For Discovery Scan Device In g_dictSipPhone
    Private m_iScanDiscoveryIpThreadIndexCount As Integer
    Private m_iRebootDeviceThreadIndex As Integer
    Private m_iDelHsThreadIndex As Integer
    Private m_iSearchHsThreadIndex As Integer
    Private m_iUpdatePwdThreadIndex As Integer
    Private m_iUpdatePwdThreadIndexCount As Integer
    Private m_szLsConfigFileDirectory As String

    Public Sub New(ByVal MainFrom As frmMain)
        myForm = MainFrom
    End Sub

    ''' <summary>
    ''' The pool is cleared before the loop because Dictionary.Add throws ArgumentException on an
    ''' existing key, so a second batch would otherwise fail at key 0. An empty array leaves the
    ''' pool empty, and passing Nothing throws when .Length is read.
    ''' </summary>
    Private Sub InitPingIPPool(ByVal aszIpElement() As String)
        If m_dictPingIPPool IsNot Nothing Then
            m_dictPingIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIpElement.Length - 1 Step 1
            m_dictPingIPPool.Add(iLoop, aszIpElement(iLoop))
        Next
    End Sub

    ''' <summary>
    ''' Uses the same clear-then-add rebuild as the ping pool; for input {"a","b"} the keys are 0
    ''' and 1.
    ''' </summary>
    Private Sub InitScanIPPool(ByVal aszUnitScanIpElement() As String)
        If m_dictScanIPPool IsNot Nothing Then
            m_dictScanIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszUnitScanIpElement.Length - 1 Step 1
            m_dictScanIPPool.Add(iLoop, aszUnitScanIpElement(iLoop))
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the write pool the same way, so key i always holds aszIPAddress(i).
    ''' </summary>
    Private Sub InitWriteCfgIPPool(ByVal aszIPAddress() As String)
        If m_dictWriteCfgIPPool IsNot Nothing Then
            m_dictWriteCfgIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIPAddress.Length - 1 Step 1
            m_dictWriteCfgIPPool.Add(iLoop, aszIPAddress(iLoop))
        Next
    End Sub

    Private Sub InitScanDiscoveryIPPool(ByVal aszIpElement() As String)
        If m_dictScanDiscoveryIPPool IsNot Nothing Then
            m_dictScanDiscoveryIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIpElement.Length - 1 Step 1
            m_dictScanDiscoveryIPPool.Add(iLoop, aszIpElement(iLoop))
        Next
    End Sub

    Private Sub InitUpdatePwdIPPool(ByVal aszIpElement() As String)
        If m_dictUpdateIPPool IsNot Nothing Then
            m_dictUpdateIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIpElement.Length - 1 Step 1
            m_dictUpdateIPPool.Add(iLoop, aszIpElement(iLoop))
        Next
    End Sub

    Private Sub InitRebootDeviceIPPool(ByVal aszIPAddress() As String)
        If m_dictRebootDeviceIPPool IsNot Nothing Then
            m_dictRebootDeviceIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIPAddress.Length - 1 Step 1
            m_dictRebootDeviceIPPool.Add(iLoop, aszIPAddress(iLoop))
        Next
    End Sub

    Private Sub InitSearchHsDeviceIPPool(ByVal aszIPAddress() As String)
        If m_dictSearchlHsIPPool IsNot Nothing Then
            m_dictSearchlHsIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIPAddress.Length - 1 Step 1
            m_dictSearchlHsIPPool.Add(iLoop, aszIPAddress(iLoop))
        Next
    End Sub

    Private Sub InitDelHsDeviceIPPool(ByVal aszIPAddress() As String)
        If m_dictDelHsIPPool IsNot Nothing Then
            m_dictDelHsIPPool.Clear()
        End If
        For iLoop As Integer = 0 To aszIPAddress.Length - 1 Step 1
            m_dictDelHsIPPool.Add(iLoop, aszIPAddress(iLoop))
        Next
    End Sub

    ''' <summary>
    ''' Reads by position without throwing: in a pool built from three addresses, keys are 0..2, so
    ''' index 3 or -1 returns "" instead of raising KeyNotFoundException.
    ''' </summary>
    Private Function GetIpPingFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictPingIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictPingIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetIpWrtieCfgFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictWriteCfgIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictWriteCfgIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetScanIpFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictScanIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictScanIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetScanDiscoveryIpFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictScanDiscoveryIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictScanDiscoveryIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetIpRebootDeviceFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictRebootDeviceIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictRebootDeviceIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetDelHsDeviceFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictDelHsIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictDelHsIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetSearchHsDeviceFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictSearchlHsIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictSearchlHsIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    Private Function GetUpdatePwdIpFromPool(ByVal iIpPoolIndex As Integer) As String
        If m_dictUpdateIPPool.ContainsKey(iIpPoolIndex) = True Then
            Return m_dictUpdateIPPool(iIpPoolIndex).ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Resets the ping counters and reloads the ping pool, then queues one DiscoveryThreadProc item
    ''' per pool entry, tagged RefreshSelectedDevices and carrying its pool position. The method
    ''' returns before any item runs.
    ''' </summary>
    Public Sub SipPhoneRefresh(ByVal aszIpElement() As String)
        m_iPingThreadIndex = -1   '为 -1的原因是发现只有一台设备时, 会丢失第一个package
        m_iThreadIndexCount = 0
        InitPingIPPool(aszIpElement)
        ' The upper bound of 2 gives three slots, and only slots 0 and 1 are filled, so slot 2
        ' stays Nothing.
        Dim [paramArray](2) As Object
        For iLoop As Integer = 0 To m_dictPingIPPool.Count - 1 Step 1
            [paramArray](0) = RunTimeMode.RefreshSelectedDevices
            [paramArray](1) = iLoop
            System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf DiscoveryThreadProc), [paramArray])
        Next
    End Sub

    ''' <summary>
    ''' Works the same as SipPhoneRefresh but tags every work item with RunTimeMode.IpRefresh and
    ''' uses a two-slot parameter array.
    ''' </summary>
    Public Sub SipPhoneDiscovery(ByVal aszIpElement() As String)
        m_iPingThreadIndex = -1   '为 -1的原因是发现只有一台设备时, 会丢失第一个package
        m_iThreadIndexCount = 0
        InitPingIPPool(aszIpElement)
        Dim [paramArray](1) As Object
        For iLoop As Integer = 0 To m_dictPingIPPool.Count - 1 Step 1
            [paramArray](0) = RunTimeMode.IpRefresh
            [paramArray](1) = iLoop
            System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf DiscoveryThreadProc), [paramArray])
        Next
    End Sub

    ''' <summary>
    ''' Clears g_dictSipPhone and the discovery register statuses before queuing, so the new scan
    ''' starts from empty results. Each ManualScanThreadProc item receives only its pool position as
    ''' a boxed Integer.
    ''' </summary>
    Public Sub ManualScanFunc(ByVal aszIpElement() As String)
        m_iScanDiscoveryIpThreadIndex = -1
        m_iScanDiscoveryIpThreadIndexCount = 0
        InitScanDiscoveryIPPool(aszIpElement)
        g_dictSipPhone.Clear()
        m_dictScanDiscoveryIpRegisterStatus.Clear()
        ' The progress bar is sized from the input length, which equals the pool count because the
        ' pool has one key per array element.
        InitMonitorScanProgressBar(aszIpElement.Length)
        For iLoop As Integer = 0 To m_dictScanDiscoveryIPPool.Count - 1 Step 1
            System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf ManualScanThreadProc), iLoop)
        Next
    End Sub

    ''' <summary>
    ''' The pool is loaded and the queue shown before the end flag is cleared and the coordinator
    ''' starts. g_bDeviceConfigThreadEnd stays False until StartRebootDeviceProc sets it True after
    ''' every worker has joined.
    ''' </summary>
    Public Sub RebootDevice(ByVal aszIPAddress() As String)
        m_iRebootDeviceThreadIndex = -1
        InitRebootDeviceIPPool(aszIPAddress)
        ShowDeviceQueue(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        Dim threadRebootDevice As New Threading.Thread(AddressOf StartRebootDeviceProc)
        ' A background thread does not keep the process alive when the application exits.
        threadRebootDevice.IsBackground = True
        threadRebootDevice.Start()      '启动线程
    End Sub

    ''' <summary>
    ''' Follows the same sequence as RebootDevice, using the handset-delete pool, its counter and
    ''' StartDelHsProc.
    ''' </summary>
    Public Sub DeleteAllHs(ByVal aszIPAddress() As String)
        m_iDelHsThreadIndex = -1
        InitDelHsDeviceIPPool(aszIPAddress)
        ShowDeviceQueue(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        Dim threadDelHsDevice As New Threading.Thread(AddressOf StartDelHsProc)
        threadDelHsDevice.IsBackground = True
        threadDelHsDevice.Start()      '启动线程
    End Sub

    ''' <summary>
    ''' Follows the same sequence as RebootDevice, using the handset-search pool, its counter and
    ''' StartSearchHsProc.
    ''' </summary>
    Public Sub SearchHs(ByVal aszIPAddress() As String)
        m_iSearchHsThreadIndex = -1
        InitSearchHsDeviceIPPool(aszIPAddress)
        ShowDeviceQueue(aszIPAddress)
        g_bDeviceConfigThreadEnd = False
        Dim threadSearchHsDevice As New Threading.Thread(AddressOf StartSearchHsProc)
        threadSearchHsDevice.IsBackground = True
        threadSearchHsDevice.Start()      '启动线程
    End Sub

    ''' <summary>
    ''' Runs on the coordinator thread and starts min(pool count, g_iMaxOfSearchHsThread) workers.
    ''' For example, with 10 addresses and a maximum of 4, it starts four SearchHsThreadPro threads
    ''' named "0" to "3". The workers share the pool, so the thread count does not have to match the
    ''' number of addresses.
    ''' </summary>
    Private Sub StartSearchHsProc()
        Dim iLoop As Integer
        Dim iSearchHsThreadCount As Integer
        If m_dictSearchlHsIPPool.Count >= g_iMaxOfSearchHsThread Then
            iSearchHsThreadCount = g_iMaxOfSearchHsThread
        Else
            iSearchHsThreadCount = m_dictSearchlHsIPPool.Count
        End If
        ' With an empty pool the upper bound is -1, which in VB gives a zero-length array, so no
        ' workers start and the completion message appears at once.
        Dim oSearchHsThread(iSearchHsThreadCount - 1) As Threading.Thread
        For iLoop = 0 To iSearchHsThreadCount - 1 Step 1
            oSearchHsThread(iLoop) = New Threading.Thread(New Threading.ThreadStart(AddressOf SearchHsThreadPro))
            oSearchHsThread(iLoop).Name = iLoop.ToString           '线程的name
            oSearchHsThread(iLoop).IsBackground = True            '后台线程
            oSearchHsThread(iLoop).Start()     '启动线程
        Next
        ' Joins each worker in turn. The message and the state reset below run only after every
        ' worker has finished, whatever order they finish in.
        For iLoop = 0 To iSearchHsThreadCount - 1 Step 1
            oSearchHsThread(iLoop).Join()
        Next
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        ' The end flag is set last, after the status has returned to Idle.
        g_bDeviceConfigThreadEnd = True
    End Sub

    ''' <summary>
    ''' Runs the same coordinator pattern for handset deletion, capped by g_iMaxOfDelHsThread. With
    ''' 3 addresses and a maximum of 8, three DelHsThreadPro threads run.
    ''' </summary>
    Private Sub StartDelHsProc()
        Dim iLoop As Integer
        Dim iDelHsThreadCount As Integer
        If m_dictDelHsIPPool.Count >= g_iMaxOfDelHsThread Then
            iDelHsThreadCount = g_iMaxOfDelHsThread
        Else
            iDelHsThreadCount = m_dictDelHsIPPool.Count
        End If
        Dim oDelHsThread(iDelHsThreadCount - 1) As Threading.Thread
        For iLoop = 0 To iDelHsThreadCount - 1 Step 1
            oDelHsThread(iLoop) = New Threading.Thread(New Threading.ThreadStart(AddressOf DelHsThreadPro))
            oDelHsThread(iLoop).Name = iLoop.ToString           '线程的name
            oDelHsThread(iLoop).IsBackground = True            '后台线程
            oDelHsThread(iLoop).Start()     '启动线程
        Next
        For iLoop = 0 To iDelHsThreadCount - 1 Step 1
            ' Blocks the coordinator, not the UI thread, until all delete workers return.
            oDelHsThread(iLoop).Join()
        Next
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True
    End Sub

    ''' <summary>
    ''' Runs the same coordinator pattern for reboots, capped by g_iMaxOfRebootThread. Workers are
    ''' named by their start order, so names repeat in every batch.
    ''' </summary>
    Private Sub StartRebootDeviceProc()
        Dim iLoop As Integer
        Dim iRebootDeviceThreadCount As Integer
        If m_dictRebootDeviceIPPool.Count >= g_iMaxOfRebootThread Then
            iRebootDeviceThreadCount = g_iMaxOfRebootThread
        Else
            iRebootDeviceThreadCount = m_dictRebootDeviceIPPool.Count
        End If
        Dim oRebootDeviceThread(iRebootDeviceThreadCount - 1) As Threading.Thread
        For iLoop = 0 To iRebootDeviceThreadCount - 1 Step 1
            oRebootDeviceThread(iLoop) = New Threading.Thread(New Threading.ThreadStart(AddressOf RebootDeviceThreadPro))
            oRebootDeviceThread(iLoop).Name = iLoop.ToString           '线程的name
            oRebootDeviceThread(iLoop).IsBackground = True            '后台线程
            oRebootDeviceThread(iLoop).Start()     '启动线程
        Next
        For iLoop = 0 To iRebootDeviceThreadCount - 1 Step 1
            ' The completion message box and GUI re-enable are only reached after every reboot
            ' worker has joined.
            oRebootDeviceThread(iLoop).Join()
        Next
        DoShowMsgBox("Operation finished.", MessageBoxButtons.OK)
        DoEnableButtonGUI()
        g_iToolRunTimeStatus = RunTimeMode.Idle
        g_bDeviceConfigThreadEnd = True
    End Sub


End Class
