' Loads one account's values into the form's controls on Initialise and writes them back on Save.
' Authorisation goes through a modal AccountSetup dialog, whose returned StringDictionary is kept
' in m_settings and passed to the account's ProcessSettings when saving. CheckOKButton recomputes
' whether saving is allowed after loading and after each authorisation, tints the authorise button
' and raises OnAllowSaveChange. Initialise reads m_account directly, so Account must be set before
' it is called.
Imports System.Collections.Specialized

Public Class AccountSettings
    Implements ISettingsForm

    Private m_account As Account = Nothing
    Private m_customTabs As New ArrayList
    ''' <summary>
    ''' Stays Nothing until an AccountSetup dialog returns settings, and Save passes it to
    ''' ProcessSettings even then.
    ''' </summary>
    Private m_settings As StringDictionary = Nothing

    Public Event OnAllowSaveChange(ByVal allow As Boolean) Implements ISettingsForm.OnAllowSaveChange

    Public ReadOnly Property CustomControls() As ArrayList Implements ISettingsForm.CustomControls
        Get
            Return m_customTabs
        End Get
    End Property

    ''' <summary>
    ''' The combo box shows Display through ToString. saveLaunchUI reads the selected index, not
    ''' Token, so the order in which configureLaunchUI adds the items must match its cases.
    ''' </summary>
    Private Class ComboItem
        Public Display As String
        Public Token As String
        Public Sub New(ByVal disp As String, ByVal tok As String)
            Display = disp
            Token = tok
        End Sub
        Public Overrides Function ToString() As String
            Return Display
        End Function
    End Class

    Public Property Account() As IAccount Implements ISettingsForm.Account
        Get
            Return m_account
        End Get
        Set(ByVal value As IAccount)
            m_account = value
        End Set
    End Property

    Public Sub Initialise() Implements ISettingsForm.Initialise
        chkSuppress.Checked = m_account.SuppressWindowsContent

        configureLaunchUI()

        RunSettings.CheckUIVisibility(grpAccount, "UI.OWA.grpAccount")
        RunSettings.CheckUIVisibility(pnlLaunch, "UI.OWA.pnlLaunch")
        RunSettings.CheckUIVisibility(pnlSuppress, "UI.OWA.pnlSuppress")
        RunSettings.CheckUIVisibility(pnlSendMode, "UI.OWA.pnlSendMode")

        'set up the configure button colour
        CheckOKButton()

        'get content for email address label
        If String.IsNullOrEmpty(m_account.EmailAddress) Then
            ' When no email address is stored, the setup dialog opens at once without the existing
            ' account, so the account gets authorised before the form is used.
            doAuthorise(False)
        Else
            lblEmail.Text = m_account.EmailAddress
        End If

        ctrlSendProcessingMode.ProcessingMode = m_account.ProcessingMode
        ctrlSendProcessingMode.SendCriteria = m_account.SendCriteria
    End Sub

    Public Function Save() As Boolean Implements ISettingsForm.Save
        ' Nothing is written unless every child control validates, and the account is left
        ' unchanged when Save returns False.
        If ValidateChildren() Then
            'set and save settings
            m_account.ProcessSettings(m_settings)
            m_account.SuppressWindowsContent = chkSuppress.Checked
            m_account.ProcessingMode = ctrlSendProcessingMode.ProcessingMode
            m_account.SendCriteria = ctrlSendProcessingMode.SendCriteria
            saveLaunchUI()
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub AddCustomControl(ByVal tabKey As String, ByVal tabName As String, ByVal content As ICustomControl) Implements ISettingsForm.AddCustomControl
        RunSettings.AddCustomControlToSettings(Me, Account, tabKey, tabName, content)
    End Sub

    Public Function SaveCustomControls() As Boolean Implements ISettingsForm.SaveCustomControls
        Return RunSettings.SaveCustomControlsOnSettings(Me)
    End Function

    Private Function CheckOKButton() As Boolean
        Dim allowSave As Boolean = True
        ' Saving is blocked while there is no username and no authorisation has run. Once settings
        ' exist they must contain ExchangeVersion. For example, a username with m_settings Nothing
        ' allows saving, but settings without ExchangeVersion block it and turn the button khaki.
        If String.IsNullOrEmpty(m_account.Username) And m_settings Is Nothing Then allowSave = False
        If allowSave AndAlso m_settings IsNot Nothing AndAlso Not m_settings.ContainsKey("ExchangeVersion") Then allowSave = False

        If allowSave Then
            btnAuthorise.BackColor = Color.Transparent
        Else
            btnAuthorise.BackColor = Color.Khaki
        End If

        RaiseEvent OnAllowSaveChange(allowSave)
        Return allowSave
    End Function

    Private Sub btnAuthorise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuthorise.Click
        doAuthorise(True)
    End Sub

    Private Sub doAuthorise(ByVal includeAccount As Boolean)
        Dim setup As New AccountSetup
        If includeAccount Then setup.Account = m_account

        setup.ShowDialog()

        'get settings to set dirty flag later
        If setup.Settings IsNot Nothing Then
            m_settings = setup.Settings
            ' StringDictionary returns Nothing for a missing key, so settings without "email"
            ' clear the label.
            lblEmail.Text = m_settings("email")
            CheckOKButton()
        End If
        setup.Dispose()
    End Sub

    Private Sub configureLaunchUI()
        Dim ci As ComboItem = Nothing
        cboLaunchOptions.Items.Clear()

        ci = New ComboItem(My.Resources.LaunchBrowser, "Browser")
        cboLaunchOptions.Items.Add(ci)
        ci = New ComboItem(My.Resources.LaunchMessage, "Message")
        cboLaunchOptions.Items.Add(ci)
        ci = New ComboItem(My.Resources.LaunchClose, "Close")
        cboLaunchOptions.Items.Add(ci)

        ' A true LaunchMail picks the browser option whatever ShowDraftCreatedMessage holds. Both
        ' flags false fall through to close.
        If m_account.LaunchMail Then
            cboLaunchOptions.SelectedIndex = 0
        ElseIf Not m_account.LaunchMail And m_account.ShowDraftCreatedMessage Then
            cboLaunchOptions.SelectedIndex = 1
        Else ' close
            cboLaunchOptions.SelectedIndex = 2
        End If
    End Sub

    Private Sub saveLaunchUI()
        ' A selected index of -1 matches no case, so both launch flags keep their previous values.
        Select Case cboLaunchOptions.SelectedIndex
            Case 0 'show in browser
                m_account.LaunchMail = True
                m_account.ShowDraftCreatedMessage = False
            Case 1 'show a confirmation message
                m_account.LaunchMail = False
                m_account.ShowDraftCreatedMessage = True
            Case 2 'Just close
                m_account.LaunchMail = False
                m_account.ShowDraftCreatedMessage = False
        End Select

    End Sub

End Class
