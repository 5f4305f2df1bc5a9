<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSettingGenerator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSettingGenerator))
        Me.lstOriginalHeaderList = New System.Windows.Forms.ListBox()
        Me.lstNewHeaderList = New System.Windows.Forms.ListBox()
        Me.cmdLoadHeader = New System.Windows.Forms.Button()
        Me.cmdRemoveHeader = New System.Windows.Forms.Button()
        Me.cmdGenerate = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdMoveUp = New System.Windows.Forms.Button()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.cmdViewUserSettingOutputFolder = New System.Windows.Forms.Button()
        Me.gpColList = New System.Windows.Forms.GroupBox()
        Me.lstLsHeaderList = New System.Windows.Forms.ListBox()
        Me.lblGen2 = New System.Windows.Forms.Label()
        Me.lstCtmClHeaderList = New System.Windows.Forms.ListBox()
        Me.lblGen1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblGen1UserSettingsShowModelList = New System.Windows.Forms.Label()
        Me.lblUserSettingsShowModelList = New System.Windows.Forms.Label()
        Me.optAllUserSettings = New System.Windows.Forms.RadioButton()
        Me.optLsUserSettings = New System.Windows.Forms.RadioButton()
        Me.optCtmClUserSettings = New System.Windows.Forms.RadioButton()
        Me.chklstAllModels = New System.Windows.Forms.CheckedListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gpColList.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstOriginalHeaderList
        '
        Me.lstOriginalHeaderList.FormattingEnabled = True
        Me.lstOriginalHeaderList.HorizontalScrollbar = True
        Me.lstOriginalHeaderList.Location = New System.Drawing.Point(20, 38)
        Me.lstOriginalHeaderList.Name = "lstOriginalHeaderList"
        Me.lstOriginalHeaderList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOriginalHeaderList.Size = New System.Drawing.Size(308, 147)
        Me.lstOriginalHeaderList.TabIndex = 5
        '
        'lstNewHeaderList
        '
        Me.lstNewHeaderList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstNewHeaderList.FormattingEnabled = True
        Me.lstNewHeaderList.HorizontalScrollbar = True
        Me.lstNewHeaderList.Location = New System.Drawing.Point(15, 45)
        Me.lstNewHeaderList.Name = "lstNewHeaderList"
        Me.lstNewHeaderList.Size = New System.Drawing.Size(308, 524)
        Me.lstNewHeaderList.TabIndex = 11
        '
        'cmdLoadHeader
        '
        Me.cmdLoadHeader.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdLoadHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadHeader.Location = New System.Drawing.Point(663, 312)
        Me.cmdLoadHeader.Name = "cmdLoadHeader"
        Me.cmdLoadHeader.Size = New System.Drawing.Size(72, 36)
        Me.cmdLoadHeader.TabIndex = 8
        Me.cmdLoadHeader.Text = ">"
        Me.cmdLoadHeader.UseVisualStyleBackColor = True
        '
        'cmdRemoveHeader
        '
        Me.cmdRemoveHeader.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdRemoveHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveHeader.Location = New System.Drawing.Point(663, 369)
        Me.cmdRemoveHeader.Name = "cmdRemoveHeader"
        Me.cmdRemoveHeader.Size = New System.Drawing.Size(72, 36)
        Me.cmdRemoveHeader.TabIndex = 9
        Me.cmdRemoveHeader.Text = "<"
        Me.cmdRemoveHeader.UseVisualStyleBackColor = True
        '
        'cmdGenerate
        '
        Me.cmdGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGenerate.Location = New System.Drawing.Point(754, 640)
        Me.cmdGenerate.Name = "cmdGenerate"
        Me.cmdGenerate.Size = New System.Drawing.Size(97, 40)
        Me.cmdGenerate.TabIndex = 14
        Me.cmdGenerate.Text = "Generate"
        Me.cmdGenerate.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(977, 640)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(97, 40)
        Me.cmdClose.TabIndex = 16
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdMoveUp.Font = New System.Drawing.Font("Arial Narrow", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveUp.Image = CType(resources.GetObject("cmdMoveUp.Image"), System.Drawing.Image)
        Me.cmdMoveUp.Location = New System.Drawing.Point(259, 15)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.Size = New System.Drawing.Size(29, 25)
        Me.cmdMoveUp.TabIndex = 12
        Me.cmdMoveUp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdMoveUp.UseVisualStyleBackColor = True
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdMoveDown.Image = CType(resources.GetObject("cmdMoveDown.Image"), System.Drawing.Image)
        Me.cmdMoveDown.Location = New System.Drawing.Point(294, 15)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.Size = New System.Drawing.Size(29, 25)
        Me.cmdMoveDown.TabIndex = 13
        Me.cmdMoveDown.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdMoveDown.UseVisualStyleBackColor = True
        '
        'cmdViewUserSettingOutputFolder
        '
        Me.cmdViewUserSettingOutputFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewUserSettingOutputFolder.Location = New System.Drawing.Point(857, 640)
        Me.cmdViewUserSettingOutputFolder.Name = "cmdViewUserSettingOutputFolder"
        Me.cmdViewUserSettingOutputFolder.Size = New System.Drawing.Size(114, 40)
        Me.cmdViewUserSettingOutputFolder.TabIndex = 15
        Me.cmdViewUserSettingOutputFolder.Text = "View Output Folder"
        Me.cmdViewUserSettingOutputFolder.UseVisualStyleBackColor = True
        '
        'gpColList
        '
        Me.gpColList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gpColList.Controls.Add(Me.lstLsHeaderList)
        Me.gpColList.Controls.Add(Me.lblGen2)
        Me.gpColList.Controls.Add(Me.lstCtmClHeaderList)
        Me.gpColList.Controls.Add(Me.lblGen1)
        Me.gpColList.Controls.Add(Me.Label1)
        Me.gpColList.Controls.Add(Me.lstOriginalHeaderList)
        Me.gpColList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpColList.Location = New System.Drawing.Point(301, 62)
        Me.gpColList.Name = "gpColList"
        Me.gpColList.Size = New System.Drawing.Size(347, 618)
        Me.gpColList.TabIndex = 4
        Me.gpColList.TabStop = False
        Me.gpColList.Text = "Column List"
        '
        'lstLsHeaderList
        '
        Me.lstLsHeaderList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstLsHeaderList.FormattingEnabled = True
        Me.lstLsHeaderList.HorizontalScrollbar = True
        Me.lstLsHeaderList.Location = New System.Drawing.Point(20, 407)
        Me.lstLsHeaderList.Name = "lstLsHeaderList"
        Me.lstLsHeaderList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstLsHeaderList.Size = New System.Drawing.Size(308, 160)
        Me.lstLsHeaderList.TabIndex = 7
        '
        'lblGen2
        '
        Me.lblGen2.AutoSize = True
        Me.lblGen2.Location = New System.Drawing.Point(17, 386)
        Me.lblGen2.Name = "lblGen2"
        Me.lblGen2.Size = New System.Drawing.Size(181, 13)
        Me.lblGen2.TabIndex = 4
        Me.lblGen2.Text = "CTM (Gen 2) and LS Series Settings:"
        '
        'lstCtmClHeaderList
        '
        Me.lstCtmClHeaderList.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lstCtmClHeaderList.FormattingEnabled = True
        Me.lstCtmClHeaderList.HorizontalScrollbar = True
        Me.lstCtmClHeaderList.Location = New System.Drawing.Point(20, 219)
        Me.lstCtmClHeaderList.Name = "lstCtmClHeaderList"
        Me.lstCtmClHeaderList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCtmClHeaderList.Size = New System.Drawing.Size(308, 147)
        Me.lstCtmClHeaderList.TabIndex = 6
        '
        'lblGen1
        '
        Me.lblGen1.AutoSize = True
        Me.lblGen1.Location = New System.Drawing.Point(17, 199)
        Me.lblGen1.Name = "lblGen1"
        Me.lblGen1.Size = New System.Drawing.Size(143, 13)
        Me.lblGen1.TabIndex = 2
        Me.lblGen1.Text = "CTM and CL Series Settings:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "General Settings:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lstNewHeaderList)
        Me.GroupBox2.Controls.Add(Me.cmdMoveUp)
        Me.GroupBox2.Controls.Add(Me.cmdMoveDown)
        Me.GroupBox2.Location = New System.Drawing.Point(751, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(339, 591)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Columns in Excel"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblGen1UserSettingsShowModelList)
        Me.GroupBox3.Controls.Add(Me.lblUserSettingsShowModelList)
        Me.GroupBox3.Controls.Add(Me.optAllUserSettings)
        Me.GroupBox3.Controls.Add(Me.optLsUserSettings)
        Me.GroupBox3.Controls.Add(Me.optCtmClUserSettings)
        Me.GroupBox3.Location = New System.Drawing.Point(82, 513)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(347, 94)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Series"
        Me.GroupBox3.Visible = False
        '
        'lblGen1UserSettingsShowModelList
        '
        Me.lblGen1UserSettingsShowModelList.AutoSize = True
        Me.lblGen1UserSettingsShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen1UserSettingsShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblGen1UserSettingsShowModelList.Location = New System.Drawing.Point(138, 19)
        Me.lblGen1UserSettingsShowModelList.Name = "lblGen1UserSettingsShowModelList"
        Me.lblGen1UserSettingsShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblGen1UserSettingsShowModelList.TabIndex = 5
        Me.lblGen1UserSettingsShowModelList.Text = "( model list )"
        '
        'lblUserSettingsShowModelList
        '
        Me.lblUserSettingsShowModelList.AutoSize = True
        Me.lblUserSettingsShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserSettingsShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblUserSettingsShowModelList.Location = New System.Drawing.Point(176, 42)
        Me.lblUserSettingsShowModelList.Name = "lblUserSettingsShowModelList"
        Me.lblUserSettingsShowModelList.Size = New System.Drawing.Size(74, 15)
        Me.lblUserSettingsShowModelList.TabIndex = 4
        Me.lblUserSettingsShowModelList.Text = "( model list )"
        '
        'optAllUserSettings
        '
        Me.optAllUserSettings.AutoSize = True
        Me.optAllUserSettings.Location = New System.Drawing.Point(22, 65)
        Me.optAllUserSettings.Name = "optAllUserSettings"
        Me.optAllUserSettings.Size = New System.Drawing.Size(47, 17)
        Me.optAllUserSettings.TabIndex = 3
        Me.optAllUserSettings.TabStop = True
        Me.optAllUserSettings.Text = "Both"
        Me.optAllUserSettings.UseVisualStyleBackColor = True
        '
        'optLsUserSettings
        '
        Me.optLsUserSettings.AutoSize = True
        Me.optLsUserSettings.Location = New System.Drawing.Point(22, 42)
        Me.optLsUserSettings.Name = "optLsUserSettings"
        Me.optLsUserSettings.Size = New System.Drawing.Size(155, 17)
        Me.optLsUserSettings.TabIndex = 2
        Me.optLsUserSettings.TabStop = True
        Me.optLsUserSettings.Text = "CTM (Gen 2) and LS Series"
        Me.optLsUserSettings.UseVisualStyleBackColor = True
        '
        'optCtmClUserSettings
        '
        Me.optCtmClUserSettings.AutoSize = True
        Me.optCtmClUserSettings.Location = New System.Drawing.Point(22, 19)
        Me.optCtmClUserSettings.Name = "optCtmClUserSettings"
        Me.optCtmClUserSettings.Size = New System.Drawing.Size(117, 17)
        Me.optCtmClUserSettings.TabIndex = 1
        Me.optCtmClUserSettings.TabStop = True
        Me.optCtmClUserSettings.Text = "CTM and CL Series"
        Me.optCtmClUserSettings.UseVisualStyleBackColor = True
        '
        'chklstAllModels
        '
        Me.chklstAllModels.FormattingEnabled = True
        Me.chklstAllModels.Location = New System.Drawing.Point(12, 62)
        Me.chklstAllModels.MultiColumn = True
        Me.chklstAllModels.Name = "chklstAllModels"
        Me.chklstAllModels.Size = New System.Drawing.Size(268, 619)
        Me.chklstAllModels.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(29, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(258, 45)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Select target models"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 20)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "1."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(299, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 20)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "2."
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(320, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(417, 45)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Select and add target SIP phone parameters"
        '
        'frmUserSettingGenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1102, 692)
        Me.Controls.Add(Me.chklstAllModels)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gpColList)
        Me.Controls.Add(Me.cmdViewUserSettingOutputFolder)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdGenerate)
        Me.Controls.Add(Me.cmdRemoveHeader)
        Me.Controls.Add(Me.cmdLoadHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserSettingGenerator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmUserSettingGenerator"
        Me.gpColList.ResumeLayout(False)
        Me.gpColList.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstOriginalHeaderList As System.Windows.Forms.ListBox
    Friend WithEvents lstNewHeaderList As System.Windows.Forms.ListBox
    Friend WithEvents cmdLoadHeader As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveHeader As System.Windows.Forms.Button
    Friend WithEvents cmdGenerate As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents cmdViewUserSettingOutputFolder As System.Windows.Forms.Button
    Friend WithEvents gpColList As System.Windows.Forms.GroupBox
    Friend WithEvents lstLsHeaderList As System.Windows.Forms.ListBox
    Friend WithEvents lblGen2 As System.Windows.Forms.Label
    Friend WithEvents lstCtmClHeaderList As System.Windows.Forms.ListBox
    Friend WithEvents lblGen1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optAllUserSettings As System.Windows.Forms.RadioButton
    Friend WithEvents optLsUserSettings As System.Windows.Forms.RadioButton
    Friend WithEvents optCtmClUserSettings As System.Windows.Forms.RadioButton
    Friend WithEvents lblUserSettingsShowModelList As System.Windows.Forms.Label
    Friend WithEvents lblGen1UserSettingsShowModelList As System.Windows.Forms.Label
    Friend WithEvents chklstAllModels As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
