<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigGenerate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigGenerate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCfgGenMasterFilePath = New System.Windows.Forms.TextBox()
        Me.txtCfgGenOutputDirectory = New System.Windows.Forms.TextBox()
        Me.cmdCfgGenLoadMasterFilePath = New System.Windows.Forms.Button()
        Me.cmdCfgGenLoadOutputDirectory = New System.Windows.Forms.Button()
        Me.cmdCfgGenCancel = New System.Windows.Forms.Button()
        Me.cmdCfgGenConfigFileGenerate = New System.Windows.Forms.Button()
        Me.objCfgGenFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.objCfgGenOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.cmdCfgGenStopFileGenerate = New System.Windows.Forms.Button()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.oGenerateProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Master Config File Path (.xlsx):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Output Directory:"
        Me.Label2.Visible = False
        '
        'txtCfgGenMasterFilePath
        '
        Me.txtCfgGenMasterFilePath.BackColor = System.Drawing.Color.White
        Me.txtCfgGenMasterFilePath.Location = New System.Drawing.Point(12, 26)
        Me.txtCfgGenMasterFilePath.Name = "txtCfgGenMasterFilePath"
        Me.txtCfgGenMasterFilePath.Size = New System.Drawing.Size(387, 20)
        Me.txtCfgGenMasterFilePath.TabIndex = 0
        '
        'txtCfgGenOutputDirectory
        '
        Me.txtCfgGenOutputDirectory.BackColor = System.Drawing.Color.White
        Me.txtCfgGenOutputDirectory.Location = New System.Drawing.Point(12, 154)
        Me.txtCfgGenOutputDirectory.Name = "txtCfgGenOutputDirectory"
        Me.txtCfgGenOutputDirectory.Size = New System.Drawing.Size(93, 20)
        Me.txtCfgGenOutputDirectory.TabIndex = 2
        Me.txtCfgGenOutputDirectory.Visible = False
        '
        'cmdCfgGenLoadMasterFilePath
        '
        Me.cmdCfgGenLoadMasterFilePath.Location = New System.Drawing.Point(405, 24)
        Me.cmdCfgGenLoadMasterFilePath.Name = "cmdCfgGenLoadMasterFilePath"
        Me.cmdCfgGenLoadMasterFilePath.Size = New System.Drawing.Size(31, 23)
        Me.cmdCfgGenLoadMasterFilePath.TabIndex = 1
        Me.cmdCfgGenLoadMasterFilePath.Text = "..."
        Me.cmdCfgGenLoadMasterFilePath.UseVisualStyleBackColor = True
        '
        'cmdCfgGenLoadOutputDirectory
        '
        Me.cmdCfgGenLoadOutputDirectory.Location = New System.Drawing.Point(111, 152)
        Me.cmdCfgGenLoadOutputDirectory.Name = "cmdCfgGenLoadOutputDirectory"
        Me.cmdCfgGenLoadOutputDirectory.Size = New System.Drawing.Size(31, 23)
        Me.cmdCfgGenLoadOutputDirectory.TabIndex = 3
        Me.cmdCfgGenLoadOutputDirectory.Text = "..."
        Me.cmdCfgGenLoadOutputDirectory.UseVisualStyleBackColor = True
        Me.cmdCfgGenLoadOutputDirectory.Visible = False
        '
        'cmdCfgGenCancel
        '
        Me.cmdCfgGenCancel.Location = New System.Drawing.Point(345, 134)
        Me.cmdCfgGenCancel.Name = "cmdCfgGenCancel"
        Me.cmdCfgGenCancel.Size = New System.Drawing.Size(89, 40)
        Me.cmdCfgGenCancel.TabIndex = 5
        Me.cmdCfgGenCancel.Text = "Close"
        Me.cmdCfgGenCancel.UseVisualStyleBackColor = True
        '
        'cmdCfgGenConfigFileGenerate
        '
        Me.cmdCfgGenConfigFileGenerate.Location = New System.Drawing.Point(250, 134)
        Me.cmdCfgGenConfigFileGenerate.Name = "cmdCfgGenConfigFileGenerate"
        Me.cmdCfgGenConfigFileGenerate.Size = New System.Drawing.Size(89, 40)
        Me.cmdCfgGenConfigFileGenerate.TabIndex = 4
        Me.cmdCfgGenConfigFileGenerate.Text = "Generate"
        Me.cmdCfgGenConfigFileGenerate.UseVisualStyleBackColor = True
        '
        'objCfgGenFolderBrowserDialog
        '
        '
        'objCfgGenOpenFileDialog
        '
        '
        'cmdCfgGenStopFileGenerate
        '
        Me.cmdCfgGenStopFileGenerate.Location = New System.Drawing.Point(155, 134)
        Me.cmdCfgGenStopFileGenerate.Name = "cmdCfgGenStopFileGenerate"
        Me.cmdCfgGenStopFileGenerate.Size = New System.Drawing.Size(89, 40)
        Me.cmdCfgGenStopFileGenerate.TabIndex = 6
        Me.cmdCfgGenStopFileGenerate.Text = "Stop"
        Me.cmdCfgGenStopFileGenerate.UseVisualStyleBackColor = True
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(12, 60)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(51, 13)
        Me.lblProgress.TabIndex = 7
        Me.lblProgress.Text = "Progress:"
        '
        'oGenerateProgressBar
        '
        Me.oGenerateProgressBar.Location = New System.Drawing.Point(15, 76)
        Me.oGenerateProgressBar.Name = "oGenerateProgressBar"
        Me.oGenerateProgressBar.Size = New System.Drawing.Size(384, 23)
        Me.oGenerateProgressBar.TabIndex = 8
        '
        'frmConfigGenerate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(446, 186)
        Me.ControlBox = False
        Me.Controls.Add(Me.oGenerateProgressBar)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.cmdCfgGenStopFileGenerate)
        Me.Controls.Add(Me.cmdCfgGenConfigFileGenerate)
        Me.Controls.Add(Me.cmdCfgGenCancel)
        Me.Controls.Add(Me.cmdCfgGenLoadOutputDirectory)
        Me.Controls.Add(Me.cmdCfgGenLoadMasterFilePath)
        Me.Controls.Add(Me.txtCfgGenOutputDirectory)
        Me.Controls.Add(Me.txtCfgGenMasterFilePath)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigGenerate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmConfigGenerate"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtCfgGenMasterFilePath As TextBox
    Friend WithEvents txtCfgGenOutputDirectory As TextBox
    Friend WithEvents cmdCfgGenLoadMasterFilePath As Button
    Friend WithEvents cmdCfgGenLoadOutputDirectory As Button
    Friend WithEvents cmdCfgGenCancel As Button
    Friend WithEvents cmdCfgGenConfigFileGenerate As Button
    Friend WithEvents objCfgGenFolderBrowserDialog As FolderBrowserDialog
    Friend WithEvents objCfgGenOpenFileDialog As OpenFileDialog
    Friend WithEvents cmdCfgGenStopFileGenerate As Button
    Friend WithEvents lblProgress As Label
    Friend WithEvents oGenerateProgressBar As ProgressBar
End Class
