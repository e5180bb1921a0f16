Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json.Linq

' All tests run one at a time: they share the settings file and the services.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test stands on: a settings folder of its own, the stand-in services on a free port
''' with the settings pointing at them, the stand-in browser on the PATH, and the programs in the
''' build folder run as a user runs them (mono, backslash paths allowed).
''' </summary>
Public Class Stand
    Public Shared ReadOnly Repo As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))
    Public Shared ReadOnly ProgramFolder As String = IO.Path.Combine(Repo, "bin")
    Public Shared ReadOnly ConfigDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "jaldelin-tests-" & Guid.NewGuid.ToString("N"))
    Public Shared ReadOnly Port As Integer = freePort()
    Public Shared ReadOnly Base As String = "http://127.0.0.1:" & Port
    Private Shared m_services As Process
    Private Shared ReadOnly m_lock As New Object

    Public Shared ReadOnly Property DataFolder As String
        Get
            Return IO.Path.Combine(ConfigDir, "Jaldelin")
        End Get
    End Property

    ''' <summary>Starts the services once and points this process's settings at them.</summary>
    Public Shared Sub Up()
        SyncLock m_lock
            If m_services IsNot Nothing Then Return
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", ConfigDir)
            Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
            Environment.SetEnvironmentVariable("XDG_OPEN_LOG", IO.Path.Combine(ConfigDir, "browser.log"))
            Environment.SetEnvironmentVariable("PATH", IO.Path.Combine(Repo, "stubs") & ":" & Environment.GetEnvironmentVariable("PATH"))
            IO.Directory.CreateDirectory(DataFolder)
            m_services = Start("StubServices", Port & " --newest 2.0.0.0")
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not m_services.HasExited Then m_services.Kill()
            For i As Integer = 1 To 50
                Try
                    Using c As New WebClient : c.DownloadString(Base & "/stub/log") : End Using
                    Exit For
                Catch ex As WebException
                    Thread.Sleep(200)
                End Try
            Next
            Run("StubServices", String.Format("--configure ""{0}"" {1}", IO.Path.Combine(DataFolder, "Settings.xml"), Port), 30000)
        End SyncLock
    End Sub

    Private Shared Function freePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>Runs a program of the build folder to its end (killed after the timeout); its exit code.</summary>
    Public Shared Function Run(ByVal program As String, ByVal args As String, ByVal timeoutMs As Integer) As Integer
        Using p As Process = Start(program, args)
            If Not p.WaitForExit(timeoutMs) Then
                p.Kill()
                Return -1
            End If
            Return p.ExitCode
        End Using
    End Function

    Public Shared Function Start(ByVal program As String, ByVal args As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1}", IO.Path.Combine(ProgramFolder, program & ".exe"), args)) With {.UseShellExecute = False})
    End Function

    ''' <summary>Signs in at the stand-in as the user would through the browser; the refresh token.</summary>
    Public Shared Function SignIn(ByVal email As String, Optional ByVal refresh As Boolean = True) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(Base & "/organizations/oauth2/v2.0/authorize?client_id=tests&response_type=code&scope=offline_access&redirect_uri=" & Uri.EscapeDataString("http://127.0.0.1:9/cb") & "&login_hint=" & Uri.EscapeDataString(email)), HttpWebRequest)
        req.AllowAutoRedirect = False
        Dim code As String
        Using res = req.GetResponse()
            code = Web.HttpUtility.ParseQueryString(New Uri(res.Headers("Location")).Query)("code")
        End Using
        Using c As New WebClient
            c.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
            Dim reply = JObject.Parse(c.UploadString(Base & "/organizations/oauth2/v2.0/token", "client_id=tests&grant_type=authorization_code&redirect_uri=" & Uri.EscapeDataString("http://127.0.0.1:9/cb") & "&code=" & code))
            Return CStr(reply(If(refresh, "refresh_token", "access_token")))
        End Using
    End Function

    ''' <summary>An Outlook-on-the-web account, stored as Options stores it after a sign-in.</summary>
    Public Shared Function AddAccount(ByVal email As String) As IAccount
        Up()
        Dim factory As IFactory = RunSettings.GetFactories().Cast(Of IFactory).First(Function(f) f.InternalName = "OWA")
        Dim acc = CType(RunSettings.CreateAccount(factory), OWA.Account)
        Dim settings As New Specialized.StringDictionary
        settings.Add("email", email)
        settings.Add("OWAurl", "https://outlook.office.com/mail/")
        settings.Add("username", email)
        settings.Add("password", RunSettings.Encrypt(SignIn(email)))
        settings.Add("ExchangeVersion", "V2018_01_08")
        acc.ProcessSettings(settings)
        RunSettings.SaveAccount(acc)
        Return acc
    End Function

    ''' <summary>What the mail service holds for the mailbox: its messages, each with its attachments.</summary>
    Public Shared Function Mailbox(ByVal email As String) As JArray
        Using c As New WebClient
            c.Headers(HttpRequestHeader.Authorization) = "Bearer " & SignIn(email, False)
            Dim messages = CType(JObject.Parse(c.DownloadString(Base & "/v1.0/me/messages"))("value"), JArray)
            For Each m As JObject In messages
                c.Headers(HttpRequestHeader.Authorization) = "Bearer " & SignIn(email, False)
                m("attachments") = JObject.Parse(c.DownloadString(Base & "/v1.0/me/messages/" & CStr(m("id")) & "/attachments"))("value")
            Next
            Return messages
        End Using
    End Function

    Public Shared Function Log(ByVal name As String) As String
        Dim path = IO.Path.Combine(If(name = "browser.log", ConfigDir, DataFolder), name)
        Return If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
    End Function

    ''' <summary>Waits until the condition holds (or the time is up); whether it held.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 20000) As Boolean
        Dim until = DateTime.Now.AddMilliseconds(timeoutMs)
        Do
            If condition() Then Return True
            Application.DoEvents()
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return condition()
    End Function
End Class

