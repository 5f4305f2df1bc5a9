<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEnterPhoneLoginPwd
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPhoneLoginCtmClSeriesPwd = New System.Windows.Forms.TextBox()
        Me.txtPhoneLoginLsSeriesPwd = New System.Windows.Forms.TextBox()
        Me.cmdPhoneLoginPwdApply = New System.Windows.Forms.Button()
        Me.cmdPhoneLoginExit = New System.Windows.Forms.Button()
        Me.lblShowModelList = New System.Windows.Forms.Label()
        Me.lblShowGen1ModelList = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(294, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please enter passwords to login phones."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(25, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "CTM and CL series:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(25, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(171, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "CTM (Gen 2) and LS series:"
        '
        'txtPhoneLoginCtmClSeriesPwd
        '
        Me.txtPhoneLoginCtmClSeriesPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhoneLoginCtmClSeriesPwd.Location = New System.Drawing.Point(28, 77)
        Me.txtPhoneLoginCtmClSeriesPwd.Name = "txtPhoneLoginCtmClSeriesPwd"
        Me.txtPhoneLoginCtmClSeriesPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPhoneLoginCtmClSeriesPwd.Size = New System.Drawing.Size(290, 22)
        Me.txtPhoneLoginCtmClSeriesPwd.TabIndex = 1
        '
        'txtPhoneLoginLsSeriesPwd
        '
        Me.txtPhoneLoginLsSeriesPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPhoneLoginLsSeriesPwd.Location = New System.Drawing.Point(28, 139)
        Me.txtPhoneLoginLsSeriesPwd.Name = "txtPhoneLoginLsSeriesPwd"
        Me.txtPhoneLoginLsSeriesPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPhoneLoginLsSeriesPwd.Size = New System.Drawing.Size(290, 22)
        Me.txtPhoneLoginLsSeriesPwd.TabIndex = 2
        '
        'cmdPhoneLoginPwdApply
        '
        Me.cmdPhoneLoginPwdApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPhoneLoginPwdApply.Location = New System.Drawing.Point(232, 196)
        Me.cmdPhoneLoginPwdApply.Name = "cmdPhoneLoginPwdApply"
        Me.cmdPhoneLoginPwdApply.Size = New System.Drawing.Size(86, 32)
        Me.cmdPhoneLoginPwdApply.TabIndex = 0
        Me.cmdPhoneLoginPwdApply.Text = "Apply"
        Me.cmdPhoneLoginPwdApply.UseVisualStyleBackColor = True
        '
        'cmdPhoneLoginExit
        '
        Me.cmdPhoneLoginExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPhoneLoginExit.Location = New System.Drawing.Point(28, 196)
        Me.cmdPhoneLoginExit.Name = "cmdPhoneLoginExit"
        Me.cmdPhoneLoginExit.Size = New System.Drawing.Size(86, 32)
        Me.cmdPhoneLoginExit.TabIndex = 3
        Me.cmdPhoneLoginExit.Text = "Exit"
        Me.cmdPhoneLoginExit.UseVisualStyleBackColor = True
        '
        'lblShowModelList
        '
        Me.lblShowModelList.AutoSize = True
        Me.lblShowModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShowModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblShowModelList.Location = New System.Drawing.Point(191, 120)
        Me.lblShowModelList.Name = "lblShowModelList"
        Me.lblShowModelList.Size = New System.Drawing.Size(79, 16)
        Me.lblShowModelList.TabIndex = 5
        Me.lblShowModelList.Text = "( model list )"
        '
        'lblShowGen1ModelList
        '
        Me.lblShowGen1ModelList.AutoSize = True
        Me.lblShowGen1ModelList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShowGen1ModelList.ForeColor = System.Drawing.Color.Blue
        Me.lblShowGen1ModelList.Location = New System.Drawing.Point(144, 58)
        Me.lblShowGen1ModelList.Name = "lblShowGen1ModelList"
        Me.lblShowGen1ModelList.Size = New System.Drawing.Size(79, 16)
        Me.lblShowGen1ModelList.TabIndex = 6
        Me.lblShowGen1ModelList.Text = "( model list )"
        '
        'frmEnterPhoneLoginPwd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(345, 246)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblShowGen1ModelList)
        Me.Controls.Add(Me.lblShowModelList)
        Me.Controls.Add(Me.cmdPhoneLoginExit)
        Me.Controls.Add(Me.cmdPhoneLoginPwdApply)
        Me.Controls.Add(Me.txtPhoneLoginLsSeriesPwd)
        Me.Controls.Add(Me.txtPhoneLoginCtmClSeriesPwd)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEnterPhoneLoginPwd"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEnterPhoneLoginPwd"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtPhoneLoginCtmClSeriesPwd As TextBox
    Friend WithEvents txtPhoneLoginLsSeriesPwd As TextBox
    Friend WithEvents cmdPhoneLoginPwdApply As Button
    Friend WithEvents cmdPhoneLoginExit As Button
    Friend WithEvents lblShowModelList As Label
    Friend WithEvents lblShowGen1ModelList As Label
End Class
