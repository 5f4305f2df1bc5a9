' Keeps the handset menu editor's drop-down lists in step with two user-edited pools: custom
' images in dgvHsImageInfo and custom texts in dgvHsLangTextInfo. Each image or text list is
' rebuilt when it opens, with the built-in enum names first and then the pool's display names from
' grid column 1. Adding to a pool appends a grid row and a matching entry in
' m_dictHsMenuCustomImagePool or m_dictHsMenuCustomTextPool under the same pool index. Removing
' from a pool does the reverse, then resets every stored menu record, list or text box that
' pointed at the removed entry to the matching MMC_*_ID_DEFAULT value. The file also lays out the
' menu type panels and loads a config file through the shared open dialog.
Imports System.IO

Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the default call menu list each time it opens. MENU_DEFAULT is always index 0 and
    ''' is reselected, so an earlier choice is not kept after the list reopens.
    ''' </summary>
    Private Sub cboHsMenuDefaultCallMenu_DropDown(sender As Object, e As System.EventArgs) Handles cboHsMenuDefaultCallMenu.DropDown
        cboHsMenuDefaultCallMenu.Items.Clear()
        cboHsMenuDefaultCallMenu.Items.Add("MENU_DEFAULT")

        ' Starts at the first root node only, so the tree must hold at least one node here.
        FindAllChildNode(TreeViewControl.Nodes(0))

        cboHsMenuDefaultCallMenu.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Walks the tree depth first, parent before children, and adds every node's text. Nodes that
    ''' share a text give duplicate list items.
    ''' </summary>
    Private Sub FindAllChildNode(parentNode As TreeNode)

        ' This test applies at every depth, not just at the root, so any node labelled "Main Menu"
        ' is left out.
        If parentNode.Text <> "Main Menu" Then
            cboHsMenuDefaultCallMenu.Items.Add(parentNode.Text)
        End If

        For Each subNode As TreeNode In parentNode.Nodes
            FindAllChildNode(subNode)
        Next

    End Sub

    Private Sub cboConfigHotelIconID_DropDown(sender As Object, e As System.EventArgs) Handles cboConfigHotelIconID.DropDown
        ' The selection is read before Items.Clear, because clearing the items also clears the
        ' selection.
        Dim szPrevIconId As String = cboConfigHotelIconID.SelectedItem
        Dim aryHsImageId As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuImageID))

        cboConfigHotelIconID.Items.Clear()

        For Each iId As Object In aryHsImageId
            cboConfigHotelIconID.Items.Add(iId.ToString)
        Next

        If dgvHsImageInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsImageInfo.Rows.Count - 1
                ' Column 1 holds the image's display name ("Image n"), the same string the remove
                ' handler compares against.
                cboConfigHotelIconID.Items.Add(dgvHsImageInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        ' Reselects the earlier choice if it is still in the rebuilt list. This keeps the choice
        ' when new pool entries appear after it.
        cboConfigHotelIconID.SelectedItem = szPrevIconId
    End Sub

    Private Sub cboConfigWallpaperIDNormal_DropDown(sender As Object, e As System.EventArgs) Handles cboConfigWallpaperIDNormal.DropDown
        Dim szPrevWallpaperId As String = cboConfigWallpaperIDNormal.SelectedItem
        Dim aryHsImageId As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuImageID))

        cboConfigWallpaperIDNormal.Items.Clear()

        For Each iId As Object In aryHsImageId
            cboConfigWallpaperIDNormal.Items.Add(iId.ToString)
        Next

        If dgvHsImageInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsImageInfo.Rows.Count - 1
                cboConfigWallpaperIDNormal.Items.Add(dgvHsImageInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        cboConfigWallpaperIDNormal.SelectedItem = szPrevWallpaperId
    End Sub

    Private Sub cboConfigWallpaperIDCall_DropDown(sender As Object, e As System.EventArgs) Handles cboConfigWallpaperIDCall.DropDown
        Dim szPrevWallpaperId As String = cboConfigWallpaperIDCall.SelectedItem
        Dim aryHsImageId As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuImageID))

        cboConfigWallpaperIDCall.Items.Clear()

        For Each iId As Object In aryHsImageId
            cboConfigWallpaperIDCall.Items.Add(iId.ToString)
        Next

        If dgvHsImageInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsImageInfo.Rows.Count - 1
                cboConfigWallpaperIDCall.Items.Add(dgvHsImageInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        cboConfigWallpaperIDCall.SelectedItem = szPrevWallpaperId
    End Sub

    ''' <summary>
    ''' Same rebuild pattern as the image lists, but built from the text ID enum and the text pool
    ''' grid.
    ''' </summary>
    Private Sub cboConfigVoicemailMsgID_DropDown(sender As Object, e As System.EventArgs) Handles cboConfigVoicemailMsgID.DropDown
        Dim szPrevVoicemailMsgId As String = cboConfigVoicemailMsgID.SelectedItem
        Dim aryHsTextIdID As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuTextID))

        cboConfigVoicemailMsgID.Items.Clear()

        For Each iId As Object In aryHsTextIdID
            cboConfigVoicemailMsgID.Items.Add(iId.ToString)
        Next

        If dgvHsLangTextInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsLangTextInfo.Rows.Count - 1
                cboConfigVoicemailMsgID.Items.Add(dgvHsLangTextInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        cboConfigVoicemailMsgID.SelectedItem = szPrevVoicemailMsgId
    End Sub

    ''' <summary>
    ''' Shares oOpenImageFileDialog and m_szOpenImageDialogPath with the image Add button, so each
    ''' dialog opens in the folder last used by either one.
    ''' </summary>
    Private Sub LoadConfigFileToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles LoadConfigFileToolStripMenuItem.Click
        oOpenImageFileDialog.InitialDirectory = m_szOpenImageDialogPath
        oOpenImageFileDialog.Title = "Select a handset config file"
        oOpenImageFileDialog.Filter = "Config File (*.txt)|*.txt"
        oOpenImageFileDialog.RestoreDirectory = True

        If oOpenImageFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only a confirmed selection updates the remembered folder, so cancelling leaves it as
            ' it was.
            m_szOpenImageDialogPath = Path.GetDirectoryName(oOpenImageFileDialog.FileName)

            ' The editor is reset before the file is read, so loaded settings are not mixed with
            ' what was on screen. The root node and "Main Menu" are then shown so the view matches
            ' the loaded data.
            InitGenerator()
            LoadSettingsFromFile(oOpenImageFileDialog.FileName)

            TreeViewControl.SelectedNode = TreeViewControl.Nodes(0)
            SelectAndShowMenuInfo("Main Menu")

        End If

    End Sub

    ''' <summary>
    ''' Appends a custom image to the pool. Its index is the pool base when the grid is empty,
    ''' otherwise the last row's index plus one. For example, with a base of 200 and a last row of
    ''' 202, the new row gets 203 and the name "Image 4" (203 - 200 + 1).
    ''' </summary>
    Private Sub cmdHsImageAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdHsImageAdd.Click
        Dim iImagePoolIndex As Integer

        If dgvHsImageInfo.Rows.Count = 0 Then
            iImagePoolIndex = m_iImagePoolIndexBase
        Else
            ' Only the last row is used, not the highest index. Removing the last row lets its
            ' index be issued again, while removing a middle row leaves a gap in the names.
            iImagePoolIndex = dgvHsImageInfo.Rows(dgvHsImageInfo.Rows.Count - 1).Cells(0).Value + 1
        End If

        oOpenImageFileDialog.InitialDirectory = m_szOpenImageDialogPath
        oOpenImageFileDialog.Title = "Select an image file"
        oOpenImageFileDialog.Filter = "Bitmap (*.bmp)|*.bmp"
        oOpenImageFileDialog.RestoreDirectory = True

        If oOpenImageFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            m_szOpenImageDialogPath = Path.GetDirectoryName(oOpenImageFileDialog.FileName)

            Dim oImageFileInfo As FileInfo = New FileInfo(oOpenImageFileDialog.FileName)

            ' The size limit is checked on the file's length in bytes before anything is added, so
            ' an oversized image changes neither the grid nor the pool dictionary.
            If oImageFileInfo.Length > 1769472 Then
                MsgBox("The image size is too large." + vbCrLf + "The maximum size is 1,769,472 bytes.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Else
                ' Grid columns are: 0 pool index, 1 display name, 2 file name, 3 full path. The
                ' dictionary entry below uses the same index and name, so the two stay matched.
                dgvHsImageInfo.Rows.Add(iImagePoolIndex, "Image " + CStr(iImagePoolIndex - m_iImagePoolIndexBase + 1), Path.GetFileName(oOpenImageFileDialog.FileName), oOpenImageFileDialog.FileName)
                m_dictHsMenuCustomImagePool.Add(iImagePoolIndex, "Image " + CStr(iImagePoolIndex - m_iImagePoolIndexBase + 1))
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes the selected custom image, then clears every reference to it. This covers the three
    ''' config lists, every stored menu record, and the current menu's image lists and text boxes.
    ''' </summary>
    Private Sub cmdHsImageRemove_Click(sender As System.Object, e As System.EventArgs) Handles cmdHsImageRemove.Click
        Dim stHsMenuInfo As New stHsMenuInfoStruct
        Dim iImagePoolIndex As Integer
        Dim szImageName As String
        Dim iRemovedImageID As Integer
        Dim szPrevImageID As String

        ' An empty grid has no current row, so the handler leaves before CurrentRow is read.
        If dgvHsImageInfo.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The ID and name are read before RemoveAt, because after removal CurrentRow points to a
        ' different row.
        iRemovedImageID = dgvHsImageInfo.Rows(dgvHsImageInfo.CurrentRow.Index).Cells(0).Value
        szImageName = dgvHsImageInfo.Rows(dgvHsImageInfo.CurrentRow.Index).Cells(1).Value
        m_dictHsMenuCustomImagePool.Remove(dgvHsImageInfo.Rows(dgvHsImageInfo.CurrentRow.Index).Cells(0).Value)
        dgvHsImageInfo.Rows.RemoveAt(dgvHsImageInfo.CurrentRow.Index)

        'Refresh All Comboboxes of Image
        'Hotel Icon ID
        szPrevImageID = cboConfigHotelIconID.Text
        ' The three lists are rebuilt now instead of waiting for their next DropDown, so a shown
        ' selection of the removed image is replaced at once.
        cboConfigHotelIconID.Items.Clear()
        Dim aryHsImageId As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuImageID))

        For Each szId As Object In aryHsImageId
            cboConfigHotelIconID.Items.Add(szId.ToString)
        Next

        ' Selects the last enum item before the custom names are added. The list therefore always
        ' has a selection, even when neither branch below finds a match.
        cboConfigHotelIconID.SelectedIndex = cboConfigHotelIconID.Items.Count - 1

        For iImagePoolIndex = 0 To dgvHsImageInfo.Rows.Count - 1
            cboConfigHotelIconID.Items.Add(dgvHsImageInfo.Rows(iImagePoolIndex).Cells(1).Value)
        Next

        ' The removed name was selected, so the list falls back to the default image ID. Otherwise
        ' the earlier selection, which is still present, is restored.
        If szImageName = szPrevImageID Then
            cboConfigHotelIconID.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        Else
            cboConfigHotelIconID.SelectedItem = szPrevImageID
        End If

        'Wallpaper ID for Normal
        szPrevImageID = cboConfigWallpaperIDNormal.Text
        cboConfigWallpaperIDNormal.Items.Clear()

        For Each szId As Object In aryHsImageId
            cboConfigWallpaperIDNormal.Items.Add(szId.ToString)
        Next

        cboConfigWallpaperIDNormal.SelectedIndex = cboConfigWallpaperIDNormal.Items.Count - 1

        For iImagePoolIndex = 0 To dgvHsImageInfo.Rows.Count - 1
            cboConfigWallpaperIDNormal.Items.Add(dgvHsImageInfo.Rows(iImagePoolIndex).Cells(1).Value)
        Next

        If szImageName = szPrevImageID Then
            cboConfigWallpaperIDNormal.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        Else
            cboConfigWallpaperIDNormal.SelectedItem = szPrevImageID
        End If

        'Wallpaper ID for Call
        szPrevImageID = cboConfigWallpaperIDCall.Text
        cboConfigWallpaperIDCall.Items.Clear()

        For Each szId As Object In aryHsImageId
            cboConfigWallpaperIDCall.Items.Add(szId.ToString)
        Next

        cboConfigWallpaperIDCall.SelectedIndex = cboConfigWallpaperIDCall.Items.Count - 1

        For iImagePoolIndex = 0 To dgvHsImageInfo.Rows.Count - 1
            cboConfigWallpaperIDCall.Items.Add(dgvHsImageInfo.Rows(iImagePoolIndex).Cells(1).Value)
        Next

        If szImageName = szPrevImageID Then
            cboConfigWallpaperIDCall.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        Else
            cboConfigWallpaperIDCall.SelectedItem = szPrevImageID
        End If

        'Verify all removed image setting in Front-End Menu Setting dictionary
        Dim tagIndex As Object
        Dim tagValue As String
        ' Each menu name found through the tree tag dictionary is looked up, and any image or
        ' selected image equal to the removed pool index is reset to the default. The loop runs
        ' only when the tag dictionary has more than one entry.
        If m_dictTreeTagToMenuName.Count > 1 Then
            tagIndex = m_dictTreeTagToMenuName.Keys
            For Each tagValue In tagIndex
                stHsMenuInfo = m_dictHsMenuNameToMenuInfo.Item(m_dictTreeTagToMenuName.Item(tagValue))

                If stHsMenuInfo.iImage = iRemovedImageID Then
                    stHsMenuInfo.iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT
                End If

                If stHsMenuInfo.iImageSel = iRemovedImageID Then
                    stHsMenuInfo.iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT
                End If

                ' The updated record is written back by removing the key and adding it again, so
                ' the dictionary holds the reset values.
                m_dictHsMenuNameToMenuInfo.Remove(m_dictTreeTagToMenuName.Item(tagValue))
                m_dictHsMenuNameToMenuInfo.Add(m_dictTreeTagToMenuName.Item(tagValue), stHsMenuInfo)
            Next
        End If

        ' These lists and text boxes show the menu being edited. They are matched by display name,
        ' not by index, and reset to the default name.
        If cboHsMenuConfigImageID.SelectedItem = szImageName Then
            cboHsMenuConfigImageID.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        End If

        If cboHsMenuImageSelID.SelectedItem = szImageName Then
            cboHsMenuImageSelID.SelectedItem = "MMC_IMAGE_ID_DEFAULT"
        End If

        If txtHsImage.Text = szImageName Then
            txtHsImage.Text = "MMC_IMAGE_ID_DEFAULT"
        End If

        If txtHsImageSelect.Text = szImageName Then
            txtHsImageSelect.Text = "MMC_IMAGE_ID_DEFAULT"
        End If

    End Sub

    ''' <summary>
    ''' Uses the same index rule as image Add, against the text pool base. The new row's text column
    ''' starts as an empty string for the user to fill in.
    ''' </summary>
    Private Sub cmdHsLangTextAdd_Click(sender As System.Object, e As System.EventArgs) Handles cmdHsLangTextAdd.Click
        Dim iTextPoolIndex As Integer

        If dgvHsLangTextInfo.Rows.Count = 0 Then
            iTextPoolIndex = m_iTextPPoolIndexBase
        Else
            iTextPoolIndex = dgvHsLangTextInfo.Rows(dgvHsLangTextInfo.Rows.Count - 1).Cells(0).Value + 1
        End If

        dgvHsLangTextInfo.Rows.Add(iTextPoolIndex, "Text " + CStr(iTextPoolIndex - m_iTextPPoolIndexBase + 1), "")
        m_dictHsMenuCustomTextPool.Add(iTextPoolIndex, "Text " + CStr(iTextPoolIndex - m_iTextPPoolIndexBase + 1))

    End Sub

    ''' <summary>
    ''' Mirrors image removal for custom texts. It resets the voicemail message list and, in every
    ''' stored menu record, the title, soft key and pre-dial message IDs that equal the removed
    ''' index.
    ''' </summary>
    Private Sub cmdHsLangTextRemove_Click(sender As System.Object, e As System.EventArgs) Handles cmdHsLangTextRemove.Click
        Dim stHsMenuInfo As New stHsMenuInfoStruct
        Dim szTextName As String
        Dim iRemovedTextID As Integer
        Dim szPrevTextID As String

        ' An empty grid has no current row, so the handler leaves before CurrentRow is read.
        If dgvHsLangTextInfo.Rows.Count = 0 Then
            Exit Sub
        End If

        iRemovedTextID = dgvHsLangTextInfo.Rows(dgvHsLangTextInfo.CurrentRow.Index).Cells(0).Value
        szTextName = dgvHsLangTextInfo.Rows(dgvHsLangTextInfo.CurrentRow.Index).Cells(1).Value
        m_dictHsMenuCustomTextPool.Remove(dgvHsLangTextInfo.Rows(dgvHsLangTextInfo.CurrentRow.Index).Cells(0).Value)
        dgvHsLangTextInfo.Rows.RemoveAt(dgvHsLangTextInfo.CurrentRow.Index)

        'Refresh All Combobxes of Text
        'Voicemail Message ID
        szPrevTextID = cboConfigVoicemailMsgID.Text
        cboConfigVoicemailMsgID.Items.Clear()
        Dim aryHsTextId As Array = System.Enum.GetValues(GetType(CynoRel.HsMenuTextID))

        For Each szId As Object In aryHsTextId
            cboConfigVoicemailMsgID.Items.Add(szId.ToString)
        Next

        ' As with the image lists, the last enum item is selected first, so the list always ends
        ' with a selection.
        cboConfigVoicemailMsgID.SelectedIndex = cboConfigVoicemailMsgID.Items.Count - 1

        For iTextPoolIndex = 0 To dgvHsLangTextInfo.Rows.Count - 1
            cboConfigVoicemailMsgID.Items.Add(dgvHsLangTextInfo.Rows(iTextPoolIndex).Cells(1).Value)
        Next

        If szTextName = szPrevTextID Then
            cboConfigVoicemailMsgID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        Else
            cboConfigVoicemailMsgID.SelectedItem = szPrevTextID
        End If

        'Verify all removed text setting in Front-End Menu Setting dictionary
        Dim tagIndex As Object
        Dim tagValue As String
        ' The loop runs only when the tag dictionary has more than one entry. Each matched record
        ' is written back by removing and re-adding its menu name.
        If m_dictTreeTagToMenuName.Count > 1 Then
            tagIndex = m_dictTreeTagToMenuName.Keys
            For Each tagValue In tagIndex
                stHsMenuInfo = m_dictHsMenuNameToMenuInfo.Item(m_dictTreeTagToMenuName.Item(tagValue))

                If stHsMenuInfo.iTitleID = iRemovedTextID Then
                    stHsMenuInfo.iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT
                End If

                If stHsMenuInfo.iSoftkeyID = iRemovedTextID Then
                    stHsMenuInfo.iSoftkeyID = HsMenuTextID.MMC_TEXT_ID_DEFAULT
                End If

                If stHsMenuInfo.iPredialMsgID = iRemovedTextID Then
                    stHsMenuInfo.iPredialMsgID = HsMenuTextID.MMC_TEXT_ID_DEFAULT
                End If

                m_dictHsMenuNameToMenuInfo.Remove(m_dictTreeTagToMenuName.Item(tagValue))
                m_dictHsMenuNameToMenuInfo.Add(m_dictTreeTagToMenuName.Item(tagValue), stHsMenuInfo)
            Next
        End If

        ' These lists and text boxes show the menu being edited and are matched by the removed
        ' text's display name.
        If cboHsMenuConfigTitleID.SelectedItem = szTextName Then
            cboHsMenuConfigTitleID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        End If

        If cboHsMenuConfigSoftKeyID.SelectedItem = szTextName Then
            cboHsMenuConfigSoftKeyID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        End If

        If cboHsDialMsgID.SelectedItem = szTextName Then
            cboHsDialMsgID.SelectedItem = "MMC_TEXT_ID_DEFAULT"
        End If

        If txtHsTitleID.Text = szTextName Then
            txtHsTitleID.Text = "MMC_TEXT_ID_DEFAULT"
        End If
        If txtHsSoftKeyID.Text = szTextName Then
            txtHsSoftKeyID.Text = "MMC_TEXT_ID_DEFAULT"
        End If
        If txtHsMenuShowPreDialMsgID.Text = szTextName Then
            txtHsMenuShowPreDialMsgID.Text = "MMC_TEXT_ID_DEFAULT"
        End If

    End Sub

    ''' <summary>
    ''' Shows the panels that match the selected menu type. The general panel is always placed at
    ''' (23,250). At most one extra panel goes at (23,402): the pre-dial message panel for the four
    ''' pre-dial types, the speed dial panel for SPDIAL, and the dial number panel for DIAL. An
    ''' index that matches no branch leaves the panels unchanged.
    ''' </summary>
    Private Sub cboHsMenuType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboHsMenuType.SelectedIndexChanged
        ' Each enum name is turned into a list index before the compare. VB's Or evaluates both
        ' sides, so every conversion in a condition runs.
        If (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_SUBMENU.ToString)) Or (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_FULLMENU.ToString)) Then
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_PREDIAL.ToString)) Or _
            (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_PREDIAL_ROOM.ToString)) Or _
            (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_PREDIAL_LOCAL.ToString)) Or _
            (cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_PREDIAL_IDD.ToString)) Then
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPreDialMsgIDPanel.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = True
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_SPDIAL.ToString) Then
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigSpDialID.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = True
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        ElseIf cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_DIAL.ToString) Then
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigDialNumPanel.Location = New Point(23, 402)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = True
        ElseIf cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_RESTAURANTS.ToString) Or cboHsMenuType.SelectedIndex = ConvertHsMenuTypeToComboboxIndex(HsMenuType.MENU_TYPE_VOICE_MESSAGE.ToString) Then
            pHsMenuConfigPanel.Location = New Point(23, 250)
            pHsMenuConfigPanel.Visible = True
            pHsMenuConfigSpDialID.Visible = False
            pHsMenuConfigPreDialMsgIDPanel.Visible = False
            pHsMenuConfigDialNumPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Passes True so the earlier title selection is restored after the rebuild.
    ''' </summary>
    Private Sub cboHsMenuConfigTitleID_DropDown(sender As Object, e As System.EventArgs) Handles cboHsMenuConfigTitleID.DropDown
        cboHsMenuConfigTitleIDDropDownAction(True)
    End Sub

    ''' <summary>
    ''' bNeedSelect lets a caller refill the list without restoring the earlier selection. With
    ''' False the list ends with nothing selected, because Items.Clear drops the selection.
    ''' </summary>
    Private Sub cboHsMenuConfigTitleIDDropDownAction(bNeedSelect As Boolean)
        Dim szPrevTitleId As String = cboHsMenuConfigTitleID.SelectedItem
        Dim aryHsTextId As Array = GetType(CynoRel.HsMenuTextID).GetEnumValues

        cboHsMenuConfigTitleID.Items.Clear()

        ' Each enum value is read as an Integer and cast back to the enum to get its name. This
        ' gives the same names as the ToString calls in the other handlers.
        For Each iId As Integer In aryHsTextId
            cboHsMenuConfigTitleID.Items.Add(CType(iId, CynoRel.HsMenuTextID).ToString)
        Next

        If dgvHsLangTextInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsLangTextInfo.Rows.Count - 1
                cboHsMenuConfigTitleID.Items.Add(dgvHsLangTextInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        If bNeedSelect Then
            cboHsMenuConfigTitleID.SelectedItem = szPrevTitleId
        End If
    End Sub

    ''' <summary>
    ''' Passes True so the earlier soft key selection is restored after the rebuild.
    ''' </summary>
    Private Sub cboHsMenuConfigSoftKeyID_DropDown(sender As Object, e As System.EventArgs) Handles cboHsMenuConfigSoftKeyID.DropDown
        cboHsMenuConfigSoftKeyIDDropDownAction(True)
    End Sub

    ''' <summary>
    ''' Same rebuild as the title list, including the bNeedSelect switch for restoring the earlier
    ''' selection.
    ''' </summary>
    Private Sub cboHsMenuConfigSoftKeyIDDropDownAction(bNeedSelect As Boolean)
        Dim szPrevSoftKeyId As String = cboHsMenuConfigSoftKeyID.SelectedItem
        Dim aryHsTextID As Array = GetType(CynoRel.HsMenuTextID).GetEnumValues

        cboHsMenuConfigSoftKeyID.Items.Clear()

        For Each iId As Integer In aryHsTextID
            cboHsMenuConfigSoftKeyID.Items.Add(CType(iId, CynoRel.HsMenuTextID).ToString)
        Next

        If dgvHsLangTextInfo.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dgvHsLangTextInfo.Rows.Count - 1
                cboHsMenuConfigSoftKeyID.Items.Add(dgvHsLangTextInfo.Rows(iCnt).Cells(1).Value)
            Next
        End If

        If bNeedSelect Then
            cboHsMenuConfigSoftKeyID.SelectedItem = szPrevSoftKeyId
        End If
    End Sub

    ''' <summary>
    ''' Passes True to the image ID action, as the title and soft key handlers do.
    ''' </summary>
    Private Sub cboHsMenuConfigImageID_DropDown(sender As Object, e As System.EventArgs) Handles cboHsMenuConfigImageID.DropDown
        cboHsMenuConfigImageIDDropDownAction(True)
    End Sub


End Class
