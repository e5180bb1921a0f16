<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttachmentBasket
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttachmentBasket))
        Me.lstFiles = New System.Windows.Forms.ListView()
        Me.colFilename = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colLocation = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsFile = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiDeleteFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.iconList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsEmpty = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnSend = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnDropIO = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnZip = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnFavourite = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.btnAccounts = New ComponentFactory.Krypton.Toolkit.KryptonDropButton()
        Me.btnResize = New ComponentFactory.Krypton.Toolkit.KryptonDropButton()
        Me.kcmResize = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu()
        Me.cmrbOriginal = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton()
        Me.cmrb1280x1024 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton()
        Me.cmrb1024x768 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton()
        Me.cmrb800x600 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton()
        Me.cmrb640x480 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton()
        Me.tTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmsFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstFiles
        '
        Me.lstFiles.AccessibleDescription = Nothing
        Me.lstFiles.AccessibleName = Nothing
        resources.ApplyResources(Me.lstFiles, "lstFiles")
        Me.lstFiles.AllowDrop = True
        Me.lstFiles.BackgroundImage = Global.Jaldelin.My.Resources.Resources.drag
        Me.lstFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFilename, Me.colLocation})
        Me.lstFiles.ContextMenuStrip = Me.cmsFile
        Me.lstFiles.Font = Nothing
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.SmallImageList = Me.iconList
        Me.lstFiles.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.tTip.SetToolTip(Me.lstFiles, resources.GetString("lstFiles.ToolTip"))
        Me.lstFiles.UseCompatibleStateImageBehavior = False
        Me.lstFiles.View = System.Windows.Forms.View.Details
        '
        'colFilename
        '
        resources.ApplyResources(Me.colFilename, "colFilename")
        '
        'colLocation
        '
        resources.ApplyResources(Me.colLocation, "colLocation")
        '
        'cmsFile
        '
        Me.cmsFile.AccessibleDescription = Nothing
        Me.cmsFile.AccessibleName = Nothing
        resources.ApplyResources(Me.cmsFile, "cmsFile")
        Me.cmsFile.BackgroundImage = Nothing
        Me.cmsFile.Font = Nothing
        Me.cmsFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDeleteFile})
        Me.cmsFile.Name = "cmsFile"
        Me.tTip.SetToolTip(Me.cmsFile, resources.GetString("cmsFile.ToolTip"))
        '
        'tsmiDeleteFile
        '
        Me.tsmiDeleteFile.AccessibleDescription = Nothing
        Me.tsmiDeleteFile.AccessibleName = Nothing
        resources.ApplyResources(Me.tsmiDeleteFile, "tsmiDeleteFile")
        Me.tsmiDeleteFile.BackgroundImage = Nothing
        Me.tsmiDeleteFile.Name = "tsmiDeleteFile"
        Me.tsmiDeleteFile.ShortcutKeyDisplayString = Nothing
        '
        'iconList
        '
        Me.iconList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.iconList, "iconList")
        Me.iconList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmsEmpty
        '
        Me.cmsEmpty.AccessibleDescription = Nothing
        Me.cmsEmpty.AccessibleName = Nothing
        resources.ApplyResources(Me.cmsEmpty, "cmsEmpty")
        Me.cmsEmpty.BackgroundImage = Nothing
        Me.cmsEmpty.Font = Nothing
        Me.cmsEmpty.Name = "cmsEmpty"
        Me.tTip.SetToolTip(Me.cmsEmpty, resources.GetString("cmsEmpty.ToolTip"))
        '
        'btnSend
        '
        Me.btnSend.AccessibleDescription = Nothing
        Me.btnSend.AccessibleName = Nothing
        resources.ApplyResources(Me.btnSend, "btnSend")
        Me.btnSend.BackgroundImage = Nothing
        Me.btnSend.Font = Nothing
        Me.btnSend.Name = "btnSend"
        Me.tTip.SetToolTip(Me.btnSend, resources.GetString("btnSend.ToolTip"))
        Me.btnSend.Values.ExtraText = resources.GetString("btnSend.Values.ExtraText")
        Me.btnSend.Values.Image = Nothing
        Me.btnSend.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnSend.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnSend.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnSend.Values.ImageStates.ImageDisabled = Nothing
        Me.btnSend.Values.ImageStates.ImageNormal = Nothing
        Me.btnSend.Values.ImageStates.ImagePressed = Nothing
        Me.btnSend.Values.ImageStates.ImageTracking = Nothing
        Me.btnSend.Values.ImageTransparentColor = CType(resources.GetObject("btnSend.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnSend.Values.Text = resources.GetString("btnSend.Values.Text")
        '
        'btnDropIO
        '
        Me.btnDropIO.AccessibleDescription = Nothing
        Me.btnDropIO.AccessibleName = Nothing
        resources.ApplyResources(Me.btnDropIO, "btnDropIO")
        Me.btnDropIO.BackgroundImage = Nothing
        Me.btnDropIO.Font = Nothing
        Me.btnDropIO.Name = "btnDropIO"
        Me.tTip.SetToolTip(Me.btnDropIO, resources.GetString("btnDropIO.ToolTip"))
        Me.btnDropIO.Values.ExtraText = resources.GetString("btnDropIO.Values.ExtraText")
        Me.btnDropIO.Values.Image = CType(resources.GetObject("btnDropIO.Values.Image"), System.Drawing.Image)
        Me.btnDropIO.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnDropIO.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnDropIO.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnDropIO.Values.ImageStates.ImageDisabled = Nothing
        Me.btnDropIO.Values.ImageStates.ImageNormal = Nothing
        Me.btnDropIO.Values.ImageStates.ImagePressed = Nothing
        Me.btnDropIO.Values.ImageStates.ImageTracking = Nothing
        Me.btnDropIO.Values.ImageTransparentColor = CType(resources.GetObject("btnDropIO.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnDropIO.Values.Text = resources.GetString("btnDropIO.Values.Text")
        '
        'btnZip
        '
        Me.btnZip.AccessibleDescription = Nothing
        Me.btnZip.AccessibleName = Nothing
        resources.ApplyResources(Me.btnZip, "btnZip")
        Me.btnZip.BackgroundImage = Nothing
        Me.btnZip.Font = Nothing
        Me.btnZip.Name = "btnZip"
        Me.tTip.SetToolTip(Me.btnZip, resources.GetString("btnZip.ToolTip"))
        Me.btnZip.Values.ExtraText = resources.GetString("btnZip.Values.ExtraText")
        Me.btnZip.Values.Image = CType(resources.GetObject("btnZip.Values.Image"), System.Drawing.Image)
        Me.btnZip.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnZip.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnZip.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnZip.Values.ImageStates.ImageDisabled = Nothing
        Me.btnZip.Values.ImageStates.ImageNormal = Nothing
        Me.btnZip.Values.ImageStates.ImagePressed = Nothing
        Me.btnZip.Values.ImageStates.ImageTracking = Nothing
        Me.btnZip.Values.ImageTransparentColor = CType(resources.GetObject("btnZip.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnZip.Values.Text = resources.GetString("btnZip.Values.Text")
        '
        'btnFavourite
        '
        Me.btnFavourite.AccessibleDescription = Nothing
        Me.btnFavourite.AccessibleName = Nothing
        resources.ApplyResources(Me.btnFavourite, "btnFavourite")
        Me.btnFavourite.BackgroundImage = Nothing
        Me.btnFavourite.Font = Nothing
        Me.btnFavourite.Name = "btnFavourite"
        Me.tTip.SetToolTip(Me.btnFavourite, resources.GetString("btnFavourite.ToolTip"))
        Me.btnFavourite.Values.ExtraText = resources.GetString("btnFavourite.Values.ExtraText")
        Me.btnFavourite.Values.Image = CType(resources.GetObject("btnFavourite.Values.Image"), System.Drawing.Image)
        Me.btnFavourite.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnFavourite.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnFavourite.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnFavourite.Values.ImageStates.ImageDisabled = Nothing
        Me.btnFavourite.Values.ImageStates.ImageNormal = Nothing
        Me.btnFavourite.Values.ImageStates.ImagePressed = Nothing
        Me.btnFavourite.Values.ImageStates.ImageTracking = Nothing
        Me.btnFavourite.Values.ImageTransparentColor = CType(resources.GetObject("btnFavourite.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnFavourite.Values.Text = resources.GetString("btnFavourite.Values.Text")
        '
        'btnAccounts
        '
        Me.btnAccounts.AccessibleDescription = Nothing
        Me.btnAccounts.AccessibleName = Nothing
        resources.ApplyResources(Me.btnAccounts, "btnAccounts")
        Me.btnAccounts.BackgroundImage = Nothing
        Me.btnAccounts.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Top
        Me.btnAccounts.Font = Nothing
        Me.btnAccounts.Name = "btnAccounts"
        Me.btnAccounts.Splitter = False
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
        'btnResize
        '
        resources.ApplyResources(Me.btnResize, "btnResize")
        Me.btnResize.AccessibleName = Nothing
        Me.btnResize.BackgroundImage = Nothing
        Me.btnResize.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Top
        Me.btnResize.Font = Nothing
        Me.btnResize.KryptonContextMenu = Me.kcmResize
        Me.btnResize.Name = "btnResize"
        Me.btnResize.Splitter = False
        Me.btnResize.StateNormal.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.tTip.SetToolTip(Me.btnResize, resources.GetString("btnResize.ToolTip"))
        Me.btnResize.Values.ExtraText = resources.GetString("btnResize.Values.ExtraText")
        Me.btnResize.Values.Image = CType(resources.GetObject("btnResize.Values.Image"), System.Drawing.Image)
        Me.btnResize.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnResize.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnResize.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnResize.Values.ImageStates.ImageDisabled = Nothing
        Me.btnResize.Values.ImageStates.ImageNormal = Nothing
        Me.btnResize.Values.ImageStates.ImagePressed = Nothing
        Me.btnResize.Values.ImageStates.ImageTracking = Nothing
        Me.btnResize.Values.ImageTransparentColor = CType(resources.GetObject("btnResize.Values.ImageTransparentColor"), System.Drawing.Color)
        Me.btnResize.Values.Text = resources.GetString("btnResize.Values.Text")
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
        Me.cmrbOriginal.Image = Nothing
        Me.cmrbOriginal.Tag = "Original"
        '
        'cmrb1280x1024
        '
        Me.cmrb1280x1024.AutoClose = True
        resources.ApplyResources(Me.cmrb1280x1024, "cmrb1280x1024")
        Me.cmrb1280x1024.Image = Nothing
        Me.cmrb1280x1024.Tag = "Large"
        '
        'cmrb1024x768
        '
        Me.cmrb1024x768.AutoClose = True
        resources.ApplyResources(Me.cmrb1024x768, "cmrb1024x768")
        Me.cmrb1024x768.Image = Nothing
        Me.cmrb1024x768.Tag = "Medium"
        '
        'cmrb800x600
        '
        Me.cmrb800x600.AutoClose = True
        resources.ApplyResources(Me.cmrb800x600, "cmrb800x600")
        Me.cmrb800x600.Image = Nothing
        Me.cmrb800x600.Tag = "Small"
        '
        'cmrb640x480
        '
        Me.cmrb640x480.AutoClose = True
        resources.ApplyResources(Me.cmrb640x480, "cmrb640x480")
        Me.cmrb640x480.Image = Nothing
        Me.cmrb640x480.Tag = "Smaller"
        '
        'AttachmentBasket
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.ContextMenuStrip = Me.cmsEmpty
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnResize)
        Me.Controls.Add(Me.btnAccounts)
        Me.Controls.Add(Me.btnFavourite)
        Me.Controls.Add(Me.btnZip)
        Me.Controls.Add(Me.btnDropIO)
        Me.Controls.Add(Me.btnSend)
        Me.Font = Nothing
        Me.Name = "AttachmentBasket"
        Me.tTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.cmsFile.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstFiles As System.Windows.Forms.ListView
    Friend WithEvents iconList As System.Windows.Forms.ImageList
    Friend WithEvents cmsFile As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiDeleteFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsEmpty As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnSend As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnDropIO As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnZip As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnFavourite As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents btnAccounts As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents btnResize As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents kcmResize As ComponentFactory.Krypton.Toolkit.KryptonContextMenu
    Friend WithEvents cmrbOriginal As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb1280x1024 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb1024x768 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb800x600 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents cmrb640x480 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton
    Friend WithEvents colFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents tTip As System.Windows.Forms.ToolTip
End Class
