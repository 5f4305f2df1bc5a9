''' <summary>Device list housekeeping on the main window. Rows other tests left are kept.</summary>
Public Class DeviceListTests
    ''' <summary>A row as discovery lists a device: 25 text cells, the IP in column 4.</summary>
    Private Shared Sub AddDevice(szRoom As String, szIp As String)
        Dim aoCells As Object() = Enumerable.Repeat(CObj(""), 25).ToArray()
        aoCells(0) = szRoom
        aoCells(4) = szIp
        AppFixture.Form.dgvSipPhone.Rows.Add(aoCells)
        g_dictSipPhone(szIp) = Nothing
    End Sub

    ''' <summary>Room cells of the rows whose IP starts with 10.77. (this class's devices).</summary>
    Private Shared Function Rooms() As String()
        Return AppFixture.OnUi(Function() AppFixture.Form.dgvSipPhone.Rows.Cast(Of DataGridViewRow)().
                                   Where(Function(r) CStr(r.Cells(4).Value).StartsWith("10.77.")).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
    End Function

    ''' <summary>Runs Search, typing the keyword into its input box (empty: Cancel).</summary>
    Private Shared Sub Search(szKeyword As String)
        Dim oForm As frmMain = AppFixture.Form
        Dim oOpen As IAsyncResult = AppFixture.Begin(Sub() oForm.cmdSearch.PerformClick())
        Dim oBox As Form = AppFixture.Dialog(Of Form)()
        AppFixture.OnUi(Sub()
                            oBox.Controls.OfType(Of TextBox)().First().Text = szKeyword
                            oBox.DialogResult = If(szKeyword = "", DialogResult.Cancel, DialogResult.OK)
                        End Sub)
        AppFixture.Finish(oOpen)
    End Sub

    <Fact>
    Public Sub SearchedDevicesMoveUpThenAreRemovedThenTheListIsCleared()
        Dim oForm As frmMain = AppFixture.Form
        Dim aaoKept As Object()() = AppFixture.OnUi(Function() oForm.dgvSipPhone.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value).ToArray()).ToArray())
        Dim oKept As New Dictionary(Of String, Object)(g_dictSipPhone)
        Try
            AppFixture.OnUi(Sub()
                                AddDevice("Lobby", "10.77.0.1")
                                AddDevice("Suite 7", "10.77.0.2")
                                AddDevice("Bar", "10.77.0.3")
                                AddDevice("suite 9", "10.77.0.4")
                            End Sub)
            Search("SUITE")
            ' The matches come first, in their old order, and are selected.
            Assert.Equal({"Suite 7", "suite 9"}, AppFixture.OnUi(Function() {oForm.dgvSipPhone(0, 0).Value, oForm.dgvSipPhone(0, 1).Value}))
            Assert.Equal({"Suite 7", "suite 9", "Lobby", "Bar"}, Rooms())
            Assert.Equal(2, AppFixture.OnUi(Function() oForm.dgvSipPhone.SelectedRows.Count))

            ' Remove and Clear are enabled by a discovery and by selecting in the focused grid,
            ' neither of which happened here, so their handlers are run.
            AppFixture.Said()
            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdRemoveSelected_Click"))
            Assert.Equal("Remove selected device(s)?", AppFixture.Said())
            Assert.Equal({"Lobby", "Bar"}, Rooms())
            Assert.False(g_dictSipPhone.ContainsKey("10.77.0.2") OrElse g_dictSipPhone.ContainsKey("10.77.0.4"))

            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdClearDeviceList_Click"))
            Assert.Equal("Clear device list?", AppFixture.Said())
            Assert.Equal(0, AppFixture.OnUi(Function() oForm.dgvSipPhone.Rows.Count))
            Assert.Empty(g_dictSipPhone)
        Finally
            AppFixture.OnUi(Sub()
                                oForm.dgvSipPhone.Rows.Clear()
                                For Each aoCells As Object() In aaoKept
                                    oForm.dgvSipPhone.Rows.Add(aoCells)
                                Next
                            End Sub)
            g_dictSipPhone.Clear()
            For Each oEntry In oKept
                g_dictSipPhone.Add(oEntry.Key, oEntry.Value)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NothingMovesOrGoesUnlessMatchedAndConfirmed()
        Dim oForm As frmMain = AppFixture.Form
        Try
            AppFixture.OnUi(Sub()
                                AddDevice("Lobby", "10.77.1.1")
                                AddDevice("Suite 1", "10.77.1.2")
                            End Sub)
            Dim iRows As Integer = AppFixture.OnUi(Function() oForm.dgvSipPhone.Rows.Count)
            ' No match, Cancel, and a match only in a hidden column leave the order as it was.
            Search("kitchen")
            Search("")
            AppFixture.OnUi(Sub() oForm.colSipRoomNum.Visible = False)
            Search("suite")
            AppFixture.OnUi(Sub() oForm.colSipRoomNum.Visible = True)
            Assert.Equal({"Lobby", "Suite 1"}, Rooms())
            Assert.Equal("10.77.1.2", AppFixture.OnUi(Function() oForm.dgvSipPhone(4, iRows - 1).Value))
            ' Answering No keeps the devices.
            AppFixture.Answer = "No"
            AppFixture.OnUi(Sub() oForm.dgvSipPhone.SelectAll())
            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdRemoveSelected_Click"))
            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdClearDeviceList_Click"))
            Assert.Equal(iRows, AppFixture.OnUi(Function() oForm.dgvSipPhone.Rows.Count))
        Finally
            AppFixture.Answer = "Yes"
            AppFixture.OnUi(Sub()
                                oForm.dgvSipPhone.ClearSelection()
                                For Each oRow As DataGridViewRow In oForm.dgvSipPhone.Rows.Cast(Of DataGridViewRow)().Where(Function(r) CStr(r.Cells(4).Value).StartsWith("10.77.")).ToArray()
                                    oForm.dgvSipPhone.Rows.Remove(oRow)
                                    g_dictSipPhone.Remove(CStr(oRow.Cells(4).Value))
                                Next
                            End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' The IP column sorts by address through SortCompare. Mono's grid never raises that event
    ''' (its Sort compares the text), so the handler is called as the grid would call it.
    ''' </summary>
    <Fact>
    Public Sub IpColumnSortsByAddress()
        Dim oForm As frmMain = AppFixture.Form
        Dim oCompare As Comparison(Of String) =
            Function(sz1, sz2)
                Dim e As New DataGridViewSortCompareEventArgs(oForm.colSipIP, sz1, sz2, 0, 1)
                AppFixture.OnUi(AppFixture.Handler(oForm, "dgvSipPhone_SortCompare", e))
                Return If(e.Handled, e.SortResult, String.CompareOrdinal(sz1, sz2))
            End Function
        Dim aszIps As String() = {"10.0.0.100", "9.0.0.1", "", "10.0.0.9", "10.0.0.10", "192.168.1.1"}
        Array.Sort(aszIps, oCompare)
        Assert.Equal({"", "9.0.0.1", "10.0.0.9", "10.0.0.10", "10.0.0.100", "192.168.1.1"}, aszIps)
        ' Other columns keep the grid's own comparison.
        Dim eRoom As New DataGridViewSortCompareEventArgs(oForm.colSipRoomNum, "10.0.0.9", "10.0.0.10", 0, 1)
        AppFixture.OnUi(AppFixture.Handler(oForm, "dgvSipPhone_SortCompare", eRoom))
        Assert.False(eRoom.Handled)
    End Sub
End Class
