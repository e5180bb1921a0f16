' Collects an email address, runs an OAuth sign-in, and fills Settings for the account setup to
' read once the form has closed. Load puts the email control in the flow panel. Next validates the
' address, starts Settings with it and a fixed web-mail URL, and swaps in the OAuth panel while an
' OAuthScroll window drives AuthenticatorManager. The outcome returns through
' handleAuthoriseCallback, which adds credentials on success and closes the form in every case.
' Cancel leaves Settings as Nothing.
Imports System.Web
Imports Jaldelin

Public Class AccountSetup
    Dim m_ucemail As New UCEmailAddress
    Dim m_oauth As New UCOAuth2

    ''' <summary>
    ''' Nothing until Next passes validation, and set back to Nothing by Cancel, so it only holds
    ''' values after a completed Next.
    ''' </summary>
    Private m_settings As System.Collections.Specialized.StringDictionary = Nothing
    Private Delegate Sub DiscoveryDelegate()

#Region "Properties"
    Private m_phase As Phase = Phase.EmailAddress
    Public Property Account As Account = Nothing
    Public ReadOnly Property Settings As System.Collections.Specialized.StringDictionary
        Get
            Return m_settings
        End Get
    End Property
#End Region
#Region "Methods"
    Public ReadOnly Property ErrorProvider As ErrorProvider
        Get
            Return ErrProv
        End Get
    End Property
#End Region

    Public Delegate Sub changeToOAuthScreenCallback()
    Public Delegate Sub stopProgressCallback()

    Private Enum Phase
        EmailAddress = 0
        WebAddress = 1
        Credentials = 2
        OAuth2 = 3
    End Enum

#Region "Event Handlers"


    Private Sub AccountSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        flp.Controls.Add(m_ucemail)
        If Account IsNot Nothing Then
            m_ucemail.txtEmailAddress.Text = Account.EmailAddress
        End If
        Me.BringToFront()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ErrProv.Clear()
        m_settings = Nothing

        Me.Close()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' ValidateData runs the control's Validating handler; on failure the error provider shows
        ' the reason and nothing else changes.
        If m_ucemail.ValidateData Then
            m_settings = New System.Collections.Specialized.StringDictionary
            m_settings.Add("email", m_ucemail.txtEmailAddress.Text)
            m_settings.Add("OWAurl", "https://outlook.office.com/mail/")
            startProgress()

            changeToOAuthScreen()
        End If
    End Sub

    Private Sub changeToOAuthScreen()
        ' When called from another thread, it marshals onto the thread that owns the controls and
        ' reruns itself there.
        If m_ucemail.InvokeRequired Then
            Dim d As New changeToOAuthScreenCallback(AddressOf changeToOAuthScreen)
            Me.Invoke(d)
        Else
            flp.Controls.Remove(m_ucemail)
            flp.Controls.Add(m_oauth)
            btnNext.Enabled = False

            Dim params As New AuthenticatorManager.AuthoriseParams
            params.Email = Account.Current.EmailAddress
            params.Callback = AddressOf handleAuthoriseCallback

            Dim scroll As New OAuthScroll
            scroll.Show(Me)
            ' Run returns once the authorization URL is launched; the result arrives later through
            ' handleAuthoriseCallback.
            scroll.Run(params)
        End If
    End Sub

    Private Sub handleAuthoriseCallback(ByVal results As System.Collections.Specialized.NameValueCollection)
        Try
            RunSettings.SetForeground(Me.Handle)

            ' Nothing means sign-in was abandoned or failed, and Settings then keeps only email
            ' and OWAurl.
            If results IsNot Nothing Then
                Settings.Add("username", Settings("email"))
                Settings.Add("password", results("Token"))
                ' StringDictionary.Add throws on an existing key, so any earlier value is removed
                ' first.
                If Settings.ContainsKey("ExchangeVersion") Then Settings.Remove("ExchangeVersion")
                Settings.Add("ExchangeVersion", "V2018_01_08")
            End If
        Catch ex As ObjectDisposedException

        Finally
            Try
                ' The form closes on success and failure alike; an error while closing is ignored.
                Me.Close()
            Catch

            End Try
        End Try
    End Sub

    Private Sub startProgress()
        pBar.Visible = True
        pBar.Style = ProgressBarStyle.Marquee
        btnCancel.Enabled = False
        btnNext.Enabled = False
    End Sub

    Private Sub stopProgress()
        If InvokeRequired Then
            Dim d As New stopProgressCallback(AddressOf stopProgress)
            Me.Invoke(d)
        Else
            pBar.Visible = False
            pBar.Value = 0
            pBar.Style = ProgressBarStyle.Blocks

            btnCancel.Enabled = True
            btnNext.Enabled = True
        End If
    End Sub
#End Region

End Class
