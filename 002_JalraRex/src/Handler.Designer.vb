<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Handler
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Handler))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnAccounts = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.lblStatus = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.AccessibleDescription = Nothing
        Me.KryptonPanel.AccessibleName = Nothing
        resources.ApplyResources(Me.KryptonPanel, "KryptonPanel")
        Me.KryptonPanel.BackgroundImage = Nothing
        Me.KryptonPanel.Controls.Add(Me.btnAccounts)
        Me.KryptonPanel.Controls.Add(Me.lblStatus)
        Me.KryptonPanel.Controls.Add(Me.ProgressBar1)
        Me.KryptonPanel.Font = Nothing
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridHeaderColumnList
        Me.tTip.SetToolTip(Me.KryptonPanel, resources.GetString("KryptonPanel.ToolTip"))
        '
        'btnAccounts
        '
        Me.btnAccounts.AccessibleDescription = Nothing
        Me.btnAccounts.AccessibleName = Nothing
        resources.ApplyResources(Me.btnAccounts, "btnAccounts")
        Me.btnAccounts.BackgroundImage = Nothing
        Me.btnAccounts.Font = Nothing
        Me.btnAccounts.Name = "btnAccounts"
        Me.tTip.SetToolTip(Me.btnAccounts, resources.GetString("btnAccounts.ToolTip"))
        Me.btnAccounts.Values.ExtraText = resources.GetString("btnAccounts.Values.ExtraText")
        Me.btnAccounts.Values.Image = CType(resources.GetObject("btnAccounts.Values.Image"), System.Drawing.Image)
        Me.btnAccounts.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnAccounts.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnAccounts.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnAccounts.Values.ImageStates.ImageDisabled = Nothing
        Me.btnAccounts.Values.ImageStates.ImageNormal = Nothing
        Me.btnAccounts.Values.ImageStates.ImagePressed = Nothing
        Me.btnAccounts.Values.ImageStates.ImageTracking = Nothing
        Me.btnAccounts.Values.ImageTransparentColor = CType(resources.GetObject("btnAccounts.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnAccounts.Values.Text = resources.GetString("btnAccounts.Values.Text")
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleDescription = Nothing
        Me.lblStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.BackgroundImage = Nothing
        Me.lblStatus.Font = Nothing
        Me.lblStatus.Name = "lblStatus"
        Me.tTip.SetToolTip(Me.lblStatus, resources.GetString("lblStatus.ToolTip"))
        Me.lblStatus.Values.ExtraText = resources.GetString("lblStatus.Values.ExtraText")
        Me.lblStatus.Values.Image = Nothing
        Me.lblStatus.Values.ImageTransparentColor = CType(resources.GetObject("lblStatus.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.lblStatus.Values.Text = resources.GetString("lblStatus.Values.Text")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.AccessibleDescription = Nothing
        Me.ProgressBar1.AccessibleName = Nothing
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.BackgroundImage = Nothing
        Me.ProgressBar1.Font = Nothing
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.tTip.SetToolTip(Me.ProgressBar1, resources.GetString("ProgressBar1.ToolTip"))
        '
        'Handler
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.KryptonPanel)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Handler"
        Me.tTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnAccounts As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents tTip As System.Windows.Forms.ToolTip

End Class
