<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Subscribe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Subscribe))
        Me.wbContent = New System.Windows.Forms.WebBrowser
        Me.btnEnterCode = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'wbContent
        '
        Me.wbContent.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.wbContent, "wbContent")
        Me.wbContent.IsWebBrowserContextMenuEnabled = False
        Me.wbContent.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbContent.Name = "wbContent"
        Me.wbContent.ScriptErrorsSuppressed = True
        Me.wbContent.ScrollBarsEnabled = False
        Me.wbContent.Url = New System.Uri("http://assets.vendor.example/mini/Subscribe.aspx", System.UriKind.Absolute)
        Me.wbContent.WebBrowserShortcutsEnabled = False
        '
        'btnEnterCode
        '
        resources.ApplyResources(Me.btnEnterCode, "btnEnterCode")
        Me.btnEnterCode.Name = "btnEnterCode"
        Me.btnEnterCode.UseVisualStyleBackColor = True
        '
        'Subscribe
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnEnterCode)
        Me.Controls.Add(Me.wbContent)
        Me.Name = "Subscribe"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbContent As System.Windows.Forms.WebBrowser
    Friend WithEvents btnEnterCode As System.Windows.Forms.Button

End Class
