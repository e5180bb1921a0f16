<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccountSettings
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
    Friend WithEvents errProv As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccountSettings))
        Me.errProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnAuthorise = New System.Windows.Forms.Button
        Me.lblEmail = New System.Windows.Forms.Label
        Me.pnlLaunch = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboLaunchOptions = New System.Windows.Forms.ComboBox
        Me.tabAccount = New System.Windows.Forms.TabPage
        Me.flwAccount = New System.Windows.Forms.FlowLayoutPanel
        Me.grpAccount = New System.Windows.Forms.GroupBox
        Me.pnlAccount = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.flwPrefs = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlSendMode = New System.Windows.Forms.Panel
        Me.ctrlSendProcessingMode = New Jaldelin.OWA.SendProcessingModeCtrl
        Me.pnlSuppress = New System.Windows.Forms.Panel
        Me.chkSuppress = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLaunch.SuspendLayout()
        Me.tabAccount.SuspendLayout()
        Me.flwAccount.SuspendLayout()
        Me.grpAccount.SuspendLayout()
        Me.pnlAccount.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.flwPrefs.SuspendLayout()
        Me.pnlSendMode.SuspendLayout()
        Me.pnlSuppress.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'errProv
        '
        Me.errProv.ContainerControl = Me
        '
        'btnAuthorise
        '
        Me.btnAuthorise.BackColor = System.Drawing.Color.Transparent
        Me.btnAuthorise.Image = CType(resources.GetObject("btnAuthorise.Image"), System.Drawing.Image)
        Me.btnAuthorise.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAuthorise.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAuthorise.Location = New System.Drawing.Point(96, 49)
        Me.btnAuthorise.Name = "btnAuthorise"
        Me.btnAuthorise.Size = New System.Drawing.Size(153, 27)
        Me.btnAuthorise.TabIndex = 5
        Me.btnAuthorise.Text = "Configure"
        Me.btnAuthorise.UseVisualStyleBackColor = False
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(3, 14)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(338, 23)
        Me.lblEmail.TabIndex = 0
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLaunch
        '
        Me.pnlLaunch.Controls.Add(Me.Label4)
        Me.pnlLaunch.Controls.Add(Me.cboLaunchOptions)
        Me.pnlLaunch.Location = New System.Drawing.Point(3, 161)
        Me.pnlLaunch.Name = "pnlLaunch"
        Me.pnlLaunch.Size = New System.Drawing.Size(389, 26)
        Me.pnlLaunch.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(2, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(151, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "After creating a draft message:"
        '
        'cboLaunchOptions
        '
        Me.cboLaunchOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLaunchOptions.FormattingEnabled = True
        Me.cboLaunchOptions.Items.AddRange(New Object() {"Show in web browser", "Show a confirmation message", "Just close"})
        Me.cboLaunchOptions.Location = New System.Drawing.Point(189, 2)
        Me.cboLaunchOptions.Name = "cboLaunchOptions"
        Me.cboLaunchOptions.Size = New System.Drawing.Size(180, 21)
        Me.cboLaunchOptions.TabIndex = 2
        '
        'tabAccount
        '
        Me.tabAccount.Controls.Add(Me.flwAccount)
        Me.tabAccount.Location = New System.Drawing.Point(4, 22)
        Me.tabAccount.Name = "tabAccount"
        Me.tabAccount.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAccount.Size = New System.Drawing.Size(412, 363)
        Me.tabAccount.TabIndex = 0
        Me.tabAccount.Text = "Account"
        Me.tabAccount.UseVisualStyleBackColor = True
        '
        'flwAccount
        '
        Me.flwAccount.Controls.Add(Me.grpAccount)
        Me.flwAccount.Controls.Add(Me.GroupBox2)
        Me.flwAccount.Location = New System.Drawing.Point(2, 5)
        Me.flwAccount.Name = "flwAccount"
        Me.flwAccount.Size = New System.Drawing.Size(404, 352)
        Me.flwAccount.TabIndex = 14
        '
        'grpAccount
        '
        Me.grpAccount.Controls.Add(Me.pnlAccount)
        Me.grpAccount.Location = New System.Drawing.Point(3, 3)
        Me.grpAccount.Name = "grpAccount"
        Me.grpAccount.Size = New System.Drawing.Size(395, 106)
        Me.grpAccount.TabIndex = 0
        Me.grpAccount.TabStop = False
        Me.grpAccount.Text = "Account"
        '
        'pnlAccount
        '
        Me.pnlAccount.Controls.Add(Me.btnAuthorise)
        Me.pnlAccount.Controls.Add(Me.lblEmail)
        Me.pnlAccount.Location = New System.Drawing.Point(26, 18)
        Me.pnlAccount.Name = "pnlAccount"
        Me.pnlAccount.Size = New System.Drawing.Size(344, 85)
        Me.pnlAccount.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.flwPrefs)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 115)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(395, 237)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Preferences"
        '
        'flwPrefs
        '
        Me.flwPrefs.Controls.Add(Me.pnlSendMode)
        Me.flwPrefs.Controls.Add(Me.pnlLaunch)
        Me.flwPrefs.Controls.Add(Me.pnlSuppress)
        Me.flwPrefs.Location = New System.Drawing.Point(2, 19)
        Me.flwPrefs.Name = "flwPrefs"
        Me.flwPrefs.Size = New System.Drawing.Size(393, 218)
        Me.flwPrefs.TabIndex = 6
        '
        'pnlSendMode
        '
        Me.pnlSendMode.Controls.Add(Me.ctrlSendProcessingMode)
        Me.pnlSendMode.Location = New System.Drawing.Point(3, 3)
        Me.pnlSendMode.Name = "pnlSendMode"
        Me.pnlSendMode.Size = New System.Drawing.Size(389, 152)
        Me.pnlSendMode.TabIndex = 9
        '
        'ctrlSendProcessingMode
        '
        Me.ctrlSendProcessingMode.Location = New System.Drawing.Point(0, 0)
        Me.ctrlSendProcessingMode.Name = "ctrlSendProcessingMode"
        Me.ctrlSendProcessingMode.ProcessingMode = Jaldelin.RunSettings.SendProcessingMode.AllSendToMulti
        Me.ctrlSendProcessingMode.SendCriteria = CType(resources.GetObject("ctrlSendProcessingMode.SendCriteria"), SendCriteria)
        Me.ctrlSendProcessingMode.Size = New System.Drawing.Size(375, 162)
        Me.ctrlSendProcessingMode.TabIndex = 0
        '
        'pnlSuppress
        '
        Me.pnlSuppress.Controls.Add(Me.chkSuppress)
        Me.pnlSuppress.Location = New System.Drawing.Point(3, 193)
        Me.pnlSuppress.Name = "pnlSuppress"
        Me.pnlSuppress.Size = New System.Drawing.Size(389, 19)
        Me.pnlSuppress.TabIndex = 8
        '
        'chkSuppress
        '
        Me.chkSuppress.AutoSize = True
        Me.chkSuppress.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkSuppress.Location = New System.Drawing.Point(0, 0)
        Me.chkSuppress.Name = "chkSuppress"
        Me.chkSuppress.Size = New System.Drawing.Size(384, 17)
        Me.chkSuppress.TabIndex = 0
        Me.chkSuppress.Text = "Suppress the default email content provided by Windows when sending files"
        Me.chkSuppress.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabAccount)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(420, 389)
        Me.TabControl1.TabIndex = 0
        '
        'AccountSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "AccountSettings"
        Me.Size = New System.Drawing.Size(419, 390)
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLaunch.ResumeLayout(False)
        Me.pnlLaunch.PerformLayout()
        Me.tabAccount.ResumeLayout(False)
        Me.flwAccount.ResumeLayout(False)
        Me.grpAccount.ResumeLayout(False)
        Me.pnlAccount.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.flwPrefs.ResumeLayout(False)
        Me.pnlSendMode.ResumeLayout(False)
        Me.pnlSuppress.ResumeLayout(False)
        Me.pnlSuppress.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabAccount As System.Windows.Forms.TabPage
    Friend WithEvents flwAccount As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents grpAccount As System.Windows.Forms.GroupBox
    Friend WithEvents pnlAccount As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents flwPrefs As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlLaunch As System.Windows.Forms.Panel
    Friend WithEvents pnlSuppress As System.Windows.Forms.Panel
    Friend WithEvents chkSuppress As System.Windows.Forms.CheckBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents btnAuthorise As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboLaunchOptions As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSendMode As System.Windows.Forms.Panel
    Friend WithEvents ctrlSendProcessingMode As SendProcessingModeCtrl

End Class
