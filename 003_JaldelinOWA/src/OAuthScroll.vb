' Window that stays open while AuthenticatorManager runs sign-in. Run inserts its own handler,
' which closes the window on the UI thread and then forwards the results.
Imports System.Windows.Forms
Imports System.Web
Imports System.DirectoryServices
Imports Newtonsoft.Json

Public Class OAuthScroll
    Private m_manager As AuthenticatorManager
    Private m_callback As AuthenticatorManager.AuthoriseCallbackDelegate

    Public Sub Run(ByVal p As AuthenticatorManager.AuthoriseParams)
        m_callback = p.Callback
        p.Callback = AddressOf handleAuthoriseCallback

        m_manager = New AuthenticatorManager
        m_manager.Process(p)
    End Sub

    Private Sub OAuthScroll_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing the window by hand reports USER_WINDOW_CLOSE, so the manager stops its server.
        m_manager.HandleCompleteTransaction("USER_WINDOW_CLOSE")
    End Sub

    Private Sub handleAuthoriseCallback(ByVal results As System.Collections.Specialized.NameValueCollection)
        If Me.InvokeRequired Then
            Me.Invoke(Sub() handleAuthoriseCallback(results))
            Exit Sub
        End If

        ' The Closing this raises is ignored, because the manager has already set its finished
        ' flag.
        Me.Close()
        m_callback(results)
    End Sub


End Class
