''' <summary>
''' Panel shown during OAuth sign-in; when it loads it takes AccountSetup's error provider.
''' </summary>
Public Class UCOAuth2
    Dim m_errProv As ErrorProvider

    Private Sub UCOAuth2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_errProv = CType(Me.ParentForm, AccountSetup).ErrorProvider
    End Sub

End Class
