''' <summary>
''' The addresses of an OAuth 2.0 service: where the user signs in, where tokens are issued, and
''' where the browser is sent back after sign-in.
''' </summary>
Public Class OAuthService

#Region "Properties"
    Public Property AuthorizationEndPoint As Uri
    Public Property TokenEndPoint As Uri
    ''' <summary>
    ''' The redirect address; Nothing when the service is only used to refresh tokens.
    ''' </summary>
    Public Property CallbackUri As Uri
#End Region

End Class
