Imports System.ComponentModel

''' <summary>J3: device list housekeeping on the main window.</summary>
Public Class DeviceListTests
    ''' <summary>A row as discovery lists a device: 25 text cells, the IP in column 4.</summary>
    Private Shared Sub AddDevice(szRoom As String, szIp As String)
        Dim aoCells As Object() = Enumerable.Repeat(CObj(""), 25).ToArray()
        aoCells(0) = szRoom
        aoCells(4) = szIp
        AppFixture.Form.dgvSipPhone.Rows.Add(aoCells)
        g_dictSipPhone(szIp) = Nothing
    End Sub

    Private Shared Function Column(iColumn As Integer) As String()
        Return AppFixture.OnUi(Function() AppFixture.Form.dgvSipPhone.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(iColumn).Value)).ToArray())
    End Function

    ''' <summary>Runs Search, typing the keyword into its input box.</summary>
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
    Public Sub DevicesAreSortedByIpSearchedRemovedAndCleared()
        Dim oForm As frmMain = AppFixture.Form
        AppFixture.OnUi(Sub()
                            AddDevice("Room 7", "10.0.0.10")
                            AddDevice("Lobby", "10.0.0.9")
                            AddDevice("room 8", "9.0.0.1")
                            AddDevice("Bar", "10.0.0.100")
                            oForm.dgvSipPhone.Sort(oForm.colSipIP, ListSortDirection.Ascending)
                        End Sub)
        Assert.Equal({"9.0.0.1", "10.0.0.9", "10.0.0.10", "10.0.0.100"}, Column(4))

        Search("ROOM")
        Assert.Equal({"room 8", "Room 7", "Lobby", "Bar"}, Column(0))
        Assert.Equal(2, AppFixture.OnUi(Function() oForm.dgvSipPhone.SelectedRows.Count))

        AppFixture.Said()
        AppFixture.OnUi(AppFixture.Handler(oForm, "cmdRemoveSelected_Click"))
        Assert.Equal("Remove selected device(s)?", AppFixture.Said())
        Assert.Equal({"Lobby", "Bar"}, Column(0))
        Assert.Equal({"10.0.0.9", "10.0.0.100"}, g_dictSipPhone.Keys)

        AppFixture.OnUi(AppFixture.Handler(oForm, "cmdClearDeviceList_Click"))
        Assert.Equal("Clear device list?", AppFixture.Said())
        Assert.Empty(Column(0))
        Assert.Empty(g_dictSipPhone)
    End Sub

    <Fact>
    Public Sub SearchAndRemoveChangeNothingWhenNotConfirmed()
        Dim oForm As frmMain = AppFixture.Form
        Try
            AppFixture.OnUi(Sub()
                                AddDevice("Lobby", "10.0.1.1")
                                AddDevice("Room 1", "10.0.1.2")
                            End Sub)
            ' No match, and Cancel, leave the order as it was.
            Search("kitchen")
            Search("")
            Assert.Equal({"Lobby", "Room 1"}, Column(0))
            ' Hidden columns are not searched.
            AppFixture.OnUi(Sub() oForm.colSipRoomNum.Visible = False)
            Search("room")
            AppFixture.OnUi(Sub() oForm.colSipRoomNum.Visible = True)
            Assert.Equal({"Lobby", "Room 1"}, Column(0))
            AppFixture.Answer = "No"
            AppFixture.OnUi(Sub() oForm.dgvSipPhone.SelectAll())
            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdRemoveSelected_Click"))
            AppFixture.OnUi(AppFixture.Handler(oForm, "cmdClearDeviceList_Click"))
            Assert.Equal({"Lobby", "Room 1"}, Column(0))
        Finally
            AppFixture.Answer = "Yes"
            AppFixture.OnUi(Sub()
                                oForm.dgvSipPhone.Rows.Clear()
                                g_dictSipPhone.Clear()
                            End Sub)
        End Try
    End Sub
End Class
