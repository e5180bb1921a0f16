<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnUpdates = New System.Windows.Forms.Button()
        Me.lblLink = New System.Windows.Forms.LinkLabel()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblExpires = New System.Windows.Forms.Label()
        Me.lblExpiresDate = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = Global.Jaldelin.My.Resources.Resources.jaldelin
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'btnUpdates
        '
        resources.ApplyResources(Me.btnUpdates, "btnUpdates")
        Me.btnUpdates.MaximumSize = New System.Drawing.Size(139, 23)
        Me.btnUpdates.Name = "btnUpdates"
        Me.btnUpdates.UseVisualStyleBackColor = True
        '
        'lblLink
        '
        resources.ApplyResources(Me.lblLink, "lblLink")
        Me.lblLink.Name = "lblLink"
        Me.lblLink.TabStop = True
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        '
        'lblExpires
        '
        resources.ApplyResources(Me.lblExpires, "lblExpires")
        Me.lblExpires.Name = "lblExpires"
        '
        'lblExpiresDate
        '
        resources.ApplyResources(Me.lblExpiresDate, "lblExpiresDate")
        Me.lblExpiresDate.Name = "lblExpiresDate"
        '
        'About
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblExpiresDate)
        Me.Controls.Add(Me.lblExpires)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnUpdates)
        Me.Controls.Add(Me.lblLink)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Name = "About"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnUpdates As System.Windows.Forms.Button
    Friend WithEvents lblLink As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblExpires As System.Windows.Forms.Label
    Friend WithEvents lblExpiresDate As System.Windows.Forms.Label

End Class
