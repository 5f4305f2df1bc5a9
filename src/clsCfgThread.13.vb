' Carries updates from worker threads onto the form's UI thread and applies them to its controls.
' Each method checks InvokeRequired on a control. When called off the UI thread, it calls itself
' again through myForm.Invoke with a matching delegate and the same arguments, so control changes
' happen only on the thread that owns the form. DoAddItemToGrid merges one phone's column values
' into dgvSipPhone while it holds g_oSyncLockSipPhoneStatusGrid: it either overwrites the first
' matching row or appends a new one and refreshes the unit count label. The other methods turn the
' upload, discover and schedule-scan controls back on.
Partial Public Class clsCfgThread

#Region "Do Events"
    ''' <summary>
    ''' dictDataGridValue keys 0 to 24 are cell values in column order, and keys 25 to 28 are
    ''' numeric flags for columns 11 to 14. eKey picks the match column: IPAddress compares column
    ''' 4, MacAddress column 3 and Line1Extension column 1.
    ''' </summary>
    Private Sub DoAddItemToGrid(ByVal dictDataGridValue As Dictionary(Of Integer, String), ByVal eKey As ESipPhoneStatus)
        If myForm.dgvSipPhone.InvokeRequired Then
            ' Invoke is synchronous, so the calling thread waits until the UI thread has finished
            ' the whole merge before it continues.
            myForm.Invoke(New m_delAddItemToGrid(AddressOf DoAddItemToGrid), New Object() {dictDataGridValue, eKey})
        Else
            Dim boolExistingItem As Boolean = False
            Try
                ' Holding this lock keeps the row search and update from interleaving with any
                ' other code that locks the same object around the grid.
                SyncLock g_oSyncLockSipPhoneStatusGrid
                    For Each dgvRow As DataGridViewRow In myForm.dgvSipPhone.Rows
                        ' And/Or do not short-circuit, so all three comparisons run for every row
                        ' whatever eKey is. The dictionary must therefore contain keys 1, 3 and 4,
                        ' or the lookup throws and the outer Catch silently drops the whole
                        ' update. Exit For below means only the first matching row is changed.
                        If (eKey = ESipPhoneStatus.IPAddress And dgvRow.Cells.Item(4).Value = dictDataGridValue.Item(4)) Or (eKey = ESipPhoneStatus.MacAddress And dgvRow.Cells.Item(3).Value = dictDataGridValue.Item(3)) Or (eKey = ESipPhoneStatus.Line1Extension And dgvRow.Cells.Item(1).Value = dictDataGridValue.Item(1)) Then
                            boolExistingItem = True
                            ' SuspendLayout/ResumeLayout bracket the many cell writes so the grid
                            ' lays out once instead of after each assignment.
                            myForm.dgvSipPhone.SuspendLayout()
                            Try
                                ' Every column except 4 is overwritten, so a matched row keeps its
                                ' existing column 4 value.
                                dgvRow.Cells.Item(0).Value = dictDataGridValue.Item(0)
                                dgvRow.Cells.Item(1).Value = dictDataGridValue.Item(1)
                                dgvRow.Cells.Item(2).Value = dictDataGridValue.Item(2)
                                dgvRow.Cells.Item(3).Value = dictDataGridValue.Item(3)
                                dgvRow.Cells.Item(5).Value = dictDataGridValue.Item(5)
                                dgvRow.Cells.Item(6).Value = dictDataGridValue.Item(6)
                                dgvRow.Cells.Item(7).Value = dictDataGridValue.Item(7)
                                dgvRow.Cells.Item(8).Value = dictDataGridValue.Item(8)
                                dgvRow.Cells.Item(9).Value = dictDataGridValue.Item(9)
                                dgvRow.Cells.Item(10).Value = dictDataGridValue.Item(10)
                                dgvRow.Cells.Item(11).Value = dictDataGridValue.Item(11)
                                dgvRow.Cells.Item(12).Value = dictDataGridValue.Item(12)
                                dgvRow.Cells.Item(13).Value = dictDataGridValue.Item(13)
                                dgvRow.Cells.Item(14).Value = dictDataGridValue.Item(14)
                                dgvRow.Cells.Item(15).Value = dictDataGridValue.Item(15)
                                dgvRow.Cells.Item(16).Value = dictDataGridValue.Item(16)
                                dgvRow.Cells.Item(17).Value = dictDataGridValue.Item(17)
                                dgvRow.Cells.Item(18).Value = dictDataGridValue.Item(18)
                                dgvRow.Cells.Item(19).Value = dictDataGridValue.Item(19)
                                dgvRow.Cells.Item(20).Value = dictDataGridValue.Item(20)
                                dgvRow.Cells.Item(21).Value = dictDataGridValue.Item(21)
                                dgvRow.Cells.Item(22).Value = dictDataGridValue.Item(22)
                                dgvRow.Cells.Item(23).Value = dictDataGridValue.Item(23)
                                dgvRow.Cells.Item(24).Value = dictDataGridValue.Item(24)
                                ' A flag of 2 on a non-empty cell turns it red and wraps it in
                                ' parentheses; any other flag or an empty cell resets it to black.
                                ' For example, flag "2" with cell "Idle" gives a red "(Idle)". A
                                ' non-numeric flag makes CDbl throw, and the Catch then skips the
                                ' remaining highlight checks, while the cell values already
                                ' written stay.
                                If (CDbl(dictDataGridValue.Item(25)) = 2) And (dgvRow.Cells.Item(11).Value.ToString() <> "") Then
                                    dgvRow.Cells.Item(11).Style.ForeColor = Color.Red
                                    dgvRow.Cells.Item(11).Value = "(" & dgvRow.Cells.Item(11).Value & ")"
                                Else
                                    dgvRow.Cells.Item(11).Style.ForeColor = Color.Black
                                End If

                                ' Same rule for column 12, driven by flag key 26.
                                If (CDbl(dictDataGridValue.Item(26)) = 2) And (dgvRow.Cells.Item(12).Value.ToString() <> "") Then
                                    dgvRow.Cells.Item(12).Style.ForeColor = Color.Red
                                    dgvRow.Cells.Item(12).Value = "(" & dgvRow.Cells.Item(12).Value & ")"
                                Else
                                    dgvRow.Cells.Item(12).Style.ForeColor = Color.Black
                                End If

                                ' Same rule for column 13, driven by flag key 27.
                                If (CDbl(dictDataGridValue.Item(27)) = 2) And (dgvRow.Cells.Item(13).Value.ToString() <> "") Then
                                    dgvRow.Cells.Item(13).Style.ForeColor = Color.Red
                                    dgvRow.Cells.Item(13).Value = "(" & dgvRow.Cells.Item(13).Value & ")"
                                Else
                                    dgvRow.Cells.Item(13).Style.ForeColor = Color.Black
                                End If

                                ' Same rule for column 14, driven by flag key 28.
                                If (CDbl(dictDataGridValue.Item(28)) = 2) And (dgvRow.Cells.Item(14).Value.ToString() <> "") Then
                                    dgvRow.Cells.Item(14).Style.ForeColor = Color.Red
                                    dgvRow.Cells.Item(14).Value = "(" & dgvRow.Cells.Item(14).Value & ")"
                                Else
                                    dgvRow.Cells.Item(14).Style.ForeColor = Color.Black
                                End If
                            Catch ex As Exception
                            End Try
                            ' This runs after the inner Try, so layout resumes even when a cell
                            ' write or flag conversion failed.
                            myForm.dgvSipPhone.ResumeLayout()
                            Exit For
                        End If
                    Next

                    ' No row matched the key, so the values are appended as a new row.
                    If boolExistingItem = False Then
                        myForm.dgvSipPhone.SuspendLayout()
                        Try
                            ' All 25 values, including column 4, are passed in column order. A
                            ' failure here is swallowed, and the steps below still run.
                            myForm.dgvSipPhone.Rows.Add(dictDataGridValue.Item(0), dictDataGridValue.Item(1), dictDataGridValue.Item(2), dictDataGridValue.Item(3), dictDataGridValue.Item(4), dictDataGridValue.Item(5), dictDataGridValue.Item(6), dictDataGridValue.Item(7), dictDataGridValue.Item(8), dictDataGridValue.Item(9), dictDataGridValue.Item(10), dictDataGridValue.Item(11), dictDataGridValue.Item(12), dictDataGridValue.Item(13), dictDataGridValue.Item(14), dictDataGridValue.Item(15), dictDataGridValue.Item(16), dictDataGridValue.Item(17), dictDataGridValue.Item(18), dictDataGridValue.Item(19), dictDataGridValue.Item(20), dictDataGridValue.Item(21), dictDataGridValue.Item(22), dictDataGridValue.Item(23), dictDataGridValue.Item(24))
                        Catch ex As Exception

                        End Try

                        ' Each highlight is wrapped in its own Try, so a bad flag for one column
                        ' does not prevent the others from being coloured.
                        Try
                            ' RowCount - 1 addresses the newly added row, which relies on Rows.Add
                            ' putting it last. The flag-2 rule is the same as in the update branch
                            ' above.
                            If (CDbl(dictDataGridValue.Item(25)) = 2) And (myForm.dgvSipPhone.Item(11, myForm.dgvSipPhone.RowCount - 1).Value.ToString() <> "") Then
                                myForm.dgvSipPhone.Item(11, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Red
                                myForm.dgvSipPhone.Item(11, myForm.dgvSipPhone.RowCount - 1).Value = "(" & myForm.dgvSipPhone.Item(11, myForm.dgvSipPhone.RowCount - 1).Value & ")"
                            Else
                                myForm.dgvSipPhone.Item(11, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Black
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' Column 12 with flag key 26, applied to the appended row.
                            If (CDbl(dictDataGridValue.Item(26)) = 2) And (myForm.dgvSipPhone.Item(12, myForm.dgvSipPhone.RowCount - 1).Value.ToString() <> "") Then
                                myForm.dgvSipPhone.Item(12, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Red
                                myForm.dgvSipPhone.Item(12, myForm.dgvSipPhone.RowCount - 1).Value = "(" & myForm.dgvSipPhone.Item(12, myForm.dgvSipPhone.RowCount - 1).Value & ")"
                            Else
                                myForm.dgvSipPhone.Item(12, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Black
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' Column 13 with flag key 27, applied to the appended row.
                            If (CDbl(dictDataGridValue.Item(27)) = 2) And (myForm.dgvSipPhone.Item(13, myForm.dgvSipPhone.RowCount - 1).Value.ToString() <> "") Then
                                myForm.dgvSipPhone.Item(13, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Red
                                myForm.dgvSipPhone.Item(13, myForm.dgvSipPhone.RowCount - 1).Value = "(" & myForm.dgvSipPhone.Item(13, myForm.dgvSipPhone.RowCount - 1).Value & ")"
                            Else
                                myForm.dgvSipPhone.Item(13, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Black
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' Column 14 with flag key 28, applied to the appended row.
                            If (CDbl(dictDataGridValue.Item(28)) = 2) And (myForm.dgvSipPhone.Item(14, myForm.dgvSipPhone.RowCount - 1).Value.ToString() <> "") Then
                                myForm.dgvSipPhone.Item(14, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Red
                                myForm.dgvSipPhone.Item(14, myForm.dgvSipPhone.RowCount - 1).Value = "(" & myForm.dgvSipPhone.Item(14, myForm.dgvSipPhone.RowCount - 1).Value & ")"
                            Else
                                myForm.dgvSipPhone.Item(14, myForm.dgvSipPhone.RowCount - 1).Style.ForeColor = Color.Black
                            End If
                        Catch ex As Exception
                        End Try

                        If myForm.dgvSipPhone.Rows.Count > 0 Then
                            ' Scrolls so the newly appended last row is the first one shown.
                            myForm.dgvSipPhone.FirstDisplayedScrollingRowIndex = myForm.dgvSipPhone.Rows.Count - 1

                            If myForm.dgvSipPhone.Rows.Count >= 1 Then
                                ' Clears the selection the grid may put on the added row, so the
                                ' appended device does not count as selected in the label below.
                                myForm.dgvSipPhone.Rows.Item(myForm.dgvSipPhone.Rows.Count - 1).Selected = False
                            End If

                        End If

                        ' With a selection, the label shows selected over total, for example 2 of
                        ' 10 rows gives "2/10 unit(s)"; otherwise it shows just "10 unit(s)". The
                        ' label is refreshed only when a row is appended, not when an existing row
                        ' is updated.
                        If myForm.dgvSipPhone.SelectedRows.Count > 0 Then
                            myForm.lblScannedDeviceCount.Text = CStr(myForm.dgvSipPhone.SelectedRows.Count) & "/" & CStr(myForm.dgvSipPhone.Rows.Count) & " unit(s)"

                        Else
                            myForm.lblScannedDeviceCount.Text = CStr(myForm.dgvSipPhone.Rows.Count) & " unit(s)"

                        End If

                        myForm.dgvSipPhone.ResumeLayout()
                    End If
                End SyncLock
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Public entry point to enable or disable the firmware upload button. It is safe to call from
    ''' any thread because it forwards itself to the UI thread when needed.
    ''' </summary>
    Public Sub DoEnableUploadButtonGui(ByVal bEnabled As Boolean)
        If myForm.cmdLoadFirmware.InvokeRequired Then
            myForm.Invoke(New m_delEnableUploadButtonGUI(AddressOf DoEnableUploadButtonGui), New Object() {bEnabled})
        Else
            myForm.cmdLoadFirmware.Enabled = bEnabled
        End If
    End Sub

    ''' <summary>
    ''' Shows the refresh button again and sets its caption to "Discover". InvokeRequired is tested
    ''' on the grid, which belongs to the same form and UI thread as the button.
    ''' </summary>
    Private Sub DoEnableRefreshGUI()
        If myForm.dgvSipPhone.InvokeRequired Then
            myForm.Invoke(New m_delEnableRefreshGUI(AddressOf DoEnableRefreshGUI))
        Else
            myForm.cmdRefreshSipStatusGrid.Visible = True
            myForm.cmdRefreshSipStatusGrid.Text = "Discover"
        End If
    End Sub

    ''' <summary>
    ''' Each control is checked separately. When this is called from a worker thread, every block
    ''' re-invokes the whole method, so the full body runs on the UI thread once per block. The end
    ''' state is the same because every assignment sets a fixed value.
    ''' </summary>
    Private Sub DoEnableStartScheduleScanButton()
        If myForm.chkScanMasterConfigFileNeed.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' From here down, the schedule-scan option checkboxes, scan buttons, time-slot inputs
            ' and report-format inputs are all re-enabled for editing.
            myForm.chkScanMasterConfigFileNeed.Enabled = True
        End If

        If myForm.chkMonitorHsDetection.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.chkMonitorHsDetection.Enabled = True
        End If

        If myForm.cmdManualScanNow.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.cmdManualScanNow.Enabled = True
        End If

        If myForm.cmdScheduleSet.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.cmdScheduleSet.Enabled = True
        End If

        If myForm.chkEnableEmailAlert.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.chkEnableEmailAlert.Enabled = True
        End If

        If myForm.txtTimeSlot.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' Both Enabled and ReadOnly are set, so the time-slot box becomes editable again and
            ' not just enabled.
            myForm.txtTimeSlot.Enabled = True
            myForm.txtTimeSlot.ReadOnly = False
        End If

        If myForm.cboTimeRangeUnit.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.cboTimeRangeUnit.Enabled = True
        End If

        If myForm.lblTimeSlotRange.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.lblTimeSlotRange.Enabled = True
        End If

        If myForm.lblTimeSlot.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.lblTimeSlot.Enabled = True
        End If

        If myForm.lblTextReportContentFormat.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.lblTextReportContentFormat.Enabled = True
        End If

        If myForm.cboTextReportContentFormat.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.cboTextReportContentFormat.Enabled = True
        End If

        If myForm.lblScheduleScanStartTime.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.lblScheduleScanStartTime.Enabled = True
        End If

        If myForm.lblStartTimeSample.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            myForm.lblStartTimeSample.Enabled = True
        End If

        If myForm.txtScheduleScanStartTime.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' The start-time box is likewise made enabled and writable.
            myForm.txtScheduleScanStartTime.Enabled = True
            myForm.txtScheduleScanStartTime.ReadOnly = False
        End If

        If myForm.cmdScheduleSet.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' The Set button is made visible and moved to the shared "show" coordinates, which
            ' puts the start control where the stop control sits while a scan is running.
            myForm.cmdScheduleSet.Visible = True
            myForm.cmdScheduleSet.Location = New Point(g_iStartAndStopScheduleScanShowButtonXPos, g_iStartAndStopScheduleScanShowButtonYPos)
        End If

        If myForm.cmdScheduleStop.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' The Stop button is hidden and parked at the "hide" coordinates, the reverse of the
            ' Set button's move above.
            myForm.cmdScheduleStop.Visible = False
            myForm.cmdScheduleStop.Location = New Point(g_iStartAndStopScheduleScanHideButtonXPos, g_iStartAndStopScheduleScanHideButtonYPos)
        End If

        If myForm.lblProgressShow.InvokeRequired Then
            myForm.Invoke(New m_delEnableStartScheduleScanButton(AddressOf DoEnableStartScheduleScanButton))
        Else
            ' Hides the progress label, so no scan progress is shown once the schedule controls
            ' are back.
            myForm.lblProgressShow.Visible = False
        End If

    End Sub
#End Region
End Class
