<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.tsBar = New System.Windows.Forms.ToolStrip
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbNewBasket = New System.Windows.Forms.ToolStripButton
        Me.tsddbFavourites = New System.Windows.Forms.ToolStripDropDownButton
        Me.tsbRenameBasket = New System.Windows.Forms.ToolStripButton
        Me.tsbCloseBasket = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCut = New System.Windows.Forms.ToolStripButton
        Me.tsbCopy = New System.Windows.Forms.ToolStripButton
        Me.tsbPaste = New System.Windows.Forms.ToolStripButton
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbOnTop = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbPurchase = New System.Windows.Forms.ToolStripButton
        Me.tabBaskets = New System.Windows.Forms.TabControl
        Me.cmsTab = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiRename = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        Me.trayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiExit = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.tsBar.SuspendLayout()
        Me.cmsTab.SuspendLayout()
        Me.cmsTray.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.AccessibleDescription = Nothing
        Me.KryptonPanel.AccessibleName = Nothing
        resources.ApplyResources(Me.KryptonPanel, "KryptonPanel")
        Me.KryptonPanel.BackgroundImage = Nothing
        Me.KryptonPanel.Controls.Add(Me.tsBar)
        Me.KryptonPanel.Controls.Add(Me.tabBaskets)
        Me.KryptonPanel.Font = Nothing
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelRibbonTab
        '
        'tsBar
        '
        Me.tsBar.AccessibleDescription = Nothing
        Me.tsBar.AccessibleName = Nothing
        resources.ApplyResources(Me.tsBar, "tsBar")
        Me.tsBar.BackgroundImage = Nothing
        Me.tsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripSeparator5, Me.tsbNewBasket, Me.tsddbFavourites, Me.tsbRenameBasket, Me.tsbCloseBasket, Me.ToolStripSeparator1, Me.tsbCut, Me.tsbCopy, Me.tsbPaste, Me.tsbDelete, Me.ToolStripSeparator2, Me.tsbOnTop, Me.ToolStripSeparator3, Me.tsbPurchase})
        Me.tsBar.Name = "tsBar"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.AccessibleDescription = Nothing
        Me.ToolStripDropDownButton1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripDropDownButton1, "ToolStripDropDownButton1")
        Me.ToolStripDropDownButton1.BackgroundImage = Nothing
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.AboutToolStripMenuItem, Me.UpgradeToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.AccessibleDescription = Nothing
        Me.OptionsToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        Me.OptionsToolStripMenuItem.BackgroundImage = Nothing
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.AccessibleDescription = Nothing
        Me.AboutToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        Me.AboutToolStripMenuItem.BackgroundImage = Nothing
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'UpgradeToolStripMenuItem
        '
        Me.UpgradeToolStripMenuItem.AccessibleDescription = Nothing
        Me.UpgradeToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.UpgradeToolStripMenuItem, "UpgradeToolStripMenuItem")
        Me.UpgradeToolStripMenuItem.BackgroundImage = Nothing
        Me.UpgradeToolStripMenuItem.Name = "UpgradeToolStripMenuItem"
        Me.UpgradeToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.AccessibleDescription = Nothing
        Me.ExitToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        Me.ExitToolStripMenuItem.BackgroundImage = Nothing
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.AccessibleDescription = Nothing
        Me.ToolStripSeparator5.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'tsbNewBasket
        '
        Me.tsbNewBasket.AccessibleDescription = Nothing
        Me.tsbNewBasket.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbNewBasket, "tsbNewBasket")
        Me.tsbNewBasket.BackgroundImage = Nothing
        Me.tsbNewBasket.Name = "tsbNewBasket"
        '
        'tsddbFavourites
        '
        Me.tsddbFavourites.AccessibleDescription = Nothing
        Me.tsddbFavourites.AccessibleName = Nothing
        resources.ApplyResources(Me.tsddbFavourites, "tsddbFavourites")
        Me.tsddbFavourites.BackgroundImage = Nothing
        Me.tsddbFavourites.Name = "tsddbFavourites"
        '
        'tsbRenameBasket
        '
        Me.tsbRenameBasket.AccessibleDescription = Nothing
        Me.tsbRenameBasket.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbRenameBasket, "tsbRenameBasket")
        Me.tsbRenameBasket.BackgroundImage = Nothing
        Me.tsbRenameBasket.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRenameBasket.Name = "tsbRenameBasket"
        '
        'tsbCloseBasket
        '
        Me.tsbCloseBasket.AccessibleDescription = Nothing
        Me.tsbCloseBasket.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbCloseBasket, "tsbCloseBasket")
        Me.tsbCloseBasket.BackgroundImage = Nothing
        Me.tsbCloseBasket.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCloseBasket.Name = "tsbCloseBasket"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleDescription = Nothing
        Me.ToolStripSeparator1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbCut
        '
        Me.tsbCut.AccessibleDescription = Nothing
        Me.tsbCut.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbCut, "tsbCut")
        Me.tsbCut.BackgroundImage = Nothing
        Me.tsbCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCut.Name = "tsbCut"
        '
        'tsbCopy
        '
        Me.tsbCopy.AccessibleDescription = Nothing
        Me.tsbCopy.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbCopy, "tsbCopy")
        Me.tsbCopy.BackgroundImage = Nothing
        Me.tsbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCopy.Name = "tsbCopy"
        '
        'tsbPaste
        '
        Me.tsbPaste.AccessibleDescription = Nothing
        Me.tsbPaste.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbPaste, "tsbPaste")
        Me.tsbPaste.BackgroundImage = Nothing
        Me.tsbPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPaste.Name = "tsbPaste"
        '
        'tsbDelete
        '
        Me.tsbDelete.AccessibleDescription = Nothing
        Me.tsbDelete.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbDelete, "tsbDelete")
        Me.tsbDelete.BackgroundImage = Nothing
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Name = "tsbDelete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.AccessibleDescription = Nothing
        Me.ToolStripSeparator2.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tsbOnTop
        '
        Me.tsbOnTop.AccessibleDescription = Nothing
        Me.tsbOnTop.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbOnTop, "tsbOnTop")
        Me.tsbOnTop.BackgroundImage = Nothing
        Me.tsbOnTop.Checked = True
        Me.tsbOnTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbOnTop.Name = "tsbOnTop"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.AccessibleDescription = Nothing
        Me.ToolStripSeparator3.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'tsbPurchase
        '
        Me.tsbPurchase.AccessibleDescription = Nothing
        Me.tsbPurchase.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbPurchase, "tsbPurchase")
        Me.tsbPurchase.BackgroundImage = Nothing
        Me.tsbPurchase.Name = "tsbPurchase"
        '
        'tabBaskets
        '
        Me.tabBaskets.AccessibleDescription = Nothing
        Me.tabBaskets.AccessibleName = Nothing
        resources.ApplyResources(Me.tabBaskets, "tabBaskets")
        Me.tabBaskets.BackgroundImage = Nothing
        Me.tabBaskets.ContextMenuStrip = Me.cmsTab
        Me.tabBaskets.Font = Nothing
        Me.tabBaskets.Name = "tabBaskets"
        Me.tabBaskets.SelectedIndex = 0
        '
        'cmsTab
        '
        Me.cmsTab.AccessibleDescription = Nothing
        Me.cmsTab.AccessibleName = Nothing
        resources.ApplyResources(Me.cmsTab, "cmsTab")
        Me.cmsTab.BackgroundImage = Nothing
        Me.cmsTab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiRename, Me.tsmiRemove})
        Me.cmsTab.Name = "cmsTab"
        '
        'tsmiRename
        '
        Me.tsmiRename.AccessibleDescription = Nothing
        Me.tsmiRename.AccessibleName = Nothing
        resources.ApplyResources(Me.tsmiRename, "tsmiRename")
        Me.tsmiRename.BackgroundImage = Nothing
        Me.tsmiRename.Name = "tsmiRename"
        Me.tsmiRename.ShortcutKeyDisplayString = Nothing
        '
        'tsmiRemove
        '
        Me.tsmiRemove.AccessibleDescription = Nothing
        Me.tsmiRemove.AccessibleName = Nothing
        resources.ApplyResources(Me.tsmiRemove, "tsmiRemove")
        Me.tsmiRemove.BackgroundImage = Nothing
        Me.tsmiRemove.Name = "tsmiRemove"
        Me.tsmiRemove.ShortcutKeyDisplayString = Nothing
        '
        'trayIcon
        '
        resources.ApplyResources(Me.trayIcon, "trayIcon")
        Me.trayIcon.ContextMenuStrip = Me.cmsTray
        '
        'cmsTray
        '
        Me.cmsTray.AccessibleDescription = Nothing
        Me.cmsTray.AccessibleName = Nothing
        resources.ApplyResources(Me.cmsTray, "cmsTray")
        Me.cmsTray.BackgroundImage = Nothing
        Me.cmsTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiOpen, Me.tsmiExit})
        Me.cmsTray.Name = "cmsTray"
        '
        'tsmiOpen
        '
        Me.tsmiOpen.AccessibleDescription = Nothing
        Me.tsmiOpen.AccessibleName = Nothing
        resources.ApplyResources(Me.tsmiOpen, "tsmiOpen")
        Me.tsmiOpen.BackgroundImage = Nothing
        Me.tsmiOpen.Name = "tsmiOpen"
        Me.tsmiOpen.ShortcutKeyDisplayString = Nothing
        '
        'tsmiExit
        '
        Me.tsmiExit.AccessibleDescription = Nothing
        Me.tsmiExit.AccessibleName = Nothing
        resources.ApplyResources(Me.tsmiExit, "tsmiExit")
        Me.tsmiExit.BackgroundImage = Nothing
        Me.tsmiExit.Name = "tsmiExit"
        Me.tsmiExit.ShortcutKeyDisplayString = Nothing
        '
        'Main
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.KryptonPanel)
        Me.Font = Nothing
        Me.Name = "Main"
        Me.TopMost = True
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.tsBar.ResumeLayout(False)
        Me.tsBar.PerformLayout()
        Me.cmsTab.ResumeLayout(False)
        Me.cmsTray.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Friend WithEvents tsBar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNewBasket As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCloseBasket As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tabBaskets As System.Windows.Forms.TabControl
    Friend WithEvents cmsTab As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbOnTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPurchase As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents trayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsddbFavourites As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbRenameBasket As System.Windows.Forms.ToolStripButton
    Public WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager

End Class
