<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendProcessingModeCtrl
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
        Me.rdoDraftAll = New System.Windows.Forms.RadioButton()
        Me.rdoAllSendToMulti = New System.Windows.Forms.RadioButton()
        Me.rdoCriteria = New System.Windows.Forms.RadioButton()
        Me.chkRecipients = New System.Windows.Forms.CheckBox()
        Me.chkSubject = New System.Windows.Forms.CheckBox()
        Me.chkAttachments = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'rdoDraftAll
        '
        Me.rdoDraftAll.Checked = True
        Me.rdoDraftAll.Location = New System.Drawing.Point(3, 3)
        Me.rdoDraftAll.Name = "rdoDraftAll"
        Me.rdoDraftAll.Size = New System.Drawing.Size(369, 20)
        Me.rdoDraftAll.TabIndex = 0
        Me.rdoDraftAll.TabStop = True
        Me.rdoDraftAll.Text = "Create a draft of every message"
        Me.rdoDraftAll.UseVisualStyleBackColor = True
        '
        'rdoAllSendToMulti
        '
        Me.rdoAllSendToMulti.Location = New System.Drawing.Point(3, 26)
        Me.rdoAllSendToMulti.Name = "rdoAllSendToMulti"
        Me.rdoAllSendToMulti.Size = New System.Drawing.Size(369, 20)
        Me.rdoAllSendToMulti.TabIndex = 1
        Me.rdoAllSendToMulti.Text = "Send every message straight away"
        Me.rdoAllSendToMulti.UseVisualStyleBackColor = True
        '
        'rdoCriteria
        '
        Me.rdoCriteria.Location = New System.Drawing.Point(3, 49)
        Me.rdoCriteria.Name = "rdoCriteria"
        Me.rdoCriteria.Size = New System.Drawing.Size(369, 20)
        Me.rdoCriteria.TabIndex = 2
        Me.rdoCriteria.Text = "Send a message only when it has:"
        Me.rdoCriteria.UseVisualStyleBackColor = True
        '
        'chkRecipients
        '
        Me.chkRecipients.Enabled = False
        Me.chkRecipients.Location = New System.Drawing.Point(24, 72)
        Me.chkRecipients.Name = "chkRecipients"
        Me.chkRecipients.Size = New System.Drawing.Size(348, 20)
        Me.chkRecipients.TabIndex = 3
        Me.chkRecipients.Text = "Recipients"
        Me.chkRecipients.UseVisualStyleBackColor = True
        '
        'chkSubject
        '
        Me.chkSubject.Enabled = False
        Me.chkSubject.Location = New System.Drawing.Point(24, 95)
        Me.chkSubject.Name = "chkSubject"
        Me.chkSubject.Size = New System.Drawing.Size(348, 20)
        Me.chkSubject.TabIndex = 4
        Me.chkSubject.Text = "A subject"
        Me.chkSubject.UseVisualStyleBackColor = True
        '
        'chkAttachments
        '
        Me.chkAttachments.Enabled = False
        Me.chkAttachments.Location = New System.Drawing.Point(24, 118)
        Me.chkAttachments.Name = "chkAttachments"
        Me.chkAttachments.Size = New System.Drawing.Size(348, 20)
        Me.chkAttachments.TabIndex = 5
        Me.chkAttachments.Text = "Attachments"
        Me.chkAttachments.UseVisualStyleBackColor = True
        '
        'SendProcessingModeCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rdoDraftAll)
        Me.Controls.Add(Me.rdoAllSendToMulti)
        Me.Controls.Add(Me.rdoCriteria)
        Me.Controls.Add(Me.chkRecipients)
        Me.Controls.Add(Me.chkSubject)
        Me.Controls.Add(Me.chkAttachments)
        Me.Name = "SendProcessingModeCtrl"
        Me.Size = New System.Drawing.Size(375, 162)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdoDraftAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAllSendToMulti As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCriteria As System.Windows.Forms.RadioButton
    Friend WithEvents chkRecipients As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubject As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttachments As System.Windows.Forms.CheckBox

End Class
