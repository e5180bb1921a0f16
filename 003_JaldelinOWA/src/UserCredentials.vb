''' <summary>
''' The sign-in details of an OWA account. Password holds the decrypted refresh token, not a user
''' password.
''' </summary>
Public Class UserCredentials
    Implements IUserCredentials

#Region "Properties"
    Public Property Username As String Implements IUserCredentials.Username
    Public Property Password As String Implements IUserCredentials.Password
#End Region

End Class
