' Loads a handset configuration text file into the form's grids, lookup dictionaries, combo boxes,
' checkboxes and menu tree, and handles the colour and tree editing controls that use that state.
' LoadSettingsFromFile reads every line once, keeps a key/value dictionary of the settings plus
' the raw lines, and fills the image pool and text pool before decoding menus, because menu fields
' refer to pool entries by key. The menu tree section yields m_dictTreeTagToMenuName, which sets
' how many menus are decoded and is then passed to LoadNewTree to build the TreeView. Colour
' strings kept in m_dictHsColor are shared by SetColorPreview, the option button handlers and the
' colour dialog handler, all using the same 0x00BBGGRR layout.
Imports System.IO
Imports System.Text
Imports SpreadsheetLight
Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    Private Sub LoadSettingsFromFile(ByVal szFilePath As String)
        ' The file is decoded as UTF-8, and the reader is closed before any parsing, so all later
        ' work runs on the oDataList copy of the lines and on dictSetting.
        Dim oReader As New StreamReader(szFilePath, Encoding.UTF8)
        Dim szData As String
        Dim oDataList As New ArrayList
        Dim i As Integer
        Dim bFlag As Boolean = False
        Dim szAry() As String
        Dim dictSetting As New Dictionary(Of String, String)

        Do
            szData = oReader.ReadLine
            If szData IsNot Nothing Then
                oDataList.Add(szData)
                ' Trimmed lines that begin with an apostrophe or a hash are skipped as comments. A
                ' line counts as a setting only if an equals sign appears after its first
                ' character. Only the text before the first '=' becomes the key and only the text
                ' up to any second '=' becomes the value. When a key is repeated, the first
                ' occurrence wins.
                If Not (szData.Trim.IndexOf("'") = 0 Or szData.Trim.IndexOf("#") = 0) Then
                    If szData.Trim.IndexOf("=") > 0 Then
                        szAry = szData.Trim.Split("=")
                        If Not dictSetting.ContainsKey(szAry(0)) Then
                            dictSetting.Add(szAry(0), szAry(1))
                        End If
                    End If
                End If
            End If
        Loop Until szData Is Nothing
        oReader.Close()
        oReader.Dispose()

        ' The untrimmed line must equal the start marker exactly. If it never does, the method
        ' stops here and none of the form's state is touched.
        For i = 0 To oDataList.Count - 1
            If oDataList(i) = "[HS_MENU_TREE_START]" Then
                bFlag = True
            End If
        Next

        If bFlag = False Then
            MsgBox("The handset config file is not valid.", MsgBoxStyle.OkOnly, g_szMsgBoxTitle)
            Exit Sub
        End If

        ' Image index i maps to pool ID m_iImagePoolIndexBase + i - 1. For example, image_1 with a
        ' base of 100 becomes ID 100. The loop bound is the total number of settings, so any image
        ' index from 0 up to that count is reached.
        m_dictHsMenuCustomImagePool.Clear()
        For i = 0 To dictSetting.Count - 1
            ' A ".name" entry decides whether the image joins the pool, and a ".path" entry
            ' decides whether it gets a grid row. The pool value is always the ".key" setting, so
            ' the ".key" entry must exist whenever either of the other two does.
            If dictSetting.ContainsKey("image_" & i & ".name") Then
                m_dictHsMenuCustomImagePool.Add(m_iImagePoolIndexBase + i - 1, dictSetting("image_" & i & ".key"))
            End If
            If dictSetting.ContainsKey("image_" & i & ".path") Then
                dgvHsImageInfo.Rows.Add(New Object() {m_iImagePoolIndexBase + i - 1, dictSetting("image_" & i & ".key"), Path.GetFileName(dictSetting("image_" & i & ".path")), dictSetting("image_" & i & ".path")})
            End If
        Next

        Dim j As Integer
        Dim szTextAry(6) As String

        ' Each text index i can carry up to six language strings. The pool entry base + i - 1 is
        ' added once, on the first language found. ReDim clears szTextAry for every i, and slot 0
        ' is never used.
        m_dictHsMenuCustomTextPool.Clear()
        For i = 0 To dictSetting.Count - 1
            ReDim szTextAry(6)
            For j = 1 To 6
                If dictSetting.ContainsKey("text_" & i & ".lang_" & j) Then
                    If Not m_dictHsMenuCustomTextPool.ContainsKey(m_iTextPPoolIndexBase + i - 1) Then
                        m_dictHsMenuCustomTextPool.Add(m_iTextPPoolIndexBase + i - 1, dictSetting("text_" & i & ".key"))
                    End If
                    szTextAry(j) = dictSetting("text_" & i & ".lang_" & j)
                    ' A grid row is added only when lang_6 is present. Languages missing before it
                    ' stay Nothing in the row. For example, text_2 with lang_1 to lang_6 becomes
                    ' row ID base + 1 holding the six strings in order.
                    If j = 6 Then
                        dgvHsLangTextInfo.Rows.Add(New Object() {m_iTextPPoolIndexBase + i - 1, dictSetting("text_" & i & ".key"), szTextAry(1), szTextAry(2), szTextAry(3), szTextAry(4), szTextAry(5), szTextAry(6)})
                    End If
                End If
            Next
        Next

        ' Lines strictly between the start and end markers become tag-to-name pairs. The end check
        ' runs before the start marker sets bFlag, so the marker line itself is never split. A
        ' repeated tag makes Dictionary.Add throw.
        bFlag = False
        m_dictTreeTagToMenuName.Clear()
        For i = 0 To oDataList.Count - 1
            If oDataList(i) = "[HS_MENU_TREE_END]" Then
                Exit For
            ElseIf bFlag = True Then
                szAry = oDataList(i).split("=")
                m_dictTreeTagToMenuName.Add(szAry(0), szAry(1))
            End If
            If oDataList(i) = "[HS_MENU_TREE_START]" Then
                bFlag = True
            End If
        Next

        Dim stHsMenuInfo As stHsMenuInfoStruct
        Dim enumKey

        i = 0
        m_dictHsMenuNameToMenuInfo.Clear()
        enumKey = dictSetting.keys
        ' Menus are numbered 1 to the number of tree entries. Every setting key is scanned for
        ' each number, and a key such as "menu_3.Type" splits into "menu_3" and "Type", selecting
        ' the field to fill in the new struct.
        For i = 1 To m_dictTreeTagToMenuName.Count
            stHsMenuInfo = New stHsMenuInfoStruct
            For Each szKey As String In enumKey
                If szKey.IndexOf(".") > 0 Then
                    szAry = szKey.Split(".")
                    If (szAry(0) = "menu_" & i) Then
                        If (szAry(1) = "MenuName") Then
                            stHsMenuInfo.szMenuName = dictSetting(szKey)
                        ElseIf (szAry(1) = "Type") Then
                            stHsMenuInfo.iMenuType = ConvertHsComboboxIndexToMenuTypeValue(dictSetting(szKey))
                        ElseIf (szAry(1) = "TitleID") Then
                            ' Title, softkey and predial IDs first look for a custom text pool
                            ' entry whose key string equals the setting. The first pool ID found
                            ' in key order is used. Only when no entry matches is the value passed
                            ' to ConvertHsComboboxIndexToTextIDValue.
                            If m_dictHsMenuCustomTextPool.ContainsValue(dictSetting(szKey)) Then
                                Dim lookup
                                lookup = m_dictHsMenuCustomTextPool.Keys
                                For Each key As Integer In lookup
                                    If m_dictHsMenuCustomTextPool(key) = dictSetting(szKey) Then
                                        stHsMenuInfo.iTitleID = key
                                        Exit For
                                    End If
                                Next
                            Else
                                stHsMenuInfo.iTitleID = ConvertHsComboboxIndexToTextIDValue(dictSetting(szKey))
                            End If
                        ElseIf szAry(1) = "Image" Then
                            ' Image and selected-image IDs resolve the same way against the custom
                            ' image pool, falling back to ConvertHsComboboxIndexToImageValue when
                            ' no pool entry matches.
                            If m_dictHsMenuCustomImagePool.ContainsValue(dictSetting(szKey)) Then
                                Dim lookup
                                lookup = m_dictHsMenuCustomImagePool.Keys
                                For Each key As Integer In lookup
                                    If m_dictHsMenuCustomImagePool(key) = dictSetting(szKey) Then
                                        stHsMenuInfo.iImage = key
                                        Exit For
                                    End If
                                Next
                            Else
                                stHsMenuInfo.iImage = ConvertHsComboboxIndexToImageValue(dictSetting(szKey))
                            End If
                        ElseIf (szAry(1) = "ImageSel") Then
                            If m_dictHsMenuCustomImagePool.ContainsValue(dictSetting(szKey)) Then
                                Dim lookup
                                lookup = m_dictHsMenuCustomImagePool.Keys
                                For Each key As Integer In lookup
                                    If m_dictHsMenuCustomImagePool(key) = dictSetting(szKey) Then
                                        stHsMenuInfo.iImageSel = key
                                        Exit For
                                    End If
                                Next
                            Else
                                stHsMenuInfo.iImageSel = ConvertHsComboboxIndexToImageValue(dictSetting(szKey))
                            End If
                        ElseIf (szAry(1) = "SoftkeyID") Then
                            If m_dictHsMenuCustomTextPool.ContainsValue(dictSetting(szKey)) Then
                                Dim lookup
                                lookup = m_dictHsMenuCustomTextPool.Keys
                                For Each key As Integer In lookup
                                    If m_dictHsMenuCustomTextPool(key) = dictSetting(szKey) Then
                                        stHsMenuInfo.iSoftkeyID = key
                                        Exit For
                                    End If
                                Next
                            Else
                                stHsMenuInfo.iSoftkeyID = ConvertHsComboboxIndexToTextIDValue(dictSetting(szKey))
                            End If
                        ElseIf (szAry(1) = "PredialMsgID") Then
                            If m_dictHsMenuCustomTextPool.ContainsValue(dictSetting(szKey)) Then
                                Dim lookup
                                lookup = m_dictHsMenuCustomTextPool.Keys
                                For Each key As Integer In lookup
                                    If m_dictHsMenuCustomTextPool(key) = dictSetting(szKey) Then
                                        stHsMenuInfo.iPredialMsgID = key
                                        Exit For
                                    End If
                                Next
                            Else
                                stHsMenuInfo.iPredialMsgID = ConvertHsComboboxIndexToTextIDValue(dictSetting(szKey))
                            End If
                        ElseIf (szAry(1) = "SpDialID") Then
                            ' The speed dial ID must be numeric text. Convert.ToInt32 throws
                            ' FormatException otherwise.
                            stHsMenuInfo.iSpDialID = Convert.ToInt32(dictSetting(szKey))
                        ElseIf (szAry(1) = "DialNum") Then
                            stHsMenuInfo.szDialNumber = dictSetting(szKey)
                        End If
                    End If
                End If
            Next
            ' Menus are stored by name, so two menus with the same MenuName make Add throw.
            m_dictHsMenuNameToMenuInfo.Add(stHsMenuInfo.szMenuName, stHsMenuInfo)
        Next

        ' These settings are read with the dictionary indexer, which throws KeyNotFoundException
        ' for any missing key. Every setting.* key used from here on must therefore be present in
        ' the file.
        txtHsInfoHotelName.Text = dictSetting("setting.HotelName")
        txtInfoVersion.Text = dictSetting("setting.InfoVersion")

        cboHsSettingsHotelInfoMode.SelectedItem = dictSetting("setting.HotelInfoMode")
        cboHsSettingsRestaurantInfoMode.SelectedItem = dictSetting("setting.RestaurantInfoMode")
        cboHsSettingsLineMode.SelectedItem = dictSetting("setting.LineMode")
        cboHsSettingsFeaturesHotelIconMode.SelectedItem = dictSetting("setting.HotelIconMode")
        cboHsSettingsFeaturesInfoKeyMode.SelectedItem = dictSetting("setting.InfoKeyMode")

        ' The default call menu combo offers every tree tag except the root tag "menutree". It is
        ' filled before its selection is set, so the stored DefaultMenuID can match an item.
        txtDefaultMenuName.Text = dictSetting("setting.DefaultMenuID")
        enumKey = m_dictTreeTagToMenuName.Keys
        For Each szKey As String In enumKey
            If szKey <> "menutree" Then
                cboHsMenuDefaultCallMenu.Items.Add(szKey)
            End If
        Next
        cboHsMenuDefaultCallMenu.SelectedItem = dictSetting("setting.DefaultMenuID")

        ' Each feature flag is checked only for the exact, case-sensitive value "YES". Any other
        ' text unchecks the box.
        If (dictSetting("setting.PageWiseMenu") = "YES") Then
            chkSettingsFeaturesPageWiseMenu.Checked = True
        Else
            chkSettingsFeaturesPageWiseMenu.Checked = False
        End If

        If (dictSetting("setting.HomeButton") = "YES") Then
            chkSettingsFeaturesHomeButton.Checked = True
        Else
            chkSettingsFeaturesHomeButton.Checked = False
        End If

        If (dictSetting("setting.LangIcon") = "YES") Then
            chkSettingsFeaturesLangIcon.Checked = True
        Else
            chkSettingsFeaturesLangIcon.Checked = False
        End If

        If (dictSetting("setting.MenuIcon") = "YES") Then
            chkSettingsFeaturesMenuIcon.Checked = True
        Else
            chkSettingsFeaturesMenuIcon.Checked = False
        End If

        If (dictSetting("setting.DirectDial") = "YES") Then
            chkSettingsFeaturesDirectDial.Checked = True
        Else
            chkSettingsFeaturesDirectDial.Checked = False
        End If

        If (dictSetting("setting.DirectDialNumber") = "YES") Then
            chkSettingsFeaturesDirectDialNumber.Checked = True
        Else
            chkSettingsFeaturesDirectDialNumber.Checked = False
        End If

        If (dictSetting("setting.DirectDialEndKey") = "YES") Then
            chkSettingsFeaturesDirectDialEndKey.Checked = True
        Else
            chkSettingsFeaturesDirectDialEndKey.Checked = False
        End If

        If (dictSetting("setting.CallerID") = "YES") Then
            chkSettingsFeaturesCallerID.Checked = True
        Else
            chkSettingsFeaturesCallerID.Checked = False
        End If

        If (dictSetting("setting.HotelInfoInSubmenu") = "YES") Then
            chkSettingsFeaturesHotelInfoInSubmenu.Checked = True
        Else
            chkSettingsFeaturesHotelInfoInSubmenu.Checked = False
        End If

        If (dictSetting("setting.AutoAnswer") = "YES") Then
            chkSettingsFeaturesAutoAnswer.Checked = True
        Else
            chkSettingsFeaturesAutoAnswer.Checked = False
        End If

        If (dictSetting("setting.AutoHangup") = "YES") Then
            chkSettingsFeaturesAutoHangup.Checked = True
        Else
            chkSettingsFeaturesAutoHangup.Checked = False
        End If

        ' Each icon and wallpaper combo lists the enum member names first, then the custom image
        ' pool key strings. The stored setting is matched by that string, so a custom image is
        ' referred to by its key.
        Dim hotel_icon_arr As Array = [Enum].GetValues(GetType(HsMenuImageID))
        For Each item In hotel_icon_arr
            cboConfigHotelIconID.Items.Add(item.ToString())
        Next
        If m_dictHsMenuCustomImagePool.Count > 0 Then
            enumKey = m_dictHsMenuCustomImagePool.Keys
            For Each key As Integer In enumKey
                cboConfigHotelIconID.Items.Add(m_dictHsMenuCustomImagePool(key))
            Next
        End If
        cboConfigHotelIconID.SelectedItem = dictSetting("setting.HotelIconID")

        For Each item In hotel_icon_arr
            cboConfigWallpaperIDNormal.Items.Add(item.ToString())
        Next
        If m_dictHsMenuCustomImagePool.Count > 0 Then
            enumKey = m_dictHsMenuCustomImagePool.Keys
            For Each key As Integer In enumKey
                cboConfigWallpaperIDNormal.Items.Add(m_dictHsMenuCustomImagePool(key))
            Next
        End If
        cboConfigWallpaperIDNormal.SelectedItem = dictSetting("setting.WallpaperIDNormal")

        For Each item In hotel_icon_arr
            cboConfigWallpaperIDCall.Items.Add(item.ToString())
        Next
        If m_dictHsMenuCustomImagePool.Count > 0 Then
            enumKey = m_dictHsMenuCustomImagePool.Keys
            For Each key As Integer In enumKey
                cboConfigWallpaperIDCall.Items.Add(m_dictHsMenuCustomImagePool(key))
            Next
        End If
        cboConfigWallpaperIDCall.SelectedItem = dictSetting("setting.WallpaperIDCall")

        ' The voicemail message combo follows the same pattern, using text enum names followed by
        ' custom text pool keys.
        hotel_icon_arr = [Enum].GetValues(GetType(HsMenuTextID))
        For Each item In hotel_icon_arr
            cboConfigVoicemailMsgID.Items.Add(item.ToString())
        Next
        If m_dictHsMenuCustomTextPool.Count > 0 Then
            enumKey = m_dictHsMenuCustomTextPool.Keys
            For Each key As Integer In enumKey
                cboConfigVoicemailMsgID.Items.Add(m_dictHsMenuCustomTextPool(key))
            Next
        End If
        cboConfigVoicemailMsgID.SelectedItem = dictSetting("setting.VoicemailMsgID")

        ' Colour strings are kept exactly as read. The preview starts on IconBar, and later edits
        ' write back into this dictionary through cmdHsChangeColor_Click.
        m_dictHsColor.Clear()
        m_dictHsColor.Add("IconBar", dictSetting("setting.IconBar"))
        m_dictHsColor.Add("IconBarBG", dictSetting("setting.IconBarBG"))
        m_dictHsColor.Add("Body", dictSetting("setting.Body"))
        m_dictHsColor.Add("BodyIcon", dictSetting("setting.BodyIcon"))
        m_dictHsColor.Add("BodyBG", dictSetting("setting.BodyBG"))
        m_dictHsColor.Add("MenuBar", dictSetting("setting.MenuBar"))
        m_dictHsColor.Add("MenuBarBG", dictSetting("setting.MenuBarBG"))
        SetColorPreview(m_dictHsColor.Item("IconBar"))

        Dim bChecked As Boolean

        ' DisLangMask is a disable mask. A language checkbox is checked when IsBitSet reports
        ' false for its value (1, 2, 4, 8, 16 or 32). The mask must be unsigned integer text for
        ' Convert.ToUInt32.
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 1))
        chkHsEnglishEnable.Checked = bChecked
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 2))
        chkHsSChineseEnable.Checked = bChecked
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 4))
        cmdHsTChineseEnable.Checked = bChecked
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 8))
        chkHsJapaneseEnable.Checked = bChecked
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 16))
        chkHsKoreanEnable.Checked = bChecked
        bChecked = Not (IsBitSet(Convert.ToUInt32(dictSetting("setting.DisLangMask")), 32))
        chkHsPortugueseEnable.Checked = bChecked

        ' The tree is built last, from the tags collected above.
        LoadNewTree(m_dictTreeTagToMenuName)
    End Sub

    ''' <summary>
    ''' Builds the TreeView under a root node tagged "menutree". Each tag's depth is the number of
    ''' underscore-separated parts left after removing "menutree_", so "menutree_2" is level 1 and
    ''' "menutree_2_1" is level 2.
    ''' </summary>
    Private Sub LoadNewTree(ByVal dictMenu As Dictionary(Of String, String))
        TreeViewControl.Nodes.Clear()
        TreeViewControl.Nodes.Add("Main Menu")
        TreeViewControl.Nodes(0).Tag = "menutree"
        Dim oSearch As TreeNode = TreeViewControl.Nodes(0)
        Dim enumKey
        Dim szKey As String

        ' These variables always hold the last node added at each level. A new node attaches to
        ' the current node one level up, so a parent tag must be enumerated before its children. A
        ' child met before any parent at its level is added to the detached placeholder node and
        ' does not appear in the tree.
        Dim oLevel1Node As New TreeNode
        Dim oLevel2Node As New TreeNode
        Dim oLevel3Node As New TreeNode
        Dim oLevel4Node As New TreeNode
        Dim oLevel5Node As New TreeNode
        Dim oLevel6Node As New TreeNode
        Dim oLevel7Node As New TreeNode
        Dim oLevel8Node As New TreeNode
        Dim oLevel9Node As New TreeNode
        Dim oLevel10Node As New TreeNode

        enumKey = dictMenu.keys
        For Each szKey In enumKey
            If (szKey <> "menutree") Then
                Dim split() As String = szKey.Replace("menutree_", "").Split("_")
                ' Each node shows the menu name and keeps the full tag in Tag. Tags with more than
                ' ten parts match no branch and are dropped.
                If split.Length = 1 Then
                    oLevel1Node = oSearch.Nodes.Add(dictMenu(szKey))
                    oSearch.Nodes(oSearch.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 2 Then
                    oLevel2Node = oLevel1Node.Nodes.Add(dictMenu(szKey))
                    oLevel1Node.Nodes(oLevel1Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 3 Then
                    oLevel3Node = oLevel2Node.Nodes.Add(dictMenu(szKey))
                    oLevel2Node.Nodes(oLevel2Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 4 Then
                    oLevel4Node = oLevel3Node.Nodes.Add(dictMenu(szKey))
                    oLevel3Node.Nodes(oLevel3Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 5 Then
                    oLevel5Node = oLevel4Node.Nodes.Add(dictMenu(szKey))
                    oLevel4Node.Nodes(oLevel4Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 6 Then
                    oLevel6Node = oLevel5Node.Nodes.Add(dictMenu(szKey))
                    oLevel5Node.Nodes(oLevel5Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 7 Then
                    oLevel7Node = oLevel6Node.Nodes.Add(dictMenu(szKey))
                    oLevel6Node.Nodes(oLevel6Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 8 Then
                    oLevel8Node = oLevel7Node.Nodes.Add(dictMenu(szKey))
                    oLevel7Node.Nodes(oLevel7Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 9 Then
                    oLevel9Node = oLevel8Node.Nodes.Add(dictMenu(szKey))
                    oLevel8Node.Nodes(oLevel8Node.Nodes.Count - 1).Tag = szKey
                End If
                If split.Length = 10 Then
                    oLevel10Node = oLevel9Node.Nodes.Add(dictMenu(szKey))
                    oLevel9Node.Nodes(oLevel9Node.Nodes.Count - 1).Tag = szKey
                End If
            End If
        Next
        TreeViewControl.ExpandAll()
    End Sub

    ''' <summary>
    ''' Colour strings use the form 0x00BBGGRR. After "0x00" is removed, blue is read from
    ''' characters 0 to 1, green from 2 to 3 and red from 4 to 5. For example, "0x00FF8000" gives
    ''' R=0x00, G=0x80 and B=0xFF. Every occurrence of "0x00" is removed, not only the prefix.
    ''' </summary>
    Private Sub SetColorPreview(ByVal szColorString As String)
        Dim szSplit As String = szColorString.Replace("0x00", "")
        Dim iR As Integer
        Dim iG As Integer
        Dim iB As Integer
        Dim newColor As System.Drawing.Color

        iR = Convert.ToUInt16(szSplit.Substring(4, 2), 16)
        iG = Convert.ToUInt16(szSplit.Substring(2, 2), 16)
        iB = Convert.ToUInt16(szSplit.Substring(0, 2), 16)

        ' Alpha is fixed at 255, so the preview is always opaque.
        newColor = System.Drawing.Color.FromArgb(255, iR, iG, iB)
        txtShowColor.BackColor = newColor
    End Sub

    ''' <summary>
    ''' CheckedChanged is raised both when an option becomes checked and when it becomes unchecked.
    ''' These handlers show their own colour without testing Checked.
    ''' </summary>
    Private Sub optHsIconBarColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsIconBarColor.CheckedChanged
        SetColorPreview(m_dictHsColor("IconBar"))
    End Sub

    Private Sub optHsIconBarBackgroundColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsIconBarBackgroundColor.CheckedChanged
        SetColorPreview(m_dictHsColor("IconBarBG"))
    End Sub

    Private Sub optHsBodyColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsBodyColor.CheckedChanged
        SetColorPreview(m_dictHsColor("Body"))
    End Sub

    Private Sub optHsBodyIconColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsBodyIconColor.CheckedChanged
        SetColorPreview(m_dictHsColor("BodyIcon"))
    End Sub

    Private Sub optBodyBackgroundColor_CheckedChanged(sender As Object, e As EventArgs) Handles optBodyBackgroundColor.CheckedChanged
        SetColorPreview(m_dictHsColor("BodyBG"))
    End Sub

    Private Sub optHsMenuBarColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsMenuBarColor.CheckedChanged
        SetColorPreview(m_dictHsColor("MenuBar"))
    End Sub

    Private Sub optHsMenuBarBackgroundColor_CheckedChanged(sender As Object, e As EventArgs) Handles optHsMenuBarBackgroundColor.CheckedChanged
        SetColorPreview(m_dictHsColor("MenuBarBG"))
    End Sub

    Private Sub cmdHsChangeColor_Click(sender As Object, e As EventArgs) Handles cmdHsChangeColor.Click
        Dim szRadio As String = ""
        Dim szColorHex As String
        ' Cancelling the dialog leaves both the preview and the stored colours unchanged.
        If oColorDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        txtShowColor.BackColor = oColorDialog.Color
        ' The checked option button chooses which colour entry is replaced. If none is checked,
        ' szRadio stays empty and the value is stored under an empty key.
        If (optHsIconBarColor.Checked) Then
            szRadio = "IconBar"
        ElseIf (optHsIconBarBackgroundColor.Checked) Then
            szRadio = "IconBarBG"
        ElseIf (optHsBodyColor.Checked) Then
            szRadio = "Body"
        ElseIf (optHsBodyIconColor.Checked) Then
            szRadio = "BodyIcon"
        ElseIf (optBodyBackgroundColor.Checked) Then
            szRadio = "BodyBG"
        ElseIf (optHsMenuBarColor.Checked) Then
            szRadio = "MenuBar"
        ElseIf (optHsMenuBarBackgroundColor.Checked) Then
            szRadio = "MenuBarBG"
        End If
        ' Builds the same 0x00BBGGRR layout that SetColorPreview reads. Each byte is padded to two
        ' hex digits, so R=255, G=128, B=0 becomes "0x000080FF".
        szColorHex = ("0x00" & Hex(oColorDialog.Color.B).ToString().PadLeft(2, "0"c) & Hex(oColorDialog.Color.G).ToString().PadLeft(2, "0"c) & Hex(oColorDialog.Color.R).ToString().PadLeft(2, "0"c))
        m_dictHsColor(szRadio) = szColorHex
    End Sub

    '----------tab control area------------
    Private Sub frmHsConfigFileGenerate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Handset Configuration File Generator"
        ' The working folder for generated files is the HsConfig subfolder of g_szDataPath. It is
        ' set before InitGenerator runs.
        m_szFolderPath = g_szDataPath & "\HsConfig"
        InitGenerator()
    End Sub

    ''' <summary>
    ''' The New menu item resets the form through the same InitGenerator call used at load.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        InitGenerator()
    End Sub

    ''' <summary>
    ''' No Handles clause is attached, so this runs only if wired elsewhere. A new row is labelled
    ''' from the current row count, so with three rows the fourth becomes "Image 4". An empty grid
    ''' gets "Image 1".
    ''' </summary>
    Private Sub cmdHsAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgvHsImageInfo.Rows.Count > 0 Then
            dgvHsImageInfo.Rows.Add(New Object() {"Image " & CStr(dgvHsImageInfo.Rows.Count + 1), ""})
        Else
            dgvHsImageInfo.Rows.Add(New Object() {"Image 1", ""})
        End If
    End Sub

    ''' <summary>
    ''' When the grid loses focus, the last row is deselected so it is no longer shown as
    ''' highlighted.
    ''' </summary>
    Private Sub dgvHsImageInfo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvHsImageInfo.LostFocus
        If dgvHsImageInfo.Rows.Count > 0 Then
            dgvHsImageInfo.Rows(dgvHsImageInfo.Rows.Count - 1).Selected = False
        End If
    End Sub

End Class
