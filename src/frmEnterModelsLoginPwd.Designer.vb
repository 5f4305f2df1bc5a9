<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEnterModelsLoginPwd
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
        Me.components = New System.ComponentModel.Container()
        Me.txtPhoneLoginLsSeriesPwd = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdPhoneLoginPwdApply = New System.Windows.Forms.Button()
        Me.txtPhoneLoginCtmClSeriesPwd = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chklstAllModels = New System.Windows.Forms.CheckedListBox()
        Me.gpGen1 = New System.Windows.Forms.GroupBox()
        Me.lstPhoneLoginCtmClSeries = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gpGen2 = New System.Windows.Forms.GroupBox()
        Me.lstPhoneLoginLsSeries = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tmrEnableAppyButton = New System.Windows.Forms.Timer(Me.components)
        Me.gpGen1.SuspendLayout()
        Me.gpGen2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPhoneLoginLsSeriesPwd
        '
        Me.txtPhoneLoginLsSeriesPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhoneLoginLsSeriesPwd.Location = New System.Drawing.Point(6, 169)
        Me.txtPhoneLoginLsSeriesPwd.Name = "txtPhoneLoginLsSeriesPwd"
        Me.txtPhoneLoginLsSeriesPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPhoneLoginLsSeriesPwd.Size = New System.Drawing.Size(181, 22)
        Me.txtPhoneLoginLsSeriesPwd.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(783, 485)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(86, 32)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdPhoneLoginPwdApply
        '
        Me.cmdPhoneLoginPwdApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPhoneLoginPwdApply.Location = New System.Drawing.Point(653, 485)
        Me.cmdPhoneLoginPwdApply.Name = "cmdPhoneLoginPwdApply"
        Me.cmdPhoneLoginPwdApply.Size = New System.Drawing.Size(86, 32)
        Me.cmdPhoneLoginPwdApply.TabIndex = 3
        Me.cmdPhoneLoginPwdApply.Text = "Apply"
        Me.cmdPhoneLoginPwdApply.UseVisualStyleBackColor = True
        '
        'txtPhoneLoginCtmClSeriesPwd
        '
        Me.txtPhoneLoginCtmClSeriesPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhoneLoginCtmClSeriesPwd.Location = New System.Drawing.Point(5, 168)
        Me.txtPhoneLoginCtmClSeriesPwd.Name = "txtPhoneLoginCtmClSeriesPwd"
        Me.txtPhoneLoginCtmClSeriesPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPhoneLoginCtmClSeriesPwd.Size = New System.Drawing.Size(176, 22)
        Me.txtPhoneLoginCtmClSeriesPwd.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(35, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(322, 20)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Select target models"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(533, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(478, 45)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Enter selected model Administrator password to login the phones."
        '
        'chklstAllModels
        '
        Me.chklstAllModels.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklstAllModels.FormattingEnabled = True
        Me.chklstAllModels.Location = New System.Drawing.Point(17, 42)
        Me.chklstAllModels.MultiColumn = True
        Me.chklstAllModels.Name = "chklstAllModels"
        Me.chklstAllModels.Size = New System.Drawing.Size(479, 479)
        Me.chklstAllModels.TabIndex = 0
        '
        'gpGen1
        '
        Me.gpGen1.Controls.Add(Me.lstPhoneLoginCtmClSeries)
        Me.gpGen1.Controls.Add(Me.Label3)
        Me.gpGen1.Controls.Add(Me.txtPhoneLoginCtmClSeriesPwd)
        Me.gpGen1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpGen1.Location = New System.Drawing.Point(516, 53)
        Me.gpGen1.Name = "gpGen1"
        Me.gpGen1.Size = New System.Drawing.Size(491, 200)
        Me.gpGen1.TabIndex = 1
        Me.gpGen1.TabStop = False
        Me.gpGen1.Text = "CTM and CL series:"
        '
        'lstPhoneLoginCtmClSeries
        '
        Me.lstPhoneLoginCtmClSeries.BackColor = System.Drawing.SystemColors.Control
        Me.lstPhoneLoginCtmClSeries.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPhoneLoginCtmClSeries.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPhoneLoginCtmClSeries.FormattingEnabled = True
        Me.lstPhoneLoginCtmClSeries.ItemHeight = 16
        Me.lstPhoneLoginCtmClSeries.Location = New System.Drawing.Point(5, 24)
        Me.lstPhoneLoginCtmClSeries.MultiColumn = True
        Me.lstPhoneLoginCtmClSeries.Name = "lstPhoneLoginCtmClSeries"
        Me.lstPhoneLoginCtmClSeries.Size = New System.Drawing.Size(480, 114)
        Me.lstPhoneLoginCtmClSeries.TabIndex = 0
        Me.lstPhoneLoginCtmClSeries.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 149)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Password"
        '
        'gpGen2
        '
        Me.gpGen2.Controls.Add(Me.lstPhoneLoginLsSeries)
        Me.gpGen2.Controls.Add(Me.Label6)
        Me.gpGen2.Controls.Add(Me.txtPhoneLoginLsSeriesPwd)
        Me.gpGen2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpGen2.Location = New System.Drawing.Point(516, 268)
        Me.gpGen2.Name = "gpGen2"
        Me.gpGen2.Size = New System.Drawing.Size(491, 200)
        Me.gpGen2.TabIndex = 2
        Me.gpGen2.TabStop = False
        Me.gpGen2.Text = "CTM (Gen 2) and LS series:"
        '
        'lstPhoneLoginLsSeries
        '
        Me.lstPhoneLoginLsSeries.BackColor = System.Drawing.SystemColors.Control
        Me.lstPhoneLoginLsSeries.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPhoneLoginLsSeries.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPhoneLoginLsSeries.FormattingEnabled = True
        Me.lstPhoneLoginLsSeries.ItemHeight = 16
        Me.lstPhoneLoginLsSeries.Location = New System.Drawing.Point(5, 24)
        Me.lstPhoneLoginLsSeries.MultiColumn = True
        Me.lstPhoneLoginLsSeries.Name = "lstPhoneLoginLsSeries"
        Me.lstPhoneLoginLsSeries.Size = New System.Drawing.Size(480, 114)
        Me.lstPhoneLoginLsSeries.TabIndex = 0
        Me.lstPhoneLoginLsSeries.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 149)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Password"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 20)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "1."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(512, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 20)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "2."
        '
        'tmrEnableAppyButton
        '
        Me.tmrEnableAppyButton.Interval = 200
        '
        'frmEnterModelsLoginPwd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1024, 525)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gpGen2)
        Me.Controls.Add(Me.gpGen1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPhoneLoginPwdApply)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chklstAllModels)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEnterModelsLoginPwd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select target models and enter administrator password"
        Me.gpGen1.ResumeLayout(False)
        Me.gpGen1.PerformLayout()
        Me.gpGen2.ResumeLayout(False)
        Me.gpGen2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPhoneLoginLsSeriesPwd As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdPhoneLoginPwdApply As System.Windows.Forms.Button
    Friend WithEvents txtPhoneLoginCtmClSeriesPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chklstAllModels As System.Windows.Forms.CheckedListBox
    Friend WithEvents gpGen1 As System.Windows.Forms.GroupBox
    Friend WithEvents gpGen2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstPhoneLoginCtmClSeries As ListBox
    Friend WithEvents lstPhoneLoginLsSeries As ListBox
    Friend WithEvents tmrEnableAppyButton As Timer
End Class
