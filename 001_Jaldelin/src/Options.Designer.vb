<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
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
        Me.components = New System.ComponentModel.Container
        Me.tabOptions = New System.Windows.Forms.TabControl
        Me.tabAccounts = New System.Windows.Forms.TabPage
        Me.lstAccounts = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colType = New System.Windows.Forms.ColumnHeader
        Me.imlAccounts = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnDefault = New System.Windows.Forms.Button
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.lblNoAccount = New System.Windows.Forms.Label
        Me.cmsAddAccount = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.grpStartup = New System.Windows.Forms.GroupBox
        Me.chkStartTray = New System.Windows.Forms.CheckBox
        Me.chkAlertTray = New System.Windows.Forms.CheckBox
        Me.grpAttachments = New System.Windows.Forms.GroupBox
        Me.chkAlwaysZip = New System.Windows.Forms.CheckBox
        Me.lblResize = New System.Windows.Forms.Label
        Me.cboResize = New System.Windows.Forms.ComboBox
        Me.chkAlwaysUseFH = New System.Windows.Forms.CheckBox
        Me.btnFileHostRules = New System.Windows.Forms.Button
        Me.grpAccountPicker = New System.Windows.Forms.GroupBox
        Me.chkAlwaysShowAccountPicker = New System.Windows.Forms.CheckBox
        Me.lblTimeout = New System.Windows.Forms.Label
        Me.numTimeout = New System.Windows.Forms.NumericUpDown
        Me.lblSeconds = New System.Windows.Forms.Label
        Me.grpMailApp = New System.Windows.Forms.GroupBox
        Me.chkDefaultPersonalMailApp = New System.Windows.Forms.CheckBox
        Me.chkPromptWhenNotDefault = New System.Windows.Forms.CheckBox
        Me.grpErrors = New System.Windows.Forms.GroupBox
        Me.chkErrorAlertEnabled = New System.Windows.Forms.CheckBox
        Me.tabLicence = New System.Windows.Forms.TabPage
        Me.lblLicence = New System.Windows.Forms.Label
        Me.tabAbout = New System.Windows.Forms.TabPage
        Me.ctrlAbout = New Jaldelin.About
        Me.lblSaveHint = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tabOptions.SuspendLayout()
        Me.tabAccounts.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.grpStartup.SuspendLayout()
        Me.grpAttachments.SuspendLayout()
        Me.grpAccountPicker.SuspendLayout()
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMailApp.SuspendLayout()
        Me.grpErrors.SuspendLayout()
        Me.tabLicence.SuspendLayout()
        Me.tabAbout.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabOptions
        '
        Me.tabOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabOptions.Controls.Add(Me.tabAccounts)
        Me.tabOptions.Controls.Add(Me.tabGeneral)
        Me.tabOptions.Controls.Add(Me.tabLicence)
        Me.tabOptions.Controls.Add(Me.tabAbout)
        Me.tabOptions.Location = New System.Drawing.Point(8, 8)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        Me.tabOptions.Size = New System.Drawing.Size(774, 480)
        Me.tabOptions.TabIndex = 0
        '
        'tabAccounts
        '
        Me.tabAccounts.Controls.Add(Me.lstAccounts)
        Me.tabAccounts.Controls.Add(Me.btnAdd)
        Me.tabAccounts.Controls.Add(Me.btnRemove)
        Me.tabAccounts.Controls.Add(Me.btnDefault)
        Me.tabAccounts.Controls.Add(Me.pnlSettings)
        Me.tabAccounts.Location = New System.Drawing.Point(4, 22)
        Me.tabAccounts.Name = "tabAccounts"
        Me.tabAccounts.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAccounts.Size = New System.Drawing.Size(766, 454)
        Me.tabAccounts.TabIndex = 0
        Me.tabAccounts.Text = "Accounts"
        Me.tabAccounts.UseVisualStyleBackColor = True
        '
        'lstAccounts
        '
        Me.lstAccounts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstAccounts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colType})
        Me.lstAccounts.FullRowSelect = True
        Me.lstAccounts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstAccounts.HideSelection = False
        Me.lstAccounts.Location = New System.Drawing.Point(6, 6)
        Me.lstAccounts.MultiSelect = False
        Me.lstAccounts.Name = "lstAccounts"
        Me.lstAccounts.Size = New System.Drawing.Size(300, 410)
        Me.lstAccounts.SmallImageList = Me.imlAccounts
        Me.lstAccounts.TabIndex = 0
        Me.lstAccounts.UseCompatibleStateImageBehavior = False
        Me.lstAccounts.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Account"
        Me.colName.Width = 190
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 100
        '
        'imlAccounts
        '
        Me.imlAccounts.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlAccounts.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlAccounts.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(6, 423)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(80, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add..."
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(92, 423)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(80, 23)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        Me.btnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDefault.Enabled = False
        Me.btnDefault.Location = New System.Drawing.Point(178, 423)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(128, 23)
        Me.btnDefault.TabIndex = 3
        Me.btnDefault.Text = "Make default"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'pnlSettings
        '
        Me.pnlSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSettings.AutoScroll = True
        Me.pnlSettings.Controls.Add(Me.lblNoAccount)
        Me.pnlSettings.Location = New System.Drawing.Point(314, 6)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(446, 440)
        Me.pnlSettings.TabIndex = 4
        '
        'lblNoAccount
        '
        Me.lblNoAccount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNoAccount.Location = New System.Drawing.Point(0, 0)
        Me.lblNoAccount.Name = "lblNoAccount"
        Me.lblNoAccount.Padding = New System.Windows.Forms.Padding(20)
        Me.lblNoAccount.Size = New System.Drawing.Size(446, 440)
        Me.lblNoAccount.TabIndex = 0
        Me.lblNoAccount.Text = "There is no account yet. Choose Add... to set up the account to send mail from."
        Me.lblNoAccount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmsAddAccount
        '
        Me.cmsAddAccount.Name = "cmsAddAccount"
        Me.cmsAddAccount.Size = New System.Drawing.Size(61, 4)
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.grpStartup)
        Me.tabGeneral.Controls.Add(Me.grpAttachments)
        Me.tabGeneral.Controls.Add(Me.grpAccountPicker)
        Me.tabGeneral.Controls.Add(Me.grpMailApp)
        Me.tabGeneral.Controls.Add(Me.grpErrors)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(766, 454)
        Me.tabGeneral.TabIndex = 1
        Me.tabGeneral.Text = "General"
        Me.tabGeneral.UseVisualStyleBackColor = True
        '
        'grpStartup
        '
        Me.grpStartup.Controls.Add(Me.chkStartTray)
        Me.grpStartup.Controls.Add(Me.chkAlertTray)
        Me.grpStartup.Location = New System.Drawing.Point(8, 8)
        Me.grpStartup.Name = "grpStartup"
        Me.grpStartup.Size = New System.Drawing.Size(370, 76)
        Me.grpStartup.TabIndex = 0
        Me.grpStartup.TabStop = False
        Me.grpStartup.Text = "Start-up"
        '
        'chkStartTray
        '
        Me.chkStartTray.AutoSize = True
        Me.chkStartTray.Location = New System.Drawing.Point(12, 22)
        Me.chkStartTray.Name = "chkStartTray"
        Me.chkStartTray.Size = New System.Drawing.Size(160, 17)
        Me.chkStartTray.TabIndex = 0
        Me.chkStartTray.Text = "Start Jaldelin when Windows starts"
        Me.chkStartTray.UseVisualStyleBackColor = True
        '
        'chkAlertTray
        '
        Me.chkAlertTray.AutoSize = True
        Me.chkAlertTray.Location = New System.Drawing.Point(12, 46)
        Me.chkAlertTray.Name = "chkAlertTray"
        Me.chkAlertTray.Size = New System.Drawing.Size(290, 17)
        Me.chkAlertTray.TabIndex = 1
        Me.chkAlertTray.Text = "Show the notification-area message at start-up"
        Me.chkAlertTray.UseVisualStyleBackColor = True
        '
        'grpAttachments
        '
        Me.grpAttachments.Controls.Add(Me.chkAlwaysZip)
        Me.grpAttachments.Controls.Add(Me.lblResize)
        Me.grpAttachments.Controls.Add(Me.cboResize)
        Me.grpAttachments.Controls.Add(Me.chkAlwaysUseFH)
        Me.grpAttachments.Controls.Add(Me.btnFileHostRules)
        Me.grpAttachments.Location = New System.Drawing.Point(8, 92)
        Me.grpAttachments.Name = "grpAttachments"
        Me.grpAttachments.Size = New System.Drawing.Size(370, 140)
        Me.grpAttachments.TabIndex = 1
        Me.grpAttachments.TabStop = False
        Me.grpAttachments.Text = "Attachments in new baskets"
        '
        'chkAlwaysZip
        '
        Me.chkAlwaysZip.AutoSize = True
        Me.chkAlwaysZip.Location = New System.Drawing.Point(12, 22)
        Me.chkAlwaysZip.Name = "chkAlwaysZip"
        Me.chkAlwaysZip.Size = New System.Drawing.Size(160, 17)
        Me.chkAlwaysZip.TabIndex = 0
        Me.chkAlwaysZip.Text = "Zip the files"
        Me.chkAlwaysZip.UseVisualStyleBackColor = True
        '
        'lblResize
        '
        Me.lblResize.AutoSize = True
        Me.lblResize.Location = New System.Drawing.Point(12, 50)
        Me.lblResize.Name = "lblResize"
        Me.lblResize.Size = New System.Drawing.Size(80, 13)
        Me.lblResize.TabIndex = 1
        Me.lblResize.Text = "Resize images:"
        '
        'cboResize
        '
        Me.cboResize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResize.FormattingEnabled = True
        Me.cboResize.Location = New System.Drawing.Point(110, 46)
        Me.cboResize.Name = "cboResize"
        Me.cboResize.Size = New System.Drawing.Size(160, 21)
        Me.cboResize.TabIndex = 2
        '
        'chkAlwaysUseFH
        '
        Me.chkAlwaysUseFH.AutoSize = True
        Me.chkAlwaysUseFH.Location = New System.Drawing.Point(12, 77)
        Me.chkAlwaysUseFH.Name = "chkAlwaysUseFH"
        Me.chkAlwaysUseFH.Size = New System.Drawing.Size(250, 17)
        Me.chkAlwaysUseFH.TabIndex = 3
        Me.chkAlwaysUseFH.Text = "Send the files through the file host"
        Me.chkAlwaysUseFH.UseVisualStyleBackColor = True
        '
        'btnFileHostRules
        '
        Me.btnFileHostRules.Location = New System.Drawing.Point(12, 104)
        Me.btnFileHostRules.Name = "btnFileHostRules"
        Me.btnFileHostRules.Size = New System.Drawing.Size(130, 23)
        Me.btnFileHostRules.TabIndex = 4
        Me.btnFileHostRules.Text = "File host rules..."
        Me.btnFileHostRules.UseVisualStyleBackColor = True
        '
        'grpAccountPicker
        '
        Me.grpAccountPicker.Controls.Add(Me.chkAlwaysShowAccountPicker)
        Me.grpAccountPicker.Controls.Add(Me.lblTimeout)
        Me.grpAccountPicker.Controls.Add(Me.numTimeout)
        Me.grpAccountPicker.Controls.Add(Me.lblSeconds)
        Me.grpAccountPicker.Location = New System.Drawing.Point(390, 8)
        Me.grpAccountPicker.Name = "grpAccountPicker"
        Me.grpAccountPicker.Size = New System.Drawing.Size(370, 76)
        Me.grpAccountPicker.TabIndex = 2
        Me.grpAccountPicker.TabStop = False
        Me.grpAccountPicker.Text = "Choosing the account"
        '
        'chkAlwaysShowAccountPicker
        '
        Me.chkAlwaysShowAccountPicker.AutoSize = True
        Me.chkAlwaysShowAccountPicker.Location = New System.Drawing.Point(12, 22)
        Me.chkAlwaysShowAccountPicker.Name = "chkAlwaysShowAccountPicker"
        Me.chkAlwaysShowAccountPicker.Size = New System.Drawing.Size(230, 17)
        Me.chkAlwaysShowAccountPicker.TabIndex = 0
        Me.chkAlwaysShowAccountPicker.Text = "Always ask which account to send from"
        Me.chkAlwaysShowAccountPicker.UseVisualStyleBackColor = True
        '
        'lblTimeout
        '
        Me.lblTimeout.AutoSize = True
        Me.lblTimeout.Location = New System.Drawing.Point(12, 48)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(110, 13)
        Me.lblTimeout.TabIndex = 1
        Me.lblTimeout.Text = "Otherwise offer a choice for"
        '
        'numTimeout
        '
        Me.numTimeout.Location = New System.Drawing.Point(170, 45)
        Me.numTimeout.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.numTimeout.Name = "numTimeout"
        Me.numTimeout.Size = New System.Drawing.Size(50, 20)
        Me.numTimeout.TabIndex = 2
        '
        'lblSeconds
        '
        Me.lblSeconds.AutoSize = True
        Me.lblSeconds.Location = New System.Drawing.Point(226, 48)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(47, 13)
        Me.lblSeconds.TabIndex = 3
        Me.lblSeconds.Text = "seconds"
        '
        'grpMailApp
        '
        Me.grpMailApp.Controls.Add(Me.chkDefaultPersonalMailApp)
        Me.grpMailApp.Controls.Add(Me.chkPromptWhenNotDefault)
        Me.grpMailApp.Location = New System.Drawing.Point(390, 92)
        Me.grpMailApp.Name = "grpMailApp"
        Me.grpMailApp.Size = New System.Drawing.Size(370, 76)
        Me.grpMailApp.TabIndex = 3
        Me.grpMailApp.TabStop = False
        Me.grpMailApp.Text = "Default e-mail program"
        '
        'chkDefaultPersonalMailApp
        '
        Me.chkDefaultPersonalMailApp.AutoSize = True
        Me.chkDefaultPersonalMailApp.Location = New System.Drawing.Point(12, 22)
        Me.chkDefaultPersonalMailApp.Name = "chkDefaultPersonalMailApp"
        Me.chkDefaultPersonalMailApp.Size = New System.Drawing.Size(240, 17)
        Me.chkDefaultPersonalMailApp.TabIndex = 0
        Me.chkDefaultPersonalMailApp.Text = "Use Jaldelin as my default e-mail program"
        Me.chkDefaultPersonalMailApp.UseVisualStyleBackColor = True
        '
        'chkPromptWhenNotDefault
        '
        Me.chkPromptWhenNotDefault.AutoSize = True
        Me.chkPromptWhenNotDefault.Location = New System.Drawing.Point(12, 46)
        Me.chkPromptWhenNotDefault.Name = "chkPromptWhenNotDefault"
        Me.chkPromptWhenNotDefault.Size = New System.Drawing.Size(290, 17)
        Me.chkPromptWhenNotDefault.TabIndex = 1
        Me.chkPromptWhenNotDefault.Text = "Ask me at start-up when Jaldelin is not the default"
        Me.chkPromptWhenNotDefault.UseVisualStyleBackColor = True
        '
        'grpErrors
        '
        Me.grpErrors.Controls.Add(Me.chkErrorAlertEnabled)
        Me.grpErrors.Location = New System.Drawing.Point(390, 176)
        Me.grpErrors.Name = "grpErrors"
        Me.grpErrors.Size = New System.Drawing.Size(370, 56)
        Me.grpErrors.TabIndex = 4
        Me.grpErrors.TabStop = False
        Me.grpErrors.Text = "Errors"
        '
        'chkErrorAlertEnabled
        '
        Me.chkErrorAlertEnabled.AutoSize = True
        Me.chkErrorAlertEnabled.Location = New System.Drawing.Point(12, 24)
        Me.chkErrorAlertEnabled.Name = "chkErrorAlertEnabled"
        Me.chkErrorAlertEnabled.Size = New System.Drawing.Size(260, 17)
        Me.chkErrorAlertEnabled.TabIndex = 0
        Me.chkErrorAlertEnabled.Text = "Show the details when an error occurs"
        Me.chkErrorAlertEnabled.UseVisualStyleBackColor = True
        '
        'tabLicence
        '
        Me.tabLicence.Controls.Add(Me.lblLicence)
        Me.tabLicence.Location = New System.Drawing.Point(4, 22)
        Me.tabLicence.Name = "tabLicence"
        Me.tabLicence.Size = New System.Drawing.Size(766, 454)
        Me.tabLicence.TabIndex = 2
        Me.tabLicence.Text = "Subscribe"
        Me.tabLicence.UseVisualStyleBackColor = True
        '
        'lblLicence
        '
        Me.lblLicence.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLicence.Location = New System.Drawing.Point(0, 0)
        Me.lblLicence.Name = "lblLicence"
        Me.lblLicence.Padding = New System.Windows.Forms.Padding(20)
        Me.lblLicence.Size = New System.Drawing.Size(766, 454)
        Me.lblLicence.TabIndex = 0
        Me.lblLicence.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLicence.Visible = False
        '
        'tabAbout
        '
        Me.tabAbout.Controls.Add(Me.ctrlAbout)
        Me.tabAbout.Location = New System.Drawing.Point(4, 22)
        Me.tabAbout.Name = "tabAbout"
        Me.tabAbout.Size = New System.Drawing.Size(766, 454)
        Me.tabAbout.TabIndex = 3
        Me.tabAbout.Text = "About"
        Me.tabAbout.UseVisualStyleBackColor = True
        '
        'ctrlAbout
        '
        Me.ctrlAbout.Name = "ctrlAbout"
        Me.ctrlAbout.TabIndex = 0
        '
        'lblSaveHint
        '
        Me.lblSaveHint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaveHint.AutoSize = True
        Me.lblSaveHint.ForeColor = System.Drawing.Color.DarkRed
        Me.lblSaveHint.Location = New System.Drawing.Point(10, 501)
        Me.lblSaveHint.Name = "lblSaveHint"
        Me.lblSaveHint.Size = New System.Drawing.Size(360, 13)
        Me.lblSaveHint.TabIndex = 1
        Me.lblSaveHint.Text = "Finish setting up each account, or remove it, before choosing OK."
        Me.lblSaveHint.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(626, 496)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(707, 496)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Options
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(790, 528)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.lblSaveHint)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Jaldelin Options"
        Me.tabOptions.ResumeLayout(False)
        Me.tabAccounts.ResumeLayout(False)
        Me.pnlSettings.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.grpStartup.ResumeLayout(False)
        Me.grpStartup.PerformLayout()
        Me.grpAttachments.ResumeLayout(False)
        Me.grpAttachments.PerformLayout()
        Me.grpAccountPicker.ResumeLayout(False)
        Me.grpAccountPicker.PerformLayout()
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMailApp.ResumeLayout(False)
        Me.grpMailApp.PerformLayout()
        Me.grpErrors.ResumeLayout(False)
        Me.grpErrors.PerformLayout()
        Me.tabLicence.ResumeLayout(False)
        Me.tabAbout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabAccounts As System.Windows.Forms.TabPage
    Friend WithEvents lstAccounts As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents imlAccounts As System.Windows.Forms.ImageList
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents lblNoAccount As System.Windows.Forms.Label
    Friend WithEvents cmsAddAccount As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents grpStartup As System.Windows.Forms.GroupBox
    Friend WithEvents chkStartTray As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertTray As System.Windows.Forms.CheckBox
    Friend WithEvents grpAttachments As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlwaysZip As System.Windows.Forms.CheckBox
    Friend WithEvents lblResize As System.Windows.Forms.Label
    Friend WithEvents cboResize As System.Windows.Forms.ComboBox
    Friend WithEvents chkAlwaysUseFH As System.Windows.Forms.CheckBox
    Friend WithEvents btnFileHostRules As System.Windows.Forms.Button
    Friend WithEvents grpAccountPicker As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlwaysShowAccountPicker As System.Windows.Forms.CheckBox
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents numTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Friend WithEvents grpMailApp As System.Windows.Forms.GroupBox
    Friend WithEvents chkDefaultPersonalMailApp As System.Windows.Forms.CheckBox
    Friend WithEvents chkPromptWhenNotDefault As System.Windows.Forms.CheckBox
    Friend WithEvents grpErrors As System.Windows.Forms.GroupBox
    Friend WithEvents chkErrorAlertEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents tabLicence As System.Windows.Forms.TabPage
    Friend WithEvents lblLicence As System.Windows.Forms.Label
    Friend WithEvents tabAbout As System.Windows.Forms.TabPage
    Friend WithEvents ctrlAbout As Jaldelin.About
    Friend WithEvents lblSaveHint As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
