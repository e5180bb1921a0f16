''' <summary>
''' The options dialog: the accounts, the general settings, the licence panel and About.
''' Nothing is stored until OK; Cancel leaves every setting and account as it was.
''' </summary>
Public Class Options

#Region " Account pages "
    ''' <summary>
    ''' One account in the list, with its settings page once it has been shown.
    ''' </summary>
    Private Class AccountPage
        Public Account As IAccount
        Public IsNew As Boolean
        Public SettingsForm As ISettingsForm
        Public Host As Control
        ''' <summary>
        ''' AllowSave starts True, so an account whose page was never opened does not keep OK
        ''' disabled in updateOKButton.
        ''' </summary>
        Public AllowSave As Boolean = True
        ''' <summary>
        ''' disposePage clears Owner, so an AllowSaveChanged call from a page that was already
        ''' discarded still updates AllowSave but no longer touches the dialog.
        ''' </summary>
        Public Owner As Options

        ''' <summary>
        ''' The settings page raises OnAllowSaveChange while it is incomplete or complete again.
        ''' </summary>
        Public Sub AllowSaveChanged(ByVal allow As Boolean)
            Me.AllowSave = allow
            ' updateOKButton scans every page, so a single page that reports itself incomplete
            ' disables OK until it reports complete again.
            If Owner IsNot Nothing Then Owner.updateOKButton()
        End Sub
    End Class

    ''' <summary>
    ''' A choice in the resize box: the stored value and the text shown.
    ''' </summary>
    Private Class ResizeItem
        ''' <summary>
        ''' Value is what is compared with, and written to, RunSettings.AlwaysResize; Display is
        ''' only the text shown.
        ''' </summary>
        Public Value As String
        Public Display As String
        Public Sub New(ByVal v As String, ByVal d As String)
            Value = v
            Display = d
        End Sub
        ''' <summary>
        ''' The combo box shows each item through ToString, so Display is what the user sees.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Display
        End Function
    End Class
#End Region

    ' AccountPage objects in list order, and those removed this session.
    Private m_pages As New ArrayList
    ''' <summary>
    ''' m_removed holds only accounts that were stored before this session. btnOK_Click removes them
    ''' from storage, and they are forgotten on Cancel.
    ''' </summary>
    Private m_removed As New ArrayList
    ''' <summary>
    ''' m_current is the page whose Host is visible; showPage compares against it to hide the
    ''' previous page and to skip a page that is already shown.
    ''' </summary>
    Private m_current As AccountPage = Nothing
    ''' <summary>
    ''' This is a working copy of the default account: it is written to RunSettings only in
    ''' btnOK_Click, and it is Guid.Empty once no account is left.
    ''' </summary>
    Private m_defaultAccount As Guid = Guid.Empty
    ''' <summary>
    ''' This holds the Subscribe or Renew panel now in the licence tab; loadLicence disposes it
    ''' before building a new one.
    ''' </summary>
    Private m_licence As Control = Nothing
    ' While Options is open JalraRex refuses to run (Handler_Load checks for this mutex).
    Private m_open As Threading.Mutex = Nothing

#Region " Load "
    Private Sub Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WriteLog("Entering Options_Load..")
        ' The mutex is created with initiallyOwned False, so the name exists only while this
        ' handle is open. Options_FormClosed closes it.
        m_open = New Threading.Mutex(False, "JALDELIN-OPTIONS")
        Me.tabOptions.SelectedTab = Me.tabAccounts
        Me.loadGeneral()
        Me.loadLicence()
        ' Accounts are loaded last; loadAccounts first disposes any pages left from an earlier
        ' showing of this instance.
        Me.loadAccounts()
        WriteLog("Exiting Options_Load..")
    End Sub

    Private Sub loadAccounts()
        WriteLog("Entering Options.loadAccounts..")
        Me.clearPages()
        ' The default is read before the pages are built so that fillAccountList can mark it in
        ' bold.
        m_defaultAccount = RunSettings.DefaultAccount

        ' Each stored account gets a page with IsNew False; its settings page is not created here
        ' but lazily, the first time showPage selects it.
        For Each acc As IAccount In RunSettings.GetAccounts
            Dim p As New AccountPage
            p.Account = acc
            p.Owner = Me
            m_pages.Add(p)
        Next

        Me.buildAddMenu()

        ' This selects the stored default, or the first account when the default is not among
        ' them. For example, with default Guid.Empty and accounts A and B, A is selected. With no
        ' accounts nothing matches, so the hint is shown.
        Dim selectId As Guid = m_defaultAccount
        If findPage(selectId) Is Nothing AndAlso m_pages.Count > 0 Then
            selectId = CType(m_pages(0), AccountPage).Account.AccountID
        End If
        Me.fillAccountList(selectId)
        ' Every page starts with AllowSave True, so after loading OK is enabled and lblSaveHint is
        ' hidden.
        Me.updateOKButton()
        WriteLog("Exiting Options.loadAccounts..")
    End Sub

    ''' <summary>
    ''' One menu item per account type that a plug-in in the program folder offers.
    ''' </summary>
    Private Sub buildAddMenu()
        ' The menu is cleared first so that showing the dialog again does not duplicate the items.
        Me.cmsAddAccount.Items.Clear()
        Dim factories As ArrayList = Nothing
        ' If the factories cannot be listed, the error is logged and the menu falls through to the
        ' disabled placeholder below.
        Try
            factories = RunSettings.GetFactories
        Catch ex As Exception
            WriteLog(LogLevels.Error, ex.ToString)
        End Try

        If factories IsNot Nothing Then
            For Each f As IFactory In factories
                Dim item As New ToolStripMenuItem(f.AccountTypeName)
                ' Image.Resize returns Nothing for a missing icon, so such an account type gets a
                ' menu item with text only.
                item.Image = Image.Resize(f.DefaultIcon, 16, 16)
                ' The tag carries the factory to addAccountItem_Click, which creates the account
                ' from it.
                item.Tag = f
                AddHandler item.Click, AddressOf addAccountItem_Click
                Me.cmsAddAccount.Items.Add(item)
            Next
        End If

        ' The disabled placeholder has no Click handler, so Add still opens a menu but nothing can
        ' be created from it.
        If Me.cmsAddAccount.Items.Count = 0 Then
            Dim none As New ToolStripMenuItem("No account types are installed")
            none.Enabled = False
            Me.cmsAddAccount.Items.Add(none)
        End If
    End Sub

    Private Sub loadGeneral()
        Me.chkStartTray.Checked = RunSettings.StartTray
        Me.chkAlertTray.Checked = RunSettings.AlertTray
        Me.chkAlwaysZip.Checked = RunSettings.AlwaysZip
        Me.chkAlwaysUseFH.Checked = RunSettings.AlwaysUseFH
        Me.chkAlwaysShowAccountPicker.Checked = RunSettings.AlwaysShowAccountPicker
        Me.chkDefaultPersonalMailApp.Checked = RunSettings.DefaultPersonalMailApp
        Me.chkPromptWhenNotDefault.Checked = RunSettings.PromptWhenNotDefault
        Me.chkErrorAlertEnabled.Checked = RunSettings.ErrorAlertEnabled

        Dim timeout As Integer = RunSettings.ShowAccountPickerTimeout
        ' NumericUpDown.Value throws when it is set outside Minimum..Maximum, so the stored value
        ' is clamped first. A stored value above Maximum is shown as Maximum, and saveGeneral then
        ' writes that clamped value back because it differs.
        timeout = Math.Max(CInt(Me.numTimeout.Minimum), Math.Min(CInt(Me.numTimeout.Maximum), timeout))
        Me.numTimeout.Value = timeout
        Me.numTimeout.Enabled = Not Me.chkAlwaysShowAccountPicker.Checked

        ' The values are the tags of the basket's resize menu.
        Me.cboResize.Items.Clear()
        ' Original is the fallback: SelectedIndex stays 0 when the stored value matches none of
        ' the items.
        Me.cboResize.Items.Add(New ResizeItem("Original", "Original size"))
        Me.cboResize.Items.Add(New ResizeItem("Large", "Large (1280 x 1024)"))
        Me.cboResize.Items.Add(New ResizeItem("Medium", "Medium (1024 x 768)"))
        Me.cboResize.Items.Add(New ResizeItem("Small", "Small (800 x 600)"))
        Me.cboResize.Items.Add(New ResizeItem("Smaller", "Smaller (640 x 480)"))
        Me.cboResize.SelectedIndex = 0
        For i As Integer = 0 To Me.cboResize.Items.Count - 1
            ' The comparison is exact and case-sensitive; the values are distinct, so at most one
            ' item is selected.
            If CType(Me.cboResize.Items(i), ResizeItem).Value = RunSettings.AlwaysResize Then
                Me.cboResize.SelectedIndex = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unregistered: the Subscribe panel; a trial or fewer than 7 days left: the Renew panel;
    ''' otherwise no licence tab.
    ''' </summary>
    Private Sub loadLicence()
        ' The previous panel is removed and disposed so that loading again does not stack panels
        ' in the tab.
        If m_licence IsNot Nothing Then
            Me.tabLicence.Controls.Remove(m_licence)
            m_licence.Dispose()
            m_licence = Nothing
        End If

        ' The choice comes only from these values: 0 or less gives Subscribe; 1 to 6, or iph True,
        ' gives Renew. For example, 30 with iph False gives no tab at all.
        Dim dl As Integer = RunSettings.Client.dl
        Dim show As Boolean = True
        Try
            If dl <= 0 Then
                WriteLog("Options: unregistered, showing the Subscribe panel..")
                Me.tabLicence.Text = "Subscribe"
                m_licence = New Subscribe
            ElseIf dl < 7 OrElse RunSettings.Client.iph Then
                WriteLog("Options: trial or near expiry, showing the Renew panel..")
                Me.tabLicence.Text = "Renew"
                m_licence = New Renew
            Else
                show = False
            End If
        Catch ex As Exception
            ' The panels hold a web browser control; without one the tab says why.
            WriteLog(LogLevels.Error, ex.ToString)
            ' show stays True, so the tab still appears, now carrying lblLicence's message instead
            ' of a panel.
            m_licence = Nothing
            Me.lblLicence.Text = "The licence page cannot be shown here. Visit http://www.vendor.example/buy-now/ to buy or renew a licence."
        End Try

        If m_licence IsNot Nothing Then
            ' The panels are laid out for their own size: centred at the top, not stretched.
            m_licence.Location = New Point(Math.Max(0, (Me.tabLicence.ClientSize.Width - m_licence.Width) \ 2), 8)
            ' With neither Left nor Right anchored, the panel keeps its horizontal centring when
            ' the tab is resized.
            m_licence.Anchor = AnchorStyles.Top
            Me.tabLicence.Controls.Add(m_licence)
            Me.lblLicence.Visible = False
        Else
            Me.lblLicence.Visible = True
        End If

        If show Then
            ' The Contains check avoids adding the tab twice on reload, and inserting at About's
            ' index puts the licence tab just before About.
            If Not Me.tabOptions.TabPages.Contains(Me.tabLicence) Then
                Me.tabOptions.TabPages.Insert(Me.tabOptions.TabPages.IndexOf(Me.tabAbout), Me.tabLicence)
            End If
        Else
            Me.tabOptions.TabPages.Remove(Me.tabLicence)
        End If
    End Sub
#End Region

#Region " Account list "
    ''' <summary>
    ''' Rebuilds the list from m_pages and selects the given account, if listed.
    ''' </summary>
    Private Sub fillAccountList(ByVal selectId As Guid)
        ' BeginUpdate suppresses redrawing while every item is rebuilt; EndUpdate below resumes
        ' it.
        Me.lstAccounts.BeginUpdate()
        Me.lstAccounts.Items.Clear()
        ' The image list is cleared along with the items because images are keyed by account ID,
        ' and each rebuild adds them again.
        Me.imlAccounts.Images.Clear()

        Dim selected As ListViewItem = Nothing
        Dim nameWidth As Integer = 0
        For Each p As AccountPage In m_pages
            ' The ID string serves as both the item's Name and its image key, so both are unique
            ' per account.
            Dim id As String = p.Account.AccountID.ToString
            Dim name As String = accountName(p)
            Dim typeName As String = ""
            Dim icon As System.Drawing.Image = Nothing
            ' An Icon getter that throws is logged, and the factory's default icon is used
            ' instead.
            Try
                icon = p.Account.Icon
            Catch ex As Exception
                WriteLog(ex.ToString)
            End Try
            If p.Account.Factory IsNot Nothing Then
                typeName = p.Account.Factory.AccountTypeName
                If icon Is Nothing Then icon = p.Account.Factory.DefaultIcon
            End If

            Dim item As New ListViewItem(name)
            item.Name = id
            item.Tag = p
            item.SubItems.Add(typeName)
            If icon IsNot Nothing Then
                Me.imlAccounts.Images.Add(id, Image.Resize(icon, 16, 16))
                item.ImageKey = id
            End If
            ' The default account is marked with a suffix and a bold font; the suffix is included
            ' in the width measured below.
            If p.Account.AccountID.Equals(m_defaultAccount) Then
                item.Text = name & " (default)"
                item.Font = New Font(Me.lstAccounts.Font, FontStyle.Bold)
            End If
            Me.lstAccounts.Items.Add(item)
            ' When the item has its own bold font, the text is measured with that font, otherwise
            ' with the list's font.
            nameWidth = Math.Max(nameWidth, TextRenderer.MeasureText(item.Text, If(item.Font, Me.lstAccounts.Font)).Width)
            If p.Account.AccountID.Equals(selectId) Then selected = item
        Next
        ' The name column is widened to show the longest name with its icon.
        Me.colName.Width = Math.Max(190, nameWidth + 32)
        Me.lstAccounts.EndUpdate()

        If selected IsNot Nothing Then
            ' Selecting the item raises SelectedIndexChanged, which already calls showPage. The
            ' call below then returns early because the page is current and has a Host.
            selected.Selected = True
            selected.Focused = True
            selected.EnsureVisible()
            Me.showPage(CType(selected.Tag, AccountPage))
        Else
            Me.showPage(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The name falls back in order: the account's name, then its type name, then its GUID. A
    ''' getter that throws is logged and treated as empty.
    ''' </summary>
    Private Function accountName(ByVal p As AccountPage) As String
        Try
            Dim name As String = p.Account.AccountName
            If Not String.IsNullOrEmpty(name) Then Return name
        Catch ex As Exception
            WriteLog(ex.ToString)
        End Try
        If p.Account.Factory IsNot Nothing Then Return p.Account.Factory.AccountTypeName
        Return p.Account.AccountID.ToString
    End Function

    ''' <summary>
    ''' This is a linear search by ID. It returns Nothing when no page matches, for example for
    ''' Guid.Empty.
    ''' </summary>
    Private Function findPage(ByVal id As Guid) As AccountPage
        For Each p As AccountPage In m_pages
            If p.Account.AccountID.Equals(id) Then Return p
        Next
        Return Nothing
    End Function

    Private Sub lstAccounts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAccounts.SelectedIndexChanged
        ' The page stays while the selection only passes through empty.
        If Me.lstAccounts.SelectedItems.Count > 0 Then
            Me.showPage(CType(Me.lstAccounts.SelectedItems(0).Tag, AccountPage))
        End If
        ' The buttons are updated even when nothing is selected, so Remove and Default are
        ' disabled during that moment.
        Me.updateAccountButtons()
    End Sub

    Private Sub updateAccountButtons()
        Dim p As AccountPage = Nothing
        If Me.lstAccounts.SelectedItems.Count > 0 Then p = CType(Me.lstAccounts.SelectedItems(0).Tag, AccountPage)
        Me.btnRemove.Enabled = p IsNot Nothing
        ' Default is disabled for the account that is already the default.
        Me.btnDefault.Enabled = p IsNot Nothing AndAlso Not p.Account.AccountID.Equals(m_defaultAccount)
    End Sub
#End Region

#Region " Settings pages "
    ''' <summary>
    ''' Shows the account's settings page, creating it the first time; Nothing shows the hint.
    ''' </summary>
    Private Sub showPage(ByVal p As AccountPage)
        ' An already shown page returns early, which also absorbs the second call that
        ' fillAccountList makes after selecting.
        If p IsNot Nothing AndAlso p Is m_current AndAlso p.Host IsNot Nothing Then
            Me.updateAccountButtons()
            Return
        End If

        If m_current IsNot Nothing AndAlso m_current.Host IsNot Nothing Then
            ' The previous page is hidden rather than disposed, so its unsaved edits are kept
            ' until OK or Cancel.
            m_current.Host.Visible = False
        End If
        m_current = p

        If p Is Nothing Then
            If m_pages.Count = 0 Then
                Me.lblNoAccount.Text = "There is no account yet. Choose Add... to set up the account to send mail from."
            Else
                Me.lblNoAccount.Text = "Choose an account to see its settings."
            End If
            Me.lblNoAccount.Visible = True
            Me.updateAccountButtons()
            Return
        End If

        ' The settings page is created at most once per account per session.
        If p.Host Is Nothing Then
            Me.openPage(p)
        End If

        ' openPage may have shown a dialog during which another account was chosen.
        If m_current Is p AndAlso p.Host IsNot Nothing Then
            Me.lblNoAccount.Visible = False
            p.Host.Visible = True
            p.Host.BringToFront()
        End If
        Me.updateAccountButtons()
    End Sub

    ''' <summary>
    ''' Creates the type's settings page for the account, with the AccountName and AutoRecipients
    ''' tabs added through the page.
    ''' </summary>
    Private Sub openPage(ByVal p As AccountPage)
        WriteLog("Entering Options.openPage..")
        Dim page As Control = Nothing
        Dim nameTab As New AccountName
        Dim recipientsTab As New AutoRecipients
        Try
            ' A missing Factory, a failing call or a failing Initialise all end in the Catch
            ' block, because every exception is caught there.
            Dim sf As ISettingsForm = p.Account.Factory.GetSettingsFormClass()
            p.SettingsForm = sf
            ' The handler is attached before Initialise, so any OnAllowSaveChange raised while the
            ' page initialises already reaches this account's page.
            AddHandler sf.OnAllowSaveChange, AddressOf p.AllowSaveChanged
            sf.Account = p.Account
            nameTab.Account = p.Account
            recipientsTab.Account = p.Account
            sf.AddCustomControl("AccountName", "Account name", nameTab)
            sf.AddCustomControl("AutoRecipients", "Auto recipients", recipientsTab)
            sf.Initialise()
            ' DirectCast requires the settings class to be a Control; if it is not, the
            ' InvalidCastException also ends in the Catch block.
            page = DirectCast(sf, Control)
        Catch ex As Exception
            WriteLog(LogLevels.Error, ex.ToString)
            ' With SettingsForm Nothing, btnOK_Click skips saving this account; with AllowSave
            ' True, the failed page does not block OK.
            p.SettingsForm = Nothing
            p.AllowSave = True
            Dim msg As String = "The settings of this account could not be shown."
            ' ManagedException messages are shown as they are; any other exception gets the
            ' generic text.
            If TypeOf ex Is ManagedException Then msg = ex.Message
            Dim lbl As New Label
            lbl.Text = msg
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.Dock = DockStyle.Fill
            ' The error label is hosted directly and returns before the Visible=False step, so
            ' showPage shows it like a page.
            p.Host = lbl
            Me.pnlSettings.Controls.Add(lbl)
            Return
        End Try

        ' The page puts the tabs into a tab control of its own when it has one; any it could not
        ' place get a tab here, next to the page.
        Dim loose As New ArrayList
        ' isInside walks up the parents, so a tab placed anywhere in the page's control tree
        ' counts as inside.
        If Not isInside(nameTab, page) Then loose.Add(New Object() {"Account name", nameTab})
        If Not isInside(recipientsTab, page) Then loose.Add(New Object() {"Auto recipients", recipientsTab})

        If loose.Count = 0 Then
            page.Location = New Point(0, 0)
            p.Host = page
        Else
            ' Otherwise the page goes in a first tab named after the account type, and each tab
            ' the page did not place gets a tab of its own after it.
            Dim tabs As New TabControl
            tabs.Location = New Point(0, 0)
            tabs.Dock = DockStyle.Fill
            Dim tp As New TabPage(p.Account.Factory.AccountTypeName)
            page.Location = New Point(0, 0)
            tp.Controls.Add(page)
            tabs.TabPages.Add(tp)
            For Each entry As Object() In loose
                Dim ctl As Control = CType(entry(1), Control)
                Dim ctp As New TabPage(CStr(entry(0)))
                ctl.Location = New Point(0, 0)
                ctl.Dock = DockStyle.Fill
                ctp.Controls.Add(ctl)
                tabs.TabPages.Add(ctp)
            Next
            p.Host = tabs
        End If

        ' The host is added hidden; showPage makes it visible once openPage returns, if this
        ' account is still current.
        p.Host.Visible = False
        Me.pnlSettings.Controls.Add(p.Host)
        ' OK is re-evaluated here because Initialise may have changed AllowSave through the
        ' handler.
        Me.updateOKButton()
        WriteLog("Exiting Options.openPage..")
    End Sub

    ''' <summary>
    ''' Only proper ancestors are checked: a control that has no parent, or that is root itself,
    ''' gives False.
    ''' </summary>
    Private Shared Function isInside(ByVal ctl As Control, ByVal root As Control) As Boolean
        Dim c As Control = ctl.Parent
        While c IsNot Nothing
            If c Is root Then Return True
            c = c.Parent
        End While
        Return False
    End Function

    ''' <summary>
    ''' Disposes every settings page and forgets the session's accounts.
    ''' </summary>
    Private Sub clearPages()
        For Each p As AccountPage In m_pages
            disposePage(p)
        Next
        For Each p As AccountPage In m_removed
            disposePage(p)
        Next
        m_pages.Clear()
        m_removed.Clear()
        m_current = Nothing
    End Sub

    Private Sub disposePage(ByVal p As AccountPage)
        If p.SettingsForm IsNot Nothing Then
            ' The same page's AllowSaveChanged is removed, so the handler added in openPage is
            ' detached.
            RemoveHandler p.SettingsForm.OnAllowSaveChange, AddressOf p.AllowSaveChanged
        End If
        If p.Host IsNot Nothing Then
            Me.pnlSettings.Controls.Remove(p.Host)
            ' Disposing the host also disposes its child controls, including the settings page and
            ' the two custom tabs.
            p.Host.Dispose()
            p.Host = Nothing
        End If
        p.Owner = Nothing
    End Sub

    ''' <summary>
    ''' OK is offered only while every account's page allows saving.
    ''' </summary>
    Friend Sub updateOKButton()
        ' For example, with three pages where one has AllowSave False, OK is disabled and the hint
        ' is shown.
        Dim allow As Boolean = True
        For Each p As AccountPage In m_pages
            If Not p.AllowSave Then allow = False
        Next
        Me.btnOK.Enabled = allow
        Me.lblSaveHint.Visible = Not allow
    End Sub
#End Region

#Region " Account buttons "
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The menu opens below the button, at its bottom-left corner.
        Me.cmsAddAccount.Show(Me.btnAdd, New Point(0, Me.btnAdd.Height))
    End Sub

    Private Sub addAccountItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        WriteLog("Entering Options.addAccountItem_Click..")
        ' The tag was set in buildAddMenu; the placeholder item has no handler, so it never
        ' reaches here.
        Dim f As IFactory = CType(CType(sender, ToolStripItem).Tag, IFactory)
        Dim acc As IAccount = Nothing
        Try
            ' If creating the account fails, the message is shown and nothing is added to the
            ' list.
            acc = RunSettings.CreateAccount(f)
        Catch ex As Exception
            WriteLog(LogLevels.Error, ex.ToString)
            Dim msg As String = "The account could not be created."
            If TypeOf ex Is ManagedException Then msg = ex.Message
            MessageBox.Show(Me, msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        Dim p As New AccountPage
        p.Account = acc
        p.IsNew = True
        p.Owner = Me
        m_pages.Add(p)

        ' The first account becomes the default: without a licence only the default is offered.
        If findPage(m_defaultAccount) Is Nothing Then m_defaultAccount = acc.AccountID

        Me.tabOptions.SelectedTab = Me.tabAccounts
        ' Selecting the new account makes showPage create its settings page immediately, so a new
        ' account normally gets a SettingsForm unless openPage fails.
        Me.fillAccountList(acc.AccountID)
        Me.updateOKButton()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If Me.lstAccounts.SelectedItems.Count = 0 Then Return
        Dim p As AccountPage = CType(Me.lstAccounts.SelectedItems(0).Tag, AccountPage)

        If MessageBox.Show(Me, String.Format("Remove the account ""{0}""?", accountName(p)), "Remove account", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        WriteLog("Options: removing an account (stored on OK)..")
        ' The page is taken out of the list and disposed at once; only its Account is kept, for
        ' removal on OK.
        m_pages.Remove(p)
        If m_current Is p Then m_current = Nothing
        disposePage(p)
        ' A new account was never stored; an existing one is removed on OK.
        If Not p.IsNew Then m_removed.Add(p)

        ' For example, removing default A with B and C remaining makes B the default; removing the
        ' last account leaves Guid.Empty, and the hint shows.
        If p.Account.AccountID.Equals(m_defaultAccount) Then
            m_defaultAccount = Guid.Empty
            If m_pages.Count > 0 Then m_defaultAccount = CType(m_pages(0), AccountPage).Account.AccountID
        End If

        ' Selecting the new default shows its settings, or the hint when no account is left.
        Me.fillAccountList(m_defaultAccount)
        Me.updateOKButton()
    End Sub

    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        If Me.lstAccounts.SelectedItems.Count = 0 Then Return
        Dim p As AccountPage = CType(Me.lstAccounts.SelectedItems(0).Tag, AccountPage)
        ' Only the working copy changes here; it is stored in btnOK_Click.
        m_defaultAccount = p.Account.AccountID
        Me.fillAccountList(m_defaultAccount)
    End Sub
#End Region

#Region " General "
    Private Sub chkAlwaysShowAccountPicker_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlwaysShowAccountPicker.CheckedChanged
        ' The wait only applies when the picker is not always shown.
        Me.numTimeout.Enabled = Not Me.chkAlwaysShowAccountPicker.Checked
    End Sub

    Private Sub btnFileHostRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileHostRules.Click
        FileHostRules.ShowDialog(Me)
    End Sub

    Private Sub saveGeneral()
        WriteLog("Entering Options.saveGeneral..")
        ' Only changed values are written.
        If RunSettings.StartTray <> Me.chkStartTray.Checked Then RunSettings.StartTray = Me.chkStartTray.Checked
        If RunSettings.AlertTray <> Me.chkAlertTray.Checked Then RunSettings.AlertTray = Me.chkAlertTray.Checked
        If RunSettings.AlwaysZip <> Me.chkAlwaysZip.Checked Then RunSettings.AlwaysZip = Me.chkAlwaysZip.Checked
        If RunSettings.AlwaysUseFH <> Me.chkAlwaysUseFH.Checked Then RunSettings.AlwaysUseFH = Me.chkAlwaysUseFH.Checked
        If RunSettings.AlwaysShowAccountPicker <> Me.chkAlwaysShowAccountPicker.Checked Then RunSettings.AlwaysShowAccountPicker = Me.chkAlwaysShowAccountPicker.Checked
        If RunSettings.ShowAccountPickerTimeout <> CInt(Me.numTimeout.Value) Then RunSettings.ShowAccountPickerTimeout = CInt(Me.numTimeout.Value)
        If RunSettings.DefaultPersonalMailApp <> Me.chkDefaultPersonalMailApp.Checked Then RunSettings.DefaultPersonalMailApp = Me.chkDefaultPersonalMailApp.Checked
        If RunSettings.PromptWhenNotDefault <> Me.chkPromptWhenNotDefault.Checked Then RunSettings.PromptWhenNotDefault = Me.chkPromptWhenNotDefault.Checked
        If RunSettings.ErrorAlertEnabled <> Me.chkErrorAlertEnabled.Checked Then RunSettings.ErrorAlertEnabled = Me.chkErrorAlertEnabled.Checked
        If Me.cboResize.SelectedItem IsNot Nothing Then
            Dim resize As String = CType(Me.cboResize.SelectedItem, ResizeItem).Value
            If RunSettings.AlwaysResize <> resize Then RunSettings.AlwaysResize = resize
        End If
    End Sub
#End Region

#Region " OK and Cancel "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        WriteLog("Entering Options.btnOK_Click..")
        Try
            ' Each shown page saves itself and its tabs; a page that refuses keeps the dialog open
            ' on it.
            For Each p As AccountPage In m_pages
                If p.SettingsForm Is Nothing Then Continue For
                ' OrElse means SaveCustomControls runs only after Save has returned True.
                If Not p.SettingsForm.Save() OrElse Not p.SettingsForm.SaveCustomControls() Then
                    WriteLog("Options: an account's settings did not save, staying open..")
                    Me.tabOptions.SelectedTab = Me.tabAccounts
                    ' Rebuilding the list selects the refusing account, so its page is what the
                    ' user sees.
                    Me.fillAccountList(p.Account.AccountID)
                    Return
                End If
                RunSettings.SaveAccount(p.Account)
            Next

            ' Removals run only after every shown page has saved.
            For Each p As AccountPage In m_removed
                RunSettings.RemoveAccount(p.Account.AccountID)
            Next
            m_removed.Clear()

            ' The default must be a stored account: a new one whose page never opened is not.
            Dim stored As New ArrayList
            For Each p As AccountPage In m_pages
                ' A page counts as stored if it is not new or its page was opened. For example,
                ' existing A, new B that was opened and new C whose openPage failed give {A, B}.
                If Not p.IsNew OrElse p.SettingsForm IsNot Nothing Then stored.Add(p.Account.AccountID)
            Next
            If Not stored.Contains(m_defaultAccount) Then
                m_defaultAccount = Guid.Empty
                If stored.Count > 0 Then m_defaultAccount = CType(stored(0), Guid)
            End If
            ' The default is written only when there is one and it differs from what is stored.
            If Not m_defaultAccount.Equals(Guid.Empty) AndAlso Not m_defaultAccount.Equals(RunSettings.DefaultAccount) Then
                RunSettings.SetDefaultAccount(m_defaultAccount)
            End If

            Me.saveGeneral()
        Catch ex As ManagedException
            WriteLog(LogLevels.Error, ex.ToString)
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()
        WriteLog("Exiting Options.btnOK_Click..")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        WriteLog("Options: cancelled, nothing stored..")
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Options_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The default instance may be shown again: the next Load starts from what is stored.
        m_open.Close()
        ' The hosts are disposed and the handlers detached, so the next Load rebuilds from storage
        ' and edits left after Cancel are dropped.
        Me.clearPages()
        Me.lstAccounts.Items.Clear()
        Me.imlAccounts.Images.Clear()
    End Sub
#End Region

End Class
