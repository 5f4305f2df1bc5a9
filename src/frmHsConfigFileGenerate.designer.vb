Partial Class frmHsConfigFileGenerate
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHsInfoHotelName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtInfoVersion = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboHsSettingsFeaturesInfoKeyMode = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboHsSettingsFeaturesHotelIconMode = New System.Windows.Forms.ComboBox()
        Me.cboHsSettingsHotelInfoMode = New System.Windows.Forms.ComboBox()
        Me.cboHsSettingsRestaurantInfoMode = New System.Windows.Forms.ComboBox()
        Me.cboHsSettingsLineMode = New System.Windows.Forms.ComboBox()
        Me.TabHsMenuControl = New System.Windows.Forms.TabControl()
        Me.tabMenuPage = New System.Windows.Forms.TabPage()
        Me.cmdUpdateMenu = New System.Windows.Forms.Button()
        Me.cmdHsEditSubMenu = New System.Windows.Forms.Button()
        Me.cmdHsRemoveSubMenu = New System.Windows.Forms.Button()
        Me.pHsMenuShowSpDialIDPanel = New System.Windows.Forms.Panel()
        Me.txtHsMenuShowSpDialID = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.pHsMenuConfigSpDialID = New System.Windows.Forms.Panel()
        Me.cboHsConfigHsSpDialID = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.pHsMenuShowPreDialMsgIDPanel = New System.Windows.Forms.Panel()
        Me.txtHsMenuShowPreDialMsgID = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cmdHsAddSubMenu = New System.Windows.Forms.Button()
        Me.pHsMenuShowDialNumPanel = New System.Windows.Forms.Panel()
        Me.txtHsMenuShowDialNum = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.pHsMenuConfigDialNumPanel = New System.Windows.Forms.Panel()
        Me.txtHsDialNumber = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.pHsMenuConfigPreDialMsgIDPanel = New System.Windows.Forms.Panel()
        Me.cboHsDialMsgID = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.pHsMenuConfigPanel = New System.Windows.Forms.Panel()
        Me.cboHsMenuConfigSoftKeyID = New System.Windows.Forms.ComboBox()
        Me.cboHsMenuImageSelID = New System.Windows.Forms.ComboBox()
        Me.cboHsMenuConfigImageID = New System.Windows.Forms.ComboBox()
        Me.cboHsMenuConfigTitleID = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdSaveMenu = New System.Windows.Forms.Button()
        Me.pHsMenuConfigTypePanel = New System.Windows.Forms.Panel()
        Me.cboHsMenuType = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtHsMenuName = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pHsMenuShowRecordPanel = New System.Windows.Forms.Panel()
        Me.txtHsSoftKeyID = New System.Windows.Forms.TextBox()
        Me.txtHsImageSelect = New System.Windows.Forms.TextBox()
        Me.txtHsImage = New System.Windows.Forms.TextBox()
        Me.txtHsTitleID = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblHsMenuType = New System.Windows.Forms.Label()
        Me.txtHsMenuType = New System.Windows.Forms.TextBox()
        Me.tabSettingsPage = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdHsChangeColor = New System.Windows.Forms.Button()
        Me.txtShowColor = New System.Windows.Forms.TextBox()
        Me.optHsMenuBarBackgroundColor = New System.Windows.Forms.RadioButton()
        Me.optHsMenuBarColor = New System.Windows.Forms.RadioButton()
        Me.optBodyBackgroundColor = New System.Windows.Forms.RadioButton()
        Me.optHsBodyIconColor = New System.Windows.Forms.RadioButton()
        Me.optHsBodyColor = New System.Windows.Forms.RadioButton()
        Me.optHsIconBarBackgroundColor = New System.Windows.Forms.RadioButton()
        Me.optHsIconBarColor = New System.Windows.Forms.RadioButton()
        Me.cboHsMenuDefaultCallMenu = New System.Windows.Forms.ComboBox()
        Me.txtDefaultMenuName = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.chkSettingsFeaturesAutoHangup = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesAutoAnswer = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesHotelInfoInSubmenu = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesCallerID = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesDirectDialEndKey = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesDirectDialNumber = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesDirectDial = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesMenuIcon = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesLangIcon = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesHomeButton = New System.Windows.Forms.CheckBox()
        Me.chkSettingsFeaturesPageWiseMenu = New System.Windows.Forms.CheckBox()
        Me.tabImagePage = New System.Windows.Forms.TabPage()
        Me.cmdHsImageRemove = New System.Windows.Forms.Button()
        Me.cmdHsImageAdd = New System.Windows.Forms.Button()
        Me.dgvHsImageInfo = New System.Windows.Forms.DataGridView()
        Me.clnImageID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnImageItemNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnImageName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnImageItemFilePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cboConfigWallpaperIDCall = New System.Windows.Forms.ComboBox()
        Me.cboConfigWallpaperIDNormal = New System.Windows.Forms.ComboBox()
        Me.cboConfigHotelIconID = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.tabTextPage = New System.Windows.Forms.TabPage()
        Me.cboConfigVoicemailMsgID = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.cmdHsLangTextRemove = New System.Windows.Forms.Button()
        Me.cmdHsLangTextAdd = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dgvHsLangTextInfo = New System.Windows.Forms.DataGridView()
        Me.clnTextID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnTextNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsEnglish = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsSChinese = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsTChinese = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsJapanese = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsKorean = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnHsPortuguese = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkHsPortugueseEnable = New System.Windows.Forms.CheckBox()
        Me.chkHsKoreanEnable = New System.Windows.Forms.CheckBox()
        Me.chkHsJapaneseEnable = New System.Windows.Forms.CheckBox()
        Me.cmdHsTChineseEnable = New System.Windows.Forms.CheckBox()
        Me.chkHsSChineseEnable = New System.Windows.Forms.CheckBox()
        Me.chkHsEnglishEnable = New System.Windows.Forms.CheckBox()
        Me.TreeViewControl = New System.Windows.Forms.TreeView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadConfigFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdHsMenuGenerate = New System.Windows.Forms.Button()
        Me.oOpenImageFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.cmdHsMenuOutputFolder = New System.Windows.Forms.Button()
        Me.oColorDialog = New System.Windows.Forms.ColorDialog()
        Me.TabHsMenuControl.SuspendLayout()
        Me.tabMenuPage.SuspendLayout()
        Me.pHsMenuShowSpDialIDPanel.SuspendLayout()
        Me.pHsMenuConfigSpDialID.SuspendLayout()
        Me.pHsMenuShowPreDialMsgIDPanel.SuspendLayout()
        Me.pHsMenuShowDialNumPanel.SuspendLayout()
        Me.pHsMenuConfigDialNumPanel.SuspendLayout()
        Me.pHsMenuConfigPreDialMsgIDPanel.SuspendLayout()
        Me.pHsMenuConfigPanel.SuspendLayout()
        Me.pHsMenuConfigTypePanel.SuspendLayout()
        Me.pHsMenuShowRecordPanel.SuspendLayout()
        Me.tabSettingsPage.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabImagePage.SuspendLayout()
        CType(Me.dgvHsImageInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTextPage.SuspendLayout()
        CType(Me.dgvHsLangTextInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hotel Name:"
        '
        'txtHsInfoHotelName
        '
        Me.txtHsInfoHotelName.Location = New System.Drawing.Point(134, 14)
        Me.txtHsInfoHotelName.Name = "txtHsInfoHotelName"
        Me.txtHsInfoHotelName.Size = New System.Drawing.Size(251, 20)
        Me.txtHsInfoHotelName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Version:"
        '
        'txtInfoVersion
        '
        Me.txtInfoVersion.Location = New System.Drawing.Point(134, 43)
        Me.txtInfoVersion.Name = "txtInfoVersion"
        Me.txtInfoVersion.Size = New System.Drawing.Size(100, 20)
        Me.txtInfoVersion.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Hotel Info Mode:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Restaurant Info Mode:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 139)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Line Mode:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 204)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Info Key Mode:"
        '
        'cboHsSettingsFeaturesInfoKeyMode
        '
        Me.cboHsSettingsFeaturesInfoKeyMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsSettingsFeaturesInfoKeyMode.FormattingEnabled = True
        Me.cboHsSettingsFeaturesInfoKeyMode.Location = New System.Drawing.Point(134, 202)
        Me.cboHsSettingsFeaturesInfoKeyMode.Name = "cboHsSettingsFeaturesInfoKeyMode"
        Me.cboHsSettingsFeaturesInfoKeyMode.Size = New System.Drawing.Size(249, 21)
        Me.cboHsSettingsFeaturesInfoKeyMode.TabIndex = 21
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 171)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(89, 13)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "Hotel Icon Mode:"
        '
        'cboHsSettingsFeaturesHotelIconMode
        '
        Me.cboHsSettingsFeaturesHotelIconMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsSettingsFeaturesHotelIconMode.FormattingEnabled = True
        Me.cboHsSettingsFeaturesHotelIconMode.Location = New System.Drawing.Point(134, 168)
        Me.cboHsSettingsFeaturesHotelIconMode.Name = "cboHsSettingsFeaturesHotelIconMode"
        Me.cboHsSettingsFeaturesHotelIconMode.Size = New System.Drawing.Size(251, 21)
        Me.cboHsSettingsFeaturesHotelIconMode.TabIndex = 31
        '
        'cboHsSettingsHotelInfoMode
        '
        Me.cboHsSettingsHotelInfoMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsSettingsHotelInfoMode.FormattingEnabled = True
        Me.cboHsSettingsHotelInfoMode.Location = New System.Drawing.Point(134, 73)
        Me.cboHsSettingsHotelInfoMode.Name = "cboHsSettingsHotelInfoMode"
        Me.cboHsSettingsHotelInfoMode.Size = New System.Drawing.Size(251, 21)
        Me.cboHsSettingsHotelInfoMode.TabIndex = 38
        '
        'cboHsSettingsRestaurantInfoMode
        '
        Me.cboHsSettingsRestaurantInfoMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsSettingsRestaurantInfoMode.FormattingEnabled = True
        Me.cboHsSettingsRestaurantInfoMode.Location = New System.Drawing.Point(134, 105)
        Me.cboHsSettingsRestaurantInfoMode.Name = "cboHsSettingsRestaurantInfoMode"
        Me.cboHsSettingsRestaurantInfoMode.Size = New System.Drawing.Size(251, 21)
        Me.cboHsSettingsRestaurantInfoMode.TabIndex = 39
        '
        'cboHsSettingsLineMode
        '
        Me.cboHsSettingsLineMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsSettingsLineMode.FormattingEnabled = True
        Me.cboHsSettingsLineMode.Location = New System.Drawing.Point(134, 137)
        Me.cboHsSettingsLineMode.Name = "cboHsSettingsLineMode"
        Me.cboHsSettingsLineMode.Size = New System.Drawing.Size(251, 21)
        Me.cboHsSettingsLineMode.TabIndex = 40
        '
        'TabHsMenuControl
        '
        Me.TabHsMenuControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabHsMenuControl.Controls.Add(Me.tabMenuPage)
        Me.TabHsMenuControl.Controls.Add(Me.tabSettingsPage)
        Me.TabHsMenuControl.Controls.Add(Me.tabImagePage)
        Me.TabHsMenuControl.Controls.Add(Me.tabTextPage)
        Me.TabHsMenuControl.Location = New System.Drawing.Point(316, 29)
        Me.TabHsMenuControl.Name = "TabHsMenuControl"
        Me.TabHsMenuControl.SelectedIndex = 0
        Me.TabHsMenuControl.Size = New System.Drawing.Size(720, 640)
        Me.TabHsMenuControl.TabIndex = 1
        '
        'tabMenuPage
        '
        Me.tabMenuPage.Controls.Add(Me.cmdUpdateMenu)
        Me.tabMenuPage.Controls.Add(Me.cmdHsEditSubMenu)
        Me.tabMenuPage.Controls.Add(Me.cmdHsRemoveSubMenu)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuShowSpDialIDPanel)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuConfigSpDialID)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuShowPreDialMsgIDPanel)
        Me.tabMenuPage.Controls.Add(Me.cmdHsAddSubMenu)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuShowDialNumPanel)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuConfigDialNumPanel)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuConfigPreDialMsgIDPanel)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuConfigPanel)
        Me.tabMenuPage.Controls.Add(Me.cmdSaveMenu)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuConfigTypePanel)
        Me.tabMenuPage.Controls.Add(Me.pHsMenuShowRecordPanel)
        Me.tabMenuPage.Controls.Add(Me.lblHsMenuType)
        Me.tabMenuPage.Controls.Add(Me.txtHsMenuType)
        Me.tabMenuPage.Location = New System.Drawing.Point(4, 22)
        Me.tabMenuPage.Name = "tabMenuPage"
        Me.tabMenuPage.Size = New System.Drawing.Size(712, 614)
        Me.tabMenuPage.TabIndex = 2
        Me.tabMenuPage.Text = "Menu"
        Me.tabMenuPage.UseVisualStyleBackColor = True
        '
        'cmdUpdateMenu
        '
        Me.cmdUpdateMenu.Location = New System.Drawing.Point(130, 460)
        Me.cmdUpdateMenu.Name = "cmdUpdateMenu"
        Me.cmdUpdateMenu.Size = New System.Drawing.Size(88, 31)
        Me.cmdUpdateMenu.TabIndex = 24
        Me.cmdUpdateMenu.Text = "Update"
        Me.cmdUpdateMenu.UseVisualStyleBackColor = True
        '
        'cmdHsEditSubMenu
        '
        Me.cmdHsEditSubMenu.Location = New System.Drawing.Point(115, 568)
        Me.cmdHsEditSubMenu.Name = "cmdHsEditSubMenu"
        Me.cmdHsEditSubMenu.Size = New System.Drawing.Size(88, 31)
        Me.cmdHsEditSubMenu.TabIndex = 7
        Me.cmdHsEditSubMenu.Text = "Edit Menu"
        Me.cmdHsEditSubMenu.UseVisualStyleBackColor = True
        '
        'cmdHsRemoveSubMenu
        '
        Me.cmdHsRemoveSubMenu.Location = New System.Drawing.Point(209, 568)
        Me.cmdHsRemoveSubMenu.Name = "cmdHsRemoveSubMenu"
        Me.cmdHsRemoveSubMenu.Size = New System.Drawing.Size(88, 31)
        Me.cmdHsRemoveSubMenu.TabIndex = 4
        Me.cmdHsRemoveSubMenu.Text = "Remove Menu"
        Me.cmdHsRemoveSubMenu.UseVisualStyleBackColor = True
        '
        'pHsMenuShowSpDialIDPanel
        '
        Me.pHsMenuShowSpDialIDPanel.Controls.Add(Me.txtHsMenuShowSpDialID)
        Me.pHsMenuShowSpDialIDPanel.Controls.Add(Me.Label30)
        Me.pHsMenuShowSpDialIDPanel.Location = New System.Drawing.Point(21, 419)
        Me.pHsMenuShowSpDialIDPanel.Name = "pHsMenuShowSpDialIDPanel"
        Me.pHsMenuShowSpDialIDPanel.Size = New System.Drawing.Size(299, 35)
        Me.pHsMenuShowSpDialIDPanel.TabIndex = 23
        '
        'txtHsMenuShowSpDialID
        '
        Me.txtHsMenuShowSpDialID.BackColor = System.Drawing.Color.White
        Me.txtHsMenuShowSpDialID.Location = New System.Drawing.Point(75, 7)
        Me.txtHsMenuShowSpDialID.Name = "txtHsMenuShowSpDialID"
        Me.txtHsMenuShowSpDialID.Size = New System.Drawing.Size(205, 20)
        Me.txtHsMenuShowSpDialID.TabIndex = 1
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(2, 9)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(76, 13)
        Me.Label30.TabIndex = 0
        Me.Label30.Text = "Speed Dial ID:"
        '
        'pHsMenuConfigSpDialID
        '
        Me.pHsMenuConfigSpDialID.Controls.Add(Me.cboHsConfigHsSpDialID)
        Me.pHsMenuConfigSpDialID.Controls.Add(Me.Label24)
        Me.pHsMenuConfigSpDialID.Location = New System.Drawing.Point(354, 484)
        Me.pHsMenuConfigSpDialID.Name = "pHsMenuConfigSpDialID"
        Me.pHsMenuConfigSpDialID.Size = New System.Drawing.Size(299, 35)
        Me.pHsMenuConfigSpDialID.TabIndex = 22
        '
        'cboHsConfigHsSpDialID
        '
        Me.cboHsConfigHsSpDialID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsConfigHsSpDialID.FormattingEnabled = True
        Me.cboHsConfigHsSpDialID.Location = New System.Drawing.Point(75, 7)
        Me.cboHsConfigHsSpDialID.Name = "cboHsConfigHsSpDialID"
        Me.cboHsConfigHsSpDialID.Size = New System.Drawing.Size(88, 21)
        Me.cboHsConfigHsSpDialID.TabIndex = 1
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(2, 9)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(76, 13)
        Me.Label24.TabIndex = 0
        Me.Label24.Text = "Speed Dial ID:"
        '
        'pHsMenuShowPreDialMsgIDPanel
        '
        Me.pHsMenuShowPreDialMsgIDPanel.Controls.Add(Me.txtHsMenuShowPreDialMsgID)
        Me.pHsMenuShowPreDialMsgIDPanel.Controls.Add(Me.Label23)
        Me.pHsMenuShowPreDialMsgIDPanel.Location = New System.Drawing.Point(21, 378)
        Me.pHsMenuShowPreDialMsgIDPanel.Name = "pHsMenuShowPreDialMsgIDPanel"
        Me.pHsMenuShowPreDialMsgIDPanel.Size = New System.Drawing.Size(454, 35)
        Me.pHsMenuShowPreDialMsgIDPanel.TabIndex = 21
        '
        'txtHsMenuShowPreDialMsgID
        '
        Me.txtHsMenuShowPreDialMsgID.BackColor = System.Drawing.Color.White
        Me.txtHsMenuShowPreDialMsgID.Location = New System.Drawing.Point(75, 7)
        Me.txtHsMenuShowPreDialMsgID.Name = "txtHsMenuShowPreDialMsgID"
        Me.txtHsMenuShowPreDialMsgID.Size = New System.Drawing.Size(358, 20)
        Me.txtHsMenuShowPreDialMsgID.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(2, 9)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(75, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "PreDialMsgID:"
        '
        'cmdHsAddSubMenu
        '
        Me.cmdHsAddSubMenu.Location = New System.Drawing.Point(21, 568)
        Me.cmdHsAddSubMenu.Name = "cmdHsAddSubMenu"
        Me.cmdHsAddSubMenu.Size = New System.Drawing.Size(88, 31)
        Me.cmdHsAddSubMenu.TabIndex = 3
        Me.cmdHsAddSubMenu.Text = "Add Menu"
        Me.cmdHsAddSubMenu.UseVisualStyleBackColor = True
        '
        'pHsMenuShowDialNumPanel
        '
        Me.pHsMenuShowDialNumPanel.Controls.Add(Me.txtHsMenuShowDialNum)
        Me.pHsMenuShowDialNumPanel.Controls.Add(Me.Label21)
        Me.pHsMenuShowDialNumPanel.Location = New System.Drawing.Point(21, 337)
        Me.pHsMenuShowDialNumPanel.Name = "pHsMenuShowDialNumPanel"
        Me.pHsMenuShowDialNumPanel.Size = New System.Drawing.Size(299, 35)
        Me.pHsMenuShowDialNumPanel.TabIndex = 20
        '
        'txtHsMenuShowDialNum
        '
        Me.txtHsMenuShowDialNum.BackColor = System.Drawing.Color.White
        Me.txtHsMenuShowDialNum.Location = New System.Drawing.Point(75, 7)
        Me.txtHsMenuShowDialNum.Name = "txtHsMenuShowDialNum"
        Me.txtHsMenuShowDialNum.Size = New System.Drawing.Size(205, 20)
        Me.txtHsMenuShowDialNum.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(2, 9)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(68, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Dial Number:"
        '
        'pHsMenuConfigDialNumPanel
        '
        Me.pHsMenuConfigDialNumPanel.Controls.Add(Me.txtHsDialNumber)
        Me.pHsMenuConfigDialNumPanel.Controls.Add(Me.Label20)
        Me.pHsMenuConfigDialNumPanel.Location = New System.Drawing.Point(354, 443)
        Me.pHsMenuConfigDialNumPanel.Name = "pHsMenuConfigDialNumPanel"
        Me.pHsMenuConfigDialNumPanel.Size = New System.Drawing.Size(299, 35)
        Me.pHsMenuConfigDialNumPanel.TabIndex = 19
        '
        'txtHsDialNumber
        '
        Me.txtHsDialNumber.Location = New System.Drawing.Point(75, 7)
        Me.txtHsDialNumber.Name = "txtHsDialNumber"
        Me.txtHsDialNumber.Size = New System.Drawing.Size(205, 20)
        Me.txtHsDialNumber.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(2, 9)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(68, 13)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Dial Number:"
        '
        'pHsMenuConfigPreDialMsgIDPanel
        '
        Me.pHsMenuConfigPreDialMsgIDPanel.Controls.Add(Me.cboHsDialMsgID)
        Me.pHsMenuConfigPreDialMsgIDPanel.Controls.Add(Me.Label19)
        Me.pHsMenuConfigPreDialMsgIDPanel.Location = New System.Drawing.Point(354, 402)
        Me.pHsMenuConfigPreDialMsgIDPanel.Name = "pHsMenuConfigPreDialMsgIDPanel"
        Me.pHsMenuConfigPreDialMsgIDPanel.Size = New System.Drawing.Size(454, 35)
        Me.pHsMenuConfigPreDialMsgIDPanel.TabIndex = 18
        '
        'cboHsDialMsgID
        '
        Me.cboHsDialMsgID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsDialMsgID.FormattingEnabled = True
        Me.cboHsDialMsgID.Location = New System.Drawing.Point(75, 7)
        Me.cboHsDialMsgID.Name = "cboHsDialMsgID"
        Me.cboHsDialMsgID.Size = New System.Drawing.Size(358, 21)
        Me.cboHsDialMsgID.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "PreDialMsgID:"
        '
        'pHsMenuConfigPanel
        '
        Me.pHsMenuConfigPanel.Controls.Add(Me.cboHsMenuConfigSoftKeyID)
        Me.pHsMenuConfigPanel.Controls.Add(Me.cboHsMenuImageSelID)
        Me.pHsMenuConfigPanel.Controls.Add(Me.cboHsMenuConfigImageID)
        Me.pHsMenuConfigPanel.Controls.Add(Me.cboHsMenuConfigTitleID)
        Me.pHsMenuConfigPanel.Controls.Add(Me.Label18)
        Me.pHsMenuConfigPanel.Controls.Add(Me.Label17)
        Me.pHsMenuConfigPanel.Controls.Add(Me.Label15)
        Me.pHsMenuConfigPanel.Controls.Add(Me.Label7)
        Me.pHsMenuConfigPanel.Location = New System.Drawing.Point(354, 250)
        Me.pHsMenuConfigPanel.Name = "pHsMenuConfigPanel"
        Me.pHsMenuConfigPanel.Size = New System.Drawing.Size(454, 144)
        Me.pHsMenuConfigPanel.TabIndex = 17
        '
        'cboHsMenuConfigSoftKeyID
        '
        Me.cboHsMenuConfigSoftKeyID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuConfigSoftKeyID.FormattingEnabled = True
        Me.cboHsMenuConfigSoftKeyID.Location = New System.Drawing.Point(75, 111)
        Me.cboHsMenuConfigSoftKeyID.Name = "cboHsMenuConfigSoftKeyID"
        Me.cboHsMenuConfigSoftKeyID.Size = New System.Drawing.Size(358, 21)
        Me.cboHsMenuConfigSoftKeyID.TabIndex = 7
        '
        'cboHsMenuImageSelID
        '
        Me.cboHsMenuImageSelID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuImageSelID.FormattingEnabled = True
        Me.cboHsMenuImageSelID.Location = New System.Drawing.Point(75, 76)
        Me.cboHsMenuImageSelID.Name = "cboHsMenuImageSelID"
        Me.cboHsMenuImageSelID.Size = New System.Drawing.Size(358, 21)
        Me.cboHsMenuImageSelID.TabIndex = 6
        '
        'cboHsMenuConfigImageID
        '
        Me.cboHsMenuConfigImageID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuConfigImageID.FormattingEnabled = True
        Me.cboHsMenuConfigImageID.Location = New System.Drawing.Point(75, 43)
        Me.cboHsMenuConfigImageID.Name = "cboHsMenuConfigImageID"
        Me.cboHsMenuConfigImageID.Size = New System.Drawing.Size(358, 21)
        Me.cboHsMenuConfigImageID.TabIndex = 5
        '
        'cboHsMenuConfigTitleID
        '
        Me.cboHsMenuConfigTitleID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuConfigTitleID.FormattingEnabled = True
        Me.cboHsMenuConfigTitleID.Location = New System.Drawing.Point(75, 9)
        Me.cboHsMenuConfigTitleID.Name = "cboHsMenuConfigTitleID"
        Me.cboHsMenuConfigTitleID.Size = New System.Drawing.Size(358, 21)
        Me.cboHsMenuConfigTitleID.TabIndex = 4
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 113)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(58, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "SoftKeyID:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 79)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Image Select:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 46)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Image:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "TitleID:"
        '
        'cmdSaveMenu
        '
        Me.cmdSaveMenu.Location = New System.Drawing.Point(21, 460)
        Me.cmdSaveMenu.Name = "cmdSaveMenu"
        Me.cmdSaveMenu.Size = New System.Drawing.Size(88, 31)
        Me.cmdSaveMenu.TabIndex = 16
        Me.cmdSaveMenu.Text = "Apply"
        Me.cmdSaveMenu.UseVisualStyleBackColor = True
        '
        'pHsMenuConfigTypePanel
        '
        Me.pHsMenuConfigTypePanel.Controls.Add(Me.cboHsMenuType)
        Me.pHsMenuConfigTypePanel.Controls.Add(Me.Label14)
        Me.pHsMenuConfigTypePanel.Controls.Add(Me.txtHsMenuName)
        Me.pHsMenuConfigTypePanel.Controls.Add(Me.Label13)
        Me.pHsMenuConfigTypePanel.Location = New System.Drawing.Point(354, 155)
        Me.pHsMenuConfigTypePanel.Name = "pHsMenuConfigTypePanel"
        Me.pHsMenuConfigTypePanel.Size = New System.Drawing.Size(299, 76)
        Me.pHsMenuConfigTypePanel.TabIndex = 15
        '
        'cboHsMenuType
        '
        Me.cboHsMenuType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuType.FormattingEnabled = True
        Me.cboHsMenuType.Location = New System.Drawing.Point(75, 17)
        Me.cboHsMenuType.Name = "cboHsMenuType"
        Me.cboHsMenuType.Size = New System.Drawing.Size(205, 21)
        Me.cboHsMenuType.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Menu Type:"
        '
        'txtHsMenuName
        '
        Me.txtHsMenuName.Location = New System.Drawing.Point(75, 53)
        Me.txtHsMenuName.Name = "txtHsMenuName"
        Me.txtHsMenuName.Size = New System.Drawing.Size(205, 20)
        Me.txtHsMenuName.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(2, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Menu Name:"
        '
        'pHsMenuShowRecordPanel
        '
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.txtHsSoftKeyID)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.txtHsImageSelect)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.txtHsImage)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.txtHsTitleID)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.Label12)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.Label10)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.Label9)
        Me.pHsMenuShowRecordPanel.Controls.Add(Me.Label8)
        Me.pHsMenuShowRecordPanel.Location = New System.Drawing.Point(21, 183)
        Me.pHsMenuShowRecordPanel.Name = "pHsMenuShowRecordPanel"
        Me.pHsMenuShowRecordPanel.Size = New System.Drawing.Size(454, 144)
        Me.pHsMenuShowRecordPanel.TabIndex = 14
        '
        'txtHsSoftKeyID
        '
        Me.txtHsSoftKeyID.BackColor = System.Drawing.Color.White
        Me.txtHsSoftKeyID.Location = New System.Drawing.Point(75, 111)
        Me.txtHsSoftKeyID.Name = "txtHsSoftKeyID"
        Me.txtHsSoftKeyID.Size = New System.Drawing.Size(358, 20)
        Me.txtHsSoftKeyID.TabIndex = 21
        '
        'txtHsImageSelect
        '
        Me.txtHsImageSelect.BackColor = System.Drawing.Color.White
        Me.txtHsImageSelect.Location = New System.Drawing.Point(75, 76)
        Me.txtHsImageSelect.Name = "txtHsImageSelect"
        Me.txtHsImageSelect.Size = New System.Drawing.Size(358, 20)
        Me.txtHsImageSelect.TabIndex = 20
        '
        'txtHsImage
        '
        Me.txtHsImage.BackColor = System.Drawing.Color.White
        Me.txtHsImage.Location = New System.Drawing.Point(75, 43)
        Me.txtHsImage.Name = "txtHsImage"
        Me.txtHsImage.Size = New System.Drawing.Size(358, 20)
        Me.txtHsImage.TabIndex = 19
        '
        'txtHsTitleID
        '
        Me.txtHsTitleID.BackColor = System.Drawing.Color.White
        Me.txtHsTitleID.Location = New System.Drawing.Point(75, 9)
        Me.txtHsTitleID.Name = "txtHsTitleID"
        Me.txtHsTitleID.Size = New System.Drawing.Size(358, 20)
        Me.txtHsTitleID.TabIndex = 18
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 113)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "SoftKeyID:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 13)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Image Select:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 46)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Image:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "TitleID:"
        '
        'lblHsMenuType
        '
        Me.lblHsMenuType.AutoSize = True
        Me.lblHsMenuType.Location = New System.Drawing.Point(24, 160)
        Me.lblHsMenuType.Name = "lblHsMenuType"
        Me.lblHsMenuType.Size = New System.Drawing.Size(64, 13)
        Me.lblHsMenuType.TabIndex = 12
        Me.lblHsMenuType.Text = "Menu Type:"
        '
        'txtHsMenuType
        '
        Me.txtHsMenuType.BackColor = System.Drawing.Color.White
        Me.txtHsMenuType.Location = New System.Drawing.Point(96, 157)
        Me.txtHsMenuType.Name = "txtHsMenuType"
        Me.txtHsMenuType.Size = New System.Drawing.Size(205, 20)
        Me.txtHsMenuType.TabIndex = 13
        '
        'tabSettingsPage
        '
        Me.tabSettingsPage.Controls.Add(Me.GroupBox2)
        Me.tabSettingsPage.Controls.Add(Me.cboHsMenuDefaultCallMenu)
        Me.tabSettingsPage.Controls.Add(Me.txtDefaultMenuName)
        Me.tabSettingsPage.Controls.Add(Me.Label26)
        Me.tabSettingsPage.Controls.Add(Me.Label25)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesAutoHangup)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesAutoAnswer)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesHotelInfoInSubmenu)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesCallerID)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesDirectDialEndKey)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesDirectDialNumber)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesDirectDial)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesMenuIcon)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesLangIcon)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesHomeButton)
        Me.tabSettingsPage.Controls.Add(Me.chkSettingsFeaturesPageWiseMenu)
        Me.tabSettingsPage.Controls.Add(Me.cboHsSettingsLineMode)
        Me.tabSettingsPage.Controls.Add(Me.Label1)
        Me.tabSettingsPage.Controls.Add(Me.cboHsSettingsRestaurantInfoMode)
        Me.tabSettingsPage.Controls.Add(Me.txtHsInfoHotelName)
        Me.tabSettingsPage.Controls.Add(Me.Label16)
        Me.tabSettingsPage.Controls.Add(Me.cboHsSettingsHotelInfoMode)
        Me.tabSettingsPage.Controls.Add(Me.cboHsSettingsFeaturesInfoKeyMode)
        Me.tabSettingsPage.Controls.Add(Me.cboHsSettingsFeaturesHotelIconMode)
        Me.tabSettingsPage.Controls.Add(Me.Label11)
        Me.tabSettingsPage.Controls.Add(Me.Label2)
        Me.tabSettingsPage.Controls.Add(Me.txtInfoVersion)
        Me.tabSettingsPage.Controls.Add(Me.Label5)
        Me.tabSettingsPage.Controls.Add(Me.Label4)
        Me.tabSettingsPage.Controls.Add(Me.Label3)
        Me.tabSettingsPage.Location = New System.Drawing.Point(4, 22)
        Me.tabSettingsPage.Name = "tabSettingsPage"
        Me.tabSettingsPage.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSettingsPage.Size = New System.Drawing.Size(712, 614)
        Me.tabSettingsPage.TabIndex = 0
        Me.tabSettingsPage.Text = "Handset Settings"
        Me.tabSettingsPage.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdHsChangeColor)
        Me.GroupBox2.Controls.Add(Me.txtShowColor)
        Me.GroupBox2.Controls.Add(Me.optHsMenuBarBackgroundColor)
        Me.GroupBox2.Controls.Add(Me.optHsMenuBarColor)
        Me.GroupBox2.Controls.Add(Me.optBodyBackgroundColor)
        Me.GroupBox2.Controls.Add(Me.optHsBodyIconColor)
        Me.GroupBox2.Controls.Add(Me.optHsBodyColor)
        Me.GroupBox2.Controls.Add(Me.optHsIconBarBackgroundColor)
        Me.GroupBox2.Controls.Add(Me.optHsIconBarColor)
        Me.GroupBox2.Location = New System.Drawing.Point(365, 310)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(290, 249)
        Me.GroupBox2.TabIndex = 63
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Color"
        '
        'cmdHsChangeColor
        '
        Me.cmdHsChangeColor.Location = New System.Drawing.Point(45, 195)
        Me.cmdHsChangeColor.Name = "cmdHsChangeColor"
        Me.cmdHsChangeColor.Size = New System.Drawing.Size(88, 31)
        Me.cmdHsChangeColor.TabIndex = 8
        Me.cmdHsChangeColor.Text = "Change Color"
        Me.cmdHsChangeColor.UseVisualStyleBackColor = True
        '
        'txtShowColor
        '
        Me.txtShowColor.Location = New System.Drawing.Point(197, 79)
        Me.txtShowColor.Multiline = True
        Me.txtShowColor.Name = "txtShowColor"
        Me.txtShowColor.Size = New System.Drawing.Size(60, 60)
        Me.txtShowColor.TabIndex = 7
        '
        'optHsMenuBarBackgroundColor
        '
        Me.optHsMenuBarBackgroundColor.AutoSize = True
        Me.optHsMenuBarBackgroundColor.Location = New System.Drawing.Point(23, 164)
        Me.optHsMenuBarBackgroundColor.Name = "optHsMenuBarBackgroundColor"
        Me.optHsMenuBarBackgroundColor.Size = New System.Drawing.Size(132, 17)
        Me.optHsMenuBarBackgroundColor.TabIndex = 6
        Me.optHsMenuBarBackgroundColor.TabStop = True
        Me.optHsMenuBarBackgroundColor.Text = "Menu Bar Background"
        Me.optHsMenuBarBackgroundColor.UseVisualStyleBackColor = True
        '
        'optHsMenuBarColor
        '
        Me.optHsMenuBarColor.AutoSize = True
        Me.optHsMenuBarColor.Location = New System.Drawing.Point(23, 141)
        Me.optHsMenuBarColor.Name = "optHsMenuBarColor"
        Me.optHsMenuBarColor.Size = New System.Drawing.Size(71, 17)
        Me.optHsMenuBarColor.TabIndex = 5
        Me.optHsMenuBarColor.TabStop = True
        Me.optHsMenuBarColor.Text = "Menu Bar"
        Me.optHsMenuBarColor.UseVisualStyleBackColor = True
        '
        'optBodyBackgroundColor
        '
        Me.optBodyBackgroundColor.AutoSize = True
        Me.optBodyBackgroundColor.Location = New System.Drawing.Point(23, 118)
        Me.optBodyBackgroundColor.Name = "optBodyBackgroundColor"
        Me.optBodyBackgroundColor.Size = New System.Drawing.Size(110, 17)
        Me.optBodyBackgroundColor.TabIndex = 4
        Me.optBodyBackgroundColor.TabStop = True
        Me.optBodyBackgroundColor.Text = "Body Background"
        Me.optBodyBackgroundColor.UseVisualStyleBackColor = True
        '
        'optHsBodyIconColor
        '
        Me.optHsBodyIconColor.AutoSize = True
        Me.optHsBodyIconColor.Location = New System.Drawing.Point(23, 95)
        Me.optHsBodyIconColor.Name = "optHsBodyIconColor"
        Me.optHsBodyIconColor.Size = New System.Drawing.Size(73, 17)
        Me.optHsBodyIconColor.TabIndex = 3
        Me.optHsBodyIconColor.TabStop = True
        Me.optHsBodyIconColor.Text = "Body Icon"
        Me.optHsBodyIconColor.UseVisualStyleBackColor = True
        '
        'optHsBodyColor
        '
        Me.optHsBodyColor.AutoSize = True
        Me.optHsBodyColor.Location = New System.Drawing.Point(23, 72)
        Me.optHsBodyColor.Name = "optHsBodyColor"
        Me.optHsBodyColor.Size = New System.Drawing.Size(49, 17)
        Me.optHsBodyColor.TabIndex = 2
        Me.optHsBodyColor.TabStop = True
        Me.optHsBodyColor.Text = "Body"
        Me.optHsBodyColor.UseVisualStyleBackColor = True
        '
        'optHsIconBarBackgroundColor
        '
        Me.optHsIconBarBackgroundColor.AutoSize = True
        Me.optHsIconBarBackgroundColor.Location = New System.Drawing.Point(23, 49)
        Me.optHsIconBarBackgroundColor.Name = "optHsIconBarBackgroundColor"
        Me.optHsIconBarBackgroundColor.Size = New System.Drawing.Size(126, 17)
        Me.optHsIconBarBackgroundColor.TabIndex = 1
        Me.optHsIconBarBackgroundColor.TabStop = True
        Me.optHsIconBarBackgroundColor.Text = "Icon Bar Background"
        Me.optHsIconBarBackgroundColor.UseVisualStyleBackColor = True
        '
        'optHsIconBarColor
        '
        Me.optHsIconBarColor.AutoSize = True
        Me.optHsIconBarColor.Location = New System.Drawing.Point(23, 26)
        Me.optHsIconBarColor.Name = "optHsIconBarColor"
        Me.optHsIconBarColor.Size = New System.Drawing.Size(65, 17)
        Me.optHsIconBarColor.TabIndex = 0
        Me.optHsIconBarColor.TabStop = True
        Me.optHsIconBarColor.Text = "Icon Bar"
        Me.optHsIconBarColor.UseVisualStyleBackColor = True
        '
        'cboHsMenuDefaultCallMenu
        '
        Me.cboHsMenuDefaultCallMenu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuDefaultCallMenu.FormattingEnabled = True
        Me.cboHsMenuDefaultCallMenu.Location = New System.Drawing.Point(134, 268)
        Me.cboHsMenuDefaultCallMenu.Name = "cboHsMenuDefaultCallMenu"
        Me.cboHsMenuDefaultCallMenu.Size = New System.Drawing.Size(251, 21)
        Me.cboHsMenuDefaultCallMenu.TabIndex = 55
        '
        'txtDefaultMenuName
        '
        Me.txtDefaultMenuName.BackColor = System.Drawing.Color.White
        Me.txtDefaultMenuName.Location = New System.Drawing.Point(134, 235)
        Me.txtDefaultMenuName.Name = "txtDefaultMenuName"
        Me.txtDefaultMenuName.Size = New System.Drawing.Size(100, 20)
        Me.txtDefaultMenuName.TabIndex = 54
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(19, 271)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(94, 13)
        Me.Label26.TabIndex = 53
        Me.Label26.Text = "Default Call Menu:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(19, 238)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(74, 13)
        Me.Label25.TabIndex = 52
        Me.Label25.Text = "Default Menu:"
        '
        'chkSettingsFeaturesAutoHangup
        '
        Me.chkSettingsFeaturesAutoHangup.AutoSize = True
        Me.chkSettingsFeaturesAutoHangup.Location = New System.Drawing.Point(189, 486)
        Me.chkSettingsFeaturesAutoHangup.Name = "chkSettingsFeaturesAutoHangup"
        Me.chkSettingsFeaturesAutoHangup.Size = New System.Drawing.Size(89, 17)
        Me.chkSettingsFeaturesAutoHangup.TabIndex = 51
        Me.chkSettingsFeaturesAutoHangup.Text = "Auto Hangup"
        Me.chkSettingsFeaturesAutoHangup.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesAutoAnswer
        '
        Me.chkSettingsFeaturesAutoAnswer.AutoSize = True
        Me.chkSettingsFeaturesAutoAnswer.Location = New System.Drawing.Point(189, 449)
        Me.chkSettingsFeaturesAutoAnswer.Name = "chkSettingsFeaturesAutoAnswer"
        Me.chkSettingsFeaturesAutoAnswer.Size = New System.Drawing.Size(86, 17)
        Me.chkSettingsFeaturesAutoAnswer.TabIndex = 50
        Me.chkSettingsFeaturesAutoAnswer.Text = "Auto Answer"
        Me.chkSettingsFeaturesAutoAnswer.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesHotelInfoInSubmenu
        '
        Me.chkSettingsFeaturesHotelInfoInSubmenu.AutoSize = True
        Me.chkSettingsFeaturesHotelInfoInSubmenu.Location = New System.Drawing.Point(189, 410)
        Me.chkSettingsFeaturesHotelInfoInSubmenu.Name = "chkSettingsFeaturesHotelInfoInSubmenu"
        Me.chkSettingsFeaturesHotelInfoInSubmenu.Size = New System.Drawing.Size(132, 17)
        Me.chkSettingsFeaturesHotelInfoInSubmenu.TabIndex = 49
        Me.chkSettingsFeaturesHotelInfoInSubmenu.Text = "Hotel Info In Submenu"
        Me.chkSettingsFeaturesHotelInfoInSubmenu.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesCallerID
        '
        Me.chkSettingsFeaturesCallerID.AutoSize = True
        Me.chkSettingsFeaturesCallerID.Location = New System.Drawing.Point(189, 368)
        Me.chkSettingsFeaturesCallerID.Name = "chkSettingsFeaturesCallerID"
        Me.chkSettingsFeaturesCallerID.Size = New System.Drawing.Size(103, 17)
        Me.chkSettingsFeaturesCallerID.TabIndex = 48
        Me.chkSettingsFeaturesCallerID.Text = "Caller ID Display"
        Me.chkSettingsFeaturesCallerID.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesDirectDialEndKey
        '
        Me.chkSettingsFeaturesDirectDialEndKey.AutoSize = True
        Me.chkSettingsFeaturesDirectDialEndKey.Location = New System.Drawing.Point(189, 328)
        Me.chkSettingsFeaturesDirectDialEndKey.Name = "chkSettingsFeaturesDirectDialEndKey"
        Me.chkSettingsFeaturesDirectDialEndKey.Size = New System.Drawing.Size(118, 17)
        Me.chkSettingsFeaturesDirectDialEndKey.TabIndex = 47
        Me.chkSettingsFeaturesDirectDialEndKey.Text = "Direct Dial End Key"
        Me.chkSettingsFeaturesDirectDialEndKey.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesDirectDialNumber
        '
        Me.chkSettingsFeaturesDirectDialNumber.AutoSize = True
        Me.chkSettingsFeaturesDirectDialNumber.Location = New System.Drawing.Point(22, 520)
        Me.chkSettingsFeaturesDirectDialNumber.Name = "chkSettingsFeaturesDirectDialNumber"
        Me.chkSettingsFeaturesDirectDialNumber.Size = New System.Drawing.Size(115, 17)
        Me.chkSettingsFeaturesDirectDialNumber.TabIndex = 46
        Me.chkSettingsFeaturesDirectDialNumber.Text = "Direct Dial Number"
        Me.chkSettingsFeaturesDirectDialNumber.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesDirectDial
        '
        Me.chkSettingsFeaturesDirectDial.AutoSize = True
        Me.chkSettingsFeaturesDirectDial.Location = New System.Drawing.Point(22, 486)
        Me.chkSettingsFeaturesDirectDial.Name = "chkSettingsFeaturesDirectDial"
        Me.chkSettingsFeaturesDirectDial.Size = New System.Drawing.Size(75, 17)
        Me.chkSettingsFeaturesDirectDial.TabIndex = 45
        Me.chkSettingsFeaturesDirectDial.Text = "Direct Dial"
        Me.chkSettingsFeaturesDirectDial.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesMenuIcon
        '
        Me.chkSettingsFeaturesMenuIcon.AutoSize = True
        Me.chkSettingsFeaturesMenuIcon.Location = New System.Drawing.Point(22, 449)
        Me.chkSettingsFeaturesMenuIcon.Name = "chkSettingsFeaturesMenuIcon"
        Me.chkSettingsFeaturesMenuIcon.Size = New System.Drawing.Size(77, 17)
        Me.chkSettingsFeaturesMenuIcon.TabIndex = 44
        Me.chkSettingsFeaturesMenuIcon.Text = "Menu Icon"
        Me.chkSettingsFeaturesMenuIcon.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesLangIcon
        '
        Me.chkSettingsFeaturesLangIcon.AutoSize = True
        Me.chkSettingsFeaturesLangIcon.Location = New System.Drawing.Point(22, 410)
        Me.chkSettingsFeaturesLangIcon.Name = "chkSettingsFeaturesLangIcon"
        Me.chkSettingsFeaturesLangIcon.Size = New System.Drawing.Size(98, 17)
        Me.chkSettingsFeaturesLangIcon.TabIndex = 43
        Me.chkSettingsFeaturesLangIcon.Text = "Language Icon"
        Me.chkSettingsFeaturesLangIcon.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesHomeButton
        '
        Me.chkSettingsFeaturesHomeButton.AutoSize = True
        Me.chkSettingsFeaturesHomeButton.Location = New System.Drawing.Point(22, 368)
        Me.chkSettingsFeaturesHomeButton.Name = "chkSettingsFeaturesHomeButton"
        Me.chkSettingsFeaturesHomeButton.Size = New System.Drawing.Size(88, 17)
        Me.chkSettingsFeaturesHomeButton.TabIndex = 42
        Me.chkSettingsFeaturesHomeButton.Text = "Home Button"
        Me.chkSettingsFeaturesHomeButton.UseVisualStyleBackColor = True
        '
        'chkSettingsFeaturesPageWiseMenu
        '
        Me.chkSettingsFeaturesPageWiseMenu.AutoSize = True
        Me.chkSettingsFeaturesPageWiseMenu.Location = New System.Drawing.Point(22, 328)
        Me.chkSettingsFeaturesPageWiseMenu.Name = "chkSettingsFeaturesPageWiseMenu"
        Me.chkSettingsFeaturesPageWiseMenu.Size = New System.Drawing.Size(105, 17)
        Me.chkSettingsFeaturesPageWiseMenu.TabIndex = 41
        Me.chkSettingsFeaturesPageWiseMenu.Text = "Page-wise Menu"
        Me.chkSettingsFeaturesPageWiseMenu.UseVisualStyleBackColor = True
        '
        'tabImagePage
        '
        Me.tabImagePage.Controls.Add(Me.cmdHsImageRemove)
        Me.tabImagePage.Controls.Add(Me.cmdHsImageAdd)
        Me.tabImagePage.Controls.Add(Me.dgvHsImageInfo)
        Me.tabImagePage.Controls.Add(Me.cboConfigWallpaperIDCall)
        Me.tabImagePage.Controls.Add(Me.cboConfigWallpaperIDNormal)
        Me.tabImagePage.Controls.Add(Me.cboConfigHotelIconID)
        Me.tabImagePage.Controls.Add(Me.Label29)
        Me.tabImagePage.Controls.Add(Me.Label28)
        Me.tabImagePage.Controls.Add(Me.Label27)
        Me.tabImagePage.Controls.Add(Me.Label22)
        Me.tabImagePage.Location = New System.Drawing.Point(4, 22)
        Me.tabImagePage.Name = "tabImagePage"
        Me.tabImagePage.Size = New System.Drawing.Size(712, 614)
        Me.tabImagePage.TabIndex = 3
        Me.tabImagePage.Text = "Image"
        Me.tabImagePage.UseVisualStyleBackColor = True
        '
        'cmdHsImageRemove
        '
        Me.cmdHsImageRemove.Location = New System.Drawing.Point(625, 335)
        Me.cmdHsImageRemove.Name = "cmdHsImageRemove"
        Me.cmdHsImageRemove.Size = New System.Drawing.Size(67, 31)
        Me.cmdHsImageRemove.TabIndex = 19
        Me.cmdHsImageRemove.Text = "Remove"
        Me.cmdHsImageRemove.UseVisualStyleBackColor = True
        '
        'cmdHsImageAdd
        '
        Me.cmdHsImageAdd.Location = New System.Drawing.Point(552, 335)
        Me.cmdHsImageAdd.Name = "cmdHsImageAdd"
        Me.cmdHsImageAdd.Size = New System.Drawing.Size(67, 31)
        Me.cmdHsImageAdd.TabIndex = 18
        Me.cmdHsImageAdd.Text = "Add"
        Me.cmdHsImageAdd.UseVisualStyleBackColor = True
        '
        'dgvHsImageInfo
        '
        Me.dgvHsImageInfo.AllowUserToAddRows = False
        Me.dgvHsImageInfo.AllowUserToResizeRows = False
        Me.dgvHsImageInfo.BackgroundColor = System.Drawing.Color.White
        Me.dgvHsImageInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHsImageInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clnImageID, Me.clnImageItemNumber, Me.clnImageName, Me.clnImageItemFilePath})
        Me.dgvHsImageInfo.Location = New System.Drawing.Point(23, 30)
        Me.dgvHsImageInfo.MultiSelect = False
        Me.dgvHsImageInfo.Name = "dgvHsImageInfo"
        Me.dgvHsImageInfo.ReadOnly = True
        Me.dgvHsImageInfo.RowHeadersVisible = False
        Me.dgvHsImageInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvHsImageInfo.Size = New System.Drawing.Size(669, 295)
        Me.dgvHsImageInfo.TabIndex = 16
        '
        'clnImageID
        '
        Me.clnImageID.HeaderText = "ID"
        Me.clnImageID.Name = "clnImageID"
        Me.clnImageID.ReadOnly = True
        Me.clnImageID.Visible = False
        '
        'clnImageItemNumber
        '
        Me.clnImageItemNumber.HeaderText = "Image"
        Me.clnImageItemNumber.Name = "clnImageItemNumber"
        Me.clnImageItemNumber.ReadOnly = True
        Me.clnImageItemNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnImageItemNumber.Width = 60
        '
        'clnImageName
        '
        Me.clnImageName.HeaderText = "Name"
        Me.clnImageName.Name = "clnImageName"
        Me.clnImageName.ReadOnly = True
        Me.clnImageName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnImageName.Width = 150
        '
        'clnImageItemFilePath
        '
        Me.clnImageItemFilePath.HeaderText = "Path"
        Me.clnImageItemFilePath.Name = "clnImageItemFilePath"
        Me.clnImageItemFilePath.ReadOnly = True
        Me.clnImageItemFilePath.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnImageItemFilePath.Width = 250
        '
        'cboConfigWallpaperIDCall
        '
        Me.cboConfigWallpaperIDCall.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfigWallpaperIDCall.FormattingEnabled = True
        Me.cboConfigWallpaperIDCall.Location = New System.Drawing.Point(127, 489)
        Me.cboConfigWallpaperIDCall.Name = "cboConfigWallpaperIDCall"
        Me.cboConfigWallpaperIDCall.Size = New System.Drawing.Size(369, 21)
        Me.cboConfigWallpaperIDCall.TabIndex = 15
        '
        'cboConfigWallpaperIDNormal
        '
        Me.cboConfigWallpaperIDNormal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfigWallpaperIDNormal.FormattingEnabled = True
        Me.cboConfigWallpaperIDNormal.Location = New System.Drawing.Point(127, 450)
        Me.cboConfigWallpaperIDNormal.Name = "cboConfigWallpaperIDNormal"
        Me.cboConfigWallpaperIDNormal.Size = New System.Drawing.Size(369, 21)
        Me.cboConfigWallpaperIDNormal.TabIndex = 14
        '
        'cboConfigHotelIconID
        '
        Me.cboConfigHotelIconID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfigHotelIconID.FormattingEnabled = True
        Me.cboConfigHotelIconID.Location = New System.Drawing.Point(127, 412)
        Me.cboConfigHotelIconID.Name = "cboConfigHotelIconID"
        Me.cboConfigHotelIconID.Size = New System.Drawing.Size(369, 21)
        Me.cboConfigHotelIconID.TabIndex = 13
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(31, 492)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(92, 13)
        Me.Label29.TabIndex = 12
        Me.Label29.Text = "Call Wallpaper ID:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(31, 453)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(72, 13)
        Me.Label28.TabIndex = 11
        Me.Label28.Text = "Wallpaper ID:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(31, 415)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(73, 13)
        Me.Label27.TabIndex = 10
        Me.Label27.Text = "Hotel Icon ID:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(20, 14)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(61, 13)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Image Path"
        '
        'tabTextPage
        '
        Me.tabTextPage.Controls.Add(Me.cboConfigVoicemailMsgID)
        Me.tabTextPage.Controls.Add(Me.Label31)
        Me.tabTextPage.Controls.Add(Me.cmdHsLangTextRemove)
        Me.tabTextPage.Controls.Add(Me.cmdHsLangTextAdd)
        Me.tabTextPage.Controls.Add(Me.Label6)
        Me.tabTextPage.Controls.Add(Me.dgvHsLangTextInfo)
        Me.tabTextPage.Controls.Add(Me.GroupBox1)
        Me.tabTextPage.Location = New System.Drawing.Point(4, 22)
        Me.tabTextPage.Name = "tabTextPage"
        Me.tabTextPage.Size = New System.Drawing.Size(712, 614)
        Me.tabTextPage.TabIndex = 4
        Me.tabTextPage.Text = "Text"
        Me.tabTextPage.UseVisualStyleBackColor = True
        '
        'cboConfigVoicemailMsgID
        '
        Me.cboConfigVoicemailMsgID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConfigVoicemailMsgID.FormattingEnabled = True
        Me.cboConfigVoicemailMsgID.Location = New System.Drawing.Point(138, 547)
        Me.cboConfigVoicemailMsgID.Name = "cboConfigVoicemailMsgID"
        Me.cboConfigVoicemailMsgID.Size = New System.Drawing.Size(358, 21)
        Me.cboConfigVoicemailMsgID.TabIndex = 49
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(20, 550)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(115, 13)
        Me.Label31.TabIndex = 48
        Me.Label31.Text = "Voicemail Message ID:"
        '
        'cmdHsLangTextRemove
        '
        Me.cmdHsLangTextRemove.Location = New System.Drawing.Point(632, 476)
        Me.cmdHsLangTextRemove.Name = "cmdHsLangTextRemove"
        Me.cmdHsLangTextRemove.Size = New System.Drawing.Size(67, 31)
        Me.cmdHsLangTextRemove.TabIndex = 47
        Me.cmdHsLangTextRemove.Text = "Remove"
        Me.cmdHsLangTextRemove.UseVisualStyleBackColor = True
        '
        'cmdHsLangTextAdd
        '
        Me.cmdHsLangTextAdd.Location = New System.Drawing.Point(559, 476)
        Me.cmdHsLangTextAdd.Name = "cmdHsLangTextAdd"
        Me.cmdHsLangTextAdd.Size = New System.Drawing.Size(67, 31)
        Me.cmdHsLangTextAdd.TabIndex = 46
        Me.cmdHsLangTextAdd.Text = "Add"
        Me.cmdHsLangTextAdd.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 183)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Text"
        '
        'dgvHsLangTextInfo
        '
        Me.dgvHsLangTextInfo.AllowUserToAddRows = False
        Me.dgvHsLangTextInfo.AllowUserToResizeRows = False
        Me.dgvHsLangTextInfo.BackgroundColor = System.Drawing.Color.White
        Me.dgvHsLangTextInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHsLangTextInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clnTextID, Me.clnTextNumber, Me.clnHsEnglish, Me.clnHsSChinese, Me.clnHsTChinese, Me.clnHsJapanese, Me.clnHsKorean, Me.clnHsPortuguese})
        Me.dgvHsLangTextInfo.Location = New System.Drawing.Point(13, 199)
        Me.dgvHsLangTextInfo.MultiSelect = False
        Me.dgvHsLangTextInfo.Name = "dgvHsLangTextInfo"
        Me.dgvHsLangTextInfo.RowHeadersVisible = False
        Me.dgvHsLangTextInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvHsLangTextInfo.Size = New System.Drawing.Size(686, 271)
        Me.dgvHsLangTextInfo.TabIndex = 43
        '
        'clnTextID
        '
        Me.clnTextID.HeaderText = "ID"
        Me.clnTextID.Name = "clnTextID"
        Me.clnTextID.Visible = False
        '
        'clnTextNumber
        '
        Me.clnTextNumber.HeaderText = "Text"
        Me.clnTextNumber.Name = "clnTextNumber"
        Me.clnTextNumber.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clnTextNumber.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnTextNumber.Width = 60
        '
        'clnHsEnglish
        '
        Me.clnHsEnglish.HeaderText = "English"
        Me.clnHsEnglish.Name = "clnHsEnglish"
        Me.clnHsEnglish.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsEnglish.Width = 140
        '
        'clnHsSChinese
        '
        Me.clnHsSChinese.HeaderText = "Simplified Chinese"
        Me.clnHsSChinese.Name = "clnHsSChinese"
        Me.clnHsSChinese.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsSChinese.Width = 140
        '
        'clnHsTChinese
        '
        Me.clnHsTChinese.HeaderText = "Traditional Chinese"
        Me.clnHsTChinese.Name = "clnHsTChinese"
        Me.clnHsTChinese.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsTChinese.Width = 140
        '
        'clnHsJapanese
        '
        Me.clnHsJapanese.HeaderText = "Japanese"
        Me.clnHsJapanese.Name = "clnHsJapanese"
        Me.clnHsJapanese.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsJapanese.Width = 140
        '
        'clnHsKorean
        '
        Me.clnHsKorean.HeaderText = "Korean"
        Me.clnHsKorean.Name = "clnHsKorean"
        Me.clnHsKorean.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsKorean.Width = 140
        '
        'clnHsPortuguese
        '
        Me.clnHsPortuguese.HeaderText = "Portuguese"
        Me.clnHsPortuguese.Name = "clnHsPortuguese"
        Me.clnHsPortuguese.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clnHsPortuguese.Width = 140
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkHsPortugueseEnable)
        Me.GroupBox1.Controls.Add(Me.chkHsKoreanEnable)
        Me.GroupBox1.Controls.Add(Me.chkHsJapaneseEnable)
        Me.GroupBox1.Controls.Add(Me.cmdHsTChineseEnable)
        Me.GroupBox1.Controls.Add(Me.chkHsSChineseEnable)
        Me.GroupBox1.Controls.Add(Me.chkHsEnglishEnable)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(234, 145)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Language"
        '
        'chkHsPortugueseEnable
        '
        Me.chkHsPortugueseEnable.AutoSize = True
        Me.chkHsPortugueseEnable.Location = New System.Drawing.Point(20, 117)
        Me.chkHsPortugueseEnable.Name = "chkHsPortugueseEnable"
        Me.chkHsPortugueseEnable.Size = New System.Drawing.Size(80, 17)
        Me.chkHsPortugueseEnable.TabIndex = 5
        Me.chkHsPortugueseEnable.Text = "Portuguese"
        Me.chkHsPortugueseEnable.UseVisualStyleBackColor = True
        '
        'chkHsKoreanEnable
        '
        Me.chkHsKoreanEnable.AutoSize = True
        Me.chkHsKoreanEnable.Location = New System.Drawing.Point(20, 98)
        Me.chkHsKoreanEnable.Name = "chkHsKoreanEnable"
        Me.chkHsKoreanEnable.Size = New System.Drawing.Size(60, 17)
        Me.chkHsKoreanEnable.TabIndex = 4
        Me.chkHsKoreanEnable.Text = "Korean"
        Me.chkHsKoreanEnable.UseVisualStyleBackColor = True
        '
        'chkHsJapaneseEnable
        '
        Me.chkHsJapaneseEnable.AutoSize = True
        Me.chkHsJapaneseEnable.Location = New System.Drawing.Point(20, 78)
        Me.chkHsJapaneseEnable.Name = "chkHsJapaneseEnable"
        Me.chkHsJapaneseEnable.Size = New System.Drawing.Size(72, 17)
        Me.chkHsJapaneseEnable.TabIndex = 3
        Me.chkHsJapaneseEnable.Text = "Japanese"
        Me.chkHsJapaneseEnable.UseVisualStyleBackColor = True
        '
        'cmdHsTChineseEnable
        '
        Me.cmdHsTChineseEnable.AutoSize = True
        Me.cmdHsTChineseEnable.Location = New System.Drawing.Point(20, 59)
        Me.cmdHsTChineseEnable.Name = "cmdHsTChineseEnable"
        Me.cmdHsTChineseEnable.Size = New System.Drawing.Size(116, 17)
        Me.cmdHsTChineseEnable.TabIndex = 2
        Me.cmdHsTChineseEnable.Text = "Traditional Chinese"
        Me.cmdHsTChineseEnable.UseVisualStyleBackColor = True
        '
        'chkHsSChineseEnable
        '
        Me.chkHsSChineseEnable.AutoSize = True
        Me.chkHsSChineseEnable.Location = New System.Drawing.Point(20, 38)
        Me.chkHsSChineseEnable.Name = "chkHsSChineseEnable"
        Me.chkHsSChineseEnable.Size = New System.Drawing.Size(111, 17)
        Me.chkHsSChineseEnable.TabIndex = 1
        Me.chkHsSChineseEnable.Text = "Simplified Chinese"
        Me.chkHsSChineseEnable.UseVisualStyleBackColor = True
        '
        'chkHsEnglishEnable
        '
        Me.chkHsEnglishEnable.AutoSize = True
        Me.chkHsEnglishEnable.Location = New System.Drawing.Point(20, 20)
        Me.chkHsEnglishEnable.Name = "chkHsEnglishEnable"
        Me.chkHsEnglishEnable.Size = New System.Drawing.Size(60, 17)
        Me.chkHsEnglishEnable.TabIndex = 0
        Me.chkHsEnglishEnable.Text = "English"
        Me.chkHsEnglishEnable.UseVisualStyleBackColor = True
        '
        'TreeViewControl
        '
        Me.TreeViewControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeViewControl.HideSelection = False
        Me.TreeViewControl.Location = New System.Drawing.Point(7, 29)
        Me.TreeViewControl.Name = "TreeViewControl"
        Me.TreeViewControl.Size = New System.Drawing.Size(303, 640)
        Me.TreeViewControl.TabIndex = 2
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1038, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.LoadConfigFileToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.NewToolStripMenuItem.Text = "Clear Settings"
        '
        'LoadConfigFileToolStripMenuItem
        '
        Me.LoadConfigFileToolStripMenuItem.Name = "LoadConfigFileToolStripMenuItem"
        Me.LoadConfigFileToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.LoadConfigFileToolStripMenuItem.Text = "Open Config File"
        '
        'cmdHsMenuGenerate
        '
        Me.cmdHsMenuGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHsMenuGenerate.Location = New System.Drawing.Point(770, 679)
        Me.cmdHsMenuGenerate.Name = "cmdHsMenuGenerate"
        Me.cmdHsMenuGenerate.Size = New System.Drawing.Size(128, 31)
        Me.cmdHsMenuGenerate.TabIndex = 6
        Me.cmdHsMenuGenerate.Text = "Generate Config File"
        Me.cmdHsMenuGenerate.UseVisualStyleBackColor = True
        '
        'cmdHsMenuOutputFolder
        '
        Me.cmdHsMenuOutputFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHsMenuOutputFolder.Location = New System.Drawing.Point(904, 679)
        Me.cmdHsMenuOutputFolder.Name = "cmdHsMenuOutputFolder"
        Me.cmdHsMenuOutputFolder.Size = New System.Drawing.Size(128, 31)
        Me.cmdHsMenuOutputFolder.TabIndex = 7
        Me.cmdHsMenuOutputFolder.Text = "Output Folder"
        Me.cmdHsMenuOutputFolder.UseVisualStyleBackColor = True
        '
        'frmHsConfigFileGenerate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1038, 722)
        Me.Controls.Add(Me.cmdHsMenuOutputFolder)
        Me.Controls.Add(Me.cmdHsMenuGenerate)
        Me.Controls.Add(Me.TreeViewControl)
        Me.Controls.Add(Me.TabHsMenuControl)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHsConfigFileGenerate"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmHsConfigFileGenerate"
        Me.TabHsMenuControl.ResumeLayout(False)
        Me.tabMenuPage.ResumeLayout(False)
        Me.tabMenuPage.PerformLayout()
        Me.pHsMenuShowSpDialIDPanel.ResumeLayout(False)
        Me.pHsMenuShowSpDialIDPanel.PerformLayout()
        Me.pHsMenuConfigSpDialID.ResumeLayout(False)
        Me.pHsMenuConfigSpDialID.PerformLayout()
        Me.pHsMenuShowPreDialMsgIDPanel.ResumeLayout(False)
        Me.pHsMenuShowPreDialMsgIDPanel.PerformLayout()
        Me.pHsMenuShowDialNumPanel.ResumeLayout(False)
        Me.pHsMenuShowDialNumPanel.PerformLayout()
        Me.pHsMenuConfigDialNumPanel.ResumeLayout(False)
        Me.pHsMenuConfigDialNumPanel.PerformLayout()
        Me.pHsMenuConfigPreDialMsgIDPanel.ResumeLayout(False)
        Me.pHsMenuConfigPreDialMsgIDPanel.PerformLayout()
        Me.pHsMenuConfigPanel.ResumeLayout(False)
        Me.pHsMenuConfigPanel.PerformLayout()
        Me.pHsMenuConfigTypePanel.ResumeLayout(False)
        Me.pHsMenuConfigTypePanel.PerformLayout()
        Me.pHsMenuShowRecordPanel.ResumeLayout(False)
        Me.pHsMenuShowRecordPanel.PerformLayout()
        Me.tabSettingsPage.ResumeLayout(False)
        Me.tabSettingsPage.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabImagePage.ResumeLayout(False)
        Me.tabImagePage.PerformLayout()
        CType(Me.dgvHsImageInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTextPage.ResumeLayout(False)
        Me.tabTextPage.PerformLayout()
        CType(Me.dgvHsLangTextInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
