' Resets the configuration generator form to a fresh state for a new handset menu configuration.
' InitGenerator clears the display text boxes and the shared dictionaries, then seeds a single
' "Main Menu" submenu entry. It seeds that entry before InitMenuTree runs. It fills every
' selection combo box from literal lists, from 1 to 16, or from the HsMenuTextID and HsMenuImageID
' enums, and picks a default in each. It also loads default colour strings, enables every
' language, and finally puts the buttons and menu-info panel into the Idle state.
Partial Public Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    Private Sub InitGenerator()
        Dim stMenuInfo As stHsMenuInfoStruct = New stHsMenuInfoStruct

        ' The image open dialog starts at the root of the drive or volume holding g_szDataPath,
        ' for example C:\ when the data path is on drive C.
        m_szOpenImageDialogPath = System.IO.Directory.GetDirectoryRoot(g_szDataPath)

        '-- Default Tabpage
        txtHsMenuType.ReadOnly = True
        txtHsTitleID.ReadOnly = True
        txtHsImage.ReadOnly = True
        txtHsImageSelect.ReadOnly = True
        txtHsSoftKeyID.ReadOnly = True
        txtHsMenuShowDialNum.ReadOnly = True
        txtHsMenuShowPreDialMsgID.ReadOnly = True
        txtHsMenuShowSpDialID.ReadOnly = True
        txtDefaultMenuName.ReadOnly = True

        txtHsMenuType.Text = ""
        txtHsTitleID.Text = ""
        txtHsImage.Text = ""
        txtHsImageSelect.Text = ""
        txtHsSoftKeyID.Text = ""
        txtHsMenuShowDialNum.Text = ""
        txtHsMenuShowPreDialMsgID.Text = ""
        txtHsMenuShowSpDialID.Text = ""
        ' Hotel name and version are emptied but left editable, unlike the boxes above.
        txtHsInfoHotelName.Text = ""
        txtInfoVersion.Text = ""

        '-- Menu data
        m_dictTreeTagToMenuName.Clear()
        m_dictHsMenuNameToMenuInfo.Clear()
        m_dictHsMenuCustomImagePool.Clear()
        m_dictHsMenuCustomTextPool.Clear()
        m_dictHsColor.Clear()

        '-- Menu Tab
        stMenuInfo.szMenuName = "Main Menu"
        stMenuInfo.iMenuType = HsMenuType.MENU_TYPE_SUBMENU
        stMenuInfo.iTitleID = HsMenuTextID.MMC_TEXT_ID_DEFAULT
        stMenuInfo.iImage = HsMenuImageID.MMC_IMAGE_ID_DEFAULT
        stMenuInfo.iImageSel = HsMenuImageID.MMC_IMAGE_ID_DEFAULT
        stMenuInfo.iSoftkeyID = HsMenuTextID.MMC_TEXT_ID_DEFAULT

        ' The menu name is the key in the info dictionary, and the tree tag "menutree" maps to
        ' that same name, linking the root node to its data.
        m_dictHsMenuNameToMenuInfo.Add(stMenuInfo.szMenuName, stMenuInfo)
        m_dictTreeTagToMenuName.Add("menutree", stMenuInfo.szMenuName)

        ' Both dictionaries are filled before this call.
        InitMenuTree()

        txtDefaultMenuName.Text = "Main Menu"

        cboHsSettingsHotelInfoMode.Items.Clear()
        cboHsSettingsHotelInfoMode.Items.Add("MMC_HOTEL_INFO_MODE_ROSEWOOD")
        cboHsSettingsHotelInfoMode.Items.Add("MMC_HOTEL_INFO_MODE_LORRITRA")
        cboHsSettingsHotelInfoMode.Items.Add("MMC_HOTEL_INFO_MODE_CYNOREL_PALACE")
        cboHsSettingsHotelInfoMode.Items.Add("MMC_HOTEL_INFO_MODE_EMPTY")
        cboHsSettingsHotelInfoMode.Items.Add("MMC_HOTEL_INFO_MODE_NONE")
        ' Index 4 is the fifth item, so the hotel info mode starts as MMC_HOTEL_INFO_MODE_NONE.
        cboHsSettingsHotelInfoMode.SelectedIndex = 4

        cboHsSettingsRestaurantInfoMode.Items.Clear()
        cboHsSettingsRestaurantInfoMode.Items.Add("MMC_RESTAURANTS_INFO_MODE_HANDSET")
        cboHsSettingsRestaurantInfoMode.Items.Add("MMC_RESTAURANTS_INFO_MODE_BASE")
        ' Index 1 picks the second item, here MMC_RESTAURANTS_INFO_MODE_BASE; line mode and hotel
        ' icon mode below likewise default to MULTIPLE and LARGE.
        cboHsSettingsRestaurantInfoMode.SelectedIndex = 1

        cboHsSettingsLineMode.Items.Clear()
        cboHsSettingsLineMode.Items.Add("MMC_SYSTEM_LINE_MODE_SINGLE")
        cboHsSettingsLineMode.Items.Add("MMC_SYSTEM_LINE_MODE_MULTIPLE")
        cboHsSettingsLineMode.SelectedIndex = 1

        cboHsSettingsFeaturesHotelIconMode.Items.Clear()
        cboHsSettingsFeaturesHotelIconMode.Items.Add("MMC_HOTEL_ICON_MODE_SMALL")
        cboHsSettingsFeaturesHotelIconMode.Items.Add("MMC_HOTEL_ICON_MODE_LARGE")
        cboHsSettingsFeaturesHotelIconMode.SelectedIndex = 1

        cboHsSettingsFeaturesInfoKeyMode.Items.Clear()
        cboHsSettingsFeaturesInfoKeyMode.Items.Add("MMC_INFO_KEY_MODE_VOICEMAIL")
        cboHsSettingsFeaturesInfoKeyMode.Items.Add("MMC_INFO_KEY_MODE_SOS")
        cboHsSettingsFeaturesInfoKeyMode.SelectedIndex = 0
        '-- Settings Tab
        cboHsMenuDefaultCallMenu.Items.Clear()
        cboHsMenuDefaultCallMenu.Items.Add("MENU_DEFAULT")
        cboHsMenuDefaultCallMenu.SelectedIndex = 0

        chkSettingsFeaturesPageWiseMenu.Checked = False
        chkSettingsFeaturesHomeButton.Checked = False
        chkSettingsFeaturesLangIcon.Checked = False
        chkSettingsFeaturesMenuIcon.Checked = False

        chkSettingsFeaturesDirectDial.Checked = False
        chkSettingsFeaturesDirectDialNumber.Checked = False
        chkSettingsFeaturesDirectDialEndKey.Checked = False
        chkSettingsFeaturesCallerID.Checked = False
        chkSettingsFeaturesHotelInfoInSubmenu.Checked = False
        chkSettingsFeaturesAutoAnswer.Checked = False
        chkSettingsFeaturesAutoHangup.Checked = False

        'Color Setting
        m_dictHsColor.Add("IconBar", "0x000000FF")
        m_dictHsColor.Add("IconBarBG", "0x00000000")
        m_dictHsColor.Add("Body", "0x000000FF")
        m_dictHsColor.Add("BodyIcon", "0x00800000")
        m_dictHsColor.Add("BodyBG", "0x0000FF00")
        m_dictHsColor.Add("MenuBar", "0x000000FF")
        m_dictHsColor.Add("MenuBarBG", "0x00000000")
        txtShowColor.ReadOnly = True

        ' The icon bar option starts checked, and the preview is given the same string stored
        ' under "IconBar", so the preview and the selected option agree.
        optHsIconBarColor.Checked = True
        SetColorPreview("0x000000FF")

        cboHsMenuType.Items.Clear()
        cboHsMenuType.Items.Add("MENU_TYPE_SUBMENU")
        cboHsMenuType.Items.Add("MENU_TYPE_PREDIAL")
        cboHsMenuType.Items.Add("MENU_TYPE_PREDIAL_ROOM")
        cboHsMenuType.Items.Add("MENU_TYPE_PREDIAL_LOCAL")
        cboHsMenuType.Items.Add("MENU_TYPE_PREDIAL_IDD")
        cboHsMenuType.Items.Add("MENU_TYPE_RESTAURANTS")
        cboHsMenuType.Items.Add("MENU_TYPE_DIAL")
        cboHsMenuType.Items.Add("MENU_TYPE_SPDIAL")
        cboHsMenuType.Items.Add("MENU_TYPE_VOICE_MESSAGE")
        cboHsMenuType.Items.Add("MENU_TYPE_FULLMENU")
        ' Index 0 is MENU_TYPE_SUBMENU, which matches the root entry's type.
        cboHsMenuType.SelectedIndex = 0

        cboHsMenuConfigTitleID.Items.Clear()
        ' Enum.GetValues returns members ordered by underlying value, so selecting Items.Count - 1
        ' picks the member with the highest value. Each enum-filled combo below follows this same
        ' pattern.
        For Each objTitleID In [Enum].GetValues(GetType(HsMenuTextID))
            cboHsMenuConfigTitleID.Items.Add(objTitleID.ToString())
        Next
        cboHsMenuConfigTitleID.SelectedIndex = cboHsMenuConfigTitleID.Items.Count - 1

        cboHsMenuConfigImageID.Items.Clear()
        For Each objImageID In [Enum].GetValues(GetType(HsMenuImageID))
            cboHsMenuConfigImageID.Items.Add(objImageID.ToString())
        Next
        cboHsMenuConfigImageID.SelectedIndex = cboHsMenuConfigImageID.Items.Count - 1

        cboHsMenuImageSelID.Items.Clear()
        For Each objSelImageID In [Enum].GetValues(GetType(HsMenuImageID))
            cboHsMenuImageSelID.Items.Add(objSelImageID.ToString())
        Next
        cboHsMenuImageSelID.SelectedIndex = cboHsMenuImageSelID.Items.Count - 1

        cboHsMenuConfigSoftKeyID.Items.Clear()
        For Each objSoftkeyID In [Enum].GetValues(GetType(HsMenuTextID))
            cboHsMenuConfigSoftKeyID.Items.Add(objSoftkeyID.ToString())
        Next
        cboHsMenuConfigSoftKeyID.SelectedIndex = cboHsMenuConfigSoftKeyID.Items.Count - 1

        cboHsDialMsgID.Items.Clear()
        For Each objPreDialMsgID In [Enum].GetValues(GetType(HsMenuTextID))
            cboHsDialMsgID.Items.Add(objPreDialMsgID.ToString())
        Next
        cboHsDialMsgID.SelectedIndex = cboHsDialMsgID.Items.Count - 1

        txtHsDialNumber.Text = ""

        cboHsConfigHsSpDialID.Items.Clear()
        ' Speed dial IDs are the text "1" to "16". Index 0 selects "1".
        For iPos = 1 To 16
            cboHsConfigHsSpDialID.Items.Add(iPos.ToString())
        Next
        cboHsConfigHsSpDialID.SelectedIndex = 0

        dgvHsImageInfo.Rows.Clear()

        cboConfigHotelIconID.Items.Clear()
        For Each objImageID In [Enum].GetValues(GetType(HsMenuImageID))
            cboConfigHotelIconID.Items.Add(objImageID.ToString())
        Next
        cboConfigHotelIconID.SelectedIndex = cboConfigHotelIconID.Items.Count - 1

        cboConfigWallpaperIDNormal.Items.Clear()
        For Each objImageID In [Enum].GetValues(GetType(HsMenuImageID))
            cboConfigWallpaperIDNormal.Items.Add(objImageID.ToString())
        Next
        cboConfigWallpaperIDNormal.SelectedIndex = cboConfigWallpaperIDNormal.Items.Count - 1

        cboConfigWallpaperIDCall.Items.Clear()
        For Each objImageID In [Enum].GetValues(GetType(HsMenuImageID))
            cboConfigWallpaperIDCall.Items.Add(objImageID.ToString())
        Next
        cboConfigWallpaperIDCall.SelectedIndex = cboConfigWallpaperIDCall.Items.Count - 1


        cboConfigVoicemailMsgID.Items.Clear()
        For Each objPreDialMsgID In [Enum].GetValues(GetType(HsMenuTextID))
            cboConfigVoicemailMsgID.Items.Add(objPreDialMsgID.ToString())
        Next
        cboConfigVoicemailMsgID.SelectedIndex = cboConfigVoicemailMsgID.Items.Count - 1

        '-- available to all language by default
        m_iDisableLangMask = 0
        chkHsEnglishEnable.Checked = True
        chkHsSChineseEnable.Checked = True
        cmdHsTChineseEnable.Checked = True
        chkHsJapaneseEnable.Checked = True
        chkHsKoreanEnable.Checked = True
        chkHsPortugueseEnable.Checked = True

        dgvHsLangTextInfo.Rows.Clear()

        ' Starts at SUBMENU, the same type as the root entry and the combo's first item.
        m_lastMenuTypeSelected = HsMenuType.MENU_TYPE_SUBMENU

        TreeViewControl.Enabled = True
        ' Idle state is applied to the buttons and the menu-info panel.
        ButtonControl(GeneratorState.Idle)
        VisibleHsMenuInfo(GeneratorState.Idle)
        ' Edit and remove submenu are hidden after the Idle calls, so they end up hidden whatever
        ' those calls set.
        cmdHsEditSubMenu.Visible = False
        cmdHsRemoveSubMenu.Visible = False

        ' The form opens on the menu tab.
        TabHsMenuControl.SelectedTab = tabMenuPage
    End Sub

End Class
