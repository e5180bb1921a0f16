<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Accounts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Accounts))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.btnResize = New ComponentFactory.Krypton.Toolkit.KryptonDropButton
        Me.kcmResize = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu
        Me.cmrbOriginal = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.cmrb1280x1024 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.cmrb1024x768 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.cmrb800x600 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.cmrb640x480 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.btnZip = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton
        Me.btnDropIO = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton
        Me.btnChoose = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lstAccounts = New System.Windows.Forms.ListView
        Me.icons = New System.Windows.Forms.ImageList(Me.components)
        Me.KryptonContextMenuRadioButton1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.KryptonContextMenuRadioButton2 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.KryptonContextMenuRadioButton3 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.KryptonContextMenuRadioButton4 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.KryptonContextMenuRadioButton5 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.btnResize)
        Me.KryptonPanel.Controls.Add(Me.btnZip)
        Me.KryptonPanel.Controls.Add(Me.btnDropIO)
        Me.KryptonPanel.Controls.Add(Me.btnChoose)
        Me.KryptonPanel.Controls.Add(Me.PictureBox2)
        Me.KryptonPanel.Controls.Add(Me.lstAccounts)
        resources.ApplyResources(Me.KryptonPanel, "KryptonPanel")
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient
        '
        'btnResize
        '
        Me.btnResize.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Top
        Me.btnResize.KryptonContextMenu = Me.kcmResize
        resources.ApplyResources(Me.btnResize, "btnResize")
        Me.btnResize.Name = "btnResize"
        Me.btnResize.Splitter = False
        Me.btnResize.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.btnResize.Text = Nothing
        Me.tTip.SetToolTip(Me.btnResize, resources.GetString("btnResize.ToolTip"))
        Me.btnResize.Values.ExtraText = Nothing
        Me.btnResize.Values.Image = CType(resources.GetObject("btnResize.Values.Image"), System.Drawing.Image)
        Me.btnResize.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnResize.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnResize.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnResize.Values.Text = Nothing
        '
        'kcmResize
        '
        Me.kcmResize.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.cmrbOriginal, Me.cmrb1280x1024, Me.cmrb1024x768, Me.cmrb800x600, Me.cmrb640x480})
        Me.kcmResize.Tag = Nothing
        '
        'cmrbOriginal
        '
        Me.cmrbOriginal.AutoClose = True
        Me.cmrbOriginal.Checked = True
        resources.ApplyResources(Me.cmrbOriginal, "cmrbOriginal")
        Me.cmrbOriginal.Tag = "Original"
        '
        'cmrb1280x1024
        '
        Me.cmrb1280x1024.AutoClose = True
        resources.ApplyResources(Me.cmrb1280x1024, "cmrb1280x1024")
        Me.cmrb1280x1024.Tag = "Large"
        '
        'cmrb1024x768
        '
        Me.cmrb1024x768.AutoClose = True
        resources.ApplyResources(Me.cmrb1024x768, "cmrb1024x768")
        Me.cmrb1024x768.Tag = "Medium"
        '
        'cmrb800x600
        '
        Me.cmrb800x600.AutoClose = True
        resources.ApplyResources(Me.cmrb800x600, "cmrb800x600")
        Me.cmrb800x600.Tag = "Small"
        '
        'cmrb640x480
        '
        Me.cmrb640x480.AutoClose = True
        resources.ApplyResources(Me.cmrb640x480, "cmrb640x480")
        Me.cmrb640x480.Tag = "Smaller"
        '
        'btnZip
        '
        resources.ApplyResources(Me.btnZip, "btnZip")
        Me.btnZip.Name = "btnZip"
        Me.tTip.SetToolTip(Me.btnZip, resources.GetString("btnZip.ToolTip"))
        Me.btnZip.Values.ExtraText = resources.GetString("btnZip.Values.ExtraText")
        Me.btnZip.Values.Image = CType(resources.GetObject("btnZip.Values.Image"), System.Drawing.Image)
        Me.btnZip.Values.Text = resources.GetString("btnZip.Values.Text")
        '
        'btnDropIO
        '
        resources.ApplyResources(Me.btnDropIO, "btnDropIO")
        Me.btnDropIO.Name = "btnDropIO"
        Me.tTip.SetToolTip(Me.btnDropIO, resources.GetString("btnDropIO.ToolTip"))
        Me.btnDropIO.Values.ExtraText = resources.GetString("btnDropIO.Values.ExtraText")
        Me.btnDropIO.Values.Image = CType(resources.GetObject("btnDropIO.Values.Image"), System.Drawing.Image)
        Me.btnDropIO.Values.Text = resources.GetString("btnDropIO.Values.Text")
        '
        'btnChoose
        '
        resources.ApplyResources(Me.btnChoose, "btnChoose")
        Me.btnChoose.Name = "btnChoose"
        Me.btnChoose.Values.ExtraText = resources.GetString("btnChoose.Values.ExtraText")
        Me.btnChoose.Values.Image = Nothing
        Me.btnChoose.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnChoose.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnChoose.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnChoose.Values.Text = resources.GetString("btnChoose.Values.Text")
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources.gradient
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Image = My.Resources.Resources.affixalogo_notagline1
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'lstAccounts
        '
        resources.ApplyResources(Me.lstAccounts, "lstAccounts")
        Me.lstAccounts.HideSelection = False
        Me.lstAccounts.LargeImageList = Me.icons
        Me.lstAccounts.MultiSelect = False
        Me.lstAccounts.Name = "lstAccounts"
        Me.lstAccounts.ShowGroups = False
        Me.lstAccounts.SmallImageList = Me.icons
        Me.lstAccounts.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstAccounts.UseCompatibleStateImageBehavior = False
        Me.lstAccounts.View = System.Windows.Forms.View.Tile
        '
        'icons
        '
        Me.icons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.icons, "icons")
        Me.icons.TransparentColor = System.Drawing.Color.Transparent
        '
        'KryptonContextMenuRadioButton1
        '
        resources.ApplyResources(Me.KryptonContextMenuRadioButton1, "KryptonContextMenuRadioButton1")
        '
        'KryptonContextMenuRadioButton2
        '
        resources.ApplyResources(Me.KryptonContextMenuRadioButton2, "KryptonContextMenuRadioButton2")
        '
        'KryptonContextMenuRadioButton3
        '
        resources.ApplyResources(Me.KryptonContextMenuRadioButton3, "KryptonContextMenuRadioButton3")
        '
        'KryptonContextMenuRadioButton4
        '
        resources.ApplyResources(Me.KryptonContextMenuRadioButton4, "KryptonContextMenuRadioButton4")
        '
        'KryptonContextMenuRadioButton5
        '
        resources.ApplyResources(Me.KryptonContextMenuRadioButton5, "KryptonContextMenuRadioButton5")
        '
        'Accounts
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Accounts"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lstAccounts As System.Windows.Forms.ListView
    Friend WithEvents btnChoose As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnResize As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents btnZip As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnDropIO As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents icons As System.Windows.Forms.ImageList
    Friend WithEvents kcmResize As ComponentFactory.Krypton.Toolkit.KryptonContextMenu
    Friend WithEvents KryptonContextMenuRadioButton1 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents KryptonContextMenuRadioButton2 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents KryptonContextMenuRadioButton3 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents KryptonContextMenuRadioButton4 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents KryptonContextMenuRadioButton5 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrbOriginal As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb1280x1024 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb1024x768 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb800x600 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb640x480 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents tTip As System.Windows.Forms.ToolTip
End Class
