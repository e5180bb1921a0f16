' Lets the user pick one account from a list and set upload options before the form closes. The
' caller fills AccountList before the form loads. Load applies the theme, builds the list through
' configureAccounts, and restores the zip, file-host and resize choices from shared values such as
' CurrentZip and CurrentResize. Choosing an account stores it in Account and closes the form, so
' the caller reads Account afterwards. Option toggles write straight back to the shared values,
' and several mouse handlers keep the resize button's pinned look in step with the selected resize
' radio.
Imports Jaldelin
Imports Jaldelin.RunSettings

Public Class Accounts
    Private m_Account As IAccount
    Private m_Accounts As ArrayList
    Dim m_optionsClosed As DateTime = Now
    Dim m_optionsOpened As DateTime = Now.AddSeconds(-10)

    ''' <summary>
    ''' Stays Nothing unless chooseAccount picked an account, for example when the form is closed
    ''' another way.
    ''' </summary>
    Public ReadOnly Property Account As IAccount
        Get
            Return Me.m_Account
        End Get
    End Property

    ''' <summary>
    ''' Must be set before Load, because configureAccounts loops over it with For Each.
    ''' </summary>
    Public Property AccountList As ArrayList
        Get
            Return Me.m_Accounts
        End Get
        Set(ByVal Value As ArrayList)
            Me.m_Accounts = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the list and its image list together, so each item's ImageKey finds an icon added
    ''' in the same pass.
    ''' </summary>
    Private Sub configureAccounts()
        lstAccounts.Items.Clear()
        icons.Images.Clear()
        Dim mAcc As IAccount
        For Each mAcc In m_Accounts

            ' When Client.dl() returns zero or less, only the account whose ID equals
            ' RunSettings.DefaultAccount is listed; otherwise every account is listed.
            If mAcc.AccountID.Equals(RunSettings.DefaultAccount) Or Client.dl() > 0 Then
                Dim accountIcon As Image = mAcc.Icon
                Dim mItem As New ListViewItem(mAcc.AccountName)
                If accountIcon Is Nothing Then
                    ' Accounts without their own icon share the bundled resource image.
                    accountIcon = My.Resources.dropioicon
                End If
                icons.Images.Add(mAcc.AccountID.ToString, accountIcon)
                ' The item Name holds the account ID as text, and chooseAccount parses it back
                ' into a Guid.
                mItem.Name = mAcc.AccountID.ToString
                mItem.ImageKey = mAcc.AccountID.ToString
                lstAccounts.Items.Add(mItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Original radio has no CheckedChanged handler, so its choice is written here when the
    ''' form closes.
    ''' </summary>
    Private Sub Accounts_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If cmrbOriginal.Checked Then CurrentResize = "Original"
    End Sub

    Private Sub AccountsList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
        ' The palette is set before the list is built, so the form shows the theme from its first
        ' paint.
        KryptonManager.GlobalPalette = GetTheme()

        configureAccounts()

        If Client.dl() > 0 Then
            btnZip.Checked = CurrentZip

            ' Restores the saved resize choice by matching each radio's Tag to CurrentResize, for
            ' example Tag "Medium" checks the 1024x768 radio.
            For Each cmr As ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton In kcmResize.Items
                If CStr(cmr.Tag) = CurrentResize Then
                    cmr.Checked = True
                    If Not CStr(cmr.Tag) = "Original" Then
                        ' Any size other than Original shows the button in its checked look.
                        setDefaultResizeState(True)
                    End If
                End If
            Next

        Else
            ' When Client.dl() is not above zero, zip and resize stay disabled and their tooltips
            ' use the SubscribersOnly text.
            btnZip.Enabled = False
            tTip.SetToolTip(btnZip, My.Resources.SubscribersOnly)
            tTip.SetToolTip(btnResize, My.Resources.SubscribersOnly)
            btnResize.Enabled = False
        End If

        btnDropIO.Checked = CurrentFileHost

        CheckUIVisibility(btnZip, "UI.AccountChoice.btnZip")
        CheckUIVisibility(btnDropIO, "UI.AccountChoice.btnDropIO")
        CheckUIVisibility(btnResize, "UI.AccountChoice.btnResize")
    End Sub

    Public Sub HideButtons()
        btnZip.Visible = False
        btnDropIO.Visible = False
        btnResize.Visible = False
    End Sub

    Private Sub lstAccounts_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAccounts.MouseDoubleClick
        chooseAccount()
    End Sub

    ''' <summary>
    ''' Uses the selected item first. With nothing selected and exactly one account listed, that
    ''' account is taken, so a single-account list needs no click. With zero items, or several items
    ''' and none selected, it only shows a warning and the form stays open.
    ''' </summary>
    Private Sub chooseAccount()
        If lstAccounts.SelectedItems.Count > 0 Then
            Dim mList As ListViewItem = lstAccounts.SelectedItems.Item(0)
            m_Account = RunSettings.GetAccount(New Guid(mList.Name))
            Me.Close()
        ElseIf lstAccounts.Items.Count = 1 Then
            m_Account = RunSettings.GetAccount(New Guid(lstAccounts.Items.Item(0).Name))
            Me.Close()
        Else
            MessageBox.Show(Me, My.Resources.ChooseAccount, My.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub btnChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChoose.Click
        chooseAccount()
    End Sub

    Private Sub btnZip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZip.CheckedChanged
        CurrentZip = btnZip.Checked
    End Sub

    Private Sub btnDropIO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDropIO.CheckedChanged
        CurrentFileHost = btnDropIO.Checked
    End Sub

    ''' <summary>
    ''' Although named for clicks, this runs on MouseDown and pins the pressed look, checked or not,
    ''' to match the resize radio.
    ''' </summary>
    Private Sub btnResize_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnResize.MouseDown
        If btnResize.Enabled Then
            If isResizeChecked() Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedPressed)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Pressed)
            End If
            btnResize.Refresh()
        End If
    End Sub

    Private Sub btnResize_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResize.MouseEnter
        If btnResize.Enabled Then
            If isResizeChecked() Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedTracking)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Tracking)
            End If
            btnResize.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Every size radio except Original counts as checked.
    ''' </summary>
    Private Function isResizeChecked() As Boolean
        Return Not cmrbOriginal.Checked
    End Function

    Private Sub btnResize_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResize.MouseLeave
        setDefaultResizeState(isResizeChecked)
    End Sub

    ''' <summary>
    ''' Because the look is pinned with SetFixedState, it is reset here to the resting look.
    ''' DoEvents handles pending messages so the repaint shows at once.
    ''' </summary>
    Private Sub setDefaultResizeState(ByVal checked As Boolean)
        If btnResize.Enabled Then
            If checked Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedNormal)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Normal)
            End If
            btnResize.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Moving the mouse over the form, the panel or the list restores the resting look that the
    ''' button's enter and press handlers replaced.
    ''' </summary>
    Private Sub Accounts_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        setDefaultResizeState(isResizeChecked)
    End Sub

    Private Sub KryptonPanel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles KryptonPanel.MouseMove
        setDefaultResizeState(isResizeChecked)
    End Sub

    Private Sub lstAccounts_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAccounts.MouseMove
        setDefaultResizeState(isResizeChecked)
    End Sub

    ''' <summary>
    ''' Each radio writes its size name only when it becomes checked, so the radio being unchecked
    ''' at the same time does not overwrite the value.
    ''' </summary>
    Private Sub cmrb1280x1024_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmrb1280x1024.CheckedChanged
        If cmrb1280x1024.Checked Then CurrentResize = "Large"
    End Sub

    Private Sub cmrb1024x768_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmrb1024x768.CheckedChanged
        If cmrb1024x768.Checked Then CurrentResize = "Medium"
    End Sub

    Private Sub cmrb800x600_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmrb800x600.CheckedChanged
        If cmrb800x600.Checked Then CurrentResize = "Small"
    End Sub

    Private Sub cmrb640x480_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmrb640x480.CheckedChanged
        If cmrb640x480.Checked Then CurrentResize = "Smaller"
    End Sub

End Class
