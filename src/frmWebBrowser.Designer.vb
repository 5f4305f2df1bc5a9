<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebBrowser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWebBrowser))
        Me.PortalWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'PortalWebBrowser
        '
        Me.PortalWebBrowser.AllowWebBrowserDrop = False
        Me.PortalWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PortalWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.PortalWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.PortalWebBrowser.Name = "PortalWebBrowser"
        Me.PortalWebBrowser.Size = New System.Drawing.Size(784, 511)
        Me.PortalWebBrowser.TabIndex = 0
        '
        'frmWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 511)
        Me.Controls.Add(Me.PortalWebBrowser)
        Me.Icon = DirectCast(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWebBrowser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmWebBrowser"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PortalWebBrowser As System.Windows.Forms.WebBrowser
End Class
