<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigHsMenu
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
        Me.cboHsMenuNameSelect = New System.Windows.Forms.ComboBox()
        Me.cmdHsMenuApply = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHsMenuVersion = New System.Windows.Forms.TextBox()
        Me.txtHsMenuDesc = New System.Windows.Forms.TextBox()
        Me.tcLoadHsMenu = New System.Windows.Forms.TabControl()
        Me.tpExistingMenu = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdRemoveHsMenu = New System.Windows.Forms.Button()
        Me.lstReloadHsMenuList = New System.Windows.Forms.ListBox()
        Me.tpNewMenu = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdSaveHsMenu = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdLoadTreeView = New System.Windows.Forms.Button()
        Me.cmdLoadHsMenuFile = New System.Windows.Forms.Button()
        Me.txtLoadHsMenuFilePath = New System.Windows.Forms.TextBox()
        Me.objOpenHsMenuFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.tcLoadHsMenu.SuspendLayout()
        Me.tpExistingMenu.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpNewMenu.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboHsMenuNameSelect
        '
        Me.cboHsMenuNameSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHsMenuNameSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHsMenuNameSelect.FormattingEnabled = True
        Me.cboHsMenuNameSelect.Location = New System.Drawing.Point(12, 67)
        Me.cboHsMenuNameSelect.Name = "cboHsMenuNameSelect"
        Me.cboHsMenuNameSelect.Size = New System.Drawing.Size(121, 24)
        Me.cboHsMenuNameSelect.TabIndex = 3
        Me.cboHsMenuNameSelect.Visible = False
        '
        'cmdHsMenuApply
        '
        Me.cmdHsMenuApply.Location = New System.Drawing.Point(6, 19)
        Me.cmdHsMenuApply.Name = "cmdHsMenuApply"
        Me.cmdHsMenuApply.Size = New System.Drawing.Size(97, 40)
        Me.cmdHsMenuApply.TabIndex = 5
        Me.cmdHsMenuApply.Text = "Apply"
        Me.cmdHsMenuApply.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Version:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Description:"
        '
        'txtHsMenuVersion
        '
        Me.txtHsMenuVersion.BackColor = System.Drawing.Color.White
        Me.txtHsMenuVersion.Location = New System.Drawing.Point(74, 10)
        Me.txtHsMenuVersion.Name = "txtHsMenuVersion"
        Me.txtHsMenuVersion.ReadOnly = True
        Me.txtHsMenuVersion.Size = New System.Drawing.Size(111, 20)
        Me.txtHsMenuVersion.TabIndex = 8
        '
        'txtHsMenuDesc
        '
        Me.txtHsMenuDesc.BackColor = System.Drawing.Color.White
        Me.txtHsMenuDesc.Location = New System.Drawing.Point(74, 36)
        Me.txtHsMenuDesc.Name = "txtHsMenuDesc"
        Me.txtHsMenuDesc.ReadOnly = True
        Me.txtHsMenuDesc.Size = New System.Drawing.Size(310, 20)
        Me.txtHsMenuDesc.TabIndex = 9
        '
        'tcLoadHsMenu
        '
        Me.tcLoadHsMenu.Controls.Add(Me.tpExistingMenu)
        Me.tcLoadHsMenu.Controls.Add(Me.tpNewMenu)
        Me.tcLoadHsMenu.Location = New System.Drawing.Point(399, 10)
        Me.tcLoadHsMenu.Name = "tcLoadHsMenu"
        Me.tcLoadHsMenu.SelectedIndex = 0
        Me.tcLoadHsMenu.Size = New System.Drawing.Size(338, 530)
        Me.tcLoadHsMenu.TabIndex = 12
        '
        'tpExistingMenu
        '
        Me.tpExistingMenu.Controls.Add(Me.GroupBox4)
        Me.tpExistingMenu.Controls.Add(Me.GroupBox3)
        Me.tpExistingMenu.Location = New System.Drawing.Point(4, 22)
        Me.tpExistingMenu.Name = "tpExistingMenu"
        Me.tpExistingMenu.Padding = New System.Windows.Forms.Padding(3)
        Me.tpExistingMenu.Size = New System.Drawing.Size(330, 504)
        Me.tpExistingMenu.TabIndex = 1
        Me.tpExistingMenu.Text = "Existing Menu"
        Me.tpExistingMenu.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdHsMenuApply)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 329)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(316, 71)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Step 2: Apply HS Menu"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdRemoveHsMenu)
        Me.GroupBox3.Controls.Add(Me.lstReloadHsMenuList)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(316, 307)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Step 1: Select HS Menu"
        '
        'cmdRemoveHsMenu
        '
        Me.cmdRemoveHsMenu.Location = New System.Drawing.Point(219, 253)
        Me.cmdRemoveHsMenu.Name = "cmdRemoveHsMenu"
        Me.cmdRemoveHsMenu.Size = New System.Drawing.Size(97, 40)
        Me.cmdRemoveHsMenu.TabIndex = 1
        Me.cmdRemoveHsMenu.Text = "Remove"
        Me.cmdRemoveHsMenu.UseVisualStyleBackColor = True
        Me.cmdRemoveHsMenu.Visible = False
        '
        'lstReloadHsMenuList
        '
        Me.lstReloadHsMenuList.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReloadHsMenuList.FormattingEnabled = True
        Me.lstReloadHsMenuList.ItemHeight = 18
        Me.lstReloadHsMenuList.Location = New System.Drawing.Point(6, 19)
        Me.lstReloadHsMenuList.Name = "lstReloadHsMenuList"
        Me.lstReloadHsMenuList.Size = New System.Drawing.Size(302, 274)
        Me.lstReloadHsMenuList.TabIndex = 0
        '
        'tpNewMenu
        '
        Me.tpNewMenu.Controls.Add(Me.GroupBox2)
        Me.tpNewMenu.Controls.Add(Me.GroupBox1)
        Me.tpNewMenu.Location = New System.Drawing.Point(4, 22)
        Me.tpNewMenu.Name = "tpNewMenu"
        Me.tpNewMenu.Padding = New System.Windows.Forms.Padding(3)
        Me.tpNewMenu.Size = New System.Drawing.Size(330, 504)
        Me.tpNewMenu.TabIndex = 0
        Me.tpNewMenu.Text = "New Menu"
        Me.tpNewMenu.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdSaveHsMenu)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 141)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(315, 80)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Step 2: Save HS Menu"
        '
        'cmdSaveHsMenu
        '
        Me.cmdSaveHsMenu.Location = New System.Drawing.Point(6, 24)
        Me.cmdSaveHsMenu.Name = "cmdSaveHsMenu"
        Me.cmdSaveHsMenu.Size = New System.Drawing.Size(97, 40)
        Me.cmdSaveHsMenu.TabIndex = 4
        Me.cmdSaveHsMenu.Text = "Save"
        Me.cmdSaveHsMenu.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdLoadTreeView)
        Me.GroupBox1.Controls.Add(Me.cmdLoadHsMenuFile)
        Me.GroupBox1.Controls.Add(Me.txtLoadHsMenuFilePath)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(316, 106)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Step 1: Import HS Menu Structure Template"
        '
        'cmdLoadTreeView
        '
        Me.cmdLoadTreeView.Location = New System.Drawing.Point(6, 54)
        Me.cmdLoadTreeView.Name = "cmdLoadTreeView"
        Me.cmdLoadTreeView.Size = New System.Drawing.Size(97, 40)
        Me.cmdLoadTreeView.TabIndex = 4
        Me.cmdLoadTreeView.Text = "Load"
        Me.cmdLoadTreeView.UseVisualStyleBackColor = True
        '
        'cmdLoadHsMenuFile
        '
        Me.cmdLoadHsMenuFile.Location = New System.Drawing.Point(285, 26)
        Me.cmdLoadHsMenuFile.Name = "cmdLoadHsMenuFile"
        Me.cmdLoadHsMenuFile.Size = New System.Drawing.Size(25, 25)
        Me.cmdLoadHsMenuFile.TabIndex = 2
        Me.cmdLoadHsMenuFile.Text = "..."
        Me.cmdLoadHsMenuFile.UseVisualStyleBackColor = True
        '
        'txtLoadHsMenuFilePath
        '
        Me.txtLoadHsMenuFilePath.Location = New System.Drawing.Point(6, 28)
        Me.txtLoadHsMenuFilePath.Name = "txtLoadHsMenuFilePath"
        Me.txtLoadHsMenuFilePath.Size = New System.Drawing.Size(273, 20)
        Me.txtLoadHsMenuFilePath.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(641, 617)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(97, 40)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmConfigHsMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 663)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.tcLoadHsMenu)
        Me.Controls.Add(Me.txtHsMenuDesc)
        Me.Controls.Add(Me.txtHsMenuVersion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboHsMenuNameSelect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigHsMenu"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfigHsMenu"
        Me.tcLoadHsMenu.ResumeLayout(False)
        Me.tpExistingMenu.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.tpNewMenu.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboHsMenuNameSelect As ComboBox
    Friend WithEvents cmdHsMenuApply As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtHsMenuVersion As TextBox
    Friend WithEvents txtHsMenuDesc As TextBox
    Friend WithEvents tcLoadHsMenu As TabControl
    Friend WithEvents tpNewMenu As TabPage
    Friend WithEvents cmdLoadHsMenuFile As Button
    Friend WithEvents txtLoadHsMenuFilePath As TextBox
    Friend WithEvents tpExistingMenu As TabPage
    Friend WithEvents lstReloadHsMenuList As ListBox
    Friend WithEvents objOpenHsMenuFileDialog As OpenFileDialog
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdSaveHsMenu As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cmdLoadTreeView As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdRemoveHsMenu As Button
End Class
