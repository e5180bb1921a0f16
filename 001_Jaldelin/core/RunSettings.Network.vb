Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Globalization

Partial Public NotInheritable Class RunSettings

#Region " Outside addresses "
    ''' <summary>
    ''' When the setting "Address.&lt;host&gt;" is set, that base plus the address's path and query;
    ''' else the address unchanged. Every outside address goes through here.
    ''' </summary>
    Public Shared Function ResolveAddress(ByVal address As String) As String
        If String.IsNullOrEmpty(address) Then Return address
        Dim u As Uri = Nothing
        If Not Uri.TryCreate(address, UriKind.Absolute, u) Then Return address
        If u.Scheme <> Uri.UriSchemeHttp AndAlso u.Scheme <> Uri.UriSchemeHttps Then Return address
        Dim base As String = CStr(GetSettingValue("Address." & u.Host, ""))
        If String.IsNullOrEmpty(base) Then Return address
        Return base.TrimEnd("/"c) & u.PathAndQuery
    End Function

    ''' <summary>
    ''' Opens the address (through ResolveAddress) with the user's browser or mail program; a
    ''' failure becomes a ManagedException naming the address.
    ''' </summary>
    Public Shared Sub LaunchProcess(ByVal url As String)
        Dim target As String = ResolveAddress(url)
        WriteLog("Launching " & target)
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Mono 6.8 fails to hand an address to the desktop's opener itself.
                Process.Start(New ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
            Else
                Process.Start(target)
            End If
        Catch ex As ComponentModel.Win32Exception
            WriteLog(LogLevels.Error, ex.ToString)
            Throw New ManagedException("The address " & target & " could not be opened: " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A web request to the address (through ResolveAddress), with the proxy as the settings say.
    ''' </summary>
    Friend Shared Function CreateRequest(ByVal address As String) As HttpWebRequest
        Dim req As HttpWebRequest = CType(WebRequest.Create(ResolveAddress(address)), HttpWebRequest)
        req.Timeout = 15000
        req.UserAgent = "Jaldelin/" & GetType(RunSettings).Assembly.GetName.Version.ToString
        If req.RequestUri.IsLoopback Then
            req.Proxy = Nothing
        ElseIf UseProxyAuthentication AndAlso req.Proxy IsNot Nothing Then
            req.Proxy.Credentials = CredentialCache.DefaultCredentials
        End If
        Return req
    End Function

    Private Shared Function readText(ByVal resp As WebResponse) As String
        Using reader As New StreamReader(resp.GetResponseStream)
            Return reader.ReadToEnd
        End Using
    End Function

    ''' <summary>
    ''' Sets .NET's useUnsafeHeaderParsing (for old proxies). Never fails.
    ''' </summary>
    Public Shared Sub SetAllowUnsafeHeaderParsing20()
        Try
            WriteLog("Entering RunSettings.SetAllowUnsafeHeaderParsing20..")
            Dim t As Type = GetType(System.Net.Configuration.SettingsSection).Assembly.GetType("System.Net.Configuration.SettingsSectionInternal")
            If t Is Nothing Then Return
            Dim flags As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
            Dim p As PropertyInfo = t.GetProperty("Section", flags)
            If p Is Nothing Then p = t.GetProperty("Instance", flags)
            If p Is Nothing Then Return
            Dim section As Object = p.GetValue(Nothing, Nothing)
            Dim f As FieldInfo = t.GetField("useUnsafeHeaderParsing", BindingFlags.Instance Or BindingFlags.NonPublic)
            If section Is Nothing OrElse f Is Nothing Then
                WriteLog("Unsafe header parsing cannot be set on this framework.")
                Return
            End If
            f.SetValue(section, True)
            WriteLog("Unsafe header parsing allowed.")
        Catch ex As Exception
            WriteLog("Could not allow unsafe header parsing: " & ex.Message)
        End Try
    End Sub
#End Region

#Region " Licence "
    Private Shared ReadOnly m_client As New LicenceClient

    ''' <summary>The licence client.</summary>
    Public Shared ReadOnly Property Client() As LicenceClient
        Get
            Return m_client
        End Get
    End Property

    ''' <summary>
    ''' Compares this computer's clock with the Date of the vendor's web server. More than 24 hours
    ''' apart: logged, and the licence counts as expired for this run. A network failure is only
    ''' logged.
    ''' </summary>
    Public Shared Sub CheckClock()
        WriteLog("Entering RunSettings.CheckClock..")
        Try
            Dim req As HttpWebRequest = CreateRequest("http://www.vendor.example/")
            req.Method = "HEAD"
            req.Timeout = 10000
            Dim resp As WebResponse
            Try
                resp = req.GetResponse
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = ex.Response
            End Try
            Dim dateText As String
            Using resp
                dateText = resp.Headers("Date")
            End Using
            Dim serverTime As DateTime
            If String.IsNullOrEmpty(dateText) OrElse Not DateTime.TryParse(dateText, CultureInfo.InvariantCulture,
                    DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, serverTime) Then
                WriteLog("Clock check: the server gave no date.")
                Return
            End If
            Dim diff As TimeSpan = (DateTime.UtcNow - serverTime).Duration
            If diff > TimeSpan.FromHours(24) Then
                WriteLog(LogLevels.Error, String.Format("Clock check failed: this computer's clock ({0:u}) is {1:0.#} hours from the server's ({2:u}); the licence is treated as expired.",
                                                        DateTime.UtcNow, diff.TotalHours, serverTime))
                m_client.ClockFailed()
            Else
                WriteLog("Clock check passed.")
            End If
        Catch ex As Exception
            WriteLog("Clock check not possible: " & ex.Message)
        End Try
    End Sub
#End Region

#Region " Updates "
    ''' <summary>
    ''' The silent check at start: tells the user only when a newer version exists.
    ''' </summary>
    Public Shared Sub UpdateCheck()
        UpdateCheck(False, True)
    End Sub

    ''' <summary>
    ''' Asks the vendor's update service for the newest version and compares it with Jaldelin.dll's.
    ''' </summary>
    Public Shared Sub UpdateCheck(ByVal showUpToDate As Boolean, ByVal silentErrors As Boolean)
        WriteLog("Entering RunSettings.UpdateCheck..")
        Const Caption As String = "Jaldelin update"
        Dim current As Version = GetType(RunSettings).Assembly.GetName.Version
        Dim newest As Version
        Try
            Dim req As HttpWebRequest = CreateRequest("http://www.vendor.example/update/version")
            Dim text As String
            Using resp As WebResponse = req.GetResponse
                text = readText(resp).Trim
            End Using
            newest = New Version(text)
        Catch ex As Exception
            WriteLog("Update check failed: " & ex.Message)
            If Not silentErrors Then
                MessageBox.Show("The update check could not be completed: " & ex.Message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return
        End Try

        WriteLog(String.Format("Newest version {0}, this version {1}", newest, current))
        If newest > current Then
            If MessageBox.Show(String.Format("A newer version of Jaldelin ({0}) is available; you have version {1}." & vbCrLf & vbCrLf & "Open the download page now?", newest, current),
                               Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                LaunchProcess("http://www.vendor.example/download/")
            End If
        ElseIf showUpToDate Then
            MessageBox.Show(String.Format("You have the newest version of Jaldelin ({0}).", current), Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
#End Region

End Class
