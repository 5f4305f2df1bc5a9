Imports System.Security.Cryptography

''' <summary>Tools > Handset Config File Generator: Generate writes config.raw and packs it to config.zip.</summary>
Public Class HsConfigGeneratorTests
    Private Shared ReadOnly Property Folder As String
        Get
            Return Path.Combine(g_szDataPath, "HsConfig")
        End Get
    End Property

    ''' <summary>Opens the form as frmMain's (hidden) menu item does, starts it afresh with its New item, runs the steps, closes it.</summary>
    Private Shared Sub WithForm(oSteps As Action(Of frmHsConfigFileGenerate))
        Dim oOpen As IAsyncResult = AppFixture.Begin(AppFixture.Handler(AppFixture.Form, "HandsetConfigFileGeneratorToolStripMenuItem_Click"))
        Dim oForm As frmHsConfigFileGenerate = AppFixture.Dialog(Of frmHsConfigFileGenerate)()
        Try
            AppFixture.OnUi(AppFixture.Handler(oForm, "NewToolStripMenuItem_Click"))
            AppFixture.Said()
            oSteps(oForm)
        Finally
            AppFixture.OnUi(Sub() oForm.Close())
            AppFixture.Finish(oOpen)
        End Try
    End Sub

    ''' <summary>Adds a menu under the root as Add then Save do; returns the messages shown.</summary>
    Private Shared Function AddMenu(oForm As frmHsConfigFileGenerate, szName As String, szType As String, Optional szDial As String = "") As String
        AppFixture.OnUi(Sub()
                            oForm.TreeViewControl.SelectedNode = oForm.TreeViewControl.Nodes(0)
                            AppFixture.Handler(oForm, "cmdHsAddSubMenu_Click")()
                            oForm.txtHsMenuName.Text = szName
                            oForm.cboHsMenuType.SelectedItem = szType
                            oForm.txtHsDialNumber.Text = szDial
                            AppFixture.Handler(oForm, "cmdSaveMenu_Click")()
                        End Sub)
        Return AppFixture.Said()
    End Function

    <Fact>
    Public Sub GenerateWritesAConsistentRawFileAndPacksIt()
        For Each szFile As String In {"config.raw", "config.zip"}
            File.Delete(Path.Combine(Folder, szFile))
        Next
        WithForm(Sub(oForm)
                     Assert.Equal("", AddMenu(oForm, "Front desk", "MENU_TYPE_DIAL", "9"))
                     Assert.Equal("", AddMenu(oForm, "Dining", "MENU_TYPE_RESTAURANTS"))
                     AppFixture.OnUi(Sub()
                                         oForm.txtHsInfoHotelName.Text = "Harbour"
                                         oForm.txtInfoVersion.Text = "1.2"
                                         oForm.chkSettingsFeaturesHomeButton.Checked = True
                                         AppFixture.Handler(oForm, "cmdHsMenuGenerate_Click")()
                                     End Sub)
                     Assert.Contains("Operation Finished.", AppFixture.WaitForMessage("Operation", 30))
                 End Sub)

        ' config.raw: 16-byte MD5, then a length that counts itself and the body; the MD5 covers both.
        Dim abRaw As Byte() = File.ReadAllBytes(Path.Combine(Folder, "config.raw"))
        Dim iLength As Integer = CInt(BitConverter.ToUInt32(abRaw, 16))
        Assert.Equal(abRaw.Length - 16, iLength)
        Using oMd5 As MD5 = MD5.Create()
            Assert.Equal(abRaw.Take(16).ToArray(), oMd5.ComputeHash(abRaw, 16, iLength))
        End Using
        Assert.Equal("Harbour 1.2", System.Text.Encoding.UTF8.GetString(abRaw, 20, 32).TrimEnd(ChrW(0)))
        ' The menu header follows the settings: text 32+4, modes 3+1, language mask 2, feature masks 2+4,
        ' colours 7*4 and 72 as 4, six IDs 2 each, 56 zeros. Three menus (root and two children) of 84 bytes.
        Dim iMenus As Integer = 20 + 36 + 4 + 2 + 6 + 32 + 12 + 56
        Assert.Equal(3 * 84 + 8, CInt(BitConverter.ToUInt32(abRaw, iMenus)))
        Assert.Equal(3, CInt(BitConverter.ToUInt16(abRaw, iMenus + 4)))

        ' config.zip is lzma_alone's packing of exactly those bytes, whole by the time the message shows.
        Dim szZip As String = Path.Combine(Folder, "config.zip"), szBack As String = Path.Combine(Path.GetTempPath(), "hscfg-back.raw")
        File.Delete(szBack)
        Using oUnpack As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("lzma_alone", "d """ & szZip & """ """ & szBack & """") With {.UseShellExecute = False})
            Assert.True(oUnpack.WaitForExit(30000))
        End Using
        Assert.Equal(abRaw, File.ReadAllBytes(szBack))
    End Sub

    <Fact>
    Public Sub EmptyMenuNameOverlongHotelNameAndRootRemovalAreRefused()
        File.Delete(Path.Combine(Folder, "config.raw"))
        WithForm(Sub(oForm)
                     ' "name version" must fit the 32-byte field: 30 + 1 + 3 bytes does not.
                     AppFixture.OnUi(Sub()
                                         oForm.txtHsInfoHotelName.Text = New String("H"c, 30)
                                         oForm.txtInfoVersion.Text = "1.2"
                                         AppFixture.Handler(oForm, "cmdHsMenuGenerate_Click")()
                                     End Sub)
                     Assert.StartsWith("Error: [WriteFileFail] Generate config file fail.", AppFixture.Said())
                     Assert.False(File.Exists(Path.Combine(Folder, "config.raw")))
                     Assert.True(AppFixture.OnUi(Function() oForm.cmdHsMenuGenerate.Enabled))

                     Assert.Equal("Please enter the menu name.", AddMenu(oForm, "", "MENU_TYPE_SUBMENU"))
                     Assert.Equal(0, AppFixture.OnUi(Function() oForm.TreeViewControl.Nodes(0).Nodes.Count))

                     ' The root menu stays.
                     AppFixture.OnUi(Sub()
                                         oForm.TreeViewControl.SelectedNode = oForm.TreeViewControl.Nodes(0)
                                         AppFixture.Handler(oForm, "cmdHsRemoveSubMenu_Click")()
                                     End Sub)
                     Assert.Equal("The root menu can't be removed.", AppFixture.Said())
                     Assert.Equal(1, AppFixture.OnUi(Function() oForm.TreeViewControl.Nodes.Count))
                 End Sub)
    End Sub
End Class
