''' <summary>
''' Exception for invalid credentials, with a fixed message and an optional wrapped cause.
''' </summary>
Public Class ExchangeAuthenticationException
    Inherits Exception

#Region "Constructors"
    Const msg As String = "The credentials provided are invalid."
    Public Sub New()
        MyBase.New(msg)
    End Sub

    Public Sub New(ByVal ex As Exception)
        MyBase.New(msg, ex)
    End Sub
#End Region

End Class
