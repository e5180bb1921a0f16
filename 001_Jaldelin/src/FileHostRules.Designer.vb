<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileHostRules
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

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents numRNumAttachments As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRNumAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numRIndividualAttachmentExceeds As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRIndividualAttachmentExceeds As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numRAllAttachmentsExceed As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRAllAttachmentsExceed As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkREncrypted As System.Windows.Forms.CheckBox
    Friend WithEvents chkRLookInside As System.Windows.Forms.CheckBox
    Friend WithEvents txtRFileTypes As System.Windows.Forms.TextBox
    Friend WithEvents chkRFileTypes As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents errProv As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileHostRules))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.numRNumAttachments = New System.Windows.Forms.NumericUpDown
        Me.chkRNumAttachments = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.numRIndividualAttachmentExceeds = New System.Windows.Forms.NumericUpDown
        Me.chkRIndividualAttachmentExceeds = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.numRAllAttachmentsExceed = New System.Windows.Forms.NumericUpDown
        Me.chkRAllAttachmentsExceed = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkREncrypted = New System.Windows.Forms.CheckBox
        Me.chkRLookInside = New System.Windows.Forms.CheckBox
        Me.txtRFileTypes = New System.Windows.Forms.TextBox
        Me.chkRFileTypes = New System.Windows.Forms.CheckBox
        Me.btnDefaults = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.errProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox2.SuspendLayout()
        CType(Me.numRNumAttachments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRIndividualAttachmentExceeds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRAllAttachmentsExceed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.numRNumAttachments)
        Me.GroupBox2.Controls.Add(Me.chkRNumAttachments)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.numRIndividualAttachmentExceeds)
        Me.GroupBox2.Controls.Add(Me.chkRIndividualAttachmentExceeds)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.numRAllAttachmentsExceed)
        Me.GroupBox2.Controls.Add(Me.chkRAllAttachmentsExceed)
        Me.errProv.SetError(Me.GroupBox2, resources.GetString("GroupBox2.Error"))
        Me.GroupBox2.Font = Nothing
        Me.errProv.SetIconAlignment(Me.GroupBox2, CType(resources.GetObject("GroupBox2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.GroupBox2, CType(resources.GetObject("GroupBox2.IconPadding"), Integer))
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'numRNumAttachments
        '
        Me.numRNumAttachments.AccessibleDescription = Nothing
        Me.numRNumAttachments.AccessibleName = Nothing
        resources.ApplyResources(Me.numRNumAttachments, "numRNumAttachments")
        Me.errProv.SetError(Me.numRNumAttachments, resources.GetString("numRNumAttachments.Error"))
        Me.numRNumAttachments.Font = Nothing
        Me.errProv.SetIconAlignment(Me.numRNumAttachments, CType(resources.GetObject("numRNumAttachments.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.numRNumAttachments, CType(resources.GetObject("numRNumAttachments.IconPadding"), Integer))
        Me.numRNumAttachments.Name = "numRNumAttachments"
        Me.numRNumAttachments.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkRNumAttachments
        '
        Me.chkRNumAttachments.AccessibleDescription = Nothing
        Me.chkRNumAttachments.AccessibleName = Nothing
        resources.ApplyResources(Me.chkRNumAttachments, "chkRNumAttachments")
        Me.chkRNumAttachments.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkRNumAttachments, resources.GetString("chkRNumAttachments.Error"))
        Me.chkRNumAttachments.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkRNumAttachments, CType(resources.GetObject("chkRNumAttachments.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkRNumAttachments, CType(resources.GetObject("chkRNumAttachments.IconPadding"), Integer))
        Me.chkRNumAttachments.Name = "chkRNumAttachments"
        Me.chkRNumAttachments.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.errProv.SetError(Me.Label2, resources.GetString("Label2.Error"))
        Me.Label2.Font = Nothing
        Me.errProv.SetIconAlignment(Me.Label2, CType(resources.GetObject("Label2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.Label2, CType(resources.GetObject("Label2.IconPadding"), Integer))
        Me.Label2.Name = "Label2"
        '
        'numRIndividualAttachmentExceeds
        '
        Me.numRIndividualAttachmentExceeds.AccessibleDescription = Nothing
        Me.numRIndividualAttachmentExceeds.AccessibleName = Nothing
        resources.ApplyResources(Me.numRIndividualAttachmentExceeds, "numRIndividualAttachmentExceeds")
        Me.errProv.SetError(Me.numRIndividualAttachmentExceeds, resources.GetString("numRIndividualAttachmentExceeds.Error"))
        Me.numRIndividualAttachmentExceeds.Font = Nothing
        Me.errProv.SetIconAlignment(Me.numRIndividualAttachmentExceeds, CType(resources.GetObject("numRIndividualAttachmentExceeds.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.numRIndividualAttachmentExceeds, CType(resources.GetObject("numRIndividualAttachmentExceeds.IconPadding"), Integer))
        Me.numRIndividualAttachmentExceeds.Name = "numRIndividualAttachmentExceeds"
        Me.numRIndividualAttachmentExceeds.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkRIndividualAttachmentExceeds
        '
        Me.chkRIndividualAttachmentExceeds.AccessibleDescription = Nothing
        Me.chkRIndividualAttachmentExceeds.AccessibleName = Nothing
        resources.ApplyResources(Me.chkRIndividualAttachmentExceeds, "chkRIndividualAttachmentExceeds")
        Me.chkRIndividualAttachmentExceeds.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkRIndividualAttachmentExceeds, resources.GetString("chkRIndividualAttachmentExceeds.Error"))
        Me.chkRIndividualAttachmentExceeds.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkRIndividualAttachmentExceeds, CType(resources.GetObject("chkRIndividualAttachmentExceeds.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkRIndividualAttachmentExceeds, CType(resources.GetObject("chkRIndividualAttachmentExceeds.IconPadding"), Integer))
        Me.chkRIndividualAttachmentExceeds.Name = "chkRIndividualAttachmentExceeds"
        Me.chkRIndividualAttachmentExceeds.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.errProv.SetError(Me.Label1, resources.GetString("Label1.Error"))
        Me.Label1.Font = Nothing
        Me.errProv.SetIconAlignment(Me.Label1, CType(resources.GetObject("Label1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.Label1, CType(resources.GetObject("Label1.IconPadding"), Integer))
        Me.Label1.Name = "Label1"
        '
        'numRAllAttachmentsExceed
        '
        Me.numRAllAttachmentsExceed.AccessibleDescription = Nothing
        Me.numRAllAttachmentsExceed.AccessibleName = Nothing
        resources.ApplyResources(Me.numRAllAttachmentsExceed, "numRAllAttachmentsExceed")
        Me.errProv.SetError(Me.numRAllAttachmentsExceed, resources.GetString("numRAllAttachmentsExceed.Error"))
        Me.numRAllAttachmentsExceed.Font = Nothing
        Me.errProv.SetIconAlignment(Me.numRAllAttachmentsExceed, CType(resources.GetObject("numRAllAttachmentsExceed.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.numRAllAttachmentsExceed, CType(resources.GetObject("numRAllAttachmentsExceed.IconPadding"), Integer))
        Me.numRAllAttachmentsExceed.Name = "numRAllAttachmentsExceed"
        Me.numRAllAttachmentsExceed.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkRAllAttachmentsExceed
        '
        Me.chkRAllAttachmentsExceed.AccessibleDescription = Nothing
        Me.chkRAllAttachmentsExceed.AccessibleName = Nothing
        resources.ApplyResources(Me.chkRAllAttachmentsExceed, "chkRAllAttachmentsExceed")
        Me.chkRAllAttachmentsExceed.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkRAllAttachmentsExceed, resources.GetString("chkRAllAttachmentsExceed.Error"))
        Me.chkRAllAttachmentsExceed.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkRAllAttachmentsExceed, CType(resources.GetObject("chkRAllAttachmentsExceed.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkRAllAttachmentsExceed, CType(resources.GetObject("chkRAllAttachmentsExceed.IconPadding"), Integer))
        Me.chkRAllAttachmentsExceed.Name = "chkRAllAttachmentsExceed"
        Me.chkRAllAttachmentsExceed.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.chkREncrypted)
        Me.GroupBox1.Controls.Add(Me.chkRLookInside)
        Me.GroupBox1.Controls.Add(Me.txtRFileTypes)
        Me.GroupBox1.Controls.Add(Me.chkRFileTypes)
        Me.errProv.SetError(Me.GroupBox1, resources.GetString("GroupBox1.Error"))
        Me.GroupBox1.Font = Nothing
        Me.errProv.SetIconAlignment(Me.GroupBox1, CType(resources.GetObject("GroupBox1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.GroupBox1, CType(resources.GetObject("GroupBox1.IconPadding"), Integer))
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkREncrypted
        '
        Me.chkREncrypted.AccessibleDescription = Nothing
        Me.chkREncrypted.AccessibleName = Nothing
        resources.ApplyResources(Me.chkREncrypted, "chkREncrypted")
        Me.chkREncrypted.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkREncrypted, resources.GetString("chkREncrypted.Error"))
        Me.chkREncrypted.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkREncrypted, CType(resources.GetObject("chkREncrypted.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkREncrypted, CType(resources.GetObject("chkREncrypted.IconPadding"), Integer))
        Me.chkREncrypted.Name = "chkREncrypted"
        Me.chkREncrypted.UseVisualStyleBackColor = True
        '
        'chkRLookInside
        '
        Me.chkRLookInside.AccessibleDescription = Nothing
        Me.chkRLookInside.AccessibleName = Nothing
        resources.ApplyResources(Me.chkRLookInside, "chkRLookInside")
        Me.chkRLookInside.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkRLookInside, resources.GetString("chkRLookInside.Error"))
        Me.chkRLookInside.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkRLookInside, CType(resources.GetObject("chkRLookInside.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkRLookInside, CType(resources.GetObject("chkRLookInside.IconPadding"), Integer))
        Me.chkRLookInside.Name = "chkRLookInside"
        Me.chkRLookInside.UseVisualStyleBackColor = True
        '
        'txtRFileTypes
        '
        Me.txtRFileTypes.AccessibleDescription = Nothing
        Me.txtRFileTypes.AccessibleName = Nothing
        resources.ApplyResources(Me.txtRFileTypes, "txtRFileTypes")
        Me.txtRFileTypes.BackgroundImage = Nothing
        Me.errProv.SetError(Me.txtRFileTypes, resources.GetString("txtRFileTypes.Error"))
        Me.txtRFileTypes.Font = Nothing
        Me.errProv.SetIconAlignment(Me.txtRFileTypes, CType(resources.GetObject("txtRFileTypes.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.txtRFileTypes, CType(resources.GetObject("txtRFileTypes.IconPadding"), Integer))
        Me.txtRFileTypes.Name = "txtRFileTypes"
        '
        'chkRFileTypes
        '
        Me.chkRFileTypes.AccessibleDescription = Nothing
        Me.chkRFileTypes.AccessibleName = Nothing
        resources.ApplyResources(Me.chkRFileTypes, "chkRFileTypes")
        Me.chkRFileTypes.BackgroundImage = Nothing
        Me.errProv.SetError(Me.chkRFileTypes, resources.GetString("chkRFileTypes.Error"))
        Me.chkRFileTypes.Font = Nothing
        Me.errProv.SetIconAlignment(Me.chkRFileTypes, CType(resources.GetObject("chkRFileTypes.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.chkRFileTypes, CType(resources.GetObject("chkRFileTypes.IconPadding"), Integer))
        Me.chkRFileTypes.Name = "chkRFileTypes"
        Me.chkRFileTypes.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        Me.btnDefaults.AccessibleDescription = Nothing
        Me.btnDefaults.AccessibleName = Nothing
        resources.ApplyResources(Me.btnDefaults, "btnDefaults")
        Me.btnDefaults.BackgroundImage = Nothing
        Me.errProv.SetError(Me.btnDefaults, resources.GetString("btnDefaults.Error"))
        Me.btnDefaults.Font = Nothing
        Me.errProv.SetIconAlignment(Me.btnDefaults, CType(resources.GetObject("btnDefaults.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.btnDefaults, CType(resources.GetObject("btnDefaults.IconPadding"), Integer))
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = Nothing
        Me.btnCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackgroundImage = Nothing
        Me.errProv.SetError(Me.btnCancel, resources.GetString("btnCancel.Error"))
        Me.btnCancel.Font = Nothing
        Me.errProv.SetIconAlignment(Me.btnCancel, CType(resources.GetObject("btnCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.btnCancel, CType(resources.GetObject("btnCancel.IconPadding"), Integer))
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.AccessibleDescription = Nothing
        Me.btnOK.AccessibleName = Nothing
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.BackgroundImage = Nothing
        Me.errProv.SetError(Me.btnOK, resources.GetString("btnOK.Error"))
        Me.btnOK.Font = Nothing
        Me.errProv.SetIconAlignment(Me.btnOK, CType(resources.GetObject("btnOK.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.btnOK, CType(resources.GetObject("btnOK.IconPadding"), Integer))
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'errProv
        '
        Me.errProv.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errProv.ContainerControl = Me
        resources.ApplyResources(Me.errProv, "errProv")
        '
        'FileHostRules
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDefaults)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileHostRules"
        Me.ShowInTaskbar = False
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numRNumAttachments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRIndividualAttachmentExceeds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRAllAttachmentsExceed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
