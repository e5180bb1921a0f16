''' <summary>
''' Hosts an embedded renewal page. Navigation that stays on Renew.aspx proceeds, and other http,
''' https or mailto links open outside the browser control. The renew button opens the Activate
''' dialog for the parent Options form.
''' </summary>
Public Class Renew

    Private Sub Renew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub wbContent_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbContent.Navigating
        Dim sUrl As String = e.Url.ToString

        If Not sUrl.Contains("Renew.aspx") Then
            e.Cancel = True

            ' Links ending in buy-now/ get the client's RenewalID appended as a query string, so
            ' the external page receives it.
            If sUrl.EndsWith("buy-now/") Then
                sUrl &= "?RenewalID=" & RunSettings.Client.RenewalID
            End If

            ' Navigation was already cancelled above, so a link with any other scheme goes
            ' nowhere.
            If e.Url.Scheme = Uri.UriSchemeHttp OrElse e.Url.Scheme = Uri.UriSchemeHttps OrElse e.Url.Scheme = Uri.UriSchemeMailto Then
                LaunchProcess(sUrl)
            End If
        End If
    End Sub

    Private Sub btnRenew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenew.Click
        Activate.OptionsForm = CType(Me.ParentForm, Options)
        Activate.ShowDialog()
    End Sub
End Class
