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
            ' Single-instance pipes of the programs here, not those of programs run by others.
            Environment.SetEnvironmentVariable("TMPDIR", ConfigDir)
            IO.Directory.CreateDirectory(DataFolder)
            ' The native stand-ins, for the tray program's forms shown in this process.
            For Each so In {"libshell32.so", "libuser32.so"}
                IO.File.Copy(IO.Path.Combine(ProgramFolder, so), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, so), True)
            Next
            ' The forms toolkit starts on a thread that ends, so the quit message that
            ' Application.Exit posts to that thread reaches no test's message loop.
            Dim t As New Thread(Sub()
                                    Using f As New Form : f.Handle.ToString() : End Using
                                End Sub)
            t.Start() : t.Join()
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

    Public Shared Function freePort() As Integer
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

    ''' <summary>A Friend or Private member of a form or control: a property's or field's value, or a method's result.</summary>
    Public Shared Function Member(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        If args.Length = 0 Then
            Dim p = obj.GetType.GetProperty(name, flags)
            If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
            Dim f = obj.GetType.GetField(name, flags)
            If f IsNot Nothing Then Return f.GetValue(obj)
        End If
        Return obj.GetType.GetMethods(flags).First(Function(m) m.Name = name AndAlso m.GetParameters.Length = args.Length).Invoke(obj, args)
    End Function

    Private Shared ReadOnly m_answers As New List(Of IDisposable)

    ''' <summary>
    ''' Once a form of this thread shows and matches (a modal one too: the timer ticks inside its
    ''' loop), runs the action on it; gives up after a minute, when disposed or when the test ends.
    ''' A message box's text: Member(form, "msgbox_text").
    ''' </summary>
    Public Shared Function Answer(ByVal match As Func(Of Form, Boolean), ByVal action As Action(Of Form)) As IDisposable
        Dim t As New Windows.Forms.Timer With {.Interval = 150}
        Dim until = DateTime.Now.AddMinutes(1)
        AddHandler t.Tick, Sub()
                               Dim f As Form
                               Try
                                   f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Not x.InvokeRequired AndAlso match(x))
                               Catch ex As InvalidOperationException
                                   Return ' the forms changed while being looked at: again at the next tick
                               End Try
                               If f Is Nothing AndAlso DateTime.Now < until Then Return
                               t.Dispose()
                               If f Is Nothing Then Return
                               Try
                                   action(f)
                               Catch ex As Exception
                                   ' Not into the forms' own error dialog, which would wait for a user.
                                   Console.WriteLine(ex)
                                   f.Close()
                               End Try
                           End Sub
        m_answers.Add(t)
        t.Start()
        Return t
    End Function

    ''' <summary>Ends the answers a test left waiting.</summary>
    Friend Shared Sub EndAnswers()
        For Each t In m_answers
            t.Dispose()
        Next
        m_answers.Clear()
    End Sub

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

    ''' <summary>A new file of random bytes with that name, in a folder of its own.</summary>
    Public Shared Function NewFile(ByVal name As String, ByVal size As Integer) As String
        Dim path = IO.Path.Combine(ConfigDir, "files", Guid.NewGuid.ToString("N"), name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Dim data(size - 1) As Byte
        Call New Random().NextBytes(data)
        IO.File.WriteAllBytes(path, data)
        Return path
    End Function

    ''' <summary>Runs xdotool with the arguments; what it printed.</summary>
    Public Shared Function Xdotool(ByVal args As String) As String
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Xdotool = p.StandardOutput.ReadToEnd
            p.WaitForExit()
        End Using
    End Function

    ''' <summary>Whether a window with that title is viewable on the X display now.</summary>
    Public Shared Function Viewable(ByVal title As String) As Boolean
        Return Xdotool("search --onlyvisible --name """ & title & """").Trim <> ""
    End Function

    ''' <summary>The X window id of a child program's shown window with that title (0 if none shows within 30 s).</summary>
    Public Shared Function Window(ByVal title As String) As Long
        Using p = Process.Start(New ProcessStartInfo("timeout", "30 xdotool search --sync --onlyvisible --name """ & title & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim id As Long
            Long.TryParse(p.StandardOutput.ReadLine(), id)
            p.WaitForExit()
            Return id
        End Using
    End Function

    ''' <summary>Once the window shows, types the keys (xdotool names, e.g. Return) as the user would; whether it showed.</summary>
    Public Shared Function Keys(ByVal title As String, ByVal names As String) As Boolean
        Dim id = Window(title)
        If id = 0 Then Return False
        Thread.Sleep(500)
        Xdotool("windowfocus " & id & " key " & names)
        Return True
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Ansi Function XInternAtom Lib "libX11.so.6" (ByVal d As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As Long
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As Long, ByVal propagate As Boolean, ByVal mask As Long, ByVal ev() As Long) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal d As IntPtr) As Integer

    ''' <summary>
    ''' Closes a child program's window as its title bar's close button does (WM_DELETE_WINDOW; there
    ''' is no window manager to send it); whether it showed.
    ''' </summary>
    Public Shared Function CloseWindow(ByVal title As String) As Boolean
        Dim id = Window(title)
        If id = 0 Then Return False
        Dim d = XOpenDisplay(IntPtr.Zero)
        ' An XClientMessageEvent: ClientMessage, display, window, WM_PROTOCOLS, format 32, WM_DELETE_WINDOW.
        Dim ev(23) As Long
        ev(0) = 33 : ev(3) = d.ToInt64 : ev(4) = id : ev(5) = XInternAtom(d, "WM_PROTOCOLS", False) : ev(6) = 32 : ev(7) = XInternAtom(d, "WM_DELETE_WINDOW", False)
        XSendEvent(d, id, False, 0, ev)
        XCloseDisplay(d)
        Return True
    End Function
End Class

''' <summary>
''' What every test class inherits: each test starts on the stand, and when it ends Settings.xml,
''' Baskets.xml and the answers it left waiting are put back as it found them.
''' </summary>
Public MustInherit Class Kept
    Implements IDisposable
    Private ReadOnly m_files As New Dictionary(Of String, String)
    Private ReadOnly m_pointer As String

    Protected Sub New()
        Stand.Up()
        RunSettings.InitialiseCrypto()
        For Each name In {"Settings.xml", "Baskets.xml"}
            m_files(IO.Path.Combine(Stand.DataFolder, name)) = Stand.Log(name)
        Next
        m_pointer = Stand.Xdotool("getmouselocation")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Stand.EndAnswers()
        ' The pointer goes back: the windows under it take its moves, and the keyboard too.
        Stand.Xdotool(Text.RegularExpressions.Regex.Replace(m_pointer, "x:(\d+) y:(\d+)[\s\S]*", "mousemove $1 $2"))
        For Each kv In m_files
            ' A start's own threads may be reading the file for a moment.
            For i = 1 To 30
                Try
                    If kv.Value = "" Then IO.File.Delete(kv.Key) Else IO.File.WriteAllText(kv.Key, kv.Value)
                    Exit For
                Catch ex As IO.IOException When i < 30
                    Thread.Sleep(100)
                End Try
            Next
        Next
    End Sub
End Class
