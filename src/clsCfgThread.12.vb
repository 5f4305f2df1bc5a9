Imports CynoRel.clsAesCrypto
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Net.Mail
Imports System.Web
Imports System.Net

Partial Public Class clsCfgThread

    ''' <summary>
    ''' Delegate with the same signature as DoEditGridItem, so the method can pass itself to
    ''' Form.Invoke.
    ''' </summary>
    Private Delegate Sub m_delEditGridItem(oSipPhone As clsSipPhone)

    ''' <summary>
    ''' Refreshes the row whose IP cell equals oSipPhone.m_szIp from the phone object's fields,
    ''' writing every column except 18. When no row matches, nothing changes, and any exception
    ''' raised during the update is swallowed.
    ''' </summary>
    Private Sub DoEditGridItem(oSipPhone As clsSipPhone)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.myForm.dgvSipPhone.InvokeRequired Then
            ' Invoke blocks the worker until the UI thread has run this same method, which then
            ' takes the Else branch because InvokeRequired is false there.
            Dim d As New m_delEditGridItem(AddressOf DoEditGridItem)
            Me.myForm.Invoke(d, New Object() {oSipPhone})
        Else
            Try
                If Me.myForm.dgvSipPhone.Rows.Count > 0 Then
                    SyncLock g_oSyncLockSipPhoneStatusGrid
                        For Each dgvRow As DataGridViewRow In Me.myForm.dgvSipPhone.Rows

                            ' Column 4 holds the IP and serves as the row key. Only the first
                            ' matching row is updated, because of the Exit For at the end of this
                            ' block.
                            If dgvRow.Cells(4).Value.ToString = oSipPhone.m_szIp Then
                                dgvRow.Cells(0).Value = oSipPhone.m_szRoomNumber
                                dgvRow.Cells(1).Value = oSipPhone.m_szLine1Extension
                                dgvRow.Cells(2).Value = oSipPhone.m_szLine2Extension
                                dgvRow.Cells(3).Value = oSipPhone.m_szMac
                                dgvRow.Cells(5).Value = oSipPhone.m_szStatus
                                dgvRow.Cells(6).Value = oSipPhone.m_szFirmwareVersion
                                dgvRow.Cells(7).Value = oSipPhone.m_szModelNumber
                                dgvRow.Cells(8).Value = oSipPhone.m_szSerialNumber
                                dgvRow.Cells(9).Value = oSipPhone.m_szCfgVer
                                dgvRow.Cells(10).Value = oSipPhone.m_szFrequnecyBand
                                ' Indexes 0 to 3 of m_aszHsVer and m_aszAndroidVer fill the four
                                ' handset version columns 11–14 and the four Android version
                                ' columns 20–23, so both arrays need at least four elements.
                                dgvRow.Cells(11).Value = oSipPhone.m_aszHsVer(0)
                                dgvRow.Cells(12).Value = oSipPhone.m_aszHsVer(1)
                                dgvRow.Cells(13).Value = oSipPhone.m_aszHsVer(2)
                                dgvRow.Cells(14).Value = oSipPhone.m_aszHsVer(3)
                                dgvRow.Cells(20).Value = oSipPhone.m_aszAndroidVer(0)
                                dgvRow.Cells(21).Value = oSipPhone.m_aszAndroidVer(1)
                                dgvRow.Cells(22).Value = oSipPhone.m_aszAndroidVer(2)
                                dgvRow.Cells(23).Value = oSipPhone.m_aszAndroidVer(3)
                                dgvRow.Cells(15).Value = oSipPhone.m_szSyslogStatus
                                dgvRow.Cells(16).Value = oSipPhone.m_szOperationHistory
                                ' The refresh time is the local clock at the moment the UI thread
                                ' applies the update, not a value taken from the phone.
                                dgvRow.Cells(17).Value = Now.ToString("yyyy-MM-dd HH:mm:ss")
                                ' IIf evaluates both branches, which does no harm here because
                                ' both are string literals. The two flags are shown as Yes/No and
                                ' HTTPS/HTTP text.
                                dgvRow.Cells(24).Value = IIf(oSipPhone.m_bRemoteMOH, "Yes", "No")
                                dgvRow.Cells(19).Value = IIf(oSipPhone.m_bHttps, "HTTPS", "HTTP")

                                ' Runs after column 11 was filled, so it decorates the version
                                ' just written. For example, version "2.1" on an out-of-range
                                ' handset becomes "(2.1)" in red, while an empty cell stays empty
                                ' and black. The Else resets the colour, so a handset back in
                                ' range loses the red.
                                If oSipPhone.m_aeHsLinkStatus(0) = EHandsetLinkStatus.OutOfRange And dgvRow.Cells(11).Value.ToString <> "" Then
                                    dgvRow.Cells(11).Style.ForeColor = Color.Red
                                    dgvRow.Cells(11).Value = "(" & dgvRow.Cells(11).Value & ")"
                                Else
                                    dgvRow.Cells(11).Style.ForeColor = Color.Black
                                End If

                                If oSipPhone.m_aeHsLinkStatus(1) = EHandsetLinkStatus.OutOfRange And dgvRow.Cells(12).Value.ToString <> "" Then
                                    dgvRow.Cells(12).Style.ForeColor = Color.Red
                                    dgvRow.Cells(12).Value = "(" & dgvRow.Cells(12).Value & ")"
                                Else
                                    dgvRow.Cells(12).Style.ForeColor = Color.Black
                                End If

                                If oSipPhone.m_aeHsLinkStatus(2) = EHandsetLinkStatus.OutOfRange And dgvRow.Cells(13).Value.ToString <> "" Then
                                    dgvRow.Cells(13).Style.ForeColor = Color.Red
                                    dgvRow.Cells(13).Value = "(" & dgvRow.Cells(13).Value & ")"

                                Else
                                    dgvRow.Cells(13).Style.ForeColor = Color.Black
                                End If

                                If oSipPhone.m_aeHsLinkStatus(3) = EHandsetLinkStatus.OutOfRange And dgvRow.Cells(14).Value.ToString <> "" Then
                                    dgvRow.Cells(14).Style.ForeColor = Color.Red
                                    dgvRow.Cells(14).Value = "(" & dgvRow.Cells(14).Value & ")"
                                Else
                                    dgvRow.Cells(14).Style.ForeColor = Color.Black
                                End If
                                Exit For
                            End If
                        Next
                    End SyncLock

                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Delegate matching DoUpdateItemToGrid, used to marshal the dictionary to the UI thread.
    ''' </summary>
    Private Delegate Sub m_delUpdateItemToGrid(ByVal dictDataGridValue As Dictionary(Of Integer, String))

    ''' <summary>
    ''' Does the same refresh as DoEditGridItem, but reads a dictionary keyed by column index
    ''' instead of a clsSipPhone. Unlike DoEditGridItem, it also writes column 18, and it puts the
    ''' caller's text straight into columns 19 and 24.
    ''' </summary>
    Public Sub DoUpdateItemToGrid(ByVal dictDataGridValue As Dictionary(Of Integer, String))
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.myForm.dgvSipPhone.InvokeRequired Then
            Dim d As New m_delUpdateItemToGrid(AddressOf DoUpdateItemToGrid)
            Me.myForm.Invoke(d, New Object() {dictDataGridValue})
        Else
            SyncLock g_oSyncLockSipPhoneStatusGrid
                For Each dgvRow As DataGridViewRow In Me.myForm.dgvSipPhone.Rows
                    ' Key 4 must be present, because it is read for every row outside any Try and
                    ' compared with the IP cell to find the row.
                    If dgvRow.Cells(4).Value = dictDataGridValue(4) Then
                        ' Pairs with ResumeLayout below, so the grid lays out once after all the
                        ' cells change instead of once per cell.
                        Me.myForm.dgvSipPhone.SuspendLayout()
                        ' A missing key or bad value stops the cell copy at that point and is
                        ' swallowed. Earlier columns stay updated, later ones stay unchanged, and
                        ' the colouring below still runs.
                        Try
                            dgvRow.Cells(0).Value = dictDataGridValue(0)
                            dgvRow.Cells(1).Value = dictDataGridValue(1)
                            dgvRow.Cells(2).Value = dictDataGridValue(2)
                            dgvRow.Cells(3).Value = dictDataGridValue(3)
                            dgvRow.Cells(5).Value = dictDataGridValue(5)
                            dgvRow.Cells(6).Value = dictDataGridValue(6)
                            dgvRow.Cells(7).Value = dictDataGridValue(7)
                            dgvRow.Cells(8).Value = dictDataGridValue(8)
                            dgvRow.Cells(9).Value = dictDataGridValue(9)
                            dgvRow.Cells(10).Value = dictDataGridValue(10)
                            dgvRow.Cells(11).Value = dictDataGridValue(11)
                            dgvRow.Cells(12).Value = dictDataGridValue(12)
                            dgvRow.Cells(13).Value = dictDataGridValue(13)
                            dgvRow.Cells(14).Value = dictDataGridValue(14)
                            dgvRow.Cells(15).Value = dictDataGridValue(15)
                            dgvRow.Cells(16).Value = dictDataGridValue(16)
                            dgvRow.Cells(17).Value = Now.ToString("yyyy-MM-dd HH:mm:ss")
                            dgvRow.Cells(18).Value = dictDataGridValue(18)
                            dgvRow.Cells(19).Value = dictDataGridValue(19)
                            dgvRow.Cells(20).Value = dictDataGridValue(20)
                            dgvRow.Cells(21).Value = dictDataGridValue(21)
                            dgvRow.Cells(22).Value = dictDataGridValue(22)
                            dgvRow.Cells(23).Value = dictDataGridValue(23)
                            dgvRow.Cells(24).Value = dictDataGridValue(24)
                        Catch ex As Exception

                        End Try
                        ' Keys 25–28 carry one flag per handset for columns 11–14. A value of "2"
                        ' is converted for the numeric comparison and produces the same red,
                        ' parenthesised marking as DoEditGridItem, so "3.0" becomes "(3.0)". These
                        ' keys are read outside the Try, so they must be present.
                        If dictDataGridValue(25) = 2 And dgvRow.Cells(11).Value.ToString <> "" Then
                            dgvRow.Cells(11).Style.ForeColor = Color.Red
                            dgvRow.Cells(11).Value = "(" & dgvRow.Cells(11).Value & ")"
                        Else
                            dgvRow.Cells(11).Style.ForeColor = Color.Black
                        End If

                        If dictDataGridValue(26) = 2 And dgvRow.Cells(12).Value.ToString <> "" Then
                            dgvRow.Cells(12).Style.ForeColor = Color.Red
                            dgvRow.Cells(12).Value = "(" & dgvRow.Cells(12).Value & ")"
                        Else
                            dgvRow.Cells(12).Style.ForeColor = Color.Black
                        End If

                        If dictDataGridValue(27) = 2 And dgvRow.Cells(13).Value.ToString <> "" Then
                            dgvRow.Cells(13).Style.ForeColor = Color.Red
                            dgvRow.Cells(13).Value = "(" & dgvRow.Cells(13).Value & ")"

                        Else
                            dgvRow.Cells(13).Style.ForeColor = Color.Black
                        End If

                        If dictDataGridValue(28) = 2 And dgvRow.Cells(14).Value.ToString <> "" Then
                            dgvRow.Cells(14).Style.ForeColor = Color.Red
                            dgvRow.Cells(14).Value = "(" & dgvRow.Cells(14).Value & ")"
                        Else
                            dgvRow.Cells(14).Style.ForeColor = Color.Black
                        End If

                        Me.myForm.dgvSipPhone.ResumeLayout()

                        Exit For
                    End If
                Next
            End SyncLock

        End If
    End Sub

    Private Delegate Sub m_delUpdateRowToDeviceNotFound(ByVal dictDataGridValue As Dictionary(Of Integer, String))

    ''' <summary>
    ''' Writes a new operation-history text (key 16) and the current time to the row whose IP
    ''' matches key 4, and leaves every other column as it was.
    ''' </summary>
    Private Sub DoUpdateRowToDeviceNotFound(ByVal dictDataGridValue As Dictionary(Of Integer, String))
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.myForm.dgvSipPhone.InvokeRequired Then
            Dim d As New m_delUpdateRowToDeviceNotFound(AddressOf DoUpdateRowToDeviceNotFound)
            Me.myForm.Invoke(d, New Object() {dictDataGridValue})
        Else
            Try
                For Each dgvRow As DataGridViewRow In Me.myForm.dgvSipPhone.Rows
                    If dgvRow.Cells(4).Value = dictDataGridValue(4) Then
                        ' Here the lock is held only around the two-cell write, after the row has
                        ' been found, whereas the other routines hold it for the whole scan.
                        ' Exceptions anywhere, including a missing key 4 or 16, are swallowed by
                        ' the outer Try.
                        SyncLock g_oSyncLockSipPhoneStatusGrid
                            Me.myForm.dgvSipPhone.SuspendLayout()
                            Try
                                dgvRow.Cells(16).Value = dictDataGridValue(16)
                                dgvRow.Cells(17).Value = Now.ToString("yyyy-MM-dd HH:mm:ss")
                            Catch ex As Exception

                            End Try
                            Me.myForm.dgvSipPhone.ResumeLayout()
                        End SyncLock
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Delegate Sub m_delSipPhoneGridRemoveFailScan(oSipPhone As clsSipPhone, eKey As ESipPhoneStatus)

    Private Sub DoSipPhoneGridRemoveFailScan(oSipPhone As clsSipPhone, eKey As ESipPhoneStatus)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.myForm.dgvSipPhone.InvokeRequired Then
            Dim d As New m_delSipPhoneGridRemoveFailScan(AddressOf DoSipPhoneGridRemoveFailScan)
            Me.myForm.Invoke(d, New Object() {oSipPhone, eKey})
        Else
            SyncLock g_oSyncLockSipPhoneStatusGrid
                For Each dgvRow As DataGridViewRow In Me.myForm.dgvSipPhone.Rows
                    ' VB's And and Or evaluate both sides, so every cell comparison runs for each
                    ' row. AndAlso skips the placeholder test only when neither key condition
                    ' holds.
                    If (((eKey = ESipPhoneStatus.MacAddress) And (dgvRow.Cells(3).Value = oSipPhone.m_szMac)) Or _
                        ((eKey = ESipPhoneStatus.Line1Extension) And (dgvRow.Cells(1).Value = oSipPhone.m_szLine1Extension))) _
                        AndAlso _
                        ((dgvRow.Cells(4).Value = "") And _
                         (dgvRow.Cells(5).Value = "Unknown")) Then

                        ' Exit For right after Remove is needed because the Rows collection has
                        ' just changed, and continuing the For Each would advance an enumerator
                        ' over a modified collection. It also limits removal to one row per call.
                        Me.myForm.dgvSipPhone.Rows.Remove(dgvRow)
                        Exit For
                    End If
                Next
            End SyncLock


        End If
    End Sub

    Private Delegate Function m_delIsDeviceExistInGrid(oSipPhone As clsSipPhone,
                                                       eKey As ESipPhoneStatus) As Boolean

    Private Function DoIsDeviceExistInGrid(oSipPhone As clsSipPhone,
                                           eKey As ESipPhoneStatus) As Boolean
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.myForm.dgvSipPhone.InvokeRequired Then
            Dim d As New m_delIsDeviceExistInGrid(AddressOf DoIsDeviceExistInGrid)
            ' Invoke returns the function's result boxed as Object, which is converted back to
            ' Boolean on return.
            Return Me.myForm.Invoke(d, New Object() {oSipPhone, eKey})
        Else
            Try
                SyncLock g_oSyncLockSipPhoneStatusGrid
                    For Each dgvRow As DataGridViewRow In Me.myForm.dgvSipPhone.Rows
                        If (((eKey = ESipPhoneStatus.IPAddress) And (dgvRow.Cells(4).Value = oSipPhone.m_szIp)) Or _
                        ((eKey = ESipPhoneStatus.MacAddress) And (dgvRow.Cells(3).Value = oSipPhone.m_szMac)) Or
                        ((eKey = ESipPhoneStatus.Line1Extension) And (dgvRow.Cells(1).Value = oSipPhone.m_szLine1Extension))) Then

                            ' Returning from inside SyncLock still releases the lock, because
                            ' SyncLock exits through an implicit Finally.
                            Return True
                        End If
                    Next
                End SyncLock
            Catch ex As Exception
            End Try

            ' Also reached after a swallowed exception, so False means either that no row matched
            ' or that the scan failed.
            Return False
        End If
    End Function

End Class
