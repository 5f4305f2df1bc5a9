' Drives the handset menu editor: a tree of menus backed by one dictionary that maps tree tags to
' menu names and another that maps menu names to stored menu records. The add, edit and remove
' buttons change the tree and these dictionaries. Add and edit disable the tree and switch the
' form's state through ButtonControl and VisibleHsMenuInfo, and cmdUpdateMenu_Click writes the
' combo box choices back into the record and returns to Idle. Text and image combo boxes are
' rebuilt from the built-in enum names plus the custom entries in the image and language text
' grids, and IDs at or above a pool base are translated through custom text and image pools in
' both directions.
Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the image combo from scratch: the HsMenuImageID enum names first, then column 1 of
    ''' every row in dgvHsImageInfo, so custom images follow the built-ins. The selection is
    ''' captured before Clear because clearing the items drops it. With bNeedSelect True the
    ''' previous text is reselected; callers that set the selection themselves pass False.
    ''' </summary>
    Private Sub cboHsMenuConfigImageIDDropDownAction(bNeedSelect As Boolean)
        Dim szComboText As String = cboHsMenuConfigImageID.SelectedItem
        Dim imageId As Array = [Enum].GetValues(GetType(HsMenuImageID))
        cboHsMenuConfigImageID.Items.Clear()
        For Each elem As Object In imageId
            cboHsMenuConfigImageID.Items.Add(elem.ToString())
        Next

        If (dgvHsImageInfo.Rows.Count > 0) Then
            Dim i As Integer
            For i = 0 To dgvHsImageInfo.Rows.Count - 1
                cboHsMenuConfigImageID.Items.Add(dgvHsImageInfo.Rows(i).Cells(1).Value)
            Next
        End If
        If bNeedSelect = True Then
            cboHsMenuConfigImageID.SelectedItem = szComboText
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the list each time it opens, so images added to the grid since then become
    ''' selectable, and keeps the current choice.
    ''' </summary>
    Private Sub cboHsMenuImageSelID_DropDown(sender As Object, e As EventArgs) Handles cboHsMenuImageSelID.DropDown
        cboHsMenuImageSelIDDropDownAction(True)
    End Sub
    ''' <summary>
    ''' Same rebuild as cboHsMenuConfigImageIDDropDownAction, applied to the selected-image combo;
    ''' both read dgvHsImageInfo, so the two lists hold the same entries.
    ''' </summary>
    Private Sub cboHsMenuImageSelIDDropDownAction(bNeedSelect As Boolean)
        Dim szComboText As String = cboHsMenuImageSelID.SelectedItem
        Dim imageId As Array = [Enum].GetValues(GetType(HsMenuImageID))
        cboHsMenuImageSelID.Items.Clear()
        For Each elem As Object In imageId
            cboHsMenuImageSelID.Items.Add(elem.ToString())
        Next

        If (dgvHsImageInfo.Rows.Count > 0) Then
            Dim i As Integer
            For i = 0 To dgvHsImageInfo.Rows.Count - 1
                cboHsMenuImageSelID.Items.Add(dgvHsImageInfo.Rows(i).Cells(1).Value)
            Next
        End If
        If bNeedSelect = True Then
            cboHsMenuImageSelID.SelectedItem = szComboText
        End If
    End Sub
    Private Sub cboHsDialMsgID_DropDown(sender As Object, e As EventArgs) Handles cboHsDialMsgID.DropDown
        cboHsDialMsgIDDropDownAction(True)
    End Sub
    ''' <summary>
    ''' Builds the dial message list from the HsMenuTextID names followed by column 1 of
    ''' dgvHsLangTextInfo, so built-in text IDs come first and custom language texts after them.
    ''' </summary>
    Private Sub cboHsDialMsgIDDropDownAction(bNeedSelect As Boolean)
        Dim szComboText As String = cboHsDialMsgID.SelectedItem
        Dim textId As Array = [Enum].GetValues(GetType(HsMenuTextID))
        cboHsDialMsgID.Items.Clear()
        For Each elem As HsMenuTextID In textId
            cboHsDialMsgID.Items.Add(elem.ToString())
        Next

        If (dgvHsLangTextInfo.Rows.Count > 0) Then
            Dim i As Integer
            For i = 0 To dgvHsLangTextInfo.Rows.Count - 1
                cboHsDialMsgID.Items.Add(dgvHsLangTextInfo.Rows(i).Cells(1).Value)
            Next
        End If
        If bNeedSelect = True Then
            cboHsDialMsgID.SelectedItem = szComboText
        End If
    End Sub
    ''' <summary>
    ''' Resets the tree to a single root node. Its label is looked up in m_dictTreeTagToMenuName
    ''' under "menutree", which is also stored as the node's Tag, so that key must exist before this
    ''' runs.
    ''' </summary>
    Private Sub InitMenuTree()
        Dim nodeTreeRoot As TreeNode = New TreeNode()

        TreeViewControl.Nodes.Clear()

        nodeTreeRoot.Text = m_dictTreeTagToMenuName("menutree")
        TreeViewControl.Nodes.Add(nodeTreeRoot)
        TreeViewControl.Nodes(0).Tag = "menutree"
        TreeViewControl.ExpandAll()
    End Sub
    ''' <summary>
    ''' Needs a selected node. Disabling the tree keeps that selection fixed until the add is
    ''' finished. The defaults are selected by text, so they take effect only if the lists already
    ''' hold enum names such as MMC_TEXT_ID_DEFAULT.
    ''' </summary>
    Private Sub cmdHsAddSubMenu_Click(sender As Object, e As EventArgs) Handles cmdHsAddSubMenu.Click
        If TreeViewControl.SelectedNode Is Nothing Then
            MsgBox("Please select a menu from the menu list.", , g_szMsgBoxTitle)
            Exit Sub
        End If
        TreeViewControl.Enabled = False
        txtHsMenuName.Text = ""
        cboHsMenuType.SelectedIndex = 0
        cboHsMenuConfigTitleID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        cboHsMenuConfigImageID.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        cboHsMenuImageSelID.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        cboHsMenuConfigSoftKeyID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        cboHsDialMsgID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        txtHsDialNumber.Text = ""
        cboHsConfigHsSpDialID.SelectedIndex = 0
        ' Both calls take the same state, so the buttons and the visible panels switch together.
        ButtonControl(GeneratorState.AddMenu)
        VisibleHsMenuInfo(GeneratorState.AddMenu)
    End Sub
    Private Sub cmdHsRemoveSubMenu_Click(sender As Object, e As EventArgs) Handles cmdHsRemoveSubMenu.Click
        Dim szSelectedMenuName As String
        Dim szSelectedMenuID As String = ""
        Dim keys As Object = Nothing
        Dim szKey As String
        Dim aListKey As ArrayList = New ArrayList()
        Dim aListValue As ArrayList = New ArrayList()
        Dim i As Integer

        If TreeViewControl.SelectedNode Is Nothing Then
            MsgBox("Please select a menu from the menu list.", , g_szMsgBoxTitle)
            Exit Sub
        End If
        ' A node with no parent is treated as the root and is never removed.
        If TreeViewControl.SelectedNode.Parent Is Nothing Then
            MsgBox("The root menu can't be removed.", , g_szMsgBoxTitle)
            Exit Sub
        End If
        szSelectedMenuName = TreeViewControl.SelectedNode.Text
        ' TreeNode.Remove takes the node's children with it; the dictionaries are cleaned up
        ' below.
        TreeViewControl.SelectedNode.Remove()
        If cboHsMenuDefaultCallMenu.SelectedItem = szSelectedMenuName Then
            cboHsMenuDefaultCallMenu.SelectedIndex = 0
        End If

        ' Finds the tag whose menu name matches the removed node's text. If several tags match,
        ' the last one enumerated wins.
        keys = m_dictTreeTagToMenuName.Keys
        For Each szKey In keys
            If szSelectedMenuName = m_dictTreeTagToMenuName(szKey) Then
                szSelectedMenuID = szKey
            End If
        Next
        ' Every tag that starts with the found tag is taken as the menu itself or one of its
        ' descendants, so the whole subtree is cleared. Keys and names are copied to lists first,
        ' so the dictionary changes only after the enumeration of its keys has finished.
        For Each szKey In keys
            If szKey.IndexOf(szSelectedMenuID) = 0 Then
                aListKey.Add(szKey)
                aListValue.Add(m_dictTreeTagToMenuName(szKey))
            End If
        Next
        For i = 0 To aListKey.Count - 1
            ' The tag entry is kept with an empty name rather than removed, while the menu record
            ' is removed by name. Blank names are skipped in the default call menu check, so an
            ' entry that is already blank can't match.
            m_dictTreeTagToMenuName(aListKey(i)) = ""
            m_dictHsMenuNameToMenuInfo.Remove(aListValue(i))
            If aListValue(i) <> "" AndAlso cboHsMenuDefaultCallMenu.SelectedItem = aListValue(i) Then
                cboHsMenuDefaultCallMenu.SelectedIndex = 0
            End If
        Next

        ' The root is then selected and shown, and HideSelection False keeps its highlight visible
        ' when focus moves away. The root's record is looked up under the fixed name "Main Menu".
        TreeViewControl.SelectedNode = TreeViewControl.Nodes(0)
        TreeViewControl.HideSelection = False
        TreeViewControl.Focus()
        SelectAndShowMenuInfo("Main Menu")
    End Sub
    Private Sub cmdHsEditSubMenu_Click(sender As Object, e As EventArgs) Handles cmdHsEditSubMenu.Click
        Dim sMenuInfoData As New stHsMenuInfoStruct

        If TreeViewControl.SelectedNode Is Nothing Then
            MsgBox("Please select a menu from the menu list.", , g_szMsgBoxTitle)
            Exit Sub
        End If

        TreeViewControl.Enabled = False
        ButtonControl(GeneratorState.EditMenu)
        VisibleHsMenuInfo(GeneratorState.EditMenu)

        ' The record is looked up by the node's text, so node labels also serve as keys of
        ' m_dictHsMenuNameToMenuInfo.
        sMenuInfoData = m_dictHsMenuNameToMenuInfo.Item(TreeViewControl.SelectedNode.Text)
        ' Each branch selects the type's enum name in cboHsMenuType and places the common config
        ' panel at (23, 250). For the predial, speed dial and dial types, the one matching extra
        ' panel goes at (23, 402) below it, and the other extra panels are hidden. Submenu, full
        ' menu, restaurant and voice message types show only the common panel.
        If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_SUBMENU) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_FULLMENU) Then
            If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_SUBMENU) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_SUBMENU.ToString()
            Else
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_FULLMENU.ToString()
            End If
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_ROOM) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_LOCAL) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_IDD) Then
            If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL.ToString()
            ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_ROOM) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_ROOM.ToString()
            ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_LOCAL) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_LOCAL.ToString()
            ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_IDD) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_IDD.ToString()
            End If

            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPreDialMsgIDPanel.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = True
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_SPDIAL) Then
            cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_SPDIAL.ToString()
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigSpDialID.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = True
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_DIAL) Then
            cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_DIAL.ToString()
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigDialNumPanel.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = True
        ElseIf (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_RESTAURANTS) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_VOICE_MESSAGE) Then
            If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_RESTAURANTS) Then
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_RESTAURANTS.ToString()
            Else
                cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_VOICE_MESSAGE.ToString()
            End If
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        End If

        ' Each combo is rebuilt with bNeedSelect False, so the stored ID is chosen instead of the
        ' old selection. An ID below the pool base, or the default, is shown by its enum name. Any
        ' other ID is a key of the custom pool and is shown by its pool text; for example, an ID
        ' of base plus 3 displays m_dictHsMenuCustomTextPool(base + 3).
        cboHsMenuConfigTitleIDDropDownAction(False)
        If (CInt(sMenuInfoData.iTitleID) < m_iTextPPoolIndexBase) Or (sMenuInfoData.iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
            cboHsMenuConfigTitleID.SelectedItem = sMenuInfoData.iTitleID.ToString()
        Else
            cboHsMenuConfigTitleID.SelectedItem = m_dictHsMenuCustomTextPool(sMenuInfoData.iTitleID)
        End If

        ' Images follow the same rule, using m_iImagePoolIndexBase and
        ' m_dictHsMenuCustomImagePool.
        cboHsMenuConfigImageIDDropDownAction(False)
        If (CInt(sMenuInfoData.iImage) < m_iImagePoolIndexBase) Or (sMenuInfoData.iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT) Then
            cboHsMenuConfigImageID.SelectedItem = sMenuInfoData.iImage.ToString()
        Else
            cboHsMenuConfigImageID.SelectedItem = m_dictHsMenuCustomImagePool(sMenuInfoData.iImage)
        End If

        cboHsMenuImageSelIDDropDownAction(False)
        If (CInt(sMenuInfoData.iImageSel) < m_iImagePoolIndexBase) Or (sMenuInfoData.iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT) Then
            cboHsMenuImageSelID.SelectedItem = sMenuInfoData.iImageSel.ToString()
        Else
            cboHsMenuImageSelID.SelectedItem = m_dictHsMenuCustomImagePool(sMenuInfoData.iImageSel)
        End If

        cboHsMenuConfigSoftKeyIDDropDownAction(False)
        If (CInt(sMenuInfoData.iSoftkeyID) < m_iTextPPoolIndexBase) Or (sMenuInfoData.iSoftkeyID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
            cboHsMenuConfigSoftKeyID.SelectedItem = sMenuInfoData.iSoftkeyID.ToString()
        Else
            cboHsMenuConfigSoftKeyID.SelectedItem = m_dictHsMenuCustomTextPool(sMenuInfoData.iSoftkeyID)
        End If

        ' The dial message list is rebuilt for every type, but a stored value is selected only for
        ' the four predial types.
        cboHsDialMsgIDDropDownAction(False)
        If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_ROOM) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_LOCAL) Or (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_PREDIAL_IDD) Then
            If (CInt(sMenuInfoData.iPredialMsgID) < m_iTextPPoolIndexBase) Or (sMenuInfoData.iPredialMsgID = HsMenuTextID.MMC_TEXT_ID_DEFAULT) Then
                cboHsDialMsgID.SelectedItem = sMenuInfoData.iPredialMsgID.ToString()
            Else
                cboHsDialMsgID.SelectedItem = m_dictHsMenuCustomTextPool(sMenuInfoData.iPredialMsgID)
            End If
        End If

        If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_SPDIAL) Then
            ' Stored speed dial IDs count from 1, while the combo index counts from 0: ID 1
            ' selects index 0 and ID 4 selects index 3. cmdUpdateMenu_Click adds the 1 back.
            cboHsConfigHsSpDialID.SelectedIndex = sMenuInfoData.iSpDialID - 1
        End If

        If (sMenuInfoData.iMenuType = HsMenuType.MENU_TYPE_DIAL) Then
            txtHsDialNumber.Text = sMenuInfoData.szDialNumber
        End If
    End Sub
    ''' <summary>
    ''' Writes the editor's choices back into the selected node's record and leaves edit mode. Only
    ''' the DIAL type is validated: text that IsNumeric rejects, including an empty box, stops the
    ''' update and leaves the form in its edit state.
    ''' </summary>
    Private Sub cmdUpdateMenu_Click(sender As Object, e As EventArgs) Handles cmdUpdateMenu.Click
        Dim sMenuInfoData As New stHsMenuInfoStruct
        Dim tmpNode As New TreeNode

        ' The menu type stays as read from this record; cboHsMenuType only decides which
        ' type-specific fields are copied below.
        sMenuInfoData = m_dictHsMenuNameToMenuInfo.Item(TreeViewControl.SelectedNode.Text)

        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_DIAL.ToString()) Then
            If Not IsNumeric(txtHsDialNumber.Text) Then
                MsgBox("The dial number is not valid.", , g_szMsgBoxTitle)
                Exit Sub
            End If
        End If

        ' Reverse lookup: if the chosen text is a custom pool value, its pool key becomes the ID,
        ' and with duplicate texts the last key enumerated wins. Otherwise the text is a built-in
        ' enum name and is converted by ConvertHsComboboxIndexToTextIDValue. Each choice is also
        ' copied to its display text box.
        If m_dictHsMenuCustomTextPool.ContainsValue(cboHsMenuConfigTitleID.SelectedItem) Then
            Dim keys As Object = m_dictHsMenuCustomTextPool.Keys
            For Each key As Integer In keys
                If m_dictHsMenuCustomTextPool(key) = cboHsMenuConfigTitleID.SelectedItem Then
                    sMenuInfoData.iTitleID = key
                End If
            Next
        Else
            sMenuInfoData.iTitleID = CType(ConvertHsComboboxIndexToTextIDValue(cboHsMenuConfigTitleID.SelectedItem), HsMenuTextID)
        End If
        txtHsTitleID.Text = cboHsMenuConfigTitleID.SelectedItem
        ' Image and selected image use the same reverse lookup against the image pool.
        If m_dictHsMenuCustomImagePool.ContainsValue(cboHsMenuConfigImageID.SelectedItem) Then
            Dim keys As Object = m_dictHsMenuCustomImagePool.Keys
            For Each key As Integer In keys
                If m_dictHsMenuCustomImagePool(key) = cboHsMenuConfigImageID.SelectedItem Then
                    sMenuInfoData.iImage = key
                End If
            Next
        Else
            sMenuInfoData.iImage = CType(ConvertHsComboboxIndexToImageValue(cboHsMenuConfigImageID.SelectedItem), HsMenuImageID)
        End If
        txtHsImage.Text = cboHsMenuConfigImageID.SelectedItem
        If m_dictHsMenuCustomImagePool.ContainsValue(cboHsMenuImageSelID.SelectedItem) Then
            Dim keys As Object = m_dictHsMenuCustomImagePool.Keys
            For Each key As Integer In keys
                If m_dictHsMenuCustomImagePool(key) = cboHsMenuImageSelID.SelectedItem Then
                    sMenuInfoData.iImageSel = key
                End If
            Next
        Else
            sMenuInfoData.iImageSel = CType(ConvertHsComboboxIndexToImageValue(cboHsMenuImageSelID.SelectedItem), HsMenuImageID)
        End If
        txtHsImageSelect.Text = cboHsMenuImageSelID.SelectedItem
        If m_dictHsMenuCustomTextPool.ContainsValue(cboHsMenuConfigSoftKeyID.SelectedItem) Then
            Dim keys As Object = m_dictHsMenuCustomTextPool.Keys
            For Each key As Integer In keys
                If m_dictHsMenuCustomTextPool(key) = cboHsMenuConfigSoftKeyID.SelectedItem Then
                    sMenuInfoData.iSoftkeyID = key
                End If
            Next
        Else
            sMenuInfoData.iSoftkeyID = CType(ConvertHsComboboxIndexToTextIDValue(cboHsMenuConfigSoftKeyID.SelectedItem), HsMenuTextID)
        End If
        txtHsSoftKeyID.Text = cboHsMenuConfigSoftKeyID.SelectedItem
        ' The predial message ID is stored only for predial types, although its display box below
        ' is updated for every type.
        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_ROOM.ToString()) Or (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL.ToString()) Or (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_LOCAL.ToString()) Or (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_PREDIAL_IDD.ToString()) Then
            If m_dictHsMenuCustomTextPool.ContainsValue(cboHsDialMsgID.SelectedItem) Then
                Dim keys As Object = m_dictHsMenuCustomTextPool.Keys
                For Each key As Integer In keys
                    If m_dictHsMenuCustomTextPool(key) = cboHsDialMsgID.SelectedItem Then
                        sMenuInfoData.iPredialMsgID = key
                    End If
                Next
            Else
                sMenuInfoData.iPredialMsgID = CType(ConvertHsComboboxIndexToTextIDValue(cboHsDialMsgID.SelectedItem), HsMenuTextID)
            End If
        End If
        txtHsMenuShowPreDialMsgID.Text = cboHsDialMsgID.SelectedItem
        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_SPDIAL.ToString()) Then
            ' Combo index 0 is stored as speed dial ID 1, matching the minus 1 in
            ' cmdHsEditSubMenu_Click.
            sMenuInfoData.iSpDialID = cboHsConfigHsSpDialID.SelectedIndex + 1
            txtHsMenuShowSpDialID.Text = sMenuInfoData.iSpDialID
        End If
        If (cboHsMenuType.SelectedItem = HsMenuType.MENU_TYPE_DIAL.ToString()) Then
            sMenuInfoData.szDialNumber = txtHsDialNumber.Text
            txtHsMenuShowDialNum.Text = txtHsDialNumber.Text
        End If

        ' Remove then Add replaces the record under its szMenuName key, so the dictionary
        ' afterwards holds the edited sMenuInfoData.
        m_dictHsMenuNameToMenuInfo.Remove(sMenuInfoData.szMenuName)
        m_dictHsMenuNameToMenuInfo.Add(sMenuInfoData.szMenuName, sMenuInfoData)
        m_lastMenuTypeSelected = sMenuInfoData.iMenuType

        ' Returning to Idle re-enables the tree that the add and edit handlers disabled.
        ButtonControl(GeneratorState.Idle)
        VisibleHsMenuInfo(GeneratorState.Idle)
        TreeViewControl.Enabled = True
        TreeViewControl.Focus()
    End Sub
End Class
