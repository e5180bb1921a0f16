Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A local web server that receives the sign-in redirect. It answers the first request only: with
''' a code it sends the browser to the success page, otherwise to the failure page, then stops and
''' calls OnFinished on its own thread.
''' </summary>
Public Class WebServer

#Region "Internal Variables"
    Private m_successUrl As String
    Private m_failureUrl As String
    Private m_listener As HttpListener = Nothing
    Private m_code As String = ""
    Private m_stopped As Boolean = False
#End Region

    Public Delegate Sub FinishedDelegate(ByVal success As Boolean)

    ''' <summary>
    ''' Called once the redirect has been answered; not called after StopServer.
    ''' </summary>
    Public OnFinished As FinishedDelegate

#Region "Constructors"
    Public Sub New(ByVal successUrl As String, ByVal failureUrl As String)
        m_successUrl = successUrl
        m_failureUrl = failureUrl
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The authorization code from the redirect; empty until one arrives.
    ''' </summary>
    Public ReadOnly Property Code As String
        Get
            Return m_code
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Starts listening on a free local port and returns the address it listens on.
    ''' </summary>
    Public Function Run() As String
        RunSettings.WriteLog("Entering WebServer.Run..")

        ' Port 0 lets the system pick a free port; it is released straight away for the listener.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim address As String = "http://127.0.0.1:" & port & "/"
        m_stopped = False
        m_listener = New HttpListener
        m_listener.Prefixes.Add(address)
        m_listener.Start()
        RunSettings.WriteLog("Listening on " & address)

        Dim t As New Thread(AddressOf listen)
        t.IsBackground = True
        t.Start()

        Return address
    End Function

    Public Sub StopServer()
        RunSettings.WriteLog("Entering WebServer.StopServer..")
        m_stopped = True
        Try
            If m_listener IsNot Nothing AndAlso m_listener.IsListening Then m_listener.Stop()
            If m_listener IsNot Nothing Then m_listener.Close()
        Catch ex As Exception
            RunSettings.WriteLog(ex.ToString())
        End Try
    End Sub

    Private Sub listen()
        Dim success As Boolean = False
        Try
            Dim context As HttpListenerContext = m_listener.GetContext()
            Dim query = context.Request.QueryString

            If Not String.IsNullOrEmpty(query("code")) Then
                m_code = query("code")
                success = True
            Else
                RunSettings.WriteLog("Sign-in returned no code: " & query("error") & " " & query("error_description"))
            End If

            context.Response.Redirect(RunSettings.ResolveAddress(If(success, m_successUrl, m_failureUrl)))
            context.Response.Close()
        Catch ex As Exception
            ' StopServer ends GetContext with an exception; that is a cancel, not a result.
            If m_stopped Then Exit Sub
            RunSettings.WriteLog(ex.ToString())
        End Try

        StopServer()
        If OnFinished IsNot Nothing Then OnFinished(success)
    End Sub
#End Region

End Class
