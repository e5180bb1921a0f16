<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Renew
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.wbContent = New System.Windows.Forms.WebBrowser
        Me.btnRenew = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'wbContent
        '
        Me.wbContent.AllowWebBrowserDrop = False
        Me.wbContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.wbContent.IsWebBrowserContextMenuEnabled = False
        Me.wbContent.Location = New System.Drawing.Point(0, 0)
        Me.wbContent.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbContent.Name = "wbContent"
        Me.wbContent.ScriptErrorsSuppressed = True
        Me.wbContent.ScrollBarsEnabled = False
        Me.wbContent.Size = New System.Drawing.Size(407, 388)
        Me.wbContent.TabIndex = 0
        Me.wbContent.Url = New System.Uri("http://assets.vendor.example/mini/Renew.aspx", System.UriKind.Absolute)
        Me.wbContent.WebBrowserShortcutsEnabled = False
        '
        'btnRenew
        '
        Me.btnRenew.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRenew.Location = New System.Drawing.Point(117, 392)
        Me.btnRenew.Name = "btnRenew"
        Me.btnRenew.Size = New System.Drawing.Size(173, 23)
        Me.btnRenew.TabIndex = 1
        Me.btnRenew.Text = "I've renewed!"
        Me.btnRenew.UseVisualStyleBackColor = True
        '
        'Renew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnRenew)
        Me.Controls.Add(Me.wbContent)
        Me.Name = "Renew"
        Me.Size = New System.Drawing.Size(407, 423)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbContent As System.Windows.Forms.WebBrowser
    Friend WithEvents btnRenew As System.Windows.Forms.Button

End Class
