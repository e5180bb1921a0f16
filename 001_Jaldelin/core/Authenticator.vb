''' <summary>
''' Named by IAuthenticatorManager.SetAuthenticator; holds nothing.
''' </summary>
Public Class Authenticator
End Class
