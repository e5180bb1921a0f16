''' <summary>
''' OAuth endpoints for the Microsoft identity platform v2.0 "organizations" tenant, which accepts
''' work or school accounts. The callback constructor sets the redirect URI, and the other leaves it
''' Nothing.
''' </summary>
Public Class OWAService
    Inherits OAuthService

#Region "Constructors"

    Public Sub New()
        AuthorizationEndPoint = New Uri("https://login.microsoftonline.com/organizations/oauth2/v2.0/authorize")
        TokenEndPoint = New Uri("https://login.microsoftonline.com/organizations/oauth2/v2.0/token")
        CallbackUri = Nothing
    End Sub

    Public Sub New(ByVal callback As Uri)
        AuthorizationEndPoint = New Uri("https://login.microsoftonline.com/organizations/oauth2/v2.0/authorize")
        TokenEndPoint = New Uri("https://login.microsoftonline.com/organizations/oauth2/v2.0/token")
        CallbackUri = callback
    End Sub

#End Region

End Class
