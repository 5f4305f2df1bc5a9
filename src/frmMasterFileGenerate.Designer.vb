<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMasterFileGenerate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMasterFileGenerate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSourceExcelFilePath = New System.Windows.Forms.TextBox()
        Me.txtGenMasterFileTo = New System.Windows.Forms.TextBox()
        Me.cmdSelectSourceExcelPath = New System.Windows.Forms.Button()
        Me.cmdMasterFileDir = New System.Windows.Forms.Button()
        Me.cmdGenMasterFileCancel = New System.Windows.Forms.Button()
        Me.cmdGenMasterGenerate = New System.Windows.Forms.Button()
        Me.objOpenSourceFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.objSaveMasterDialog = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Source Excel File:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Save Output Master File (.xlsx) in:"
        '
        'txtSourceExcelFilePath
        '
        Me.txtSourceExcelFilePath.BackColor = System.Drawing.Color.White
        Me.txtSourceExcelFilePath.Location = New System.Drawing.Point(12, 26)
        Me.txtSourceExcelFilePath.Name = "txtSourceExcelFilePath"
        Me.txtSourceExcelFilePath.Size = New System.Drawing.Size(387, 20)
        Me.txtSourceExcelFilePath.TabIndex = 0
        '
        'txtGenMasterFileTo
        '
        Me.txtGenMasterFileTo.BackColor = System.Drawing.Color.White
        Me.txtGenMasterFileTo.Location = New System.Drawing.Point(12, 85)
        Me.txtGenMasterFileTo.Name = "txtGenMasterFileTo"
        Me.txtGenMasterFileTo.Size = New System.Drawing.Size(387, 20)
        Me.txtGenMasterFileTo.TabIndex = 2
        '
        'cmdSelectSourceExcelPath
        '
        Me.cmdSelectSourceExcelPath.Location = New System.Drawing.Point(405, 24)
        Me.cmdSelectSourceExcelPath.Name = "cmdSelectSourceExcelPath"
        Me.cmdSelectSourceExcelPath.Size = New System.Drawing.Size(31, 23)
        Me.cmdSelectSourceExcelPath.TabIndex = 1
        Me.cmdSelectSourceExcelPath.Text = "..."
        Me.cmdSelectSourceExcelPath.UseVisualStyleBackColor = True
        '
        'cmdMasterFileDir
        '
        Me.cmdMasterFileDir.Location = New System.Drawing.Point(405, 83)
        Me.cmdMasterFileDir.Name = "cmdMasterFileDir"
        Me.cmdMasterFileDir.Size = New System.Drawing.Size(31, 23)
        Me.cmdMasterFileDir.TabIndex = 3
        Me.cmdMasterFileDir.Text = "..."
        Me.cmdMasterFileDir.UseVisualStyleBackColor = True
        '
        'cmdGenMasterFileCancel
        '
        Me.cmdGenMasterFileCancel.Location = New System.Drawing.Point(345, 134)
        Me.cmdGenMasterFileCancel.Name = "cmdGenMasterFileCancel"
        Me.cmdGenMasterFileCancel.Size = New System.Drawing.Size(89, 40)
        Me.cmdGenMasterFileCancel.TabIndex = 5
        Me.cmdGenMasterFileCancel.Text = "Cancel"
        Me.cmdGenMasterFileCancel.UseVisualStyleBackColor = True
        '
        'cmdGenMasterGenerate
        '
        Me.cmdGenMasterGenerate.Location = New System.Drawing.Point(250, 134)
        Me.cmdGenMasterGenerate.Name = "cmdGenMasterGenerate"
        Me.cmdGenMasterGenerate.Size = New System.Drawing.Size(89, 40)
        Me.cmdGenMasterGenerate.TabIndex = 4
        Me.cmdGenMasterGenerate.Text = "Generate"
        Me.cmdGenMasterGenerate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(194, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "e.g. C:\temp\SIP_CO#41.1_S2220.xlsx"
        '
        'frmMasterFileGenerate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 186)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdGenMasterGenerate)
        Me.Controls.Add(Me.cmdGenMasterFileCancel)
        Me.Controls.Add(Me.cmdMasterFileDir)
        Me.Controls.Add(Me.cmdSelectSourceExcelPath)
        Me.Controls.Add(Me.txtGenMasterFileTo)
        Me.Controls.Add(Me.txtSourceExcelFilePath)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMasterFileGenerate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Master File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSourceExcelFilePath As TextBox
    Friend WithEvents txtGenMasterFileTo As TextBox
    Friend WithEvents cmdSelectSourceExcelPath As Button
    Friend WithEvents cmdMasterFileDir As Button
    Friend WithEvents cmdGenMasterFileCancel As Button
    Friend WithEvents cmdGenMasterGenerate As Button
    Friend WithEvents objOpenSourceFileDialog As OpenFileDialog
    Friend WithEvents Label3 As Label
    Friend WithEvents objSaveMasterDialog As SaveFileDialog
End Class
