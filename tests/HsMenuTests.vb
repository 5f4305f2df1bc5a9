''' <summary>Configure HS menu (frmConfigHsMenu with frmHsMenuInputBox).</summary>
Public Class HsMenuTests
    Private Shared Function Template() As String
        Dim szPath As String = Xlsx.Temp("hsmenu.txt")
        File.WriteAllLines(szPath, {"# handset menu template", "hs_menu_ver = 2", "hs_menu_desc = ""Guest""", "hs_menu1 = ""Calls, Call log""",
                                    "hs_menu1_1 = ""Missed""", "hs_menu1_2 = ""Dialled""", "hs_menu2 = ""Contacts"""})
        Return szPath
    End Function

    ''' <summary>Opens the dialog as the main window's button does.</summary>
    Private Shared Function Open(ByRef oOpen As IAsyncResult) As frmConfigHsMenu
        oOpen = AppFixture.Begin(AppFixture.Handler(AppFixture.Form, "cmdConfigHsMenu_Click"))
        Return AppFixture.Dialog(Of frmConfigHsMenu)()
    End Function

    ''' <summary>Loads the template on the New Menu tab and ticks the leaf with the given text.</summary>
    Private Shared Sub LoadAndTick(oDialog As frmConfigHsMenu, szTemplate As String, szLeaf As String)
        AppFixture.OnUi(Sub()
                            oDialog.tcLoadHsMenu.SelectedTab = oDialog.tpNewMenu
                            oDialog.txtLoadHsMenuFilePath.Text = szTemplate
                            oDialog.cmdLoadTreeView.PerformClick()
                            Dim oTree As TreeView = oDialog.Controls.OfType(Of TreeView)().First()
                            oTree.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)().Concat({n})).First(Function(n) n.Text = szLeaf).Checked = True
                        End Sub)
    End Sub

    ''' <summary>Clicks Save and types the name into the name box; returns the messages shown.</summary>
    Private Shared Function Save(oDialog As frmConfigHsMenu, szName As String) As String
        AppFixture.Said()
        Dim oSave As IAsyncResult = AppFixture.Begin(Sub() oDialog.cmdSaveHsMenu.PerformClick())
        Dim oName As frmHsMenuInputBox = AppFixture.Dialog(Of frmHsMenuInputBox)()
        AppFixture.OnUi(Sub()
                            oName.txtHsMenuConfigName.Text = szName
                            oName.cmdOk.PerformClick()
                        End Sub)
        If Trim(szName) = "" Then AppFixture.OnUi(Sub() oName.cmdCancel.PerformClick())
        AppFixture.Finish(oSave)
        Return AppFixture.Said()
    End Function

    <Fact>
    Public Sub SavedVariantIsAppliedToThePushFile()
        Dim oOpen As IAsyncResult = Nothing
        Dim oDialog As frmConfigHsMenu = Open(oOpen)
        ' Ticking a second-level entry ticks its parent too.
        LoadAndTick(oDialog, Template(), "Dialled")
        Assert.Equal("", Save(oDialog, "Guest rooms"))
        Assert.Contains("Guest rooms", AppFixture.OnUi(Function() oDialog.lstReloadHsMenuList.Items.Cast(Of String)().ToArray()))
        AppFixture.OnUi(Sub() oDialog.cmdHsMenuApply.PerformClick())
        AppFixture.Finish(oOpen)

        Dim aszPush As String() = File.ReadAllLines(g_szHsCustomMenuForPushConfigFilePath)
        Assert.Equal({"hs_menu1=Calls", "hs_menu1_2=Dialled"}, aszPush.SkipWhile(Function(l) l <> "[ITEM_CHECKED_START]").Skip(1).TakeWhile(Function(l) l <> "[ITEM_CHECKED_END]"))
        Assert.Equal({"hs_settings.menu_mask.handset_version=2", "hs_settings.menu_mask.level1=1", "hs_settings.menu_mask.level2=2", "hs_settings.menu_mask.level3="},
                     aszPush.Where(Function(l) l.StartsWith("hs_settings.menu_mask.")))
        Dim szVariant As String = File.ReadAllLines(g_szHsMenuLinkupTableFilePath).First(Function(l) l.StartsWith("Guest rooms" & vbTab)).Split(CChar(vbTab))(1)
        Assert.Equal(File.ReadAllText(Path.Combine(g_szDataPath, "HsCustom", szVariant)), File.ReadAllText(g_szHsCustomMenuForPushConfigFilePath))
    End Sub

    <Fact>
    Public Sub BadTemplatesEmptyOrRepeatedNamesAndUnsavedMenusAreRefused()
        Dim oOpen As IAsyncResult = Nothing
        Dim oDialog As frmConfigHsMenu = Open(oOpen)
        ' Opening the dialog removes the file the last Apply wrote.
        Assert.False(File.Exists(g_szHsCustomMenuForPushConfigFilePath))
        Dim szBad As String = Xlsx.Temp("hsmenu-bad.txt")
        File.WriteAllLines(szBad, {"hs_menu_ver= 2", "hs_menu1 = ""Calls"""})
        AppFixture.Said()
        AppFixture.OnUi(Sub()
                            oDialog.tcLoadHsMenu.SelectedTab = oDialog.tpNewMenu
                            oDialog.txtLoadHsMenuFilePath.Text = szBad
                            oDialog.cmdLoadTreeView.PerformClick()
                            oDialog.txtLoadHsMenuFilePath.Text = szBad & ".none"
                            oDialog.cmdLoadTreeView.PerformClick()
                        End Sub)
        Assert.Equal("The HS menu file is not valid." & vbLf & "The file does not exist.", AppFixture.Said())

        AppFixture.OnUi(Sub()
                            oDialog.txtLoadHsMenuFilePath.Text = Template()
                            oDialog.cmdLoadTreeView.PerformClick()
                            oDialog.cmdSaveHsMenu.PerformClick()
                            oDialog.tcLoadHsMenu.SelectedTab = oDialog.tpExistingMenu
                        End Sub)
        Assert.Equal("Please select menu items." & vbLf & "Please save the HS menu.", AppFixture.Said())
        Assert.Equal("tpNewMenu", AppFixture.OnUi(Function() oDialog.tcLoadHsMenu.SelectedTab.Name))

        LoadAndTick(oDialog, Template(), "Contacts")
        Assert.Equal("Invalid HS menu name.", Save(oDialog, " "))
        Assert.Equal("", Save(oDialog, "Twice"))
        LoadAndTick(oDialog, Template(), "Contacts")
        Assert.Equal("The HS menu name is duplicated. Please re-enter the name.", Save(oDialog, "Twice"))
        Assert.Equal(1, File.ReadAllLines(g_szHsMenuLinkupTableFilePath).Count(Function(l) l.StartsWith("Twice" & vbTab)))

        ' A saved menu with top-level entries only reloads with every one of them.
        Dim szFlat As String = Xlsx.Temp("hsmenu-flat.txt")
        File.WriteAllLines(szFlat, {"hs_menu_ver = 2", "hs_menu1 = ""Calls""", "hs_menu2 = ""Contacts"""})
        LoadAndTick(oDialog, szFlat, "Contacts")
        Dim szFlatName As String = "Flat " & Now.Ticks
        Assert.Equal("", Save(oDialog, szFlatName))
        AppFixture.OnUi(Sub()
                            oDialog.tcLoadHsMenu.SelectedTab = oDialog.tpExistingMenu
                            oDialog.lstReloadHsMenuList.SelectedItem = szFlatName
                        End Sub)
        Assert.Equal({"Calls", "Contacts"}, AppFixture.OnUi(Function() oDialog.Controls.OfType(Of TreeView)().First().Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()))
        LoadAndTick(oDialog, Template(), "Contacts")

        ' Leaving with an unsaved menu asks first.
        AppFixture.Answer = "No"
        AppFixture.OnUi(Sub() oDialog.cmdCancel.PerformClick())
        Assert.Contains("The HS menu does not saved.", AppFixture.Said())
        Assert.True(AppFixture.OnUi(Function() oDialog.Visible))
        AppFixture.Answer = "Yes"
        AppFixture.OnUi(Sub() oDialog.cmdCancel.PerformClick())
        AppFixture.Finish(oOpen)
        Assert.False(File.Exists(g_szHsCustomMenuForPushConfigFilePath))
    End Sub
End Class
