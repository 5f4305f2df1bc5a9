<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigExportAndGenerate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigExportAndGenerate))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gpLsSeriesConfigFile = New System.Windows.Forms.GroupBox()
        Me.cmdPhoneConfigHsMenu = New System.Windows.Forms.Button()
        Me.chkEnablePhoneConfigHsMenu = New System.Windows.Forms.CheckBox()
        Me.txtPhoneConfigLsSeriesFilePath = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdPhoneConfigLsSeriesFilePath = New System.Windows.Forms.Button()
        Me.gpCtmClSeriesConfigFile = New System.Windows.Forms.GroupBox()
        Me.cmdPhoneConfigSingleFilePath = New System.Windows.Forms.Button()
        Me.txtPhoneConfigSingleFilePath = New System.Windows.Forms.TextBox()
        Me.txtPhoneConfigFileDirPath = New System.Windows.Forms.TextBox()
        Me.optCtmClSeriesGoldenCfgSingleSelect = New System.Windows.Forms.RadioButton()
        Me.optCtmClSeriesGoldenCfgFolderSelect = New System.Windows.Forms.RadioButton()
        Me.cmdPhoneConfigFileDirPath = New System.Windows.Forms.Button()
        Me.gpStep3 = New System.Windows.Forms.GroupBox()
        Me.txtUserSettingExcelPath = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdUserSettingExcelPath = New System.Windows.Forms.Button()
        Me.gpStep4 = New System.Windows.Forms.GroupBox()
        Me.chkExportToSingleFolder = New System.Windows.Forms.CheckBox()
        Me.cboOutputOption = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdViewOption66Folder = New System.Windows.Forms.Button()
        Me.cmdGenerateCfgFile = New System.Windows.Forms.Button()
        Me.cmdEditVersionNum = New System.Windows.Forms.Button()
        Me.txtVersionNum = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdViewMasterTableFolder = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdMasterConfigFileGenerate = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.objFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.objOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lblGen1PhoneConfigShowModelList = New System.Windows.Forms.Label()
        Me.lblPhoneConfigShowModelList = New System.Windows.Forms.Label()
        Me.optSelectAllSeries = New System.Windows.Forms.RadioButton()
        Me.optSelectLsSeriesOnly = New System.Windows.Forms.RadioButton()
        Me.optSelectCtmClSeriesOnly = New System.Windows.Forms.RadioButton()
        Me.oCtmClOpenSingleFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.oLsOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.chklstAllModels = New System.Windows.Forms.CheckedListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.gpLsSeriesConfigFile.SuspendLayout()
        Me.gpCtmClSeriesConfigFile.SuspendLayout()
        Me.gpStep3.SuspendLayout()
        Me.gpStep4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gpLsSeriesConfigFile)
        Me.GroupBox1.Controls.Add(Me.gpCtmClSeriesConfigFile)
        Me.GroupBox1.Location = New System.Drawing.Point(293, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(490, 215)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Step 2: Select golden configuration file"
        '
        'gpLsSeriesConfigFile
        '
        Me.gpLsSeriesConfigFile.Controls.Add(Me.cmdPhoneConfigHsMenu)
        Me.gpLsSeriesConfigFile.Controls.Add(Me.chkEnablePhoneConfigHsMenu)
        Me.gpLsSeriesConfigFile.Controls.Add(Me.txtPhoneConfigLsSeriesFilePath)
        Me.gpLsSeriesConfigFile.Controls.Add(Me.Label4)
        Me.gpLsSeriesConfigFile.Controls.Add(Me.cmdPhoneConfigLsSeriesFilePath)
        Me.gpLsSeriesConfigFile.Location = New System.Drawing.Point(15, 143)
        Me.gpLsSeriesConfigFile.Name = "gpLsSeriesConfigFile"
        Me.gpLsSeriesConfigFile.Size = New System.Drawing.Size(458, 56)
        Me.gpLsSeriesConfigFile.TabIndex = 12
        Me.gpLsSeriesConfigFile.TabStop = False
        Me.gpLsSeriesConfigFile.Text = "CTM (Gen 2) and LS series"
        '
        'cmdPhoneConfigHsMenu
        '
        Me.cmdPhoneConfigHsMenu.Location = New System.Drawing.Point(244, 43)
        Me.cmdPhoneConfigHsMenu.Name = "cmdPhoneConfigHsMenu"
        Me.cmdPhoneConfigHsMenu.Size = New System.Drawing.Size(114, 30)
        Me.cmdPhoneConfigHsMenu.TabIndex = 16
        Me.cmdPhoneConfigHsMenu.Text = "Configure HS Menu"
        Me.cmdPhoneConfigHsMenu.UseVisualStyleBackColor = True
        '
        'chkEnablePhoneConfigHsMenu
        '
        Me.chkEnablePhoneConfigHsMenu.AutoSize = True
        Me.chkEnablePhoneConfigHsMenu.Location = New System.Drawing.Point(42, 45)
        Me.chkEnablePhoneConfigHsMenu.Name = "chkEnablePhoneConfigHsMenu"
        Me.chkEnablePhoneConfigHsMenu.Size = New System.Drawing.Size(170, 17)
        Me.chkEnablePhoneConfigHsMenu.TabIndex = 15
        Me.chkEnablePhoneConfigHsMenu.Text = "Enable HS menu configuration"
        Me.chkEnablePhoneConfigHsMenu.UseVisualStyleBackColor = True
        '
        'txtPhoneConfigLsSeriesFilePath
        '
        Me.txtPhoneConfigLsSeriesFilePath.BackColor = System.Drawing.Color.White
        Me.txtPhoneConfigLsSeriesFilePath.Location = New System.Drawing.Point(42, 19)
        Me.txtPhoneConfigLsSeriesFilePath.Name = "txtPhoneConfigLsSeriesFilePath"
        Me.txtPhoneConfigLsSeriesFilePath.Size = New System.Drawing.Size(326, 20)
        Me.txtPhoneConfigLsSeriesFilePath.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "File:"
        '
        'cmdPhoneConfigLsSeriesFilePath
        '
        Me.cmdPhoneConfigLsSeriesFilePath.Location = New System.Drawing.Point(374, 13)
        Me.cmdPhoneConfigLsSeriesFilePath.Name = "cmdPhoneConfigLsSeriesFilePath"
        Me.cmdPhoneConfigLsSeriesFilePath.Size = New System.Drawing.Size(78, 30)
        Me.cmdPhoneConfigLsSeriesFilePath.TabIndex = 0
        Me.cmdPhoneConfigLsSeriesFilePath.Text = "Browse"
        Me.cmdPhoneConfigLsSeriesFilePath.UseVisualStyleBackColor = True
        '
        'gpCtmClSeriesConfigFile
        '
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.cmdPhoneConfigSingleFilePath)
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.txtPhoneConfigSingleFilePath)
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.txtPhoneConfigFileDirPath)
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.optCtmClSeriesGoldenCfgSingleSelect)
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.optCtmClSeriesGoldenCfgFolderSelect)
        Me.gpCtmClSeriesConfigFile.Controls.Add(Me.cmdPhoneConfigFileDirPath)
        Me.gpCtmClSeriesConfigFile.Location = New System.Drawing.Point(15, 19)
        Me.gpCtmClSeriesConfigFile.Name = "gpCtmClSeriesConfigFile"
        Me.gpCtmClSeriesConfigFile.Size = New System.Drawing.Size(458, 118)
        Me.gpCtmClSeriesConfigFile.TabIndex = 5
        Me.gpCtmClSeriesConfigFile.TabStop = False
        Me.gpCtmClSeriesConfigFile.Text = "CTM and CL series"
        '
        'cmdPhoneConfigSingleFilePath
        '
        Me.cmdPhoneConfigSingleFilePath.Location = New System.Drawing.Point(374, 79)
        Me.cmdPhoneConfigSingleFilePath.Name = "cmdPhoneConfigSingleFilePath"
        Me.cmdPhoneConfigSingleFilePath.Size = New System.Drawing.Size(78, 30)
        Me.cmdPhoneConfigSingleFilePath.TabIndex = 1
        Me.cmdPhoneConfigSingleFilePath.Text = "Browse"
        Me.cmdPhoneConfigSingleFilePath.UseVisualStyleBackColor = True
        '
        'txtPhoneConfigSingleFilePath
        '
        Me.txtPhoneConfigSingleFilePath.BackColor = System.Drawing.Color.White
        Me.txtPhoneConfigSingleFilePath.Location = New System.Drawing.Point(42, 85)
        Me.txtPhoneConfigSingleFilePath.Name = "txtPhoneConfigSingleFilePath"
        Me.txtPhoneConfigSingleFilePath.Size = New System.Drawing.Size(326, 20)
        Me.txtPhoneConfigSingleFilePath.TabIndex = 10
        '
        'txtPhoneConfigFileDirPath
        '
        Me.txtPhoneConfigFileDirPath.BackColor = System.Drawing.Color.White
        Me.txtPhoneConfigFileDirPath.Location = New System.Drawing.Point(42, 36)
        Me.txtPhoneConfigFileDirPath.Name = "txtPhoneConfigFileDirPath"
        Me.txtPhoneConfigFileDirPath.Size = New System.Drawing.Size(326, 20)
        Me.txtPhoneConfigFileDirPath.TabIndex = 1
        '
        'optCtmClSeriesGoldenCfgSingleSelect
        '
        Me.optCtmClSeriesGoldenCfgSingleSelect.AutoSize = True
        Me.optCtmClSeriesGoldenCfgSingleSelect.Location = New System.Drawing.Point(21, 68)
        Me.optCtmClSeriesGoldenCfgSingleSelect.Name = "optCtmClSeriesGoldenCfgSingleSelect"
        Me.optCtmClSeriesGoldenCfgSingleSelect.Size = New System.Drawing.Size(134, 17)
        Me.optCtmClSeriesGoldenCfgSingleSelect.TabIndex = 9
        Me.optCtmClSeriesGoldenCfgSingleSelect.TabStop = True
        Me.optCtmClSeriesGoldenCfgSingleSelect.Text = "Single configuration file"
        Me.optCtmClSeriesGoldenCfgSingleSelect.UseVisualStyleBackColor = True
        '
        'optCtmClSeriesGoldenCfgFolderSelect
        '
        Me.optCtmClSeriesGoldenCfgFolderSelect.AutoSize = True
        Me.optCtmClSeriesGoldenCfgFolderSelect.Location = New System.Drawing.Point(21, 19)
        Me.optCtmClSeriesGoldenCfgFolderSelect.Name = "optCtmClSeriesGoldenCfgFolderSelect"
        Me.optCtmClSeriesGoldenCfgFolderSelect.Size = New System.Drawing.Size(137, 17)
        Me.optCtmClSeriesGoldenCfgFolderSelect.TabIndex = 6
        Me.optCtmClSeriesGoldenCfgFolderSelect.TabStop = True
        Me.optCtmClSeriesGoldenCfgFolderSelect.Text = "Configuration files folder"
        Me.optCtmClSeriesGoldenCfgFolderSelect.UseVisualStyleBackColor = True
        '
        'cmdPhoneConfigFileDirPath
        '
        Me.cmdPhoneConfigFileDirPath.Location = New System.Drawing.Point(374, 30)
        Me.cmdPhoneConfigFileDirPath.Name = "cmdPhoneConfigFileDirPath"
        Me.cmdPhoneConfigFileDirPath.Size = New System.Drawing.Size(78, 30)
        Me.cmdPhoneConfigFileDirPath.TabIndex = 0
        Me.cmdPhoneConfigFileDirPath.Text = "Browse"
        Me.cmdPhoneConfigFileDirPath.UseVisualStyleBackColor = True
        '
        'gpStep3
        '
        Me.gpStep3.Controls.Add(Me.txtUserSettingExcelPath)
        Me.gpStep3.Controls.Add(Me.Label5)
        Me.gpStep3.Controls.Add(Me.cmdUserSettingExcelPath)
        Me.gpStep3.Location = New System.Drawing.Point(293, 239)
        Me.gpStep3.Name = "gpStep3"
        Me.gpStep3.Size = New System.Drawing.Size(490, 51)
        Me.gpStep3.TabIndex = 15
        Me.gpStep3.TabStop = False
        Me.gpStep3.Text = "Step 3: Select phone specific settings list (*.xlsx)"
        '
        'txtUserSettingExcelPath
        '
        Me.txtUserSettingExcelPath.BackColor = System.Drawing.Color.White
        Me.txtUserSettingExcelPath.Location = New System.Drawing.Point(62, 19)
        Me.txtUserSettingExcelPath.Name = "txtUserSettingExcelPath"
        Me.txtUserSettingExcelPath.Size = New System.Drawing.Size(326, 20)
        Me.txtUserSettingExcelPath.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(38, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "File:"
        '
        'cmdUserSettingExcelPath
        '
        Me.cmdUserSettingExcelPath.Location = New System.Drawing.Point(394, 13)
        Me.cmdUserSettingExcelPath.Name = "cmdUserSettingExcelPath"
        Me.cmdUserSettingExcelPath.Size = New System.Drawing.Size(78, 30)
        Me.cmdUserSettingExcelPath.TabIndex = 0
        Me.cmdUserSettingExcelPath.Text = "Browse"
        Me.cmdUserSettingExcelPath.UseVisualStyleBackColor = True
        '
        'gpStep4
        '
        Me.gpStep4.Controls.Add(Me.chkExportToSingleFolder)
        Me.gpStep4.Controls.Add(Me.cboOutputOption)
        Me.gpStep4.Controls.Add(Me.Label3)
        Me.gpStep4.Controls.Add(Me.cmdViewOption66Folder)
        Me.gpStep4.Controls.Add(Me.cmdGenerateCfgFile)
        Me.gpStep4.Controls.Add(Me.cmdEditVersionNum)
        Me.gpStep4.Controls.Add(Me.txtVersionNum)
        Me.gpStep4.Controls.Add(Me.Label1)
        Me.gpStep4.Location = New System.Drawing.Point(293, 300)
        Me.gpStep4.Name = "gpStep4"
        Me.gpStep4.Size = New System.Drawing.Size(490, 164)
        Me.gpStep4.TabIndex = 18
        Me.gpStep4.TabStop = False
        Me.gpStep4.Text = "Step 4: Phone configuration files generation"
        '
        'chkExportToSingleFolder
        '
        Me.chkExportToSingleFolder.AutoSize = True
        Me.chkExportToSingleFolder.Location = New System.Drawing.Point(182, 90)
        Me.chkExportToSingleFolder.Name = "chkExportToSingleFolder"
        Me.chkExportToSingleFolder.Size = New System.Drawing.Size(161, 17)
        Me.chkExportToSingleFolder.TabIndex = 21
        Me.chkExportToSingleFolder.Text = "Generate files in single folder"
        Me.chkExportToSingleFolder.UseVisualStyleBackColor = True
        '
        'cboOutputOption
        '
        Me.cboOutputOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutputOption.FormattingEnabled = True
        Me.cboOutputOption.Location = New System.Drawing.Point(185, 19)
        Me.cboOutputOption.Name = "cboOutputOption"
        Me.cboOutputOption.Size = New System.Drawing.Size(162, 21)
        Me.cboOutputOption.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(47, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(138, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Select Unique Key in Excel:"
        '
        'cmdViewOption66Folder
        '
        Me.cmdViewOption66Folder.Location = New System.Drawing.Point(259, 121)
        Me.cmdViewOption66Folder.Name = "cmdViewOption66Folder"
        Me.cmdViewOption66Folder.Size = New System.Drawing.Size(114, 30)
        Me.cmdViewOption66Folder.TabIndex = 3
        Me.cmdViewOption66Folder.Text = "View Output Folder"
        Me.cmdViewOption66Folder.UseVisualStyleBackColor = True
        '
        'cmdGenerateCfgFile
        '
        Me.cmdGenerateCfgFile.Location = New System.Drawing.Point(129, 121)
        Me.cmdGenerateCfgFile.Name = "cmdGenerateCfgFile"
        Me.cmdGenerateCfgFile.Size = New System.Drawing.Size(114, 30)
        Me.cmdGenerateCfgFile.TabIndex = 2
        Me.cmdGenerateCfgFile.Text = "Generate cfg File"
        Me.cmdGenerateCfgFile.UseVisualStyleBackColor = True
        '
        'cmdEditVersionNum
        '
        Me.cmdEditVersionNum.Location = New System.Drawing.Point(231, 47)
        Me.cmdEditVersionNum.Name = "cmdEditVersionNum"
        Me.cmdEditVersionNum.Size = New System.Drawing.Size(78, 30)
        Me.cmdEditVersionNum.TabIndex = 1
        Me.cmdEditVersionNum.Text = "Change"
        Me.cmdEditVersionNum.UseVisualStyleBackColor = True
        '
        'txtVersionNum
        '
        Me.txtVersionNum.BackColor = System.Drawing.Color.White
        Me.txtVersionNum.Location = New System.Drawing.Point(185, 53)
        Me.txtVersionNum.Name = "txtVersionNum"
        Me.txtVersionNum.Size = New System.Drawing.Size(40, 20)
        Me.txtVersionNum.TabIndex = 20
        Me.txtVersionNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(70, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Global Vesion Number:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdViewMasterTableFolder)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.cmdMasterConfigFileGenerate)
        Me.GroupBox4.Location = New System.Drawing.Point(329, 505)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(243, 103)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Step 4: Export Master Configuration Files"
        Me.GroupBox4.Visible = False
        '
        'cmdViewMasterTableFolder
        '
        Me.cmdViewMasterTableFolder.Location = New System.Drawing.Point(368, 42)
        Me.cmdViewMasterTableFolder.Name = "cmdViewMasterTableFolder"
        Me.cmdViewMasterTableFolder.Size = New System.Drawing.Size(114, 30)
        Me.cmdViewMasterTableFolder.TabIndex = 10
        Me.cmdViewMasterTableFolder.Text = "View Output Folder"
        Me.cmdViewMasterTableFolder.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(38, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(367, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Export all phones configuration files as a Master Configuration LookUp Table"
        '
        'cmdMasterConfigFileGenerate
        '
        Me.cmdMasterConfigFileGenerate.Location = New System.Drawing.Point(50, 42)
        Me.cmdMasterConfigFileGenerate.Name = "cmdMasterConfigFileGenerate"
        Me.cmdMasterConfigFileGenerate.Size = New System.Drawing.Size(243, 30)
        Me.cmdMasterConfigFileGenerate.TabIndex = 1
        Me.cmdMasterConfigFileGenerate.Text = "Generate Master Configuration Lookup Table"
        Me.cmdMasterConfigFileGenerate.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(705, 541)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 30)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblGen1PhoneConfigShowModelList)
        Me.GroupBox5.Controls.Add(Me.lblPhoneConfigShowModelList)
        Me.GroupBox5.Controls.Add(Me.optSelectAllSeries)
        Me.GroupBox5.Controls.Add(Me.optSelectLsSeriesOnly)
        Me.GroupBox5.Controls.Add(Me.optSelectCtmClSeriesOnly)
        Me.GroupBox5.Location = New System.Drawing.Point(169, 347)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(275, 98)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Step 1: Select series"
        Me.GroupBox5.Visible = False
        '
        'lblGen1PhoneConfigShowModelList
        '
        Me.lblGen1PhoneConfigShowModelList.AutoSize = True
        Me.lblGen1PhoneConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen1PhoneConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblGen1PhoneConfigShowModelList.Location = New System.Drawing.Point(138, 28)
        Me.lblGen1PhoneConfigShowModelList.Name = "lblGen1PhoneConfigShowModelList"
        Me.lblGen1PhoneConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblGen1PhoneConfigShowModelList.TabIndex = 5
        Me.lblGen1PhoneConfigShowModelList.Text = "( model list )"
        '
        'lblPhoneConfigShowModelList
        '
        Me.lblPhoneConfigShowModelList.AutoSize = True
        Me.lblPhoneConfigShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhoneConfigShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblPhoneConfigShowModelList.Location = New System.Drawing.Point(175, 51)
        Me.lblPhoneConfigShowModelList.Name = "lblPhoneConfigShowModelList"
        Me.lblPhoneConfigShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblPhoneConfigShowModelList.TabIndex = 4
        Me.lblPhoneConfigShowModelList.Text = "( model list )"
        '
        'optSelectAllSeries
        '
        Me.optSelectAllSeries.AutoSize = True
        Me.optSelectAllSeries.Location = New System.Drawing.Point(26, 74)
        Me.optSelectAllSeries.Name = "optSelectAllSeries"
        Me.optSelectAllSeries.Size = New System.Drawing.Size(47, 17)
        Me.optSelectAllSeries.TabIndex = 3
        Me.optSelectAllSeries.TabStop = True
        Me.optSelectAllSeries.Text = "Both"
        Me.optSelectAllSeries.UseVisualStyleBackColor = True
        '
        'optSelectLsSeriesOnly
        '
        Me.optSelectLsSeriesOnly.AutoSize = True
        Me.optSelectLsSeriesOnly.Location = New System.Drawing.Point(26, 51)
        Me.optSelectLsSeriesOnly.Name = "optSelectLsSeriesOnly"
        Me.optSelectLsSeriesOnly.Size = New System.Drawing.Size(153, 17)
        Me.optSelectLsSeriesOnly.TabIndex = 2
        Me.optSelectLsSeriesOnly.TabStop = True
        Me.optSelectLsSeriesOnly.Text = "CTM (Gen 2) and LS series"
        Me.optSelectLsSeriesOnly.UseVisualStyleBackColor = True
        '
        'optSelectCtmClSeriesOnly
        '
        Me.optSelectCtmClSeriesOnly.AutoSize = True
        Me.optSelectCtmClSeriesOnly.Location = New System.Drawing.Point(26, 28)
        Me.optSelectCtmClSeriesOnly.Name = "optSelectCtmClSeriesOnly"
        Me.optSelectCtmClSeriesOnly.Size = New System.Drawing.Size(115, 17)
        Me.optSelectCtmClSeriesOnly.TabIndex = 1
        Me.optSelectCtmClSeriesOnly.TabStop = True
        Me.optSelectCtmClSeriesOnly.Text = "CTM and CL series"
        Me.optSelectCtmClSeriesOnly.UseVisualStyleBackColor = True
        '
        'chklstAllModels
        '
        Me.chklstAllModels.FormattingEnabled = True
        Me.chklstAllModels.Location = New System.Drawing.Point(12, 31)
        Me.chklstAllModels.MultiColumn = True
        Me.chklstAllModels.Name = "chklstAllModels"
        Me.chklstAllModels.Size = New System.Drawing.Size(268, 529)
        Me.chklstAllModels.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(258, 28)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "Step 1: Please select models"
        '
        'frmConfigExportAndGenerate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(804, 583)
        Me.Controls.Add(Me.chklstAllModels)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gpStep4)
        Me.Controls.Add(Me.gpStep3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GroupBox5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigExportAndGenerate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfigExportAndGenerate"
        Me.GroupBox1.ResumeLayout(False)
        Me.gpLsSeriesConfigFile.ResumeLayout(False)
        Me.gpLsSeriesConfigFile.PerformLayout()
        Me.gpCtmClSeriesConfigFile.ResumeLayout(False)
        Me.gpCtmClSeriesConfigFile.PerformLayout()
        Me.gpStep3.ResumeLayout(False)
        Me.gpStep3.PerformLayout()
        Me.gpStep4.ResumeLayout(False)
        Me.gpStep4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gpStep3 As System.Windows.Forms.GroupBox
    Friend WithEvents gpStep4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPhoneConfigFileDirPath As System.Windows.Forms.Button
    Friend WithEvents cmdUserSettingExcelPath As System.Windows.Forms.Button
    Friend WithEvents cmdGenerateCfgFile As System.Windows.Forms.Button
    Friend WithEvents cmdEditVersionNum As System.Windows.Forms.Button
    Friend WithEvents txtVersionNum As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents objFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents objOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdMasterConfigFileGenerate As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdViewOption66Folder As System.Windows.Forms.Button
    Friend WithEvents cmdViewMasterTableFolder As System.Windows.Forms.Button
    Friend WithEvents cboOutputOption As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gpLsSeriesConfigFile As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPhoneConfigLsSeriesFilePath As System.Windows.Forms.Button
    Friend WithEvents gpCtmClSeriesConfigFile As System.Windows.Forms.GroupBox
    Friend WithEvents optCtmClSeriesGoldenCfgFolderSelect As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectAllSeries As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectLsSeriesOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectCtmClSeriesOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optCtmClSeriesGoldenCfgSingleSelect As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPhoneConfigSingleFilePath As System.Windows.Forms.Button
    Friend WithEvents txtPhoneConfigSingleFilePath As System.Windows.Forms.TextBox
    Friend WithEvents txtPhoneConfigFileDirPath As System.Windows.Forms.TextBox
    Friend WithEvents txtPhoneConfigLsSeriesFilePath As System.Windows.Forms.TextBox
    Friend WithEvents txtUserSettingExcelPath As System.Windows.Forms.TextBox
    Friend WithEvents oCtmClOpenSingleFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents oLsOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdPhoneConfigHsMenu As System.Windows.Forms.Button
    Friend WithEvents chkEnablePhoneConfigHsMenu As System.Windows.Forms.CheckBox
    Friend WithEvents lblPhoneConfigShowModelList As System.Windows.Forms.Label
    Friend WithEvents lblGen1PhoneConfigShowModelList As System.Windows.Forms.Label
    Friend WithEvents chklstAllModels As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkExportToSingleFolder As System.Windows.Forms.CheckBox
End Class
