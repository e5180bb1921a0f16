<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Alert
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Alert))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.chkStart = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.chkAlert = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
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
        Me.KryptonPanel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonPanel.Controls.Add(Me.chkStart)
        Me.KryptonPanel.Controls.Add(Me.chkAlert)
        Me.KryptonPanel.Controls.Add(Me.btnCancel)
        Me.KryptonPanel.Controls.Add(Me.btnOK)
        Me.KryptonPanel.Font = Nothing
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.AccessibleDescription = Nothing
        Me.KryptonLabel2.AccessibleName = Nothing
        resources.ApplyResources(Me.KryptonLabel2, "KryptonLabel2")
        Me.KryptonLabel2.BackgroundImage = Nothing
        Me.KryptonLabel2.Font = Nothing
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Values.ExtraText = resources.GetString("KryptonLabel2.Values.ExtraText")
        Me.KryptonLabel2.Values.Image = Nothing
        Me.KryptonLabel2.Values.ImageTransparentColor = CType(resources.GetObject("KryptonLabel2.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.KryptonLabel2.Values.Text = resources.GetString("KryptonLabel2.Values.Text")
        '
        'chkStart
        '
        Me.chkStart.AccessibleDescription = Nothing
        Me.chkStart.AccessibleName = Nothing
        resources.ApplyResources(Me.chkStart, "chkStart")
        Me.chkStart.BackgroundImage = Nothing
        Me.chkStart.Font = Nothing
        Me.chkStart.Name = "chkStart"
        Me.chkStart.Values.ExtraText = resources.GetString("chkStart.Values.ExtraText")
        Me.chkStart.Values.Image = Nothing
        Me.chkStart.Values.ImageTransparentColor = CType(resources.GetObject("chkStart.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.chkStart.Values.Text = resources.GetString("chkStart.Values.Text")
        '
        'chkAlert
        '
        Me.chkAlert.AccessibleDescription = Nothing
        Me.chkAlert.AccessibleName = Nothing
        resources.ApplyResources(Me.chkAlert, "chkAlert")
        Me.chkAlert.BackgroundImage = Nothing
        Me.chkAlert.Font = Nothing
        Me.chkAlert.Name = "chkAlert"
        Me.chkAlert.Values.ExtraText = resources.GetString("chkAlert.Values.ExtraText")
        Me.chkAlert.Values.Image = Nothing
        Me.chkAlert.Values.ImageTransparentColor = CType(resources.GetObject("chkAlert.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.chkAlert.Values.Text = resources.GetString("chkAlert.Values.Text")
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = Nothing
        Me.btnCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackgroundImage = Nothing
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = Nothing
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Values.ExtraText = resources.GetString("btnCancel.Values.ExtraText")
        Me.btnCancel.Values.Image = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnCancel.Values.ImageStates.ImageDisabled = Nothing
        Me.btnCancel.Values.ImageStates.ImageNormal = Nothing
        Me.btnCancel.Values.ImageStates.ImagePressed = Nothing
        Me.btnCancel.Values.ImageStates.ImageTracking = Nothing
        Me.btnCancel.Values.ImageTransparentColor = CType(resources.GetObject("btnCancel.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnCancel.Values.Text = resources.GetString("btnCancel.Values.Text")
        '
        'btnOK
        '
        Me.btnOK.AccessibleDescription = Nothing
        Me.btnOK.AccessibleName = Nothing
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.BackgroundImage = Nothing
        Me.btnOK.Font = Nothing
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Values.ExtraText = resources.GetString("btnOK.Values.ExtraText")
        Me.btnOK.Values.Image = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnOK.Values.ImageStates.ImageDisabled = Nothing
        Me.btnOK.Values.ImageStates.ImageNormal = Nothing
        Me.btnOK.Values.ImageStates.ImagePressed = Nothing
        Me.btnOK.Values.ImageStates.ImageTracking = Nothing
        Me.btnOK.Values.ImageTransparentColor = CType(resources.GetObject("btnOK.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnOK.Values.Text = resources.GetString("btnOK.Values.Text")
        '
        'Alert
        '
        Me.AcceptButton = Me.btnOK
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.KryptonPanel)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Alert"
        Me.ShowInTaskbar = False
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents chkAlert As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents chkStart As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Public WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
