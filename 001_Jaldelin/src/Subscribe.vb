''' <summary>
''' Hosts an embedded subscription page. Navigation within Subscribe.aspx proceeds, and any other
''' link is cancelled in the browser control. The enter-code button hands the parent Options form to
''' the Activate dialog and shows that dialog modally.
''' </summary>
Public Class Subscribe

    Private Sub Subscribe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub wbContent_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbContent.Navigating
        If Not e.Url.ToString.Contains("Subscribe.aspx") Then
            e.Cancel = True
            ' Only http, https and mailto links go to LaunchProcess; any other scheme is simply
            ' blocked.
            If e.Url.Scheme = Uri.UriSchemeHttp OrElse e.Url.Scheme = Uri.UriSchemeHttps OrElse e.Url.Scheme = Uri.UriSchemeMailto Then
                LaunchProcess(e.Url.ToString)
            End If
        End If
    End Sub

    Private Sub btnEnterCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterCode.Click
        ' The cast fails unless this control sits on an Options form.
        Activate.OptionsForm = CType(Me.ParentForm, Options)
        Activate.ShowDialog()
    End Sub
End Class
