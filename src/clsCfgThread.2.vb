' Worker loop that takes device keys from a shared pool one at a time and triggers a handset
' search on each device. For each device it logs in by web portal or telnet and reads the device
' details to confirm the MAC still matches the stored record. It then starts the search: an HTTP
' request in web mode, or a watchdog reset over telnet. After a fixed wait it pings until the
' device answers, logs in again, re-reads the device details and registration state, and records
' the result on the shared clsSipPhone entry. The pool index is advanced under
' g_oSearchHsDeviceLock, so concurrent callers of the loop draw keys one increment at a time.
Imports System.Net
Imports System.Threading
Imports SpreadsheetLight

Partial Public Class clsCfgThread

	''' <summary>
	''' Runs until the pool returns an empty key; each pass leaves the device's outcome in
	''' m_szOperationHistory and m_szStatus and refreshes its grid row through EditGridItemFunc.
	''' </summary>
	Private Sub SearchHsThreadPro()
		Dim szCurrentThreadPhoneKey As String
		Dim oCurrentPhone As clsSipPhone
		Dim oSIPSocket As clsSIPSocket
		Dim szFrequencyBand As String
		Dim szFlashSize As String
		Dim szRoomNumber As String
		Dim szCfgVer As String
		Dim szMac As String
		Dim szModelNumber As String
		Dim szFirmwareVersion As String
		Dim szSerialNumber As String
		Dim szLine1Extension As String
		Dim szLine2Extension As String
		Dim eErrorCode As ErrorCode
		Dim iCounter As Integer
		Dim szAccount1 As String
		Dim szAccount2 As String
		Dim bHaveRegisterFile As Boolean
		Dim bRegisterStatus As Boolean
		Dim bIsCordlessPhone As Boolean
		Dim oLoginInfo As LoginInfo
		Dim cookieJar As CookieContainer = Nothing
		Dim bHaveLoadHtmlCgiUrl As Boolean
		Dim bIsSyslogSupport As Boolean
		Dim bSyslogEnable As Boolean
		Dim bHaveSyslogDebugFeature As Boolean

		Dim bIsCgiHotelInfoPage As Boolean

		Dim bMergeLine1Line2SipAccountPage As Boolean
		Dim bHaveFirmwareConfirmPage As Boolean

		' Error text filled by the HTTP helpers; it is appended to the log only when the first
		' login fails or the home menu read fails.
		Dim szErrString As String

		' One pass per device: every per-device value, including the cookie jar and the feature
		' flags, is reset so nothing from the previous device's session carries over.
		Do

			' A fresh socket object per device, closed at JUMP_PROCESS_END whatever the outcome.
			oSIPSocket = New clsSIPSocket

			szCurrentThreadPhoneKey = ""

			szRoomNumber = ""
			szLine1Extension = ""
			szLine2Extension = ""
			szMac = ""
			szFirmwareVersion = ""
			szSerialNumber = ""
			szFrequencyBand = ""
			szCfgVer = ""
			szModelNumber = ""
			szFlashSize = ""
			szAccount1 = ""
			szAccount2 = ""
			bHaveRegisterFile = False
			bRegisterStatus = False
			bIsCordlessPhone = False
			oLoginInfo = Nothing
			bHaveLoadHtmlCgiUrl = False
			bIsCgiHotelInfoPage = False
			bMergeLine1Line2SipAccountPage = False
			bHaveFirmwareConfirmPage = False
			bHaveSyslogDebugFeature = False
			bIsSyslogSupport = False
			bSyslogEnable = False

			szErrString = ""
			cookieJar = Nothing

			' The shared index is incremented before it is read, so GetSearchHsDeviceFromPool
			' receives the incremented value and no two passes in this loop reuse an index.
			SyncLock (g_oSearchHsDeviceLock)
				m_iSearchHsThreadIndex = m_iSearchHsThreadIndex + 1
				szCurrentThreadPhoneKey = GetSearchHsDeviceFromPool(m_iSearchHsThreadIndex)
			End SyncLock

			' An empty key means the pool is exhausted and ends this worker.
			If (szCurrentThreadPhoneKey = "") Then
				Exit Do
			End If

			' Continue Do still evaluates the Loop While condition, and the key here is non-empty,
			' so the loop moves on to the next pooled device rather than exiting.
			If (g_dictSipPhone.ContainsKey(szCurrentThreadPhoneKey) = False) Then
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Error: no device ip record in g_dictSipPhone")
				Continue Do
			End If

			oCurrentPhone = CType(g_dictSipPhone(szCurrentThreadPhoneKey), clsSipPhone)

			'open data log 
			If (g_bIsWebLogin = True) Then
				' The last argument matches g_bIsWebLogin, the same flag that gates the HTML log
				' calls further down.
				oDataLog.OpenLog(szCurrentThreadPhoneKey, oCurrentPhone.m_szMac, oCurrentPhone.m_szLine1Extension, oCurrentPhone.m_szLine2Extension, oCurrentPhone.m_szStatus, "Search HS", True)
			Else
				oDataLog.OpenLog(szCurrentThreadPhoneKey, oCurrentPhone.m_szMac, oCurrentPhone.m_szLine1Extension, oCurrentPhone.m_szLine2Extension, oCurrentPhone.m_szStatus, "Search HS", False)
			End If

			' The stop flag is tested only here, before any contact with the device; once past
			' this point a device runs through every step even if a stop is requested.
			If (g_bStopRequest = True) Then
				eErrorCode = ErrorCode.StopRequest
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Stop request...")
				GoTo JUMP_PROCESS_END
			End If

			' Without a stored MAC the later identity check cannot be made, so the device is
			' reported as not found before any login.
			If (oCurrentPhone.m_szMac = "") Then
				eErrorCode = ErrorCode.DeviceNotFound
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Device MAC address is empty")
				GoTo JUMP_PROCESS_END
			End If

			oCurrentPhone.m_szOperationHistory = "Login device..."
			EditGridItemFunc(oCurrentPhone)

			' Web login makes 4 attempts (0 to 3) and re-fetches the credentials on each one; the
			' telnet path fetches them once and makes 6 attempts.
			If (g_bIsWebLogin = True) Then
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Search handset thru web portal.")

				For iCounter = 0 To 3
					' The result depends only on the model series, and the same oLoginInfo is
					' reused for every later login and read in this pass.
					oLoginInfo = oSIPSocket.GetPasswordFunc(oCurrentPhone.m_eModelSeries)

					If (iCounter > 0) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web login need retry ... #" & iCounter)
					End If

					If (iCounter > 0) Then
						oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Web login need retry ... #" & iCounter)
					End If

					eErrorCode = g_oFirmwareThread.LoginWebPortalHttpFunc(szCurrentThreadPhoneKey,
																		  oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oCurrentPhone.m_bHttps, bHaveLoadHtmlCgiUrl, cookieJar, szErrString)

					If (eErrorCode = ErrorCode.Ok) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web login success ....")
						Exit For
					End If

				Next
			Else
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "search handset thru telnet.")
				oLoginInfo = oSIPSocket.GetPasswordFunc(oCurrentPhone.m_eModelSeries)
				' A failed connect is closed before the 500 ms pause, so each retry starts from a
				' clean socket.
				For iCounter = 0 To 5
					eErrorCode = oSIPSocket.TcpConnect(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd)
					If (eErrorCode = ErrorCode.Ok) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Telnet success ....")
						Exit For
					End If
					oSIPSocket.TcpClose()
					Thread.Sleep(500)
					Application.DoEvents()
				Next
			End If

			' eErrorCode holds the result of the last attempt, so a success on any attempt counts
			' as a successful login.
			If (eErrorCode = ErrorCode.Ok) Then
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Login success")
			Else
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Login fail" & vbNewLine & szErrString)
				GoTo JUMP_PROCESS_END
			End If

			'-----------------------------------------------------------------------
			'STEP 2 : read the firmware version and check the CMAC address of device
			'-----------------------------------------------------------------------
			If (eErrorCode = ErrorCode.Ok) Then
				' Only reachable on a successful login. CL series reads the firmware page using
				' bHaveLoadHtmlCgiUrl from the login, while other series reuse the login cookie
				' jar; both make g_iWebRequestReTry + 1 attempts.
				If (g_bIsWebLogin = True) Then
					If (oCurrentPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
						For iCounter = 0 To g_iWebRequestReTry
							If (iCounter > 0) Then
								oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
							End If

							If (iCounter > 0) Then
								oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
							End If

							eErrorCode = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szCurrentThreadPhoneKey,
																		oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps,
																		bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szErrString)

							If (eErrorCode = ErrorCode.Ok) Then
								Exit For
							End If
						Next
					Else
						For iCounter = 0 To g_iWebRequestReTry
							If (iCounter > 0) Then
								oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
							End If

							If (iCounter > 0) Then
								oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
							End If

							eErrorCode = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, cookieJar, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrString)
							' LS series returns no flash size, so "-" fills that column.
							szFlashSize = "-"
							If (eErrorCode = ErrorCode.Ok) Then
								Exit For
							End If
						Next
					End If
				Else
					' Over telnet one call returns identity, extensions, registration and syslog
					' flags together, so the separate phone-info reads used in web mode are not
					' needed.
					eErrorCode = oSIPSocket.GetDeviceInfoStatus(szCurrentThreadPhoneKey, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2,
															 bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
				End If

				If (eErrorCode = ErrorCode.Ok) Then
					' The device MAC has its colons removed and is lowercased before comparison,
					' for example "00:AB:CD:12:34:56" becomes "00abcd123456"; the stored MAC is
					' only lowercased, so it must already be colon-free to match. A mismatch means
					' the IP key now reaches a different device, so no search is started on it.
					If (oCurrentPhone.m_szMac.ToLower() <> szMac.Replace(":", "").ToLower()) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Expect : " & szCurrentThreadPhoneKey & " map to " & oCurrentPhone.m_szMac.ToLower())
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Current: " & szCurrentThreadPhoneKey & " map to " & szMac.Replace(":", "").ToLower())
						eErrorCode = ErrorCode.DeviceNotFound
						GoTo JUMP_PROCESS_END
					End If
				Else
					' A failed read ends the pass with the read's own error code.
					GoTo JUMP_PROCESS_END
				End If
			End If

			oCurrentPhone.m_szOperationHistory = "Prepare to Search HS ..."
			EditGridItemFunc(oCurrentPhone)
			oDataLog.OperationLog(szCurrentThreadPhoneKey, "Prepare to Search HS ...")
			' In web mode one HTTP request starts the search, retried g_iWebRequestReTry + 1
			' times; the jump on success lands on the very next label.
			If (g_bIsWebLogin = True) Then
				For iCounter = 0 To g_iWebRequestReTry
					If (iCounter > 0) Then
						oCurrentPhone.m_szOperationHistory = "Search HS retry..."
						EditGridItemFunc(oCurrentPhone)
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Search HS  retry..." & iCounter)
						oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Search HS retry..." & iCounter)
					End If

					eErrorCode = g_oFirmwareThread.StartHttpSearchHsDeviceFunc(szCurrentThreadPhoneKey, oCurrentPhone.m_eModelSeries, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, cookieJar, szErrString)

					If (eErrorCode = ErrorCode.Ok) Then
						Exit For
					End If
				Next

				If (eErrorCode = ErrorCode.Ok) Then
					GoTo JUMP_SEARCH_DEVICE
				Else
					GoTo JUMP_PROCESS_END
				End If
			Else
				' Telnet mode makes 3 attempts. A reset counts as successful only when
				' CheckWatchDogReset (called with 10) also returns Ok, and the 500 ms pause runs
				' only after a failed attempt.
				For iCounter = 0 To 2
					If (iCounter > 0) Then
						oCurrentPhone.m_szOperationHistory = "Search HS retry..."
						EditGridItemFunc(oCurrentPhone)
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Search HS retry..." & iCounter)
						oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Search HS retry..." & iCounter)
					End If

					eErrorCode = oSIPSocket.WatchDogReset(szCurrentThreadPhoneKey)

					If (eErrorCode = ErrorCode.Ok) Then
						eErrorCode = oSIPSocket.CheckWatchDogReset(szCurrentThreadPhoneKey, 10)
						If (eErrorCode = ErrorCode.Ok) Then
							Exit For
						End If
					End If

					Threading.Thread.Sleep(500)
				Next

				' The telnet session is closed whatever the result, so the reconnect after the
				' wait below always opens a new connection.
				oSIPSocket.TcpClose()

				If (eErrorCode <> ErrorCode.Ok) Then
					GoTo JUMP_PROCESS_END
				End If
			End If

			'-----------------------------------------------------------------------
			'STEP 3: SEARCH HS DEVICE
			'-----------------------------------------------------------------------
JUMP_SEARCH_DEVICE:
			' The search step shared by both modes: a fixed wait on the form with argument 90
			' precedes any probing of the device.
			oCurrentPhone.m_szOperationHistory = "Searching..."
			EditGridItemFunc(oCurrentPhone)

			' Wait the device search complete .
			myForm.WaitTimeOutFunc(90)

			' check the device is ready
			oDataLog.OperationLog(szCurrentThreadPhoneKey, "Ping start...")
			' Up to 16 rounds, and the device counts as found only after two pings succeed 1
			' second apart. Every failed round sleeps 5 seconds, so the sleeps alone can add 80
			' seconds on top of the ping timeouts.
			For iCounter = 0 To 15
				eErrorCode = oSIPSocket.PingFunction(szCurrentThreadPhoneKey, g_iPingMillisecondsTimeout)
				If (eErrorCode = ErrorCode.Ok) Then
					oDataLog.OperationLog(szCurrentThreadPhoneKey, "Ping count = " & iCounter)
					Threading.Thread.Sleep(1000)
					eErrorCode = oSIPSocket.PingFunction(szCurrentThreadPhoneKey, g_iPingMillisecondsTimeout)
					If (eErrorCode = ErrorCode.Ok) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Ping2 count = " & iCounter)
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Device is found")
						Exit For
					End If
				End If

				Threading.Thread.Sleep(5000)
			Next

			' Any ping failure is reported as DeviceNotFound, whatever code the ping itself
			' returned.
			If (eErrorCode <> ErrorCode.Ok) Then
				eErrorCode = ErrorCode.DeviceNotFound
				GoTo JUMP_PROCESS_END
			End If

			' Second login after the search. Web mode makes g_iWebRequestReTry + 1 attempts here
			' rather than the first login's 4. Both modes reuse the credentials fetched before the
			' search.
			If (g_bIsWebLogin = True) Then
				For iCounter = 0 To g_iWebRequestReTry
					If (iCounter > 0) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web login need retry ... #" & iCounter)
					End If

					If (iCounter > 0) Then
						oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Web login need retry ... #" & iCounter)
					End If

					eErrorCode = g_oFirmwareThread.LoginWebPortalHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oLoginInfo.eModelSeries, oCurrentPhone.m_bHttps, bHaveLoadHtmlCgiUrl, cookieJar, szErrString)

					If (eErrorCode = ErrorCode.Ok) Then
						Exit For
					End If
				Next
			Else
				' Needed because the telnet socket was closed before the wait; a failure here
				' falls through to JUMP_PROCESS_END with the connect error code.
				For iCounter = 0 To 5
					eErrorCode = oSIPSocket.TcpConnect(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd)
					If (eErrorCode = ErrorCode.Ok) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Telnet success ....")
						Exit For
					End If
					oSIPSocket.TcpClose()
					Thread.Sleep(500)
					Application.DoEvents()
				Next
			End If

			'-----------------------------------------------------------------------
			'STEP 5 : Get the device firmware version and silicon revision
			'-----------------------------------------------------------------------
			If (eErrorCode = ErrorCode.Ok) Then
				' The firmware read is repeated after the search so that szMac reflects the device
				' now answering at this IP, which is checked again below.
				If (g_bIsWebLogin = True) Then
					For iCounter = 0 To g_iWebRequestReTry
						If (iCounter > 0) Then
							oDataLog.OperationLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
						End If

						If (iCounter > 0) Then
							oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Web get firmware version need retry ... #" & iCounter)
						End If

						If (oCurrentPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
							eErrorCode = g_oFirmwareThread.ReadFirmwareVersionHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, bHaveLoadHtmlCgiUrl, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szFlashSize, szErrString)
						Else
							eErrorCode = g_oFirmwareThread.ReadLsSeriesFirmwareVersionHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, cookieJar, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szCfgVer, szErrString)
							szFlashSize = "-"
						End If

						If (eErrorCode = ErrorCode.Ok) Then
							Exit For
						End If
					Next

					If (eErrorCode = ErrorCode.Ok) Then
						' For CL series the home menu read must come first: it fills the
						' page-layout and syslog feature flags that ReadPhoneInfoHttpFunc takes as
						' inputs.
						If (oCurrentPhone.m_eModelSeries = ModelSeries.CTM_CL_Series) Then
							For iCounter = 0 To g_iWebRequestReTry
								If (iCounter > 0) Then
									oDataLog.OperationLog(szCurrentThreadPhoneKey, "Get home menu info need retry ... #" & iCounter)
								End If

								If (iCounter > 0) Then
									oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Get home menu info need retry ... #" & iCounter)
								End If

								eErrorCode = g_oFirmwareThread.ReadWebPortalHomeMenuHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, bHaveLoadHtmlCgiUrl, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveFirmwareConfirmPage, bHaveSyslogDebugFeature, szErrString)

								If (eErrorCode = ErrorCode.Ok) Then
									Exit For
								End If
							Next

							' A home menu failure skips the phone-info read entirely and ends the
							' pass with that error.
							If (eErrorCode <> ErrorCode.Ok) Then
								oDataLog.OperationLog(szCurrentThreadPhoneKey, "Get home menu info fail." & vbNewLine & szErrString)
								GoTo JUMP_PROCESS_END
							End If

							For iCounter = 0 To g_iWebRequestReTry
								If (iCounter > 0) Then
									oDataLog.OperationLog(szCurrentThreadPhoneKey, "Get phone information need retry ... #" & iCounter)
								End If

								If (iCounter > 0) Then
									oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Get phone information need retry ... #" & iCounter)
								End If

								eErrorCode = g_oFirmwareThread.ReadPhoneInfoHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, bIsCgiHotelInfoPage, bMergeLine1Line2SipAccountPage, bHaveSyslogDebugFeature, szRoomNumber, szLine1Extension, szLine2Extension, bHaveRegisterFile, bRegisterStatus, bIsSyslogSupport, bSyslogEnable, szErrString)

								If (eErrorCode = ErrorCode.Ok) Then
									Exit For
								End If
							Next
						Else
							' LS series reads phone info through the cookie jar and reports no
							' register-file or syslog-support flags.
							For iCounter = 0 To g_iWebRequestReTry
								If (iCounter > 0) Then
									oDataLog.HtmlLog(szCurrentThreadPhoneKey, "Get phone information need retry ... #" & iCounter)
								End If

								eErrorCode = g_oFirmwareThread.ReadLsSeriesPhoneInfoHttpFunc(szCurrentThreadPhoneKey, oLoginInfo.szUsername, oLoginInfo.szPwd, oCurrentPhone.m_bHttps, cookieJar, szRoomNumber, szLine1Extension, szLine2Extension, bRegisterStatus, bSyslogEnable, szErrString)
								' Both flags are forced True, so an LS device always ends as
								' Registered or Unregistered, never Ready.
								bHaveRegisterFile = True
								bIsSyslogSupport = True
								If (eErrorCode = ErrorCode.Ok) Then
									Exit For
								End If
							Next
						End If
					End If
				Else
					eErrorCode = oSIPSocket.GetDeviceInfoStatus(szCurrentThreadPhoneKey, szRoomNumber, szLine1Extension, szLine2Extension, szMac, szModelNumber, szFirmwareVersion, szSerialNumber, szFrequencyBand, szAccount1, szAccount2,
															 bHaveRegisterFile, bRegisterStatus, bIsCordlessPhone, bIsSyslogSupport, bSyslogEnable)
				End If

				' Status mapping: no register file gives "Ready"; otherwise bRegisterStatus picks
				' "Registered" or "Unregistered". For example, bHaveRegisterFile = True and
				' bRegisterStatus = False gives "Unregistered".
				If (eErrorCode = ErrorCode.Ok) Then
					If (bHaveRegisterFile = True) Then
						If (bRegisterStatus = True) Then
							oCurrentPhone.m_szStatus = "Registered"
						Else
							oCurrentPhone.m_szStatus = "Unregistered"
						End If
					Else
						oCurrentPhone.m_szStatus = "Ready"
					End If

					' The status above has already been written, but on a mismatch the code
					' becomes DeviceNotFound and the end block replaces the status with "Unknown".
					If (oCurrentPhone.m_szMac.ToLower() <> szMac.Replace(":", "").ToLower()) Then
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Error: [Device IP changed]. The mapping of IP and mac address is changed improperly.")
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Expect : " & szCurrentThreadPhoneKey & " map to " & oCurrentPhone.m_szMac.ToLower())
						oDataLog.OperationLog(szCurrentThreadPhoneKey, "Current: " & szCurrentThreadPhoneKey & " map to " & szMac.Replace(":", "").ToLower())
						eErrorCode = ErrorCode.DeviceNotFound
					End If
				End If
			End If

			'-----------------------------------------------------------------------
JUMP_PROCESS_END:
			'-----------------------------------------------------------------------
			oSIPSocket.TcpClose()

			' Every path reaches here, including the early stop and empty-MAC exits, and the
			' socket has just been closed. The final code picks the grid message; a stop request
			' leaves m_szStatus as it was.
			If (eErrorCode = ErrorCode.Ok) Then
				oCurrentPhone.m_szOperationHistory = "Check the handset status of devices(s) success"
				EditGridItemFunc(oCurrentPhone)
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Check the handset status of devices(s) success")
			ElseIf (eErrorCode = ErrorCode.StopRequest) Then
				oCurrentPhone.m_szOperationHistory = "Stop request"
				EditGridItemFunc(oCurrentPhone)
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Stop request")
			Else
				' DeviceNotFound also updates the grid's history text and logs it; any other
				' failure only sets the status to "Unknown" before the shared failure log line
				' below.
				If (eErrorCode = ErrorCode.DeviceNotFound) Then
					oCurrentPhone.m_szOperationHistory = "Warning: device not found"
					EditGridItemFunc(oCurrentPhone)
					oDataLog.OperationLog(szCurrentThreadPhoneKey, "Device not found")
					oCurrentPhone.m_szStatus = "Unknown"
				Else
					oCurrentPhone.m_szStatus = "Unknown"
				End If
				oDataLog.OperationLog(szCurrentThreadPhoneKey, "Check the handset status of devices(s) fail, Error: [" & eErrorCode.ToString() & "]")
			End If

			' Blank lines separate this device's log entries from the next pass; the HTML log is
			' only written in web-login mode.
			oDataLog.LogLineFeed(szCurrentThreadPhoneKey, vbNewLine & vbNewLine)
			If g_bIsWebLogin = True Then oDataLog.HtmlLogLineFeed(szCurrentThreadPhoneKey, vbNewLine & vbNewLine)
		Loop While (szCurrentThreadPhoneKey <> "")
	End Sub

End Class
