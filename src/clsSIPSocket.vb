Imports System
Imports System.Convert
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Net.NetworkInformation


Public Class clsSIPSocket
    '//Global declare.
    Dim objClient As New TcpClient
    ''' <summary>
    ''' Every failure and every line of device output in this class goes to this logger, keyed by
    ''' the device IP the caller passes in.
    ''' </summary>
    Dim oDataLog As New clsDataLog
    ''' <summary>
    ''' Set in TcpConnect once the connection completes, and used only for the synchronous reads of
    ''' the welcome text; after that, traffic goes through objClient.GetStream.
    ''' </summary>
    Dim objNetStream As NetworkStream
    ''' <summary>
    ''' Pairs each write with its completion: TcpWriteString and TcpCatWriteString block on WaitOne
    ''' until CallBackWriteFunc calls Set. Because it is an AutoResetEvent, each Set releases one
    ''' waiting writer and then resets, so writes go out one at a time.
    ''' </summary>
    Dim waitHandle As New AutoResetEvent(False)
    '****************************************************************
    '//Veriable Listener port
    Dim m_iBufferSize As Integer = 1024
    ''' <summary>
    ''' A VB array bound of 1024 gives 1025 bytes, while BeginRead asks for at most m_iBufferSize
    ''' (1024) bytes. The same buffer is reused for every read in the callback chain, so its bytes
    ''' must be decoded before the next BeginRead starts.
    ''' </summary>
    Dim readBuffer(m_iBufferSize) As Byte
    '//For message show and process when receive different messages
    Dim m_szMessage As String
    ''' <summary>
    ''' Collects every piece of device text received since the last read of TcpMessageShow. It is
    ''' empty again after each read.
    ''' </summary>
    Private m_szMessageProperty As String = ""
    '//The read callback appends on a pool thread while the waiting code takes and clears.
    Private m_oMessageLock As New Object
    ''' <summary>
    ''' Reading takes all pending text and clears it, and writing appends to it. A caller that reads
    ''' gets only the text that arrived since the last read, so two waiters never see the same bytes
    ''' twice. Text taken by one wait is gone for the next one.
    ''' </summary>
    Private Property TcpMessageShow() As String
        Get
            '//CurMsg is just used for property
            SyncLock m_oMessageLock
                Dim CurMsg As String = m_szMessageProperty
                m_szMessageProperty = ""
                Return CurMsg
            End SyncLock
        End Get
        Set(ByVal value As String)
            SyncLock m_oMessageLock
                m_szMessageProperty = m_szMessageProperty & value
            End SyncLock
        End Set
    End Property
    '*********************************************************************

    '*********************************************************************
    Public Function PingFunction(ByVal szIpAddress As String, ByVal iTimeout As Integer) As ErrorCode
        ' Sends up to three ICMP echo requests with a fixed 32-byte payload and returns Ok on the
        ' first reply. The stop flag is checked before each attempt, so a stop request ends the
        ' method early without a further ping.
        Dim objPingSender As New Ping
        Dim bData(31) As Byte
        Dim iRetryCount As Integer

        ' Fill the buffer with arbitrary data.
        For i As Integer = 0 To bData.Length - 1
            ' Every payload byte is the same fixed value, so all requests are identical.
            bData(i) = &HA5
        Next i

        Try
            Dim objPingOption As New PingOptions
            For iRetryCount = 0 To 2
                If g_bStopRequest Then Return ErrorCode.StopRequest
                ' DontFragment makes the request fail instead of splitting, so a reply shows the
                ' 32-byte packet crossed the path in one piece.
                objPingOption.DontFragment = True
                If objPingSender.Send(szIpAddress, iTimeout, bData, objPingOption).Status = IPStatus.Success Then
                    Return ErrorCode.Ok
                End If
                ' A 100 ms gap between attempts means a dead host costs about 3 × (iTimeout + 100)
                ' ms before PingFunctionError is returned.
                Thread.Sleep(100)
            Next
        Catch ex As Exception
            ' An exception, such as an unresolvable address, is logged and ends the retries. It
            ' falls through to PingFunctionError.
            oDataLog.OperationLog(szIpAddress, "Error [" & -2147483637 & "]" & ex.ToString)
        End Try
        Return ErrorCode.PingFunctionError
    End Function

    ' Open TCP connect with VOIP.
    Public Function TcpConnect(ByVal szIp As String, ByVal szLoginName As String, szLoginPwd As String) As ErrorCode
        Dim bAsyncResult As IAsyncResult
        Dim strTmp As String = ""
        Dim k As Integer
        Dim iLoginTrial As Integer

        ' Opens the telnet session, waits for the device's login prompt by polling the socket
        ' directly, then starts the asynchronous read chain and hands over to LoginUUT. The result
        ' is Ok only when LoginUUT logs in.
        Dim readByte As Byte() = {0}
        Try
            If objClient Is Nothing Then objClient = New TcpClient
            ' Port 23 is the telnet port. The connect is started asynchronously so the wait below
            ' can put a time limit on it.
            bAsyncResult = objClient.BeginConnect(szIp, 23, Nothing, Nothing) 'Port number about process with VOIP.
            ' If the connect has not finished within g_iTelnetLoginMillisecondsTimeout, the client
            ' is closed and set to Nothing, so the next call builds a fresh TcpClient at the top
            ' of the Try.
            If Not bAsyncResult.AsyncWaitHandle.WaitOne(g_iTelnetLoginMillisecondsTimeout, False) Then
                objClient.Close()
                objClient = Nothing
                Return ErrorCode.TcpNoConnection
            End If

            If objClient.Connected Then
                ' EndConnect completes the pending connect and raises any connect error, which the
                ' Catch turns into GeneralError.
                objClient.EndConnect(bAsyncResult) 'Connect TCP. 
                objNetStream = objClient.GetStream
                'Write asic II string at read buffter.
                Dim iTelnetResultRetryCount As Integer
                '//Without the login prompt within the rounds below, this is no login.
                TcpConnect = ErrorCode.TcpLoginMsgNotFound
                ' 41 rounds of about 200 ms each give the device roughly 8 seconds to print the
                ' login prompt. If it never appears, the function ends with the
                ' TcpLoginMsgNotFound value assigned above, because nothing after the loop sets a
                ' result.
                For iTelnetResultRetryCount = 0 To 40
                    If objClient.Available > 0 Then
                        ' Sized to whatever has arrived so far. These synchronous reads are only
                        ' safe because the BeginRead chain has not started yet; once it starts,
                        ' every incoming byte goes to CallBackReadFunc.
                        readByte = New Byte((objClient.Available) - 1) {}
                        objNetStream.Read(readByte, 0, objClient.Available)

                        ' Only bytes 32 to 126 are kept, so telnet negotiation bytes, CR and LF
                        ' are dropped. strTmp keeps growing across rounds, so a prompt split over
                        ' two reads still matches. For example, "(none) lo" followed by "gin:"
                        ' joins into "(none) login:".
                        For i As Integer = 0 To UBound(readByte)
                            '//Create a subset string from a string, that keeps only bytes from and between range to 126. That is, ignoring NUL CR LF...
                            If readByte(i) >= 32 And readByte(i) <= 126 Then
                                strTmp = strTmp + Chr(readByte(i))
                            End If
                        Next
                        oDataLog.OperationLog(szIp, "Telnet welcome string: " & Trim(strTmp))

                        ' The login prompt is the signal to switch from polling to the callback
                        ' chain. BeginRead must start before LoginUUT writes anything, or the
                        ' device's replies would never reach TcpMessageShow.
                        If InStr(strTmp, "(none) login:") > 0 Then
                            '//Async listen port
                            objClient.GetStream().BeginRead(readBuffer, 0, m_iBufferSize, AddressOf CallBackReadFunc, Nothing)
                            Return LoginUUT(szIp, szLoginName, szLoginPwd)
                        End If
                    End If
                    Thread.Sleep(200)
                    ' DoEvents keeps the UI thread responsive while this method polls on it.
                    Application.DoEvents()
                Next

            Else
                Return ErrorCode.TcpNoConnection
            End If
        Catch ex As Exception
            Return ErrorCode.GeneralError
        End Try
        bAsyncResult = Nothing
    End Function

    ''' <summary>
    ''' Sends the name, waits for "Password", sends the password, then checks the reply. A "#"
    ''' prompt means success. A fresh "login:" prompt means the device refused, so another
    ''' credential pair from GetPasswordFunc is tried, for at most six rounds.
    ''' </summary>
    Private Function LoginUUT(szIpAddress As String, szLoginName As String, szLoginPwd As String) As ErrorCode
        Dim sLoginInfo As LoginInfo = Nothing
        Dim k As Integer
        Dim iLoginTrial As Integer
        Dim bCheckMsg As Boolean
        Dim strTmp As String = ""
        'Login UUT account. 
        TcpWriteString(szIpAddress, szLoginName) 'Input UUT default account.
        bCheckMsg = CheckTcpStringFunc("Password") 'Check have login account message at read buffter.
        If bCheckMsg = True Then
            oDataLog.OperationLog(szIpAddress, "Telnet send login name ok")
            TcpWriteString(szIpAddress, szLoginPwd) 'If have write login account message then write the password.
            For iLoginTrial = 1 To 6
                'If the last time login info is correct, check the status of "#" is shown
                ShowTcpString("#", strTmp, "login:")
                If InStr(strTmp, "#") > 0 Then
                    oDataLog.OperationLog(szIpAddress, "Telnet send login password ok")
                    Return ErrorCode.Ok
                ElseIf InStr(strTmp, "login:") > 0 Then
                    oDataLog.OperationLog(szIpAddress, "Login trial #" & iLoginTrial)
                    ' The trial number is passed where a ModelSeries is expected. The trial whose
                    ' number equals LS_Series gets the LS credentials, and every other trial gets
                    ' the CTM/CL pair.
                    sLoginInfo = GetPasswordFunc(iLoginTrial)
                    TcpWriteString(szIpAddress, sLoginInfo.szUsername)
                    If CheckTcpStringFunc("Password") = True Then
                        oDataLog.OperationLog(szIpAddress, "Telnet send login name ok")
                        TcpWriteString(szIpAddress, sLoginInfo.szPwd)
                        ' Only the "#" result is checked here. A second refusal loops back, and
                        ' the next round's ShowTcpString waits for the next prompt.
                        ShowTcpString("#", strTmp, "login:")
                        If InStr(strTmp, "#") > 0 Then
                            oDataLog.OperationLog(szIpAddress, "Telnet send login password ok")
                            Return ErrorCode.Ok
                        End If
                    End If
                Else
                    Return ErrorCode.TcpLoginPromptNotFound
                End If
            Next
        Else
            Return ErrorCode.TcpLoginPwdNotFound
        End If
    End Function

    ''' <summary>
    ''' Sends "exit" up to six times, 500 ms apart, until the echoed command text comes back. It
    ''' returns the status of the last wait, so a device that stops answering gives
    ''' TcpStringNotFound.
    ''' </summary>
    Public Function SendExitCmd(ByVal szIpAddress As String, ByRef szError As String) As ErrorCode
        Dim szTmp As String = ""
        Dim ErrorStatus As ErrorCode
        For i As Integer = 0 To 5
            TcpWriteString(szIpAddress, "exit")
            ErrorStatus = ShowTcpString("exit", szTmp, "")
            Select Case ErrorStatus
                Case ErrorCode.Ok
                    Exit For
                Case Else
                    Thread.Sleep(500)
            End Select
        Next
        Return ErrorStatus
    End Function

    Public Function GetDeviceInfoStatus(ByVal szIpAddress As String, ByRef szRoomNumber As String, ByRef szLine1Extension As String, ByRef szLine2Extension As String, _
                                        ByRef szMac As String, ByRef szModelNum As String, ByRef szFirmwareVersion As String, ByRef szSerialNumber As String, _
                                        ByRef szFrequnecyBand As String, ByRef szAccount1 As String, ByRef szAccount2 As String, ByRef bHaveRegisterFile As Boolean, _
                                        ByRef bRegisterStatus As Boolean, ByRef bIsCordlessPhone As Boolean, ByRef bIsSyslogSupport As Boolean, ByRef bSyslogEnable As Boolean) As ErrorCode
        ' Walks the device's file system in a fixed order and parses key=value files into the
        ' ByRef outputs. Each step changes directory or cats a file with up to six retries, and
        ' any step that fails returns TcpStringNotFound. Later steps can overwrite values from
        ' earlier ones: MAC and firmware are read first from the registration status file, then
        ' again from appl_version_log.cfg.
        Dim bSetDirectory As Boolean = False  '//Flag for hav set correct directory.
        Dim bGoToSipAccountDirectory As Boolean
        Dim szTmp As String = ""
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim szTmpArray() As String
        Dim szTmpArray1() As String
        Dim szAccount1Status As String = ""
        Dim szAccount2Status As String = ""
        Dim ErrorStatus As ErrorCode
        ' All outputs are reset first, so on an early return the caller sees empty strings and
        ' False, never values from a previous device. bIsCordlessPhone is the exception and is set
        ' only when a featureMask line is found.
        szMac = ""
        szModelNum = ""
        szFirmwareVersion = ""
        szSerialNumber = ""
        szFrequnecyBand = ""
        szRoomNumber = ""
        szLine1Extension = ""
        szLine2Extension = ""
        szAccount1 = ""
        szAccount2 = ""
        Dim szFeatureMask As String = ""
        bHaveRegisterFile = False
        bRegisterStatus = False
        Dim bHaveLine2 As Boolean = False
        bIsSyslogSupport = False
        bSyslogEnable = False
        Dim bIsLoggingAndDebugHtmlExists As Boolean

        For iLoop = 0 To 5
            ' A relative path, so it assumes the shell is in the root directory. The later "cd
            ' ApplicationData/..." is in turn relative to mnt/flash, as its error message shows.
            TcpWriteString(szIpAddress, "cd mnt/flash/") '//Write string to goto correct directory.
            If CheckTcpStringFunc("#") Then
                bSetDirectory = True
                Exit For
            Else
                bSetDirectory = False
            End If
            Thread.Sleep(500)
        Next

        If bSetDirectory = False Then
            oDataLog.OperationLog(szIpAddress, "Error: go to directory 'mnt/flash/' fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat sip_account_reg_status")
            ErrorStatus = ShowTcpString("#", szTmp)
            ' The retry stops only when the prompt returned and the text holds "FW_Version=". A
            ' prompt without that key counts as a failed read and is logged.
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "FW_Version=") > 0 Then Exit For
            oDataLog.OperationLog(szIpAddress, szTmp)
            Thread.Sleep(500)
        Next
        If ErrorStatus = ErrorCode.Ok Then
            ' If the prompt came back without the key after all six tries, bHaveRegisterFile
            ' becomes False and the method carries on rather than failing.
            If InStr(szTmp, "FW_Version=") > 0 Then
                szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                For iLoop = 0 To szTmpArray.Length - 1
                    oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                Next

                ' Each line is split on "=" and the second part is taken, so a value that itself
                ' contains "=" is cut at that point. A line containing a key but no "=" would
                ' throw, since index 1 would not exist.
                For iLoop = 0 To szTmpArray.Length - 1
                    If InStr(szTmpArray(iLoop), "MAC_Id") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szMac = szTmpArray1(1)
                    End If
                    If InStr(szTmpArray(iLoop), "FW_Version") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szFirmwareVersion = szTmpArray1(1)
                    End If
                    ' The key "Account_1" is also a prefix of "Account_1_Status", so the status
                    ' line is excluded here and handled separately below.
                    If (InStr(szTmpArray(iLoop), "Account_1") > 0 And InStr(szTmpArray(iLoop), "Account_1_Status") = 0) Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szAccount1 = szTmpArray1(1)
                    End If
                    If (InStr(szTmpArray(iLoop), "Account_2") > 0 And InStr(szTmpArray(iLoop), "Account_2_Status") = 0) Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szAccount2 = szTmpArray1(1)
                    End If
                    If InStr(szTmpArray(iLoop), "Account_1_Status") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szAccount1Status = szTmpArray1(1)
                    End If
                    If InStr(szTmpArray(iLoop), "Account_2_Status") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szAccount2Status = szTmpArray1(1)
                    End If
                Next
                ' The device counts as registered if either account status is exactly "1". For
                ' example, statuses "0" and "1" give bRegisterStatus True and also mark a second
                ' line.
                If szAccount1Status = "1" Or szAccount2Status = "1" Then
                    bRegisterStatus = True
                Else
                    bRegisterStatus = False
                End If
                If szAccount2Status = "1" Then bHaveLine2 = True  '//Is two line units.                
                bHaveRegisterFile = True
            Else
                bHaveRegisterFile = False
            End If
        Else
            oDataLog.OperationLog(szIpAddress, "Error: cat sip_account_reg_status fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        '//Read model info.
        bSetDirectory = False 'Initail for goto model info directory.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cd ApplicationData/storage/sc14450_fs/configfile/") '//Write string to goto correct directory.
            If CheckTcpStringFunc("#") Then
                bSetDirectory = True
                Exit For
            Else
                bSetDirectory = False
            End If
            Thread.Sleep(500)
        Next
        If bSetDirectory = False Then
            oDataLog.OperationLog(szIpAddress, "Error: go to directory 'mnt/flash/ApplicationData/storage/sc14450_fs/configfile/' fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat hotel_user_setting.cfg")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "RoomNumber=") > 0 Then Exit For
            oDataLog.OperationLog(szIpAddress, szTmp)
            Thread.Sleep(500)
        Next
        If ErrorStatus = ErrorCode.Ok Then
            If InStr(szTmp, "RoomNumber=") > 0 Then
                szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                For iLoop = 0 To szTmpArray.Length - 1
                    oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                Next

                For iLoop = 0 To szTmpArray.Length - 1
                    If InStr(szTmpArray(iLoop), "RoomNumber") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szRoomNumber = szTmpArray1(1).Replace("""", "")
                    End If
                Next
            End If
        Else
            oDataLog.OperationLog(szIpAddress, "Error: cat hotel_user_setting.cfg fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat appl_version_log.cfg")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "MAC=") > 0 Then Exit For
            oDataLog.OperationLog(szIpAddress, szTmp)
            Thread.Sleep(500)
        Next
        If ErrorStatus = ErrorCode.Ok Then
            If InStr(szTmp, "MAC=") > 0 Then
                szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                For iLoop = 0 To szTmpArray.Length - 1
                    oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                Next

                For iLoop = 0 To szTmpArray.Length - 1
                    If InStr(szTmpArray(iLoop), "ModelNumber") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szModelNum = szTmpArray1(1).Replace("""", "")
                    End If
                    ' The test "MAC" matches any line containing that text, so the last such line
                    ' in the file decides szMac.
                    If InStr(szTmpArray(iLoop), "MAC") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szMac = szTmpArray1(1).Replace("""", "")
                    End If
                    If InStr(szTmpArray(iLoop), "FirmwareVersion") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szFirmwareVersion = szTmpArray1(1).Replace("""", "")
                    End If
                    If InStr(szTmpArray(iLoop), "featureMask") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szFeatureMask = szTmpArray1(1).Replace("""", "")
                        ' The hex mask is parsed after removing "0x". Bit 3 (value 8) set means
                        ' not cordless. For example, "0x1A" becomes &h1A = 26, and 26 And 8 = 8,
                        ' so bIsCordlessPhone is False. "0x12" is 18, 18 And 8 = 0, so it is True.
                        szFeatureMask = szFeatureMask.Replace("0x", "")
                        If (CLng("&h" & szFeatureMask) And &H8) = &H8 Then
                            bIsCordlessPhone = False
                        Else
                            bIsCordlessPhone = True
                        End If
                    End If
                Next
            End If
        Else
            oDataLog.OperationLog(szIpAddress, "Error: cat appl_version_log.cfg fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat SIP_account_1.cfg")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "user_name=") > 0 Then Exit For
            oDataLog.OperationLog(szIpAddress, szTmp)
            Thread.Sleep(500)
        Next
        If ErrorStatus = ErrorCode.Ok Then
            If InStr(szTmp, "user_name=") > 0 Then
                szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                For iLoop = 0 To szTmpArray.Length - 1
                    oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                Next

                For iLoop = 0 To szTmpArray.Length - 1
                    If InStr(szTmpArray(iLoop), "user_name") > 0 Then
                        szTmpArray1 = szTmpArray(iLoop).Split("=")
                        szLine1Extension = szTmpArray1(1).Replace("""", "")
                    End If
                Next
            End If
        Else
            oDataLog.OperationLog(szIpAddress, "Error: cat SIP_account_1.cfg fail.")
            Return ErrorCode.TcpStringNotFound
        End If

        If bHaveLine2 = True Then
            For iLoop = 0 To 5
                TcpWriteString(szIpAddress, "cat SIP_account_2.cfg")
                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "user_name=") > 0 Then Exit For
                oDataLog.OperationLog(szIpAddress, szTmp)
                Thread.Sleep(500)
            Next
            If ErrorStatus = ErrorCode.Ok Then
                If InStr(szTmp, "user_name=") > 0 Then
                    szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                    szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                    For iLoop = 0 To szTmpArray.Length - 1
                        oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                    Next

                    For iLoop = 0 To szTmpArray.Length - 1
                        If InStr(szTmpArray(iLoop), "user_name") > 0 Then
                            szTmpArray1 = szTmpArray(iLoop).Split("=")
                            szLine2Extension = szTmpArray1(1).Replace("""", "")
                        End If
                    Next
                End If
            Else
                oDataLog.OperationLog(szIpAddress, "Error: cat SIP_account_2.cfg fail.")
                Return ErrorCode.TcpStringNotFound
            End If
        Else
            szLine2Extension = ""
        End If

        '//Check product have Syslog setting.
        For iCount = 0 To 5
            TcpWriteString(szIpAddress, "ls /mnt/flash/ApplicationData/boa/www")
            ' Waits for a line feed followed by "#", meaning the listing has ended and a new
            ' prompt line has started. The lone "#" inside a file name would not end the wait.
            ErrorStatus = ShowTcpString("" & vbLf & "#", szTmp)
            If ErrorStatus = ErrorCode.Ok Then Exit For
            oDataLog.OperationLog(szIpAddress, szTmp)
            Thread.Sleep(500)
        Next
        ' Syslog support is judged in two stages: the debug page must exist, its title must match,
        ' and only then does CheckSyslogSupport look for the print-log section in the page's live
        ' markup.
        If szTmp.IndexOf("ConfLoggingDebugPage.html") > 0 Then
            bIsLoggingAndDebugHtmlExists = True
        Else
            bIsLoggingAndDebugHtmlExists = False
        End If

        If bIsLoggingAndDebugHtmlExists Then
            For iLoop = 0 To 5
                TcpWriteString(szIpAddress, "cat /mnt/flash/ApplicationData/boa/www/ConfLoggingDebugPage.html")
                ' The whole HTML page is echoed, so the wait ends on the closing tag rather than
                ' the shell prompt.
                ErrorStatus = ShowTcpString("</HTML>", szTmp)
                If ErrorStatus = ErrorCode.Ok Then Exit For
                oDataLog.OperationLog(szIpAddress, szTmp)
                Thread.Sleep(500)
            Next
            If ErrorStatus = ErrorCode.Ok Then
                If InStr(szTmp, "<TITLE>Logging and Debug Configuration</TITLE>") > 0 Then
                    oDataLog.OperationLog(szIpAddress, "The phone has 'Logging and Debug' html.")
                    bIsSyslogSupport = CheckSyslogSupport(szTmp)
                Else
                    oDataLog.OperationLog(szIpAddress, szTmp)
                    bIsSyslogSupport = False
                    bSyslogEnable = False
                End If
            Else
                oDataLog.OperationLog(szIpAddress, "Error: cat ConfLoggingDebugPage.html fail.")
                Return ErrorCode.TcpStringNotFound
            End If
            ' The enable flag is read only for devices with support. print_enable is compared
            ' after removing quotes and spaces, so print_enable = "1" gives True.
            If bIsSyslogSupport Then
                For iLoop = 0 To 5
                    TcpWriteString(szIpAddress, "cat print_log_settings.cfg")
                    ErrorStatus = ShowTcpString("#", szTmp)
                    If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "print_enable=") > 0 Then Exit For
                    oDataLog.OperationLog(szIpAddress, szTmp)
                    Thread.Sleep(500)
                Next
                If ErrorStatus = ErrorCode.Ok Then
                    If InStr(szTmp, "print_enable=") > 0 Then
                        szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
                        szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
                        For iLoop = 0 To szTmpArray.Length - 1
                            oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
                        Next

                        For iLoop = 0 To szTmpArray.Length - 1
                            If InStr(szTmpArray(iLoop), "print_enable") > 0 Then
                                szTmpArray1 = szTmpArray(iLoop).Split("=")
                                Dim szSyslogStatus As String
                                szSyslogStatus = szTmpArray1(1).Replace("""", "").Replace(" ", "")
                                If szSyslogStatus = "1" Then
                                    bSyslogEnable = True
                                Else
                                    bSyslogEnable = False
                                End If
                            End If
                        Next
                    End If
                Else
                    oDataLog.OperationLog(szIpAddress, "Error: cat print_log_settings.cfg fail.")
                    Return ErrorCode.TcpStringNotFound
                End If
            End If
        Else
            oDataLog.OperationLog(szIpAddress, szTmp)
            oDataLog.OperationLog(szIpAddress, "'Logging and Debug' html does not found.")
            bIsSyslogSupport = False
            bSyslogEnable = False
        End If

        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Decides whether the page really offers the print-log section. HTML comments are cut out
    ''' first, then every line containing "//" is dropped, and only then is "Print Log Settings"
    ''' searched for. A heading that sits only inside a comment therefore does not count.
    ''' </summary>
    Function CheckSyslogSupport(ByVal szHtmlSource As String) As Boolean
        Dim iStartNotePos As Integer
        Dim iEndNotePos As Integer
        Dim iLoop As Integer
        Dim szTmp As String
        Dim szPureSourceCode As String = ""
        Dim szTmpStringArray() As String
        Dim szHtmlSource2 As String = szHtmlSource

        ' Each round removes one comment and every identical copy of it. The bound of 1001 rounds
        ' stops the loop on pages with that many distinct comments.
        For iLoop = 0 To 1000
            If InStr(szHtmlSource2, "<!--") > 0 Then
                iStartNotePos = InStr(szHtmlSource2, "<!--")
                iEndNotePos = InStr(szHtmlSource2, "-->")
                ' InStr is 1-based and Substring is 0-based, hence the -1. The length includes the
                ' three characters of "-->". For "ab<!--x-->c", the start is 3 and the end is 8,
                ' so Substring(2, 8) gives "<!--x-->".
                szTmp = szHtmlSource2.Substring(iStartNotePos - 1, iEndNotePos - iStartNotePos + 3)
                szHtmlSource2 = szHtmlSource2.Replace(szTmp, "")
            Else
                Exit For
            End If
        Next

        szTmpStringArray = szHtmlSource2.Split(Chr(10)) '//Use Chr(10) char to split string into array.
        For iLoop = 0 To szTmpStringArray.Length - 1
            ' Any line containing "//" is dropped whole, whether it holds a script comment or
            ' anything else with that text.
            If InStr(szTmpStringArray(iLoop), "//") = 0 Then
                szPureSourceCode = szPureSourceCode & szTmpStringArray(iLoop) & Chr(10)
            End If
        Next
        If InStr(szPureSourceCode, "Print Log Settings") > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Asks the base station for a handset report through marker files in /tmp. Stale request and
    ''' report files are removed, the request file is created, then the directory is polled until
    ''' the report file appears, and the report is parsed by ShowHsSynchronizationStatus. A report
    ''' that never appears is not an error: the method returns Ok with a timeout message.
    ''' </summary>
    Public Function GetHsSynchronizationReport(ByVal szIpAddress As String, ByRef szHsStatusReport As String, ByRef alHsInRangeList As ArrayList, ByRef alHsOutOfRangeList As ArrayList) As ErrorCode
        Dim iLoop As Integer
        Dim iWatchDogCountUp As Integer
        Dim szTmp As String = ""
        Dim bHsSynchronizationReport As Boolean = False
        Dim ErrorStatus As ErrorCode
        ' The lists are emptied up front, so callers never see entries from an earlier run.
        alHsInRangeList.Clear()
        alHsOutOfRangeList.Clear()

        '//Go to root directory.
        For iLoop = 0 To 5
            ErrorStatus = GoToRootDir(szIpAddress)
            If ErrorStatus = ErrorCode.Ok Then Exit For
            oDataLog.OperationLog(szIpAddress, "Error: Cannot return to root directory.")
            Thread.Sleep(500)
        Next

        '//Remove HsSynchronizationStatusReq and ReportHsSynchronizationStatus if exist.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "rm tmp/HsSynchronizationStatusReq")
            ErrorStatus = ShowTcpString("#", szTmp)
            oDataLog.OperationLog(szIpAddress, szTmp)
            ' The loop ends early only when rm says the file is missing, which confirms it is
            ' gone. A first rm that deletes a file shows no such text, so a second rm runs and
            ' gets the missing-file reply.
            If InStr(szTmp, "cannot remove `tmp/HsSynchronizationStatusReq': No such file or directory") > 0 Then
                Exit For
            End If
            Thread.Sleep(500)
        Next
        If ErrorStatus <> ErrorCode.Ok Then
            Return ErrorCode.CannotRemoveHsSynchronizationStatusReq
        End If

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "rm tmp/ReportHsSynchronizationStatus")
            ErrorStatus = ShowTcpString("#", szTmp)
            oDataLog.OperationLog(szIpAddress, szTmp)
            If InStr(szTmp, "cannot remove `tmp/ReportHsSynchronizationStatus': No such file or directory") > 0 Then
                Exit For
            End If
            Thread.Sleep(500)
        Next
        If ErrorStatus <> ErrorCode.Ok Then
            Return ErrorCode.CannotRemoveReportHsSynchronizationStatus
        End If

        '//Go to /tmp folder.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cd tmp/")
            ErrorStatus = ShowTcpString("#", szTmp)
            oDataLog.OperationLog(szIpAddress, szTmp)
            If ErrorStatus = ErrorCode.Ok Then Exit For
            Thread.Sleep(500)
        Next
        If ErrorStatus <> ErrorCode.Ok Then
            Return ErrorStatus
        End If

        '//Touch new file to request the Hs synchronization status.
        For iLoop = 0 To 5
            ' After each touch, the listing is checked for the request file. A failed prompt wait
            ' at the touch returns at once.
            TcpWriteString(szIpAddress, "touch HsSynchronizationStatusReq")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus <> ErrorCode.Ok Then
                Return ErrorStatus
            Else
                '//Wait for the new file created.
                Thread.Sleep(500)
                TcpWriteString(szIpAddress, "ls -al")
                ErrorStatus = ShowTcpString("#", szTmp)
                oDataLog.OperationLog(szIpAddress, szTmp)
                If InStr(szTmp, "HsSynchronizationStatusReq") > 0 Then
                    Exit For
                End If
                '//Wait for the new file created.
                Thread.Sleep(500)
            End If
        Next

        '//Request Hs synchronization status from BS.   
        For iWatchDogCountUp = 0 To 55
            TcpWriteString(szIpAddress, "ls -al")
            ErrorStatus = ShowTcpString("#", szTmp)
            oDataLog.OperationLog(szIpAddress, szTmp)
            If ErrorStatus <> ErrorCode.Ok Then
                Return ErrorStatus
            ElseIf InStr(szTmp, "ReportHsSynchronizationStatus") > 0 Then
                Dim iRetryCount As Integer
                For iRetryCount = 0 To 5
                    TcpWriteString(szIpAddress, "cat ReportHsSynchronizationStatus")
                    ErrorStatus = ShowTcpString("#", szTmp)
                    oDataLog.OperationLog(szIpAddress, szTmp)
                    If ErrorStatus = ErrorCode.Ok Then
                        Exit For
                    Else
                        Thread.Sleep(500)
                    End If
                Next
                If ErrorStatus <> ErrorCode.Ok Then
                    Return ErrorCode.CannotReadReportHsSynchronizationStatus
                End If
                ' Parsing errors are returned. Success sets the flag that stops the timeout
                ' message below from being written.
                ErrorStatus = ShowHsSynchronizationStatus(szTmp, szHsStatusReport, alHsInRangeList, alHsOutOfRangeList)
                If ErrorStatus <> ErrorCode.Ok Then
                    Return ErrorStatus
                End If
                bHsSynchronizationReport = True
                Exit For
            Else
                Thread.Sleep(5000)
            End If
        Next
        If bHsSynchronizationReport = False Then
            szHsStatusReport = "Handset out of range detection timeout"
        End If

        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Parses the report table. The highest handset index comes from the last "dect_hd_ipui.N"
    ''' line. Each index 0..N with registered=1 is then sorted into the in-range or out-of-range
    ''' list, and szHsStatusReport summarizes the result.
    ''' </summary>
    Public Function ShowHsSynchronizationStatus(ByVal szHsStatusTable As String, ByRef szHsStatusReport As String, ByRef alHsInRangeList As ArrayList, ByRef alHsOutOfRangeList As ArrayList) As ErrorCode
        Dim iRetryCount As Integer
        Dim iFin As Integer
        Dim szHandsetNumber As String = 0
        Dim szTmpArray() As String
        Dim szTmp As String
        szHsStatusTable = szHsStatusTable.Replace(vbCr, "") '//Remove "vbCr" string.
        ' Removing every space lets keys match with no padding, but it also removes spaces inside
        ' handset names.
        szHsStatusTable = szHsStatusTable.Replace(" ", "")
        szTmpArray = szHsStatusTable.Split(vbLf) '//Use Chr(10) char to split string into array.
        For iRetryCount = szTmpArray.Length - 1 To 0 Step -1
            If InStr(szTmpArray(iRetryCount), "dect_hd_ipui.") > 0 Then
                ' The key before "=" is split on "."; the second part is the index. For example,
                ' "dect_hd_ipui.3=..." gives 3, so indexes 0 to 3 are examined. Zero is treated as
                ' a format error.
                szHandsetNumber = CInt(szTmpArray(iRetryCount).Split("=")(0).Split(".")(1))
                Exit For
            End If
        Next
        If szHandsetNumber = 0 Then Return ErrorCode.HsSynchronizationStatusReportFormatError

        For iRetryCount = 0 To szHandsetNumber
            For iFin = 0 To szTmpArray.Length - 1
                If InStr(szTmpArray(iFin), "dect_hd_registered." & CStr(iRetryCount) & "=") > 0 Then
                    If InStr(szTmpArray(iFin), "dect_hd_registered." & CStr(iRetryCount) & "=1") > 0 Then
                        ' The handset name is taken from the line just before the registered line,
                        ' and the range flag from the line just after it. For example, lines
                        ' x="Lobby", dect_hd_registered.2=1 and y=0 put Lobby in the out-of-range
                        ' list. The table's line order is therefore part of the format.
                        szTmp = szTmpArray(iFin - 1).Split("=")(1).Replace("""", "")
                        If szTmpArray(iFin + 1).Split("=")(1) = "1" Then
                            alHsInRangeList.Add(szTmp)
                        Else
                            alHsOutOfRangeList.Add(szTmp)
                        End If
                    End If
                End If
            Next
        Next

        ' Any out-of-range handset wins over in-range ones. Empty lists leave the report text
        ' empty while the method still returns Ok.
        If alHsOutOfRangeList.Count > 0 Then
            szHsStatusReport = "Handset out of range"
        ElseIf (alHsInRangeList.Count > 0 And alHsOutOfRangeList.Count = 0) Then
            szHsStatusReport = "All Handsets in range"
        Else
            szHsStatusReport = ""
        End If

        Return ErrorCode.Ok
    End Function

    ''' <summary>
    ''' Runs passwd for root and answers both prompts with g_szNewPassword, with up to six attempts.
    ''' Success means the reply after the second entry lacks the mismatch message; a timeout there
    ''' also counts as success, since szTmp stays empty.
    ''' </summary>
    Function ChangeRootPwd(ByVal szIpAddress As String) As ErrorCode
        Dim bCheckMsg As Boolean
        Dim bResult As Boolean = False
        Dim szTmp As String = ""
        Dim iLoop As Integer

        For iLoop = 0 To 5
            oDataLog.OperationLog(szIpAddress, "Command to change password")
            TcpWriteString(szIpAddress, "passwd root") 'If have write login account message then password.
            bCheckMsg = CheckTcpStringFunc("Enter new password:")
            If bCheckMsg Then
                TcpWriteString(szIpAddress, g_szNewPassword)
                bCheckMsg = CheckTcpStringFunc("Re-enter new password:")
                If bCheckMsg Then
                    TcpWriteString(szIpAddress, g_szNewPassword)
                    ShowTcpString("#", szTmp)
                    If InStr(szTmp, "Passwords do not match") = 0 Then 'Return value check and record value of result compare.
                        bResult = True
                        Exit For
                    End If
                End If
            End If
            Thread.Sleep(500)
        Next

        If bResult Then
            ChangeRootPwd = ErrorCode.Ok
            oDataLog.OperationLog(szIpAddress, "Command change password success")
        Else
            ChangeRootPwd = ErrorCode.UpdatePasswordFail
            oDataLog.OperationLog(szIpAddress, "Command change password fail")
        End If
    End Function

    ''' <summary>
    ''' Cats a file and treats output containing "root:" as a good read, which suits files listing
    ''' the root account. The content is returned with CR removed.
    ''' </summary>
    Function CatPlainFileFunc(ByVal szIpAddress As String, ByVal szFileName As String, ByRef szFileContent As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iLoop As Integer
        Dim ErrorStatus As ErrorCode
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat " & szFileName)
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "root:") > 0 Then
                Exit For
            Else
                Thread.Sleep(500)
                ' An empty command makes the shell print a fresh prompt, which the next wait
                ' consumes so leftover output does not spill into the next attempt.
                TcpWriteString(szIpAddress, "")
                ShowTcpString("#", szTmp)
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            szTmp = szTmp.Replace(vbCr, "")
            szFileContent = szTmp
            Return ErrorCode.Ok
        Else
            Return ErrorStatus
        End If
    End Function

    Public Function TftpFirmwareCgiFile(ByVal szIpAddress As String) As ErrorCode
        ' Every non-IPv6 address of this PC is kept as a candidate TFTP server. The "cd" steps
        ' below put the shell in the device's cgi folder so that tftp drops admin.cgi there.
        Dim objHost As IPAddress() = Dns.GetHostAddresses("")
        Dim arrayListPcIps As New ArrayList
        Dim strTmp As String = ""
        Dim szTmp As String = ""
        Dim iLoop As Integer
        Dim bResult As Boolean
        Dim bSetMode As Boolean = False
        Dim ErrorStatus As ErrorCode

        If objHost.Length > 0 Then
            For Each ip As IPAddress In objHost
                If InStr(ip.ToString, ":") = 0 Then
                    arrayListPcIps.Add(ip.ToString)
                End If
            Next
        End If
        bResult = False
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cd")
            If CheckTcpStringFunc("#") Then
                bResult = True
                Exit For
            Else
                bResult = False
            End If
            Thread.Sleep(500)
        Next

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cd mnt/flash/ApplicationData/boa/cgi/")
            If CheckTcpStringFunc("#") Then
                bResult = True
                Exit For
            Else
                bResult = False
            End If
            Thread.Sleep(500)
        Next

        If bResult = False Then
            Return ErrorCode.TcpStringNotFound
        End If

        'PC or laptop as a TFTP server
        SyncLock g_oTftpServerLock
            For iLoop = 0 To 1
                If g_szTftpServerIP = "" Then
                    For x As Integer = 0 To arrayListPcIps.Count - 1 'Procedure loop.
                        strTmp = CStr(arrayListPcIps(x))
                        oDataLog.OperationLog(szIpAddress, "Try to use pc ip: " & strTmp & " to be TFTP server")
                        TcpWriteString(szIpAddress, "tftp -g " & strTmp & " -l admin.cgi")
                        ' Up to 201 polls of 200 ms, about 40 seconds, allow for the transfer. Any
                        ' "tftp:" text in the reply is taken as an error message from the tool.
                        ErrorStatus = ShowTcpString("#", szTmp, "", 200)
                        oDataLog.OperationLog(szIpAddress, szTmp)
                        If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "tftp:") = 0 Then
                            ' The download counts only if the listing shows admin.cgi with the
                            ' expected size text. A partial file fails the check.
                            If CheckCgiFileSize(szIpAddress, "53470") = True Then
                                g_szTftpServerIP = strTmp
                                bResult = True
                                Exit For
                            Else
                                bResult = False
                            End If
                        Else
                            bResult = False
                        End If
                        Thread.Sleep(500)
                    Next
                Else
                    TcpWriteString(szIpAddress, "tftp -g " & g_szTftpServerIP & " -l admin.cgi")
                    ErrorStatus = ShowTcpString("#", szTmp, "", 200)
                    oDataLog.OperationLog(szIpAddress, szTmp)
                    If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "tftp:") = 0 Then
                        If CheckCgiFileSize(szIpAddress, "53470") = True Then
                            bResult = True
                        Else
                            bResult = False
                            g_szTftpServerIP = ""
                            Thread.Sleep(500)
                        End If
                    Else
                        bResult = False
                        g_szTftpServerIP = ""
                        Thread.Sleep(500)
                    End If
                End If
                If bResult = True Then Exit For
            Next
        End SyncLock

        If bResult = False Then
            Return ErrorCode.TftpFileTransferFail
        End If

        '//chmod 777 admin.cgi.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "chmod 777 admin.cgi")
            If CheckTcpStringFunc("#") Then
                bResult = True
                Exit For
            Else
                bResult = False
            End If
            Thread.Sleep(500)
        Next

        If bResult = True Then
            Return ErrorCode.Ok
        Else
            Return ErrorCode.TcpStringNotFound
        End If
    End Function

    ''' <summary>
    ''' Lists the cgi folder and looks for one line that holds both "admin.cgi" and the size text,
    ''' with up to three rounds. The size is matched as plain text anywhere on the line, not as a
    ''' number.
    ''' </summary>
    Public Function CheckCgiFileSize(ByVal szIpAddress As String, ByVal szFileSize As String) As Boolean
        Dim iRetryCount As Integer
        Dim iRetryCount2 As Integer
        Dim bFindCgiFile As Boolean = False
        Dim szTmp As String = ""
        Dim szTmpArray() As String
        Dim ErrorStatus As ErrorCode

        CheckCgiFileSize = False

        For iRetryCount = 0 To 2
            TcpWriteString(szIpAddress, "cd mnt/flash/ApplicationData/boa/cgi/") '//Write string to goto correct directory.
            If CheckTcpStringFunc("#") Then
                TcpWriteString(szIpAddress, "ls -al")
                ErrorStatus = ShowTcpString("#", szTmp, "", 200)
                oDataLog.OperationLog(szIpAddress, szTmp)
                If ErrorStatus = ErrorCode.Ok And szTmp <> "" Then
                    ' The listing is split on CR, so each element is one line with its LF still at
                    ' the front.
                    szTmpArray = szTmp.Split(vbCr) '//Use vbCr char to split string into array.
                    For iRetryCount2 = 0 To szTmpArray.Length - 1
                        If InStr(szTmpArray(iRetryCount2), "admin.cgi") > 0 AndAlso InStr(szTmpArray(iRetryCount2), szFileSize) > 0 Then
                            bFindCgiFile = True
                            Exit For
                        End If
                    Next
                End If
            Else
                bFindCgiFile = False
            End If
            If bFindCgiFile Then
                Exit For
            Else
                Thread.Sleep(500)
            End If
        Next
        If bFindCgiFile Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Changes to the device's configuration folder with up to six tries. The path is relative, so
    ''' it assumes the shell is in the flash mount's parent.
    ''' </summary>
    Function GoToDeviceConfigDirectory(ByVal szIpAddress As String) As ErrorCode
        Dim bGoToConfigDirectory As Boolean = False
        Dim iRetryCount As Integer
        For iRetryCount = 0 To 5
            TcpWriteString(szIpAddress, "cd mnt/flash/ApplicationData/storage/sc14450_fs/configfile/") '//Write string to goto correct directory.
            If CheckTcpStringFunc("#") Then
                bGoToConfigDirectory = True
                Exit For
            Else
                bGoToConfigDirectory = False
            End If
            Thread.Sleep(500)
        Next
        If bGoToConfigDirectory Then
            Return ErrorCode.Ok
        Else
            Return ErrorCode.TcpStringNotFound
        End If
    End Function

    ''' <summary>
    ''' Reads FlashSize from appl_version_log.cfg with quotes removed. When the file has no such
    ''' line, ".small" is returned as the size and the result is still Ok.
    ''' </summary>
    Function GetDeviceFlashSize(ByVal szIpAddress As String, ByRef szFlashSize As String) As ErrorCode
        Dim szCatText As String = ""
        Dim szCatTextArray() As String
        Dim szTmp As String = ""
        Dim szTmpArray() As String
        Dim iLoop As Integer
        Dim ErrorStatus As ErrorCode

        szFlashSize = ""
        '//return value.no-existence directory,no-existence file.
        ErrorStatus = CatFileContentFunc(szIpAddress, "appl_version_log.cfg", szCatText)
        If ErrorStatus = ErrorCode.Ok Then
            If szCatText <> "" Then
                szCatText = szCatText.Replace(vbCr, "") '//Remove "vbCr" string.
                szCatTextArray = szCatText.Split(vbLf) '//Use vbLf char to split string into array.
                For iLoop = 0 To szCatTextArray.Length - 1
                    oDataLog.OperationLog(szIpAddress, szCatTextArray(iLoop))
                Next
                For iLoop = 0 To szCatTextArray.Length - 1
                    ' If several lines mention FlashSize, the last one wins.
                    If InStr(szCatTextArray(iLoop), "FlashSize") > 0 Then
                        szTmp = szCatTextArray(iLoop)
                    End If
                Next
                If szTmp <> "" Then
                    szTmp = szTmp.Replace("""", "")
                    szTmpArray = szTmp.Split("=") '//Use "=" char to split string into array.   
                    szFlashSize = szTmpArray(1)
                Else
                    szFlashSize = ".small"
                End If
                Return ErrorCode.Ok
            Else
                Return ErrorCode.TcpStringNotFound
            End If
        Else
            Return ErrorStatus
        End If
    End Function

    ''' <summary>
    ''' Lists the current folder one name per line and returns every entry containing ".cfg".
    ''' </summary>
    Function GetCfgExistInDevice(ByVal szIpAddress As String, ByRef szCfgName() As String, ByRef szError As String) As ErrorCode
        Dim szTmp As String = ""
        Dim szTmpArray() As String
        Dim iLoop As Integer
        Dim iCount As Integer = 0
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode

        ' The array starts with one empty slot, so a listing with no matches returns a single
        ' empty string rather than an empty array.
        ReDim szCfgName(0)
        For iRetryCount = 0 To 5
            TcpWriteString(szIpAddress, "ls -1")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, ".cfg") > 0 Then
                Exit For
            Else
                Thread.Sleep(500)
                TcpWriteString(szIpAddress, "")
                ShowTcpString("#", szTmp)
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            szTmp = szTmp.Replace(vbTab, "") '//Remove "vbTab" string.
            szTmp = szTmp.Replace(vbLf, "") '//Remove "vbLf" string.
            szTmp = szTmp.Replace(vbVerticalTab, "") '//Remove "vbVerticalTab" string.
            Try
                ' Tabs, LF and vertical tabs were removed above, so CR alone separates the names.
                ' Any name containing ".cfg", including the echoed "ls -1" line if it did, is
                ' kept.
                szTmpArray = szTmp.Split(vbCr) '//Use vbCr char to split string into array. 
                For iLoop = 0 To szTmpArray.Length - 1
                    If InStr(szTmpArray(iLoop), ".cfg") > 0 Then
                        ReDim Preserve szCfgName(iCount)
                        szCfgName(iCount) = szTmpArray(iLoop)
                        iCount = iCount + 1
                    End If
                Next
                Return ErrorCode.Ok
            Catch ex As Exception
                szError = "Split cfg list fail." & vbCrLf & ex.ToString
                Return ErrorCode.TcpStringNotFound
            End Try
        Else
            szError = "List CFG file name fail."
            Return ErrorStatus
        End If
    End Function

    ''' <summary>
    ''' Cats a file and accepts the read once the output contains "=", the sign of key=value
    ''' content. The returned text still includes the echoed command and the prompt, with only CR
    ''' removed.
    ''' </summary>
    Public Function CatFileContentFunc(ByVal szIpAddress As String, ByVal szCfgName As String, ByRef szCfgContent As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode
        For iRetryCount = 0 To 5
            TcpWriteString(szIpAddress, "cat " & szCfgName)
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok And InStr(szTmp, "=") > 0 Then
                Exit For
            Else
                Thread.Sleep(500)
                TcpWriteString(szIpAddress, "")
                ShowTcpString("#", szTmp)
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
            szCfgContent = szTmp
            Return ErrorCode.Ok
        Else
            Return ErrorStatus
        End If
    End Function

    ''' <summary>
    ''' Writes a file by starting "cat &gt; name" and then sending the content ending in Ctrl-D (Chr
    ''' 4) through TcpCatWriteString. The step that sends the content waits for the echoed command
    ''' to contain "passwd", so it goes ahead only for such file names.
    ''' </summary>
    Function CatWritePlainFileInLinux(ByVal szIpAddress As String, ByVal szFileName As String, ByVal szContent As String, ByRef szError As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode
        For iRetryCount = 0 To 5
            ErrorStatus = TcpWriteString(szIpAddress, "cat > " & szFileName)
            If ErrorStatus <> ErrorCode.Ok Then
                szError = "Cat write cfg fail."
                Return ErrorStatus
            Else
                Thread.Sleep(500)
            End If

            ErrorStatus = ShowTcpString("passwd", szTmp)
            If ErrorStatus = ErrorCode.Ok Then
                ErrorStatus = TcpCatWriteString(szIpAddress, szContent)
                If ErrorStatus <> ErrorCode.Ok Then
                    szError = "Cat write content into cfg fail."
                    Return ErrorStatus
                End If
                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus <> ErrorCode.Ok Then
                    ' If no prompt follows the Ctrl-D, the whole write is started again with a
                    ' fresh "cat >".
                    Continue For
                End If

                Return ErrorCode.Ok
            Else
                ' When the echo was not seen, an empty line is sent to find out whether the shell
                ' is at a prompt. If no prompt comes back, Ctrl-D is sent to end any cat still
                ' waiting for input.
                ErrorStatus = TcpWriteString(szIpAddress, "")
                If ErrorStatus <> ErrorCode.Ok Then
                    szError = "Check current directory fail."
                    Return ErrorStatus
                Else
                    Thread.Sleep(500)
                End If

                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus <> ErrorCode.Ok Then
                    TcpCatWriteString(szIpAddress, "")
                    Thread.Sleep(500)
                    ErrorStatus = ShowTcpString("#", szTmp)
                    If ErrorStatus <> ErrorCode.Ok Then
                        szError = "Leave cat write linux directory fail."
                        Return ErrorStatus
                    End If
                End If
            End If
        Next
        Return ErrorStatus
    End Function

    ''' <summary>
    ''' Same write sequence as CatWritePlainFileInLinux, except that the echoed command must contain
    ''' ".cfg" before the content is sent.
    ''' </summary>
    Function CatWriteInLinux(ByVal szIpAddress As String, ByVal szExcelCfgName As String, ByVal szContent As String, ByRef szError As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode
        For iRetryCount = 0 To 5
            ErrorStatus = TcpWriteString(szIpAddress, "cat > " & szExcelCfgName)
            If ErrorStatus <> ErrorCode.Ok Then
                szError = "Cat write cfg fail."
                Return ErrorStatus
            Else
                Thread.Sleep(500)
            End If

            ErrorStatus = ShowTcpString(".cfg", szTmp)
            If ErrorStatus = ErrorCode.Ok Then
                ErrorStatus = TcpCatWriteString(szIpAddress, szContent)
                If ErrorStatus <> ErrorCode.Ok Then
                    szError = "Cat write content into cfg fail."
                    Return ErrorStatus
                End If
                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus <> ErrorCode.Ok Then
                    Continue For
                End If

                Return ErrorCode.Ok
            Else
                ErrorStatus = TcpWriteString(szIpAddress, "")
                If ErrorStatus <> ErrorCode.Ok Then
                    szError = "Check current directory fail."
                    Return ErrorStatus
                Else
                    Thread.Sleep(500)
                End If

                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus <> ErrorCode.Ok Then
                    TcpCatWriteString(szIpAddress, "")
                    Thread.Sleep(500)
                    ErrorStatus = ShowTcpString("#", szTmp)
                    If ErrorStatus <> ErrorCode.Ok Then
                        szError = "Leave cat write linux directory fail."
                        Return ErrorStatus
                    End If
                End If
            End If
        Next
        Return ErrorStatus
    End Function

    ''' <summary>
    ''' Kills the process whose id is stored in /tmp/watchdog_pid, then sends reboot without waiting
    ''' for a reply. CheckWatchDogReset confirms the result afterwards.
    ''' </summary>
    Public Function WatchDogReset(ByVal szIpAddress As String) As ErrorCode
        Dim szTmp As String = ""
        Dim ErrorStatus As ErrorCode
        TcpWriteString(szIpAddress, "kill -9 `cat /tmp/watchdog_pid`")
        ErrorStatus = ShowTcpString("#", szTmp)
        oDataLog.OperationLog(szIpAddress, szTmp) '//Write the result to log file to record running status.
        If ErrorStatus = ErrorCode.Ok Then
            TcpWriteString(szIpAddress, "reboot")
            Return ErrorCode.Ok
        Else
            Return ErrorCode.TcpStringNotFound
        End If
    End Function

    ''' <summary>
    ''' Treats the reboot as confirmed once two pings have failed. The failures need not be in a
    ''' row. With iNumOfRetry = 10 there are up to 11 checks about 2 seconds apart, plus each ping's
    ''' own retries.
    ''' </summary>
    Public Function CheckWatchDogReset(ByVal szIpAddress As String, ByVal iNumOfRetry As Integer) As ErrorCode
        Dim iRetryCount As Integer
        Dim iRetryCount2 As Integer
        Dim iFailVerifyCount As Integer = 0
        Dim ErrorStatus As ErrorCode

        For iRetryCount2 = 0 To iNumOfRetry
            If g_bStopRequest Then Return ErrorCode.StopRequest
            ErrorStatus = PingFunction(szIpAddress, g_iPingMillisecondsTimeout)
            oDataLog.OperationLog(szIpAddress, "ping check #" & CStr(iRetryCount2 + 1) & " ...")
            If ErrorStatus <> ErrorCode.Ok Then
                iFailVerifyCount = iFailVerifyCount + 1
                If iFailVerifyCount >= 2 Then
                    Return ErrorCode.Ok
                End If
            End If
            Thread.Sleep(2000)
        Next
        oDataLog.OperationLog(szIpAddress, "Device does not reboot, please check.")
        Return ErrorCode.DeviceWatchDogResetFail
    End Function

    ''' <summary>
    ''' Plain "cd" goes to the home directory, which the other methods treat as the root for their
    ''' relative paths. The status of the last attempt is returned.
    ''' </summary>
    Public Function GoToRootDir(ByVal szIpAddress As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode
        For iRetryCount = 0 To 5
            TcpWriteString(szIpAddress, "cd") '//Write string to goto root directory.
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok Then Exit For
            Thread.Sleep(500)
        Next
        Return ErrorStatus
    End Function

    Public Function CreateNewLinuxFile(ByVal szIpAddress As String, ByVal szLinuxDirectory As String, ByVal szFileName As String) As ErrorCode
        Dim szTmp As String = ""
        Dim iRetryCount As Integer
        Dim ErrorStatus As ErrorCode

        '//Go to the directory and create new file.        
        For iRetryCount = 0 To 5
            ' After LF and CR are removed, the echo of "cd" runs straight into the prompt. For
            ' example, "cd\r\n# " becomes "cd# ", which Trim and the "cd#" test accept. The same
            ' check on the next command confirms the folder change.
            TcpWriteString(szIpAddress, "cd") '//Write string to goto root directory.
            ErrorStatus = ShowTcpString("#", szTmp)
            szTmp = szTmp.Replace(vbLf, "")
            szTmp = szTmp.Replace(vbCr, "")
            If InStr(Trim(szTmp), "cd#") > 0 Then
                TcpWriteString(szIpAddress, "cd " & szLinuxDirectory) '//Write string to goto correct directory.                
                ErrorStatus = ShowTcpString("#", szTmp)
                szTmp = szTmp.Replace(vbLf, "")
                szTmp = szTmp.Replace(vbCr, "")
                If InStr(szTmp, "cd " & szLinuxDirectory & "#") > 0 Then
                    If ErrorStatus = ErrorCode.Ok Then
                        Exit For
                    Else
                        Thread.Sleep(500)
                    End If
                Else
                    oDataLog.OperationLog(szIpAddress, "Error: Cannot go to '" & szLinuxDirectory & "' directory.")
                    ErrorStatus = ErrorCode.TcpStringNotFound
                    Thread.Sleep(500)
                End If
            Else
                oDataLog.OperationLog(szIpAddress, "Error: Cannot return to root directory.")
                ErrorStatus = ErrorCode.TcpStringNotFound
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus <> ErrorCode.Ok Then Return ErrorStatus

        ' The file counts as created only when the listing shows its name. Any file whose name
        ' contains szFileName also satisfies the check.
        For iRetryCount = 0 To 5
            TcpWriteString(szIpAddress, "touch " & szFileName)
            ErrorStatus = ShowTcpString("#", szTmp)
            oDataLog.OperationLog(szIpAddress, szTmp)
            If ErrorStatus = ErrorCode.Ok Then
                TcpWriteString(szIpAddress, "ls -al")
                ErrorStatus = ShowTcpString("#", szTmp, "", 200)
                oDataLog.OperationLog(szIpAddress, szTmp)
                If InStr(szTmp, szFileName) > 0 Then
                    ErrorStatus = ErrorCode.Ok
                    Exit For
                Else
                    oDataLog.OperationLog(szIpAddress, "Error: Cannot create '" & szFileName & "' file.")
                    ErrorStatus = ErrorCode.FileNotExisted
                End If
            End If
            Thread.Sleep(500)
        Next
        If ErrorStatus <> ErrorCode.Ok Then Return ErrorStatus

        ' Returning to root leaves the shell where the other methods expect it. Its status becomes
        ' the result.
        For iRetryCount = 0 To 5
            ErrorStatus = GoToRootDir(szIpAddress) '//Write string to goto root directory.
            If ErrorStatus = ErrorCode.Ok Then Exit For
            oDataLog.OperationLog(szIpAddress, "Error: Cannot return to root directory.")
            Thread.Sleep(500)
        Next

        Return ErrorStatus
    End Function

    Public Function GetUnitRegisterInfo(ByVal szIpAddress As String, ByRef szMacID As String, ByRef szAccount1 As String, ByRef szAccount2 As String, ByRef szAccount1Status As String, ByRef szAccount2Status As String) As ErrorCode
        Dim bSetDirectory As Boolean = False
        Dim bGoToSipAccountDirectory As Boolean
        Dim szTmp As String = ""
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim szTmpArray() As String
        Dim szTmpArray1() As String
        Dim ErrorStatus As ErrorCode

        ' Reaches mnt/flash from root, using the same echo-plus-prompt checks as
        ' CreateNewLinuxFile.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cd")
            ErrorStatus = ShowTcpString("#", szTmp)
            szTmp = szTmp.Replace(vbLf, "")
            szTmp = szTmp.Replace(vbCr, "")
            If InStr(Trim(szTmp), "cd#") > 0 Then
                TcpWriteString(szIpAddress, "cd mnt/flash/") '//Write string to goto correct directory.
                ErrorStatus = ShowTcpString("#", szTmp)
                szTmp = szTmp.Replace(vbLf, "")
                szTmp = szTmp.Replace(vbCr, "")
                If InStr(szTmp, "cd mnt/flash/#") > 0 Then
                    If ErrorStatus = ErrorCode.Ok Then
                        bSetDirectory = True
                        Exit For
                    Else
                        Thread.Sleep(500)
                    End If
                Else
                    ErrorStatus = ErrorCode.TcpStringNotFound
                    Thread.Sleep(500)
                End If
            Else
                ErrorStatus = ErrorCode.TcpStringNotFound
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            For iLoop = 0 To 5
                TcpWriteString(szIpAddress, "cat sip_account_reg_status")
                ErrorStatus = ShowTcpString("#", szTmp)
                If ErrorStatus = ErrorCode.Ok Then
                    Exit For
                Else
                    Thread.Sleep(500)
                End If
            Next
            ' A missing status file gets its own error code. Both failure paths jump to End2,
            ' which clears every output.
            If InStr(szTmp, "cat: sip_account_reg_status: No such file or directory") > 0 Then
                ErrorStatus = ErrorCode.TcpRegisterStatusFileNotFound
                GoTo End2
            End If

            szTmp = szTmp.Replace(vbCr, "") '//Remove "vbCr" string.
            szTmpArray = szTmp.Split(Chr(10)) '//Use Chr(10) char to split string into array.
            For iLoop = 0 To szTmpArray.Length - 1
                oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
            Next
            ' Uses the same key matching as GetDeviceInfoStatus. On success, outputs not found in
            ' the file keep whatever the caller passed in.
            For iLoop = 0 To szTmpArray.Length - 1
                If InStr(szTmpArray(iLoop), "MAC_Id") > 0 Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szMacID = szTmpArray1(1)
                End If
                If (InStr(szTmpArray(iLoop), "Account_1") > 0 And InStr(szTmpArray(iLoop), "Account_1_Status") = 0) Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szAccount1 = szTmpArray1(1)
                End If
                If (InStr(szTmpArray(iLoop), "Account_2") > 0 And InStr(szTmpArray(iLoop), "Account_2_Status") = 0) Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szAccount2 = szTmpArray1(1)
                End If
                If InStr(szTmpArray(iLoop), "Account_1_Status") > 0 Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szAccount1Status = szTmpArray1(1)
                End If
                If InStr(szTmpArray(iLoop), "Account_2_Status") > 0 Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szAccount2Status = szTmpArray1(1)
                End If
            Next
        Else
            ErrorStatus = ErrorCode.TcpGoToRegisterStatusDirectoryFail
            GoTo End2
        End If
        Exit Function
End2:
        szMacID = ""
        szAccount1 = ""
        szAccount2 = ""
        szAccount1Status = ""
        szAccount2Status = ""
        Return ErrorStatus
    End Function

    ''' <summary>
    ''' Runs in the current folder, so the caller must already be in the folder holding
    ''' appl_version_log.cfg. Values are returned with quotes removed and in upper case.
    ''' </summary>
    Public Function GetMacModelNumAndFirmware(ByVal szIpAddress As String, ByRef szModelNum As String, ByRef szMac As String, ByRef szFirmwareVersion As String) As ErrorCode
        Dim bSetDirectory As Boolean = False  '//Flag for hav set correct directory.
        Dim bGoToSipAccountDirectory As Boolean
        Dim szTmp As String = ""
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim szTmpArray() As String
        Dim szTmpArray1() As String
        Dim szTmpArray2() As String
        Dim ErrorStatus As ErrorCode
        szModelNum = ""
        szMac = ""
        szFirmwareVersion = ""

        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat appl_version_log.cfg")
            ErrorStatus = ShowTcpString("#", szTmp)
            If ErrorStatus = ErrorCode.Ok Then
                Exit For
            Else
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            ' LF is removed and CR splits the lines. For example, ModelNumber="ab12" gives AB12.
            szTmpArray = Split(szTmp.Replace(vbLf, ""), vbCr) '//Use vbCr char to split string into array.
            For iLoop = 0 To szTmpArray.Length - 1
                If InStr(szTmpArray(iLoop), "ModelNumber=") > 0 Then
                    szTmpArray1 = szTmpArray(iLoop).Split("=")
                    szModelNum = szTmpArray1(1)
                    szModelNum = szModelNum.Replace("""", "").ToUpper
                End If
                If InStr(szTmpArray(iLoop), "MAC=") > 0 Then
                    szTmpArray2 = szTmpArray(iLoop).Split("=")
                    szMac = szTmpArray2(1)
                    szMac = szMac.Replace("""", "").ToUpper
                End If
                If InStr(szTmpArray(iLoop), "FirmwareVersion=") > 0 Then
                    szTmpArray2 = szTmpArray(iLoop).Split("=")
                    szFirmwareVersion = szTmpArray2(1)
                    szFirmwareVersion = szFirmwareVersion.Replace("""", "").ToUpper
                End If
            Next
        End If
        Return ErrorStatus
    End Function

    ''' <summary>
    ''' Cats szCfgName and returns the value after szFieldName= on the last matching line. szParam
    ''' stays empty when the field is missing, while the result can still be Ok.
    ''' </summary>
    Public Function GetDeviceCfgParam(ByVal szIpAddress As String, ByVal szCfgName As String, ByVal szFieldName As String, ByRef szParam As String) As ErrorCode
        Dim szTmp As String = ""
        Dim szTmpArray() As String
        Dim szTmpArray2() As String
        Dim iLoop As Integer
        Dim ErrorStatus As ErrorCode

        szParam = ""
        '//return value.no-existence directory,no-existence file.
        For iLoop = 0 To 5
            TcpWriteString(szIpAddress, "cat " & szCfgName)
            ErrorStatus = ShowTcpString("#", szTmp, "")
            If ErrorStatus = ErrorCode.Ok Then
                Exit For
            Else
                oDataLog.OperationLog(szIpAddress, szTmp)
                Thread.Sleep(500)
            End If
        Next
        If ErrorStatus = ErrorCode.Ok Then
            szTmpArray = Split(szTmp.Replace(vbLf, ""), vbCr)
            For iLoop = 0 To szTmpArray.Length - 1
                oDataLog.OperationLog(szIpAddress, szTmpArray(iLoop))
            Next

            For iLoop = 0 To szTmpArray.Length - 1
                If InStr(szTmpArray(iLoop), szFieldName & "=") > 0 Then
                    szTmpArray2 = szTmpArray(iLoop).Split("=")
                    szParam = szTmpArray2(1)
                End If
            Next
        End If
        Return ErrorStatus
    End Function

    ''' <summary>
    ''' Builds one credential pair from global settings: the LS pair for LS_Series and the CTM/CL
    ''' pair for every other value.
    ''' </summary>
    Function GetPasswordFunc(ByVal eModelSeries As ModelSeries) As LoginInfo
        Dim LoginInfoTmp As New LoginInfo
        If eModelSeries = CynoRel.ModelSeries.LS_Series Then
            LoginInfoTmp.szUsername = g_szLoginLsSeriesAdminId
            LoginInfoTmp.szPwd = g_szLoginLSSeriesAdminPwd
            LoginInfoTmp.eModelSeries = CynoRel.ModelSeries.LS_Series
        Else
            LoginInfoTmp.szUsername = g_szLoginCtmClSeriesAdminId
            LoginInfoTmp.szPwd = g_szLoginCtmClSeriesAdminPwd
            LoginInfoTmp.eModelSeries = CynoRel.ModelSeries.CTM_CL_Series
        End If
        Return LoginInfoTmp
    End Function

    'write messages
    Public Function TcpWriteString(ByVal szIpAddress As String, ByVal szMessage As String) As ErrorCode
        '//Write string to target.
        Try
            ' A CR is added to each command, as if Enter were pressed. Text is encoded as ASCII,
            ' so characters outside it are sent as '?'.
            Dim bytWrite As Byte() = System.Text.Encoding.ASCII.GetBytes(szMessage + Chr(13))
            objClient.GetStream.BeginWrite(bytWrite, 0, bytWrite.Length, AddressOf CallBackWriteFunc, objClient)
            objClient.GetStream.Flush()
            ' Blocks until CallBackWriteFunc sets the event. It has no timeout, so it relies on
            ' the callback running for every write.
            waitHandle.WaitOne()
            Return ErrorCode.Ok
        Catch ex As Exception
            '//Fail.
            oDataLog.OperationLog(szIpAddress, "Error[" & -2147483628 & "] " & ex.ToString)
            Return ErrorCode.TcpWriteStringFail
        End Try
    End Function

    Public Function TcpCatWriteString(ByVal szIpAddress As String, ByVal szMessage As String) As ErrorCode
        '//Write file string to target.
        Try
            ' Chr(4) is Ctrl-D, which ends the input of a waiting "cat > file". No CR is added, so
            ' the content must carry its own line endings.
            Dim bytWrite As Byte() = System.Text.Encoding.ASCII.GetBytes(szMessage & Chr(4))
            objClient.GetStream.BeginWrite(bytWrite, 0, bytWrite.Length, AddressOf CallBackWriteFunc, objClient)
            objClient.GetStream.Flush()
            waitHandle.WaitOne()
            Return ErrorCode.Ok
        Catch ex As Exception
            '//Fail.
            oDataLog.OperationLog(szIpAddress, "Error[" & -2147483627 & "] " & ex.ToString)
            Return ErrorCode.TcpCatWriteStringFail
        End Try
    End Function

    Private Sub CallBackWriteFunc(ByVal ar As IAsyncResult)
        ' A session the phone has closed (it rebooted) fails here; the writer goes on all the same.
        Try
            ' The exception is swallowed so that the event below is set in every case; otherwise
            ' the writer would block in WaitOne forever.
            objClient.GetStream.EndWrite(ar)
        Catch ex As Exception

        End Try
        waitHandle.Set() 'Set process be continued.
    End Sub

    'listen function.
    Public Function CheckTcpStringFunc(ByVal szEndString As String) As Boolean
        ' Polls for up to 46 rounds of about 200 ms, roughly 9 seconds, until the collected text
        ' contains szEndString. It consumes the pending text, and anything taken but not returned
        ' is lost to later waits.
        Dim szRetMsg As String = ""
        CheckTcpStringFunc = False
        '//Check and wait until VOIP reply expect result.
        For k As Integer = 0 To 45
            szRetMsg = szRetMsg & TcpMessageShow
            If InStr(szRetMsg, szEndString) > 0 Then
                Return True
            Else
                Thread.Sleep(200)
                Application.DoEvents()
            End If
        Next
        '//No reply.
    End Function

    'listen function and wait.
    Public Function ShowTcpString(ByVal szEndString As String, ByRef szRetString As String, Optional ByVal szSecondEndString As String = "", Optional ByVal iTimeOut As Integer = 45) As ErrorCode
        ' szRetString is cleared first and set only on success, so a timeout leaves it empty.
        ' iTimeOut counts rounds of about 200 ms, not milliseconds: 45 gives 46 rounds, about 9
        ' seconds, and 200 about 40 seconds.
        Dim szRetMsg As String = ""
        szRetString = szRetMsg
        For k As Integer = 0 To iTimeOut
            szRetMsg = szRetMsg & TcpMessageShow
            ' With an empty second text, only szEndString ends the wait. Otherwise either text
            ' does, and the caller checks which one appeared.
            If szSecondEndString = "" Then
                If InStr(szRetMsg, szEndString) > 0 Then
                    szRetString = szRetMsg
                    Return ErrorCode.Ok
                End If
            Else
                If InStr(szRetMsg, szEndString) > 0 Or InStr(szRetMsg, szSecondEndString) > 0 Then
                    szRetString = szRetMsg
                    Return ErrorCode.Ok
                End If
            End If
            Thread.Sleep(200)
            Application.DoEvents()
        Next
        '//No reply.
        Return ErrorCode.TcpStringNotFound
    End Function

    ' callback function of asynchrony recive string
    Private Sub CallBackReadFunc(ByVal ar As IAsyncResult)
        '////////////////////////////////////////////////////////////////
        '//Asynchrony tcp port listen and return asychresult class to active.
        '/////////////////////////////////////////////////////////////////

        ' get receive string length
        ' GetStream().EndRead means the asynchronous read is finished
        Try
            Dim iCountReadBytes As Integer
            Dim szRetMsgProp As String
            '//Get tcp buffer length for showed (SB = CR(0x0D) +NEWLINE(0x0A))
            iCountReadBytes = objClient.GetStream.EndRead(ar)
            '//Zero bytes: the phone closed the session, so nothing more is read.
            If iCountReadBytes = 0 Then Return
            '//Convert byte buffer to string and save into property veriable.
            szRetMsgProp = System.Text.Encoding.ASCII.GetString(readBuffer, 0, iCountReadBytes)
            ' Appends rather than replaces, and the chained BeginRead below runs only after the
            ' text is stored, so the shared buffer is decoded before it is refilled.
            TcpMessageShow = szRetMsgProp
            '//Async listen tcp buffer.
            '//Listen return string.
            objClient.GetStream.BeginRead(readBuffer, 0, m_iBufferSize, AddressOf CallBackReadFunc, Nothing)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting the client to Nothing lets TcpConnect create a new TcpClient on the next connect.
    ''' </summary>
    Public Sub TcpClose()
        '//Close TcpClient.
        If objClient IsNot Nothing Then
            objClient.Close()
            objClient = Nothing
        End If
    End Sub

End Class
