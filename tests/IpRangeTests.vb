''' <summary>The IP range table on the Admin Config tab and its IPRange_ lines in SHPTool.txt.</summary>
Public Class IpRangeTests
    Private Shared Function IpLines() As String()
        Return File.ReadAllLines(g_szShpToolFilePath).Where(Function(l) l.StartsWith("IPRange_")).ToArray()
    End Function

    <Fact>
    Public Sub AddedAddressAndRangeAreSavedThenRemoved()
        Dim oForm As frmMain = AppFixture.Form
        Dim iRows As Integer = AppFixture.OnUi(Function() oForm.dgvShowIpRange.Rows.Count)
        Dim aszBefore As String() = IpLines()
        AppFixture.OnUi(Sub()
                            oForm.txtAddSingleIp.Text = " 10.1.1.5 "
                            oForm.cmdAddSingleIp.PerformClick()
                            ' Given backwards, the range is stored from low to high.
                            oForm.txtAddStartIp.Text = "10.1.2.20"
                            oForm.txtAddEndIp.Text = "10.1.2.1"
                            oForm.cmdAddRangeIp.PerformClick()
                            ' Given in order, it is stored without the spaces too.
                            oForm.txtAddStartIp.Text = " 10.1.4.1 "
                            oForm.txtAddEndIp.Text = "10.1.4.9 "
                            oForm.cmdAddRangeIp.PerformClick()
                        End Sub)
        Assert.Equal({"IPRange_" & iRows & "=10.1.1.5,0", "IPRange_" & iRows + 1 & "=10.1.2.1-10.1.2.20,0", "IPRange_" & iRows + 2 & "=10.1.4.1-10.1.4.9,0"}, IpLines().Skip(iRows))

        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            ' As a user does: the grid takes focus, and its selection enables Remove.
                            oForm.tabProvisioningControl.SelectedTab = oForm.tabAdminConfig
                            oForm.dgvShowIpRange.Focus()
                            oForm.dgvShowIpRange.CurrentCell = oForm.dgvShowIpRange(0, iRows)
                            oForm.dgvShowIpRange.ClearSelection()
                            oForm.dgvShowIpRange.Rows(iRows).Selected = True
                            oForm.dgvShowIpRange.Rows(iRows + 1).Selected = True
                            oForm.dgvShowIpRange.Rows(iRows + 2).Selected = True
                            oForm.cmdClearIpRange.PerformClick()
                        End Sub)
        Assert.Equal("Remove selected IP(s)?", AppFixture.Said())
        ' The monitor-grid selection flag after the comma is rewritten from the grid, so only the ranges are compared.
        Assert.Equal(aszBefore.Select(Function(l) l.Split(","c)(0)), IpLines().Select(Function(l) l.Split(","c)(0)))
        Assert.Equal({iRows, iRows}, AppFixture.OnUi(Function() {oForm.dgvShowIpRange.Rows.Count, oForm.dgvMonitorIpRange.Rows.Count}))
        Assert.Equal("[IP-Range]", File.ReadAllLines(g_szShpToolFilePath)(File.ReadAllLines(g_szShpToolFilePath).Length - 1 - iRows))
    End Sub

    <Fact>
    Public Sub MalformedAddressesAreRefused()
        Dim oForm As frmMain = AppFixture.Form
        Dim aszBad As String() = {"10.1.1", "0.1.1.5", "10.1.1.0", "10.1.1.256", "10.1..5", "10.1.1.x", "10.1.1.-5"}
        Dim szBefore As String = File.ReadAllText(g_szShpToolFilePath)
        Dim iRows As Integer = AppFixture.OnUi(Function() oForm.dgvShowIpRange.Rows.Count)
        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            For Each szIp As String In aszBad
                                oForm.txtAddSingleIp.Text = szIp
                                oForm.cmdAddSingleIp.PerformClick()
                            Next
                            oForm.txtAddStartIp.Text = "10.1.3.1"
                            oForm.txtAddEndIp.Text = "10.1.3.300"
                            oForm.cmdAddRangeIp.PerformClick()
                        End Sub)
        Dim aszSaid As String() = AppFixture.Said().Split(CChar(vbLf))
        Assert.Equal(Enumerable.Repeat("Please enter a valid IP address.", aszBad.Length).Concat({"Please enter a valid end IP address."}), aszSaid)
        Assert.Equal(iRows, AppFixture.OnUi(Function() oForm.dgvShowIpRange.Rows.Count))
        Assert.Equal(szBefore, File.ReadAllText(g_szShpToolFilePath))
        ' An octet too long for an Integer is refused the same way.
        AppFixture.OnUi(Sub()
                            oForm.txtAddSingleIp.Text = "10.1.1.99999999999"
                            oForm.cmdAddSingleIp.PerformClick()
                        End Sub)
        Assert.Equal("Please enter a valid IP address.", AppFixture.Said())
    End Sub
End Class
