' Runs the OAuth authorization-code sign-in and reports the outcome through the caller's callback.
' Process starts a local WebServer whose address becomes the redirect URI, builds an OAuthClient
' with mail scopes and launches the authorization URL. When the server finishes, HandleFinished
' passes "AUTHORIZE_TOKEN" to HandleCompleteTransaction, which exchanges the code for an encrypted
' refresh token; "USER_WINDOW_CLOSE" stops the server instead. m_finished stops a window close
' that follows a completed sign-in from reporting a second result.
Imports Jaldelin
Imports System.Net
Imports System.Web
Imports System.Runtime.Serialization.Json

Public Class AuthenticatorManager
    Implements IAuthenticatorManager

#Region "Interface Functions"
    Private m_client As OAuthClient = Nothing

    Private m_results As System.Collections.Specialized.NameValueCollection
    Private m_authoriseParams As AuthoriseParams
    ''' <summary>
    ''' Set before each callback, so a window close triggered by that callback finds the transaction
    ''' already finished.
    ''' </summary>
    Private m_finished As Boolean = False

    Private m_ws As WebServer

    Public Delegate Sub AuthoriseCallbackDelegate(ByVal results As System.Collections.Specialized.NameValueCollection)

    Public Sub HandleCompleteTransaction(ByVal waitKey As String) Implements IAuthenticatorManager.HandleCompleteTransaction
        Try
            RunSettings.WriteLog("Entered Jaldelin.OWA.AuthenticationManager.HandleCompleteTransaction")
            RunSettings.WriteLog("Wait Key: " & waitKey)
            Select Case waitKey
                Case "AUTHORIZE_TOKEN"
                    ' An empty code means no authorization code came back, and the caller receives
                    ' Nothing.
                    If String.IsNullOrEmpty(m_ws.Code) Then
                        m_finished = True
                        m_authoriseParams.Callback(Nothing)
                        Exit Sub
                    End If

                    m_client.ProcessAuthorizationCode(m_ws.Code)
                    ' Only the refresh token is kept, and RunSettings.Encrypt encrypts it before
                    ' it leaves this class.
                    m_results.Add("Token", RunSettings.Encrypt(m_client.RefreshToken))
                    m_results.Add("Secret", "")
                    m_results.Add("Password", "")
                    m_results.Add("Cookies", "")

                    m_finished = True
                    m_authoriseParams.Callback(m_results)
                Case "USER_WINDOW_CLOSE"
                    ' Skipped once finished, which is the case when OAuthScroll closes itself
                    ' after delivering a result.
                    If Not m_finished Then
                        Try
                            m_finished = True
                            m_ws.StopServer()
                            m_authoriseParams.Callback(Nothing)
                        Catch ex As NullReferenceException
                            RunSettings.WriteLog("Caught NullReferenceException during USER_WINDOW_CLOSE")
                        End Try
                    End If
            End Select
        Catch ex As Exception
            ' Any failure, including a failed code exchange, still reports Nothing, so the caller
            ' is not left waiting; the inner Try ignores an error thrown by the callback itself.
            RunSettings.WriteLog(ex.ToString())

            Try
                m_finished = True
                m_authoriseParams.Callback(Nothing)
            Catch

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' This class controls the process of authenticating an email account and getting a token. It
    ''' may begin a new thread/window for user interaction.
    ''' </summary>
    ''' <param name="params">Parameters to pass to the authentication process.</param>
    Public Sub Process(ByVal params As IAuthenticationManagerParams) Implements IAuthenticatorManager.Process
        RunSettings.WriteLog("Entered Jaldelin.OWA.AuthenticationManager.Process")

        m_finished = False

        m_results = New System.Collections.Specialized.NameValueCollection
        m_authoriseParams = CType(params, AuthoriseParams)

        RunSettings.WriteLog("Using OAUTH..")

        m_ws = New WebServer("http://download.vendor.example/success.html", "http://download.vendor.example/failure.html")
        m_ws.OnFinished = AddressOf HandleFinished
        ' Run returns the local address that is passed to OWAService below as the redirect URI.
        Dim callbackUrl = m_ws.Run()

        m_client = New OAuthClient(My.Resources.ClientId, Nothing, New OWAService(New Uri(callbackUrl)))
        m_client.Scopes.Add("https://graph.microsoft.com/Mail.ReadWrite")
        m_client.Scopes.Add("https://graph.microsoft.com/Mail.Send")
        m_client.Scopes.Add("offline_access")
        RunSettings.LaunchProcess(m_client.GetAuthorizationUrl())
    End Sub


    ''' <summary>
    ''' The success flag is not read; the outcome depends on whether m_ws.Code is empty.
    ''' </summary>
    Private Sub HandleFinished(ByVal success As Boolean)
        RunSettings.WriteLog("Entered Jaldelin.OWA.AuthenticationManager.HandleFinished")
        HandleCompleteTransaction("AUTHORIZE_TOKEN")
    End Sub


    Public Sub SetAuthenticator(ByRef auth As Authenticator) Implements IAuthenticatorManager.SetAuthenticator

    End Sub

    Public Class AuthoriseParams
        Implements IAuthenticationManagerParams

        Public Username As String
        Public Domain As String
        Public Email As String
        ''' <summary>
        ''' Receives the result collection, or Nothing on cancel or failure; OAuthScroll.Run
        ''' replaces it with its own handler.
        ''' </summary>
        Public Callback As AuthoriseCallbackDelegate
    End Class
#End Region

End Class
