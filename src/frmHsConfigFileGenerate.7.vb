' Edits a tree of handset menus and writes it out as config files. cmdSaveMenu_Click checks a new
' menu's fields, adds it as a child of the selected tree node with a unique tag, and records it in
' two dictionaries: tree tag to menu name, and menu name to menu info. Clicking a node looks up
' its text in the menu-info dictionary and shows the menu's fields, turning custom pool IDs back
' into pool names. Generate first renumbers menus, images and texts, then builds key=value lines
' with GetHsConfigFileContent, writes config.txt and config.raw, and packs config.zip. Both
' dictionaries must agree, because showing and generating a menu go from tag to name to info.
Imports System.Math
Imports SpreadsheetLight

Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    ' Menu Editor Function Part, this object record menu

    ' The Text and Image Pool

    Private Sub cmdSaveMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveMenu.Click

        ' MenuNameInfo is filled in field by field and is stored in m_dictHsMenuNameToMenuInfo
        ' only near the end, after the tree node and tag exist.
        Dim MenuNameInfo As New stHsMenuInfoStruct()
        Dim NodeTagName As String
        Dim NewTreeNode As New TreeNode()

        Dim idx As Integer
        Dim tmp As Integer = 0

        ' Each check shows a message and leaves before the tree or any dictionary is touched, so a
        ' rejected entry adds no node.
        If txtHsMenuName.Text = "" Then
            MsgBox("Please enter the menu name.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If


        ' The name is written after an = in config.txt lines such as menu_1.MenuName= and in the
        ' tree block's tag=name lines, so an = inside it would blur where the key ends.
        If (txtHsMenuName.Text.IndexOf("=") > -1) Then
            MsgBox("The menu name cannot contain the equal symbol: =", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_DIAL.ToString()) Then
            ' Only dial menus need a number. IsNumeric is a loose check that also passes text such
            ' as "1.5".
            If (Not (IsNumeric(txtHsDialNumber.Text))) Then
                MsgBox("The dial number is not valid.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        End If


        ' Add the menu to the tree
        For Each name As String In m_dictTreeTagToMenuName.Values
            ' The check ignores case, so "Info" and "INFO" clash. Names must be unique because
            ' they key m_dictHsMenuNameToMenuInfo and node clicks look menus up by node text.
            If (name.ToLower() = txtHsMenuName.Text.ToLower()) Then
                MsgBox("The menu name ( " & txtHsMenuName.Text & " ) is used.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
                Exit Sub
            End If
        Next

        NewTreeNode.Text = txtHsMenuName.Text
        TreeViewControl.SelectedNode.Nodes.Add(NewTreeNode)
        ' The node is added before the tag is built, so Nodes.Count already counts it: a parent
        ' tagged "1_2" with two children gets "1_2_3" for its third.
        NodeTagName = CStr(TreeViewControl.SelectedNode.Tag) + "_" + CStr(TreeViewControl.SelectedNode.Nodes.Count)

        ' When children are removed, the count can fall back to a tag that is still in use. The
        ' loop strips the parent prefix, adds one to the suffix and retries, e.g. "1_2_3" taken
        ' gives "1_2_4".
        If (m_dictTreeTagToMenuName.ContainsKey(NodeTagName) = True) Then
            For idx = 0 To 1000000
                tmp = CInt((NodeTagName).Replace(CStr(TreeViewControl.SelectedNode.Tag) + "_", ""))
                tmp = tmp + 1
                NodeTagName = CStr(TreeViewControl.SelectedNode.Tag) + "_" + tmp.ToString()
                If (m_dictTreeTagToMenuName.ContainsKey(NodeTagName) = False) Then
                    Exit For
                End If
            Next
        End If
        ' The new node was added last, so index Count - 1 is that node.
        TreeViewControl.SelectedNode.Nodes(TreeViewControl.SelectedNode.Nodes.Count - 1).Tag = NodeTagName
        TreeViewControl.ExpandAll()

        ' Setting the menu infomation
        MenuNameInfo.szMenuName = txtHsMenuName.Text
        m_dictTreeTagToMenuName.Add(NodeTagName, MenuNameInfo.szMenuName)

        ' The combobox holds enum names as text, and the helper turns the selected text into the
        ' menu type value.
        MenuNameInfo.iMenuType = ConvertHsComboboxIndexToMenuTypeValue(cboHsMenuType.SelectedItem)
        txtHsMenuType.Text = cboHsMenuType.SelectedItem

        ' Setting the Text ID
        If (m_dictHsMenuCustomTextPool.ContainsValue(CStr(cboHsMenuConfigTitleID.SelectedItem)) = True) Then
            For Each idx In m_dictHsMenuCustomTextPool.Keys
                If (m_dictHsMenuCustomTextPool(idx) = cboHsMenuConfigTitleID.SelectedItem) Then
                    MenuNameInfo.iTitleID = CType(idx, HsMenuTextID)
                End If
            Next
        Else
            MenuNameInfo.iTitleID = ConvertHsComboboxIndexToTextIDValue(cboHsMenuConfigTitleID.SelectedItem)
        End If
        txtHsTitleID.Text = cboHsMenuConfigTitleID.SelectedItem

        ' Setting the image ID
        If (m_dictHsMenuCustomImagePool.ContainsValue(CStr(cboHsMenuConfigImageID.SelectedItem)) = True) Then
            ' This is the same reverse search, run against the image pool for the normal image.
            For Each idx In m_dictHsMenuCustomImagePool.Keys
                If (m_dictHsMenuCustomImagePool(idx) = cboHsMenuConfigImageID.SelectedItem) Then
                    MenuNameInfo.iImage = CType(idx, HsMenuImageID)
                End If
            Next
        Else
            MenuNameInfo.iImage = ConvertHsComboboxIndexToImageValue(cboHsMenuConfigImageID.SelectedItem)
        End If
        txtHsImage.Text = cboHsMenuConfigImageID.SelectedItem

        ' Setting the image select ID
        If (m_dictHsMenuCustomImagePool.ContainsValue(CStr(cboHsMenuImageSelID.SelectedItem)) = True) Then
            ' The selected-state image uses the same image pool and the same fallback to built-in
            ' names.
            For Each idx In m_dictHsMenuCustomImagePool.Keys
                If (m_dictHsMenuCustomImagePool(idx) = cboHsMenuImageSelID.SelectedItem) Then
                    MenuNameInfo.iImageSel = CType(idx, HsMenuImageID)
                End If
            Next
        Else
            MenuNameInfo.iImageSel = ConvertHsComboboxIndexToImageValue(cboHsMenuImageSelID.SelectedItem)
        End If
        txtHsImageSelect.Text = cboHsMenuImageSelID.SelectedItem

        ' Setting the soft key ID
        If (m_dictHsMenuCustomTextPool.ContainsValue(CStr(cboHsMenuConfigSoftKeyID.SelectedItem)) = True) Then
            ' The soft key label is looked up in the text pool, as the title is.
            For Each idx In m_dictHsMenuCustomTextPool.Keys
                If (m_dictHsMenuCustomTextPool(idx) = cboHsMenuConfigSoftKeyID.SelectedItem) Then
                    MenuNameInfo.iSoftkeyID = CType(idx, HsMenuTextID)
                End If
            Next
        Else
            MenuNameInfo.iSoftkeyID = ConvertHsComboboxIndexToTextIDValue(cboHsMenuConfigSoftKeyID.SelectedItem)
        End If
        txtHsSoftKeyID.Text = cboHsMenuConfigSoftKeyID.SelectedItem

        ' The pre-dial message is stored only for the four pre-dial types. For other types,
        ' iPredialMsgID keeps what the new struct holds, but the display box below is still
        ' updated.
        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_ROOM.ToString Or _
            cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL.ToString() Or _
            cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_LOCAL.ToString() Or _
            cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_IDD.ToString()) Then

            ' Setting the pre-dial message number
            If (m_dictHsMenuCustomTextPool.ContainsValue(CStr(cboHsDialMsgID.SelectedItem)) = True) Then
                For Each idx In m_dictHsMenuCustomTextPool.Keys
                    If (m_dictHsMenuCustomTextPool(idx) = cboHsDialMsgID.SelectedItem) Then
                        MenuNameInfo.iPredialMsgID = CType(idx, HsMenuTextID)
                    End If
                Next
            Else
                MenuNameInfo.iPredialMsgID = ConvertHsComboboxIndexToTextIDValue(cboHsDialMsgID.SelectedItem)
            End If
        End If
        txtHsMenuShowPreDialMsgID.Text = cboHsDialMsgID.SelectedItem

        ' Setting the SP-Dial ID
        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_SPDIAL.ToString()) Then
            ' SelectedIndex starts at 0 and the stored ID starts at 1: the first item gives 1, and
            ' no selection (-1) gives 0.
            MenuNameInfo.iSpDialID = cboHsConfigHsSpDialID.SelectedIndex + 1
            txtHsMenuShowSpDialID.Text = CStr(MenuNameInfo.iSpDialID)
        End If

        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_DIAL.ToString()) Then
            ' The dial number is kept as text, so leading zeros in it survive.
            MenuNameInfo.szDialNumber = txtHsDialNumber.Text
            txtHsMenuShowDialNum.Text = txtHsDialNumber.Text
        End If

        m_dictHsMenuNameToMenuInfo.Add(MenuNameInfo.szMenuName, MenuNameInfo)
        m_lastMenuTypeSelected = MenuNameInfo.iMenuType

        ButtonControl(GeneratorState.Idle)
        VisibleHsMenuInfo(GeneratorState.Idle)
        TreeViewControl.Enabled() = True

        ' Selecting the new node makes the next save add its children under it, since new nodes
        ' always go under SelectedNode.
        TreeViewControl.SelectedNode = NewTreeNode
        TreeViewControl.Focus()
    End Sub

    Private Sub TreeViewControl_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewControl.NodeMouseClick
        ' Node text equals the menu name set when the node was saved, so it serves as the key into
        ' the menu-info dictionary.
        SelectAndShowMenuInfo(e.Node.Text)
    End Sub

    Private Sub SelectAndShowMenuInfo(ByVal szNodeName As String)
        Dim MenuInfo As New stHsMenuInfoStruct()

        ' The indexer throws if the node text has no entry, so every node in the tree needs a
        ' saved menu behind it.
        MenuInfo = m_dictHsMenuNameToMenuInfo(szNodeName)

        With MenuInfo

            txtHsMenuType.Text = .iMenuType.ToString()
            ' When the menu type are customize, it need to find the Menu Text
            If (CInt(.iTitleID) < m_iTextPPoolIndexBase Or _
                .iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
                txtHsTitleID.Text = .iTitleID.ToString()
            Else
                txtHsTitleID.Text = m_dictHsMenuCustomTextPool(.iTitleID)
            End If

            ' When the menu type are customize, it need to find the Menu Text
            If (CInt(.iImage) < m_iImagePoolIndexBase Or _
                .iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT) Then
                txtHsImage.Text = .iImage.ToString()
            Else
                txtHsImage.Text = m_dictHsMenuCustomImagePool(.iImage)
            End If

            ' When the menu type are customize, it need to find the Menu Text
            If (CInt(.iImageSel) < m_iImagePoolIndexBase Or _
                .iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT) Then
                txtHsImageSelect.Text = .iImageSel.ToString()
            Else
                txtHsImageSelect.Text = m_dictHsMenuCustomImagePool(.iImageSel)
            End If

            ' When the menu type are customize, it need to find the Menu Text
            If (CInt(.iSoftkeyID) < m_iTextPPoolIndexBase Or _
                .iSoftkeyID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
                txtHsSoftKeyID.Text = .iSoftkeyID.ToString()
            Else
                txtHsSoftKeyID.Text = m_dictHsMenuCustomTextPool(.iSoftkeyID)
            End If

            ' Pre-dial, speed-dial and dial boxes are filled only for matching types and are not
            ' cleared here for other types.
            If (.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_ROOM Or _
                .iMenuType = HsMenuType.MENU_TYPE_PREDIAL Or _
                .iMenuType = HsMenuType.MENU_TYPE_PREDIAL_LOCAL Or _
                .iMenuType = HsMenuType.MENU_TYPE_PREDIAL_IDD) Then

                ' When the menu type are customize, it need to find the Menu Text
                If (CInt(.iPredialMsgID) < m_iTextPPoolIndexBase Or _
                    .iPredialMsgID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
                    txtHsMenuShowPreDialMsgID.Text = .iPredialMsgID.ToString()
                Else
                    txtHsMenuShowPreDialMsgID.Text = m_dictHsMenuCustomTextPool(.iPredialMsgID)
                End If
            End If

            If (.iMenuType = HsMenuType.MENU_TYPE_SPDIAL) Then
                ' iSpDialID is a number that is put straight into Text, which turns it into its
                ' decimal string.
                txtHsMenuShowSpDialID.Text = .iSpDialID
            End If

            If (.iMenuType = HsMenuType.MENU_TYPE_DIAL) Then
                txtHsMenuShowDialNum.Text = .szDialNumber
            End If

            m_lastMenuTypeSelected = .iMenuType

            VisibleHsMenuInfo(GeneratorState.Idle)

            ' The root, found by its fixed name "Main Menu", shows only Add. Every other node gets
            ' the button set that ButtonControl gives for Idle.
            If (.szMenuName = "Main Menu") Then
                cmdHsAddSubMenu.Visible = True
                cmdHsEditSubMenu.Visible = False
                cmdHsRemoveSubMenu.Visible = False
            Else
                ButtonControl(GeneratorState.Idle)
            End If

            TabHsMenuControl.SelectedTab = tabMenuPage
        End With
    End Sub

    Private Sub cmdHsMenuOutputFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHsMenuOutputFolder.Click
        ' Dir returns an empty string when the folder does not exist. The folder is created first
        ' so that OpenFolder has a folder to open.
        If (Dir(m_szFolderPath, vbDirectory) = "") Then
            MkDir(m_szFolderPath)
        End If

        OpenFolder(m_szFolderPath)
    End Sub

    ''' <summary>
    ''' Writes config.txt (the key=value text that Load Config File reads), config.raw and the
    ''' lzma-packed config.zip into the output folder.
    ''' </summary>
    Private Sub cmdHsMenuGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHsMenuGenerate.Click
        Dim aszFileContent As ArrayList
        Dim eRet As ErrorCode = ErrorCode.Ok
        Dim szErrorMsg As String = ""
        Dim szZipFilePath As String = m_szFolderPath & "\config.zip"
        Dim bPacked As Boolean = False

        ButtonControl(GeneratorState.GenerateFile)

        Try
            ' The folder is created inside the Try, so a failure to create it is reported as
            ' WriteFileFail along with the exception message.
            If (Dir(m_szFolderPath, vbDirectory) = "") Then
                MkDir(m_szFolderPath)
            End If

            ' The menu IDs are numbered again from &H8000 on every run, so the root menu gets the
            ' ID that DefaultMenuID always writes.
            m_dictMenuHexIDToTreeTag.Clear()
            m_iMenuIDBase = &H8000
            AssignHsMenuHexID(TreeViewControl.Nodes(0))
            AssignHsImageHexID()
            AssignHsTextHexID()

            ' GetHsConfigFileContent runs only after the ID assignments, because it walks
            ' m_dictMenuHexIDToTreeTag in the order AssignHsMenuHexID filled it.
            aszFileContent = GetHsConfigFileContent()
            ' ToArray with GetType(String) gives the typed String array that WriteAllLines needs.
            ' config.txt is already on disk even if building the raw file fails next.
            IO.File.WriteAllLines(m_szFolderPath & "\config.txt", CType(aszFileContent.ToArray(GetType(String)), String()))
            ' A False result gives WriteFileFail with no extra text, since szErrorMsg is set only
            ' when an exception is caught.
            If GenerateConfigRawFile(aszFileContent) = False Then
                eRet = ErrorCode.WriteFileFail
            End If
        Catch ex As Exception
            eRet = ErrorCode.WriteFileFail
            szErrorMsg = vbNewLine & ex.Message
        End Try

        If eRet <> ErrorCode.Ok Then
            MsgBox("Error: [" & eRet.ToString & "] Generate config file fail." & szErrorMsg, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            ' The jump skips packing, so no zip is attempted after a failed write and the buttons
            ' still return to Idle.
            GoTo EnableButtons
        End If

        ' An old config.zip is removed first, so only a zip that lzma.exe wrote in this run, and
        ' ended without an error, counts.
        Try
            If IO.File.Exists(szZipFilePath) Then
                IO.File.Delete(szZipFilePath)
            End If
            ' PackFileIntoZip waits for lzma.exe and checks that the zip is there.
            bPacked = PackFileIntoZip()
        Catch ex As Exception
            szErrorMsg = vbNewLine & ex.Message
        End Try

        If bPacked Then
            MsgBox("Operation Finished." & vbNewLine & "File: [" & szZipFilePath & "] is created.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        Else
            ' A False result and a thrown exception during packing are both reported as
            ' FileNotExisted. Only the exception adds its message.
            MsgBox("Error: [" & ErrorCode.FileNotExisted.ToString & "] Pack config file fail." & szErrorMsg, MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
        End If

EnableButtons:
        ButtonControl(GeneratorState.Idle)
        ' As after a reset or a click on it, the root menu offers neither edit nor remove.
        If TreeViewControl.SelectedNode Is Nothing OrElse TreeViewControl.SelectedNode.Level = 0 Then
            cmdHsEditSubMenu.Visible = False
            cmdHsRemoveSubMenu.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the key=value lines that LoadSettingsFromFile reads. The menu hex IDs must be
    ''' assigned first: menus and tree are written in that (parent before children) order.
    ''' </summary>
    Private Function GetHsConfigFileContent() As ArrayList
        Dim aszFileContent As New ArrayList
        ' MENU_DEFAULT stays when the first item is chosen, when nothing is selected (-1), or when
        ' no tag matches.
        Dim szDefaultCallMenu As String = "MENU_DEFAULT"
        Dim i As Integer
        Dim j As Integer

        ' GenerateConfigRawFile lays out its header in line order and stops after VoicemailMsgID,
        ' so the settings come first and in this order.
        aszFileContent.Add("setting.HotelName=" & txtHsInfoHotelName.Text)
        aszFileContent.Add("setting.InfoVersion=" & txtInfoVersion.Text)
        aszFileContent.Add("setting.HotelInfoMode=" & cboHsSettingsHotelInfoMode.Text)
        aszFileContent.Add("setting.RestaurantInfoMode=" & cboHsSettingsRestaurantInfoMode.Text)
        aszFileContent.Add("setting.LineMode=" & cboHsSettingsLineMode.Text)
        aszFileContent.Add("setting.DisLangMask=" & m_iDisableLangMask)
        aszFileContent.Add("setting.PageWiseMenu=" & CheckBoxState(chkSettingsFeaturesPageWiseMenu))
        aszFileContent.Add("setting.HomeButton=" & CheckBoxState(chkSettingsFeaturesHomeButton))
        aszFileContent.Add("setting.LangIcon=" & CheckBoxState(chkSettingsFeaturesLangIcon))
        aszFileContent.Add("setting.MenuIcon=" & CheckBoxState(chkSettingsFeaturesMenuIcon))
        aszFileContent.Add("setting.InfoKeyMode=" & cboHsSettingsFeaturesInfoKeyMode.Text)
        aszFileContent.Add("setting.DirectDial=" & CheckBoxState(chkSettingsFeaturesDirectDial))
        aszFileContent.Add("setting.DirectDialNumber=" & CheckBoxState(chkSettingsFeaturesDirectDialNumber))
        aszFileContent.Add("setting.DirectDialEndKey=" & CheckBoxState(chkSettingsFeaturesDirectDialEndKey))
        aszFileContent.Add("setting.CallerID=" & CheckBoxState(chkSettingsFeaturesCallerID))
        aszFileContent.Add("setting.HotelIconMode=" & cboHsSettingsFeaturesHotelIconMode.Text)
        aszFileContent.Add("setting.HotelInfoInSubmenu=" & CheckBoxState(chkSettingsFeaturesHotelInfoInSubmenu))
        aszFileContent.Add("setting.AutoAnswer=" & CheckBoxState(chkSettingsFeaturesAutoAnswer))
        aszFileContent.Add("setting.AutoHangup=" & CheckBoxState(chkSettingsFeaturesAutoHangup))
        ' The seven colour keys are written in this fixed order. The indexer throws if
        ' m_dictHsColor lacks one of them.
        For Each szColorKey As String In New String() {"IconBar", "IconBarBG", "Body", "BodyIcon", "BodyBG", "MenuBar", "MenuBarBG"}
            aszFileContent.Add("setting." & szColorKey & "=" & m_dictHsColor(szColorKey))
        Next
        aszFileContent.Add("setting.DefaultMenuID=" & txtDefaultMenuName.Text)
        ' Item 0 is MENU_DEFAULT. Other items are menu names, or tree tags after a load, and
        ' GenerateConfigRawFile wants the tree tag.
        If cboHsMenuDefaultCallMenu.SelectedIndex > 0 Then
            ' A tag matches either by itself or by its menu name, and the first match in tree
            ' order is used.
            For Each szTag As String In m_dictMenuHexIDToTreeTag.Values
                If szTag = cboHsMenuDefaultCallMenu.Text Or m_dictTreeTagToMenuName(szTag) = cboHsMenuDefaultCallMenu.Text Then
                    szDefaultCallMenu = szTag
                    Exit For
                End If
            Next
        End If
        aszFileContent.Add("setting.DefaultCallID=" & szDefaultCallMenu)
        aszFileContent.Add("setting.HotelIconID=" & cboConfigHotelIconID.Text)
        aszFileContent.Add("setting.WallpaperIDNormal=" & cboConfigWallpaperIDNormal.Text)
        aszFileContent.Add("setting.WallpaperIDCall=" & cboConfigWallpaperIDCall.Text)
        aszFileContent.Add("setting.VoicemailMsgID=" & cboConfigVoicemailMsgID.Text)

        ' Image and text numbers are 1-based from their pool base, as LoadSettingsFromFile reads.
        For i = 0 To dgvHsImageInfo.Rows.Count - 1
            With dgvHsImageInfo.Rows(i)
                ' The ID in cell 0 is turned into a 1-based number: with an image pool base of
                ' 200, ID 200 becomes image_1 and ID 201 becomes image_2.
                j = .Cells(0).Value - m_iImagePoolIndexBase + 1
                aszFileContent.Add("image_" & j & ".name=" & .Cells(2).Value)
                aszFileContent.Add("image_" & j & ".key=" & .Cells(1).Value)
                aszFileContent.Add("image_" & j & ".path=" & .Cells(3).Value)
            End With
        Next
        For i = 0 To dgvHsLangTextInfo.Rows.Count - 1
            With dgvHsLangTextInfo.Rows(i)
                j = .Cells(0).Value - m_iTextPPoolIndexBase + 1
                aszFileContent.Add("text_" & j & ".key=" & .Cells(1).Value)
                ' Cells 2 to 7 hold the six language strings, so lang_1 comes from Cells(2) and
                ' lang_6 from Cells(7).
                For iLang As Integer = 1 To 6
                    aszFileContent.Add("text_" & j & ".lang_" & iLang & "=" & .Cells(iLang + 1).Value)
                Next
            End With
        Next

        ' Built-in IDs are written by enum name and custom ones by their pool name, as
        ' SelectAndShowMenuInfo shows them.
        i = 0
        ' i counts from 1 in the same tag order that the tree block uses below, so menu_N and the
        ' Nth tree line name the same menu.
        For Each szTag As String In m_dictMenuHexIDToTreeTag.Values
            i = i + 1
            ' Each tag is looked up as tag to name to menu info, so a tag with no name, or a name
            ' with no info, throws here and config.txt is not written.
            With m_dictHsMenuNameToMenuInfo(m_dictTreeTagToMenuName(szTag))
                aszFileContent.Add("menu_" & i & ".MenuName=" & .szMenuName)
                aszFileContent.Add("menu_" & i & ".Type=" & .iMenuType.ToString)
                ' This uses the same built-in-or-custom rule as SelectAndShowMenuInfo, so the file
                ' holds the same names the form shows.
                aszFileContent.Add("menu_" & i & ".TitleID=" & If(CInt(.iTitleID) < m_iTextPPoolIndexBase Or .iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT, .iTitleID.ToString, m_dictHsMenuCustomTextPool(.iTitleID)))
                aszFileContent.Add("menu_" & i & ".Image=" & If(CInt(.iImage) < m_iImagePoolIndexBase Or .iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT, .iImage.ToString, m_dictHsMenuCustomImagePool(.iImage)))
                aszFileContent.Add("menu_" & i & ".ImageSel=" & If(CInt(.iImageSel) < m_iImagePoolIndexBase Or .iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT, .iImageSel.ToString, m_dictHsMenuCustomImagePool(.iImageSel)))
                aszFileContent.Add("menu_" & i & ".SoftkeyID=" & If(CInt(.iSoftkeyID) < m_iTextPPoolIndexBase Or .iSoftkeyID = HsMenuTextID.MMC_TEXT_ID_DEFAULT, .iSoftkeyID.ToString, m_dictHsMenuCustomTextPool(.iSoftkeyID)))
                aszFileContent.Add("menu_" & i & ".PredialMsgID=" & If(CInt(.iPredialMsgID) < m_iTextPPoolIndexBase Or .iPredialMsgID = HsMenuTextID.MMC_TEXT_ID_DEFAULT, .iPredialMsgID.ToString, m_dictHsMenuCustomTextPool(.iPredialMsgID)))
                ' SpDialID and DialNum are written for every menu whatever its type, carrying
                ' whatever the stored struct holds for types that never set them.
                aszFileContent.Add("menu_" & i & ".SpDialID=" & .iSpDialID)
                aszFileContent.Add("menu_" & i & ".DialNum=" & .szDialNumber)
            End With
        Next

        ' The markers enclose one tag=name line per menu, in parent-before-children order, from
        ' which the tree can be rebuilt.
        aszFileContent.Add("[HS_MENU_TREE_START]")
        For Each szTag As String In m_dictMenuHexIDToTreeTag.Values
            aszFileContent.Add(szTag & "=" & m_dictTreeTagToMenuName(szTag))
        Next
        aszFileContent.Add("[HS_MENU_TREE_END]")

        Return aszFileContent
    End Function

End Class
