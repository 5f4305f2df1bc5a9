<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.optDeviceScanApproach2 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach0 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach3 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach4 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach7 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach6 = New System.Windows.Forms.RadioButton()
        Me.optDeviceScanApproach5 = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.optDeviceScanApproach1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optDeviceScanApproach2
        '
        Me.optDeviceScanApproach2.AutoSize = True
        Me.optDeviceScanApproach2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach2.Location = New System.Drawing.Point(171, 131)
        Me.optDeviceScanApproach2.Name = "optDeviceScanApproach2"
        Me.optDeviceScanApproach2.Size = New System.Drawing.Size(254, 20)
        Me.optDeviceScanApproach2.TabIndex = 1
        Me.optDeviceScanApproach2.Text = "CTM && CL series only (HTTPS + HTTP)"
        Me.optDeviceScanApproach2.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach0
        '
        Me.optDeviceScanApproach0.AutoSize = True
        Me.optDeviceScanApproach0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach0.Location = New System.Drawing.Point(171, 79)
        Me.optDeviceScanApproach0.Name = "optDeviceScanApproach0"
        Me.optDeviceScanApproach0.Size = New System.Drawing.Size(430, 20)
        Me.optDeviceScanApproach0.TabIndex = 2
        Me.optDeviceScanApproach0.Text = "CTM (Gen2) && LS series first, then CTM && CL series (HTTPS + HTTP)"
        Me.optDeviceScanApproach0.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach3
        '
        Me.optDeviceScanApproach3.AutoSize = True
        Me.optDeviceScanApproach3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach3.Location = New System.Drawing.Point(171, 157)
        Me.optDeviceScanApproach3.Name = "optDeviceScanApproach3"
        Me.optDeviceScanApproach3.Size = New System.Drawing.Size(197, 20)
        Me.optDeviceScanApproach3.TabIndex = 3
        Me.optDeviceScanApproach3.Text = "CTM && CL series only (HTTP)"
        Me.optDeviceScanApproach3.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach4
        '
        Me.optDeviceScanApproach4.AutoSize = True
        Me.optDeviceScanApproach4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach4.Location = New System.Drawing.Point(171, 183)
        Me.optDeviceScanApproach4.Name = "optDeviceScanApproach4"
        Me.optDeviceScanApproach4.Size = New System.Drawing.Size(206, 20)
        Me.optDeviceScanApproach4.TabIndex = 4
        Me.optDeviceScanApproach4.Text = "CTM && CL series only (HTTPS)"
        Me.optDeviceScanApproach4.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach7
        '
        Me.optDeviceScanApproach7.AutoSize = True
        Me.optDeviceScanApproach7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach7.Location = New System.Drawing.Point(171, 261)
        Me.optDeviceScanApproach7.Name = "optDeviceScanApproach7"
        Me.optDeviceScanApproach7.Size = New System.Drawing.Size(249, 20)
        Me.optDeviceScanApproach7.TabIndex = 7
        Me.optDeviceScanApproach7.Text = "CTM (Gen2) && LS series only (HTTPS)"
        Me.optDeviceScanApproach7.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach6
        '
        Me.optDeviceScanApproach6.AutoSize = True
        Me.optDeviceScanApproach6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach6.Location = New System.Drawing.Point(171, 235)
        Me.optDeviceScanApproach6.Name = "optDeviceScanApproach6"
        Me.optDeviceScanApproach6.Size = New System.Drawing.Size(240, 20)
        Me.optDeviceScanApproach6.TabIndex = 6
        Me.optDeviceScanApproach6.Text = "CTM (Gen2) && LS series only (HTTP)"
        Me.optDeviceScanApproach6.UseVisualStyleBackColor = True
        '
        'optDeviceScanApproach5
        '
        Me.optDeviceScanApproach5.AutoSize = True
        Me.optDeviceScanApproach5.Checked = True
        Me.optDeviceScanApproach5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach5.Location = New System.Drawing.Point(171, 209)
        Me.optDeviceScanApproach5.Name = "optDeviceScanApproach5"
        Me.optDeviceScanApproach5.Size = New System.Drawing.Size(297, 20)
        Me.optDeviceScanApproach5.TabIndex = 5
        Me.optDeviceScanApproach5.TabStop = True
        Me.optDeviceScanApproach5.Text = "CTM (Gen2) && LS series only (HTTPS + HTTP)"
        Me.optDeviceScanApproach5.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(378, 365)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(86, 32)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdApply
        '
        Me.cmdApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.Location = New System.Drawing.Point(248, 365)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(86, 32)
        Me.cmdApply.TabIndex = 8
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach1)
        Me.GroupBox1.Controls.Add(Me.lblDesc)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach2)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach0)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach7)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach3)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach6)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach4)
        Me.GroupBox1.Controls.Add(Me.optDeviceScanApproach5)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(691, 335)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.Location = New System.Drawing.Point(32, 16)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(647, 50)
        Me.lblDesc.TabIndex = 8
        Me.lblDesc.Text = "    "
        '
        'optDeviceScanApproach1
        '
        Me.optDeviceScanApproach1.AutoSize = True
        Me.optDeviceScanApproach1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDeviceScanApproach1.Location = New System.Drawing.Point(171, 105)
        Me.optDeviceScanApproach1.Name = "optDeviceScanApproach1"
        Me.optDeviceScanApproach1.Size = New System.Drawing.Size(430, 20)
        Me.optDeviceScanApproach1.TabIndex = 9
        Me.optDeviceScanApproach1.Text = "CTM && CL series first, then CTM (Gen2) && LS series (HTTPS + HTTP)"
        Me.optDeviceScanApproach1.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(713, 423)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Device discovering settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optDeviceScanApproach2 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach0 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach3 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach4 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach7 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach6 As System.Windows.Forms.RadioButton
    Friend WithEvents optDeviceScanApproach5 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents optDeviceScanApproach1 As System.Windows.Forms.RadioButton
End Class
