Imports System.Net
Imports System.Collections.Specialized
Imports Newtonsoft.Json.Linq

''' <summary>
''' An Outlook on the web account. Its settings live in RunSettings' account settings under
''' AccountID; the refresh token stays encrypted there (setting "Password").
''' </summary>
Public Class Account
    Implements IAccount

    Public Const DefaultOWAurl As String = "https://outlook.office.com/mail/"
    Private Const GraphMe As String = "https://graph.microsoft.com/v1.0/me"

#Region "Internal Variables"
    Private Shared m_current As Account = Nothing

    Private m_accountID As Guid = Guid.Empty
    Private m_factory As IFactory = Nothing
    Private m_accessToken As String = ""
    Private m_tokenExpiry As DateTime = DateTime.MinValue
#End Region

#Region "Constructors"
    Public Sub New()
        ' The newest account is the one being configured (AccountSetup reads Account.Current).
        m_current = Me
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The account created most recently.
    ''' </summary>
    Public Shared ReadOnly Property Current As Account
        Get
            Return m_current
        End Get
    End Property

    Public Property AccountID As Guid Implements IAccount.AccountID
        Get
            Return m_accountID
        End Get
        Set(ByVal value As Guid)
            m_accountID = value
        End Set
    End Property

    Public Property Factory As IFactory Implements IAccount.Factory
        Get
            Return m_factory
        End Get
        Set(ByVal value As IFactory)
            m_factory = value
        End Set
    End Property

    ''' <summary>
    ''' The custom name, else the e-mail address, else the account type's name.
    ''' </summary>
    Public ReadOnly Property AccountName As String Implements IAccount.AccountName
        Get
            Dim name As String = getValue("AccountName")
            If String.IsNullOrEmpty(name) Then name = EmailAddress
            If String.IsNullOrEmpty(name) Then
                If m_factory IsNot Nothing Then
                    name = m_factory.AccountTypeName
                Else
                    name = My.Resources.OWAMail
                End If
            End If
            Return name
        End Get
    End Property

    Public ReadOnly Property Icon As System.Drawing.Image Implements IAccount.Icon
        Get
            If m_factory Is Nothing Then Return My.Resources.OWAIcon
            Return m_factory.DefaultIcon
        End Get
    End Property

    Public ReadOnly Property FilePolicy As IFilePolicy Implements IAccount.FilePolicy
        Get
            Return New FilePolicy
        End Get
    End Property

    ''' <summary>
    ''' The username and the decrypted refresh token.
    ''' </summary>
    Public ReadOnly Property Credentials As IUserCredentials Implements IAccount.Credentials
        Get
            Dim ret As IUserCredentials
            If m_factory IsNot Nothing Then
                ret = m_factory.GetUserCredentialsClass()
            Else
                ret = New UserCredentials
            End If
            ret.Username = Username
            Dim secret As String = getValue("Password")
            If Not String.IsNullOrEmpty(secret) Then secret = RunSettings.Decrypt(secret)
            ret.Password = secret
            Return ret
        End Get
    End Property

    Public Property SuppressWindowsContent As Boolean Implements IAccount.SuppressWindowsContent
        Get
            Return getBoolean("SuppressWindowsContent", False)
        End Get
        Set(ByVal value As Boolean)
            setValue("SuppressWindowsContent", value.ToString())
        End Set
    End Property

    Public Property EmailAddress As String
        Get
            Return getValue("EmailAddress")
        End Get
        Set(ByVal value As String)
            setValue("EmailAddress", value)
        End Set
    End Property

    Public ReadOnly Property Username As String
        Get
            Return getValue("Username")
        End Get
    End Property

    ''' <summary>
    ''' The web mailbox address, opened by DoReadMail.
    ''' </summary>
    Public ReadOnly Property OWAurl As String
        Get
            Dim url As String = getValue("OWAurl")
            If String.IsNullOrEmpty(url) Then url = DefaultOWAurl
            Return url
        End Get
    End Property

    ''' <summary>
    ''' Open the created message in the browser. Wins over ShowDraftCreatedMessage.
    ''' </summary>
    Public Property LaunchMail As Boolean
        Get
            Return getBoolean("LaunchMail", True)
        End Get
        Set(ByVal value As Boolean)
            setValue("LaunchMail", value.ToString())
        End Set
    End Property

    Public Property ShowDraftCreatedMessage As Boolean
        Get
            Return getBoolean("ShowDraftCreatedMessage", False)
        End Get
        Set(ByVal value As Boolean)
            setValue("ShowDraftCreatedMessage", value.ToString())
        End Set
    End Property

    Public Property ProcessingMode As RunSettings.SendProcessingMode
        Get
            Dim text As String = getValue("ProcessingMode")
            If Not String.IsNullOrEmpty(text) Then
                Try
                    Return CType([Enum].Parse(GetType(RunSettings.SendProcessingMode), text), RunSettings.SendProcessingMode)
                Catch ex As ArgumentException
                    RunSettings.WriteLog("Unknown ProcessingMode: " & text)
                End Try
            End If
            Return RunSettings.SendProcessingMode.DraftAll
        End Get
        Set(ByVal value As RunSettings.SendProcessingMode)
            setValue("ProcessingMode", value.ToString())
        End Set
    End Property

    Public Property SendCriteria As SendCriteria
        Get
            Return SendCriteria.Parse(getValue("SendCriteria"))
        End Get
        Set(ByVal value As SendCriteria)
            If value Is Nothing Then value = New SendCriteria
            setValue("SendCriteria", value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' A valid access token for Microsoft Graph, signing in again when there is none or it has
    ''' expired.
    ''' </summary>
    Friend ReadOnly Property AccessToken As String
        Get
            If String.IsNullOrEmpty(m_accessToken) OrElse DateTime.Now >= m_tokenExpiry Then
                Login(Credentials)
            End If
            Return m_accessToken
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Keeps what AccountSetup returned. Nothing (the setup was not completed) changes nothing.
    ''' </summary>
    Public Sub ProcessSettings(ByVal settings As StringDictionary)
        RunSettings.WriteLog("Entering Account.ProcessSettings..")
        If settings Is Nothing Then Exit Sub

        If settings.ContainsKey("email") Then setValue("EmailAddress", settings("email"))
        If settings.ContainsKey("username") Then setValue("Username", settings("username"))
        ' Already encrypted by AuthenticatorManager: stored as it came.
        If settings.ContainsKey("password") Then setValue("Password", settings("password"))
        If settings.ContainsKey("OWAurl") Then setValue("OWAurl", settings("OWAurl"))
        If settings.ContainsKey("ExchangeVersion") Then setValue("ExchangeVersion", settings("ExchangeVersion"))

        ' A new sign-in makes any earlier access token stale.
        m_accessToken = ""
    End Sub

    ''' <summary>
    ''' Trades the refresh token (credentials.Password) for an access token and returns the user's
    ''' profile from Microsoft Graph as JSON text.
    ''' </summary>
    Public Function Login(ByVal credentials As IUserCredentials) As String Implements IAccount.Login
        RunSettings.WriteLog("Entering Account.Login..")

        If credentials Is Nothing OrElse String.IsNullOrEmpty(credentials.Password) Then
            Throw New ManagedException(My.Resources.SignInFailed)
        End If

        Dim client As New OAuthClient(My.Resources.ClientId, Nothing, New OWAService())
        client.Scopes.Add("https://graph.microsoft.com/Mail.ReadWrite")
        client.Scopes.Add("https://graph.microsoft.com/Mail.Send")
        client.Scopes.Add("offline_access")
        Try
            client.ProcessRefreshToken(credentials.Password)
        Catch ex As WebException When ex.Response IsNot Nothing
            ' The sign-in service refused the token; no answer at all is left to the caller as it is.
            RunSettings.WriteLog(RunSettings.LogLevels.Error, ex.ToString())
            Throw New ManagedException(My.Resources.SignInFailed, ex)
        End Try

        m_accessToken = client.AccessToken
        ' A minute's margin so a token does not expire part way through a send.
        m_tokenExpiry = DateTime.Now.AddSeconds(Math.Max(client.ExpiresIn - 60, 0))
        If client.RefreshToken <> credentials.Password Then
            setValue("Password", RunSettings.Encrypt(client.RefreshToken))
        End If

        Using wc As New WebClient
            wc.Encoding = Encoding.UTF8
            wc.Headers(HttpRequestHeader.Authorization) = "Bearer " & m_accessToken
            Return wc.DownloadString(RunSettings.ResolveAddress(GraphMe))
        End Using
    End Function

    ''' <summary>
    ''' Reads the address from Login's profile; it is kept only when the account has none.
    ''' </summary>
    Public Sub ParseConfig(ByVal html As String) Implements IAccount.ParseConfig
        RunSettings.WriteLog("Entering Account.ParseConfig..")
        If String.IsNullOrEmpty(html) Then Exit Sub

        Dim profile As JObject = JObject.Parse(html)
        Dim mail As String = CStr(profile("mail"))
        If String.IsNullOrEmpty(mail) Then mail = CStr(profile("userPrincipalName"))

        If String.IsNullOrEmpty(EmailAddress) AndAlso Not String.IsNullOrEmpty(mail) Then
            EmailAddress = mail
        End If
    End Sub

    Public Sub DoReadMail() Implements IAccount.DoReadMail
        RunSettings.WriteLog("Entering Account.DoReadMail..")
        RunSettings.LaunchProcess(OWAurl)
    End Sub

    Private Function getValue(ByVal key As String) As String
        Return RunSettings.GetAccountSettingValue(m_accountID, key)
    End Function

    Private Sub setValue(ByVal key As String, ByVal value As String)
        RunSettings.SetAccountSettingValue(m_accountID, key, value)
    End Sub

    Private Function getBoolean(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim text As String = getValue(key)
        Dim ret As Boolean
        If Boolean.TryParse(text, ret) Then Return ret
        Return defaultValue
    End Function
#End Region

End Class
