<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Activate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Activate))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.btnActivate = New System.Windows.Forms.Button
        Me.errProv = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'txtCode
        '
        Me.txtCode.AccessibleDescription = Nothing
        Me.txtCode.AccessibleName = Nothing
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.BackgroundImage = Nothing
        Me.errProv.SetError(Me.txtCode, resources.GetString("txtCode.Error"))
        Me.txtCode.Font = Nothing
        Me.errProv.SetIconAlignment(Me.txtCode, CType(resources.GetObject("txtCode.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.txtCode, CType(resources.GetObject("txtCode.IconPadding"), Integer))
        Me.txtCode.Name = "txtCode"
        '
        'btnActivate
        '
        Me.btnActivate.AccessibleDescription = Nothing
        Me.btnActivate.AccessibleName = Nothing
        resources.ApplyResources(Me.btnActivate, "btnActivate")
        Me.btnActivate.BackgroundImage = Nothing
        Me.errProv.SetError(Me.btnActivate, resources.GetString("btnActivate.Error"))
        Me.btnActivate.Font = Nothing
        Me.errProv.SetIconAlignment(Me.btnActivate, CType(resources.GetObject("btnActivate.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.errProv.SetIconPadding(Me.btnActivate, CType(resources.GetObject("btnActivate.IconPadding"), Integer))
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'errProv
        '
        Me.errProv.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errProv.ContainerControl = Me
        resources.ApplyResources(Me.errProv, "errProv")
        '
        'Activate
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Label1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Activate"
        Me.ShowInTaskbar = False
        CType(Me.errProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents errProv As System.Windows.Forms.ErrorProvider
End Class
