Imports System.Net
Imports System.Collections.Specialized
Imports Newtonsoft.Json.Linq

''' <summary>
''' The authorization-code flow of OAuth 2.0 with refresh tokens: builds the sign-in address and
''' trades a code or a refresh token for tokens at the service's token endpoint.
''' </summary>
Public Class OAuthClient

#Region "Internal Variables"
    Private m_clientId As String
    Private m_clientSecret As String
    Private m_service As OAuthService
    Private m_scopes As New List(Of String)
    Private m_accessToken As String = ""
    Private m_refreshToken As String = ""
    Private m_expiresIn As Integer = 0
#End Region

#Region "Constructors"
    ''' <summary>
    ''' clientSecret may be Nothing: a desktop client has no secret.
    ''' </summary>
    Public Sub New(ByVal clientId As String, ByVal clientSecret As String, ByVal service As OAuthService)
        m_clientId = clientId
        m_clientSecret = clientSecret
        m_service = service
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Scopes As List(Of String)
        Get
            Return m_scopes
        End Get
    End Property

    Public ReadOnly Property AccessToken As String
        Get
            Return m_accessToken
        End Get
    End Property

    Public ReadOnly Property RefreshToken As String
        Get
            Return m_refreshToken
        End Get
    End Property

    ''' <summary>
    ''' Seconds the access token stays valid, as the token endpoint said.
    ''' </summary>
    Public ReadOnly Property ExpiresIn As Integer
        Get
            Return m_expiresIn
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' The address the browser opens to sign in. It is not resolved here: LaunchProcess resolves it.
    ''' </summary>
    Public Function GetAuthorizationUrl() As String
        RunSettings.WriteLog("Entering OAuthClient.GetAuthorizationUrl..")

        Dim url As New StringBuilder(m_service.AuthorizationEndPoint.AbsoluteUri)
        url.Append("?client_id=").Append(Uri.EscapeDataString(m_clientId))
        url.Append("&response_type=code")
        url.Append("&redirect_uri=").Append(Uri.EscapeDataString(m_service.CallbackUri.AbsoluteUri))
        url.Append("&response_mode=query")
        url.Append("&scope=").Append(Uri.EscapeDataString(String.Join(" ", m_scopes)))
        url.Append("&state=").Append(Guid.NewGuid().ToString("N"))
        Return url.ToString()
    End Function

    ''' <summary>
    ''' Trades the code from the redirect for tokens. A refused code throws a WebException.
    ''' </summary>
    Public Sub ProcessAuthorizationCode(ByVal code As String)
        RunSettings.WriteLog("Entering OAuthClient.ProcessAuthorizationCode..")

        Dim form As New NameValueCollection
        form.Add("grant_type", "authorization_code")
        form.Add("code", code)
        form.Add("redirect_uri", m_service.CallbackUri.AbsoluteUri)
        requestTokens(form)
    End Sub

    ''' <summary>
    ''' Gets a new access token (and usually a new refresh token) for a refresh token. A refused
    ''' refresh token throws a WebException.
    ''' </summary>
    Public Sub ProcessRefreshToken(ByVal refreshToken As String)
        RunSettings.WriteLog("Entering OAuthClient.ProcessRefreshToken..")

        Dim form As New NameValueCollection
        form.Add("grant_type", "refresh_token")
        form.Add("refresh_token", refreshToken)
        requestTokens(form)

        ' The service may keep the old refresh token valid and send none back.
        If String.IsNullOrEmpty(m_refreshToken) Then m_refreshToken = refreshToken
    End Sub

    Private Sub requestTokens(ByVal form As NameValueCollection)
        form.Add("client_id", m_clientId)
        If Not String.IsNullOrEmpty(m_clientSecret) Then form.Add("client_secret", m_clientSecret)
        form.Add("scope", String.Join(" ", m_scopes))

        Dim reply As String
        Using wc As New WebClient
            ' UploadValues posts the form as application/x-www-form-urlencoded.
            Dim data As Byte() = wc.UploadValues(RunSettings.ResolveAddress(m_service.TokenEndPoint.AbsoluteUri), "POST", form)
            reply = Encoding.UTF8.GetString(data)
        End Using

        Dim result As JObject = JObject.Parse(reply)
        m_accessToken = CStr(result("access_token"))
        m_refreshToken = CStr(result("refresh_token"))
        If result("expires_in") IsNot Nothing Then m_expiresIn = CInt(result("expires_in"))
    End Sub
#End Region

End Class
