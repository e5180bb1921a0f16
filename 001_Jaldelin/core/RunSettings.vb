Imports System.IO
Imports System.Xml
Imports System.Globalization

''' <summary>
''' What the three parts share at run time: the user's settings (one XML file in the
''' application-data folder), the log, the accounts and the state of the current run.
''' All members are Shared.
''' </summary>
Partial Public NotInheritable Class RunSettings

    Private Sub New()
    End Sub

#Region " Enums "
    Public Enum LogLevels
        DEBUG
        Standard
        [Error]
        Critical
    End Enum

    ''' <summary>
    ''' What an account does with each message it creates.
    ''' </summary>
    Public Enum SendProcessingMode
        ''' <summary>Every message is left as a draft.</summary>
        DraftAll = 0
        ''' <summary>Every message is sent.</summary>
        AllSendToMulti = 1
        ''' <summary>A message is sent when the account's SendCriteria hold, else left as a draft.</summary>
        SendWhenCriteriaMet = 2
    End Enum
#End Region

#Region " Folders "
    ''' <summary>
    ''' &lt;AppData&gt;\Jaldelin: Settings.xml, Jaldelin.log and Baskets.xml live here.
    ''' </summary>
    Friend Shared ReadOnly Property DataFolder() As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Jaldelin")
        End Get
    End Property

    Private Shared ReadOnly Property settingsPath() As String
        Get
            Return Path.Combine(DataFolder, "Settings.xml")
        End Get
    End Property

    Private Shared ReadOnly Property logPath() As String
        Get
            Return Path.Combine(DataFolder, "Jaldelin.log")
        End Get
    End Property
#End Region

#Region " Settings file "
    ''' <summary>
    ''' Guards the settings document; the tray program and JalraRex also share the file, so it is
    ''' read again whenever another process has written it.
    ''' </summary>
    Private Shared ReadOnly m_lock As New Object
    Private Shared m_doc As XmlDocument = Nothing
    Private Shared m_stamp As DateTime = DateTime.MinValue
    Private Shared m_length As Long = -1

    ''' <summary>
    ''' The settings document, loaded on first use and again when the file has changed on disk.
    ''' Call with m_lock held.
    ''' </summary>
    Private Shared Function settingsDocument() As XmlDocument
        Dim p As String = settingsPath
        Dim stamp As DateTime = DateTime.MinValue
        Dim length As Long = -1
        If File.Exists(p) Then
            Dim fi As New FileInfo(p)
            stamp = fi.LastWriteTimeUtc
            length = fi.Length
        End If

        If m_doc IsNot Nothing AndAlso stamp = m_stamp AndAlso length = m_length Then Return m_doc

        Dim doc As New XmlDocument
        If length >= 0 Then doc.Load(p)

        If doc.DocumentElement Is Nothing Then
            doc.LoadXml("<settings></settings>")
        End If

        m_doc = doc
        m_stamp = stamp
        m_length = length
        Return m_doc
    End Function

    ''' <summary>
    ''' Writes the document to the file. Call with m_lock held.
    ''' </summary>
    Private Shared Sub saveSettings()
        Dim p As String = settingsPath
        Try
            Directory.CreateDirectory(DataFolder)
            m_doc.Save(p)
            Dim fi As New FileInfo(p)
            m_stamp = fi.LastWriteTimeUtc
            m_length = fi.Length
        Catch ex As Exception
            Throw New ManagedException("Your settings could not be saved: " & ex.Message, ex)
        End Try
    End Sub

    Private Shared Function findSetting(ByVal parent As XmlElement, ByVal key As String) As XmlElement
        For Each n As XmlNode In parent.ChildNodes
            Dim el As XmlElement = TryCast(n, XmlElement)
            If el IsNot Nothing AndAlso el.Name = "setting" AndAlso el.GetAttribute("key") = key Then Return el
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The stored text, or Nothing when the setting is missing.
    ''' </summary>
    Private Shared Function readValue(ByVal parent As XmlElement, ByVal key As String) As String
        Dim el As XmlElement = findSetting(parent, key)
        If el Is Nothing Then Return Nothing
        Return el.InnerText
    End Function

    Private Shared Sub writeValue(ByVal parent As XmlElement, ByVal key As String, ByVal value As String)
        Dim el As XmlElement = findSetting(parent, key)
        If el Is Nothing Then
            el = parent.OwnerDocument.CreateElement("setting")
            el.SetAttribute("key", key)
            parent.AppendChild(el)
        End If
        If String.IsNullOrEmpty(value) Then
            el.IsEmpty = True
        Else
            el.InnerText = value
        End If
    End Sub

    ''' <summary>
    ''' Booleans are stored as "True"/"False", numbers in the invariant culture.
    ''' </summary>
    Private Shared Function valueText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The stored text of a setting; the default when it is missing or empty.
    ''' </summary>
    Public Shared Function GetSettingValue(ByVal key As String, ByVal defaultValue As Object) As Object
        SyncLock m_lock
            Dim v As String = readValue(settingsDocument.DocumentElement, key)
            If String.IsNullOrEmpty(v) Then Return defaultValue
            Return v
        End SyncLock
    End Function

    ''' <summary>
    ''' Stores a setting and saves the file. An empty value puts the setting back to its default.
    ''' </summary>
    Public Shared Sub SetSettingValue(ByVal key As String, ByVal value As Object)
        SyncLock m_lock
            writeValue(settingsDocument.DocumentElement, key, valueText(value))
            saveSettings()
        End SyncLock
    End Sub

    Private Shared Function getBoolean(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim v As Object = GetSettingValue(key, Nothing)
        If v Is Nothing Then Return defaultValue
        Dim s As String = CStr(v).Trim
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then Return b
        If s = "1" Then Return True
        If s = "0" Then Return False
        Return defaultValue
    End Function

    Friend Shared Function getInteger(ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim v As Object = GetSettingValue(key, Nothing)
        If v Is Nothing Then Return defaultValue
        Dim i As Integer
        If Integer.TryParse(CStr(v).Trim, NumberStyles.Integer, CultureInfo.InvariantCulture, i) Then Return i
        Return defaultValue
    End Function

    ''' <summary>
    ''' Loads the settings and creates the data folder.
    ''' </summary>
    Public Shared Sub Initialise()
        WriteLog("Entering RunSettings.Initialise..")
        Directory.CreateDirectory(DataFolder)
        SyncLock m_lock
            settingsDocument()
        End SyncLock
        WriteLog("Exiting RunSettings.Initialise..")
    End Sub

    ''' <summary>
    ''' Copies every setting "Mandatory.&lt;key&gt;" over "&lt;key&gt;", so an administrator can
    ''' force values.
    ''' </summary>
    Public Shared Sub ApplyMandatoryPersonalConfig()
        WriteLog("Entering RunSettings.ApplyMandatoryPersonalConfig..")
        SyncLock m_lock
            Dim root As XmlElement = settingsDocument.DocumentElement
            Dim forced As New ArrayList
            For Each n As XmlNode In root.ChildNodes
                Dim el As XmlElement = TryCast(n, XmlElement)
                If el IsNot Nothing AndAlso el.Name = "setting" AndAlso el.GetAttribute("key").StartsWith("Mandatory.") Then
                    forced.Add(el)
                End If
            Next
            If forced.Count = 0 Then Return
            For Each el As XmlElement In forced
                Dim key As String = el.GetAttribute("key").Substring("Mandatory.".Length)
                If key.Length > 0 Then
                    WriteLog("Mandatory setting applied: " & key)
                    writeValue(root, key, el.InnerText)
                End If
            Next
            saveSettings()
        End SyncLock
    End Sub
#End Region

#Region " Named settings "
    ''' <summary>Start the tray program with Windows.</summary>
    Public Shared Property StartTray() As Boolean
        Get
            Return getBoolean("StartTray", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("StartTray", value)
        End Set
    End Property

    ''' <summary>Show the alert about the tray icon at start.</summary>
    Public Shared Property AlertTray() As Boolean
        Get
            Return getBoolean("AlertTray", True)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("AlertTray", value)
        End Set
    End Property

    Public Shared Property AlwaysZip() As Boolean
        Get
            Return getBoolean("AlwaysZip", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("AlwaysZip", value)
        End Set
    End Property

    ''' <summary>Original, Large, Medium, Small or Smaller.</summary>
    Public Shared Property AlwaysResize() As String
        Get
            Return CStr(GetSettingValue("AlwaysResize", "Original"))
        End Get
        Set(ByVal value As String)
            SetSettingValue("AlwaysResize", value)
        End Set
    End Property

    Public Shared Property AlwaysUseFH() As Boolean
        Get
            Return getBoolean("AlwaysUseFH", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("AlwaysUseFH", value)
        End Set
    End Property

    ''' <summary>Show ErrorAlert instead of a short message when something fails.</summary>
    Public Shared Property ErrorAlertEnabled() As Boolean
        Get
            Return getBoolean("ErrorAlertEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("ErrorAlertEnabled", value)
        End Set
    End Property

    ''' <summary>Write DEBUG lines to the log and show ErrorAlert more often.</summary>
    Public Shared Property ForceDebug() As Boolean
        Get
            Return getBoolean("ForceDebug", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("ForceDebug", value)
        End Set
    End Property

    ''' <summary>Also write the log to the console.</summary>
    Public Shared Property ForceDebugConsole() As Boolean
        Get
            Return getBoolean("ForceDebugConsole", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("ForceDebugConsole", value)
        End Set
    End Property

    Public Shared Property UseProxyAuthentication() As Boolean
        Get
            Return getBoolean("UseProxyAuthentication", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("UseProxyAuthentication", value)
        End Set
    End Property

    Public Shared Property AlwaysShowAccountPicker() As Boolean
        Get
            Return getBoolean("AlwaysShowAccountPicker", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("AlwaysShowAccountPicker", value)
        End Set
    End Property

    ''' <summary>Seconds JalraRex waits for the account button before using the default account.</summary>
    Public Shared Property ShowAccountPickerTimeout() As Integer
        Get
            Return getInteger("ShowAccountPickerTimeout", 5)
        End Get
        Set(ByVal value As Integer)
            SetSettingValue("ShowAccountPickerTimeout", value)
        End Set
    End Property

    ''' <summary>Ask when the tray program is not the default mail program.</summary>
    Public Shared Property PromptWhenNotDefault() As Boolean
        Get
            Return getBoolean("PromptWhenNotDefault", True)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("PromptWhenNotDefault", value)
        End Set
    End Property

    ''' <summary>
    ''' True when the machine's mailto handler is JalraRex.
    ''' </summary>
    Public Shared ReadOnly Property DefaultMailApp() As Boolean
        Get
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("mailto\shell\open\command")
                    If key Is Nothing Then Return False
                    Return CStr(key.GetValue("", "")).ToLowerInvariant.Contains("jalrarex.exe")
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>The user chose the tray program as their own default mail program.</summary>
    Public Shared Property DefaultPersonalMailApp() As Boolean
        Get
            Return getBoolean("DefaultPersonalMailApp", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("DefaultPersonalMailApp", value)
        End Set
    End Property

    ''' <summary>Do not warn before files go to the file host.</summary>
    Public Shared Property SuppressDropIOWarning() As Boolean
        Get
            Return getBoolean("SuppressDropIOWarning", False)
        End Get
        Set(ByVal value As Boolean)
            SetSettingValue("SuppressDropIOWarning", value)
        End Set
    End Property

    ''' <summary>Set by /NETWORKADMIN for this run only.</summary>
    Public Shared Property NetworkAdminMode() As Boolean = False

    Private Shared ReadOnly m_userPolicy As New Global.Jaldelin.UserPolicy

    ''' <summary>The user's own file-host rules.</summary>
    Public Shared ReadOnly Property UserPolicy() As Global.Jaldelin.UserPolicy
        Get
            Return m_userPolicy
        End Get
    End Property

    ''' <summary>
    ''' Visible unless the setting of that name (e.g. "UI.About.btnUpdates") is "False".
    ''' </summary>
    Public Shared Function CheckUIVisibility(ByVal key As String) As Boolean
        Return Not String.Equals(CStr(GetSettingValue(key, "True")).Trim, "False", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Hides the control when its setting hides it; otherwise leaves it as it is.
    ''' </summary>
    Public Shared Sub CheckUIVisibility(ByVal ctrl As Control, ByVal key As String)
        If Not CheckUIVisibility(key) Then ctrl.Visible = False
    End Sub

    Public Shared Sub CheckUIVisibility(ByVal item As ToolStripItem, ByVal key As String)
        If Not CheckUIVisibility(key) Then item.Visible = False
    End Sub
#End Region

#Region " Log "
    Private Shared ReadOnly m_logLock As New Object
    Private Shared m_lastError As String = ""

    Public Shared Sub WriteLog(ByVal msg As String)
        WriteLog(LogLevels.Standard, msg)
    End Sub

    ''' <summary>
    ''' Appends a time-stamped line to Jaldelin.log; DEBUG lines only when ForceDebug is on.
    ''' Never throws.
    ''' </summary>
    Public Shared Sub WriteLog(ByVal level As LogLevels, ByVal msg As String)
        Try
            Dim line As String = String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss.fff} {1}[{2}] {3}: {4}",
                                               DateTime.Now, AppDomain.CurrentDomain.FriendlyName, Process.GetCurrentProcess.Id, level, msg)
            If level = LogLevels.Error OrElse level = LogLevels.Critical Then m_lastError = msg
            ' Settings are read outside m_logLock: the settings lock is never taken inside it.
            If level <> LogLevels.DEBUG OrElse ForceDebug Then
                SyncLock m_logLock
                    Directory.CreateDirectory(DataFolder)
                    Using fs As New FileStream(logPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete)
                        Using w As New StreamWriter(fs, New UTF8Encoding(False))
                            w.WriteLine(line)
                        End Using
                    End Using
                End SyncLock
            End If
            If ForceDebugConsole Then Console.WriteLine(line)
        Catch ex As Exception
            ' logging must never break the caller
        End Try
    End Sub

    ''' <summary>
    ''' The text of the last Error or Critical line logged by this process.
    ''' </summary>
    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_lastError
        End Get
    End Property
#End Region

#Region " Environment "
    ''' <summary>True when .NET 2.0 or later runs this program.</summary>
    Public Shared Function HasNetVersion() As Boolean
        Return Environment.Version.Major >= 2
    End Function

    ''' <summary>
    ''' False when the process has no interactive session (e.g. runs as a service). Mono always
    ''' answers False to UserInteractive, so on Unix a display counts as a session.
    ''' </summary>
    Public Shared Function IsRealUser() As Boolean
        If Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Platform = PlatformID.MacOSX Then
            Return Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")) OrElse
                   Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("WAYLAND_DISPLAY"))
        End If
        Return Environment.UserInteractive
    End Function

    ''' <summary>
    ''' OS, CLR, program version and culture in one line, for the log.
    ''' </summary>
    Public Shared Function SystemDescription() As String
        Dim culture As String = CultureInfo.CurrentCulture.Name
        If culture.Length = 0 Then culture = "invariant"
        Return String.Format("OS: {0}; CLR: {1}; Jaldelin: {2}; Culture: {3}",
                             Environment.OSVersion, Environment.Version, GetType(RunSettings).Assembly.GetName.Version, culture)
    End Function
#End Region

#Region " Current run "
    ''' <summary>The main form of the running program.</summary>
    Public Shared Property MainWindow() As Form = Nothing

    ''' <summary>The account and its type chosen for this JalraRex run.</summary>
    Public Shared Property Account() As IAccount = Nothing
    Public Shared Property Factory() As IFactory = Nothing

    ''' <summary>The /MAPI folder holding message.xml and the files.</summary>
    Public Shared Property WorkingFolder() As String = Nothing
    Public Shared Property CurrentFileHost() As Boolean = False
    Public Shared Property CurrentZip() As Boolean = False
    ''' <summary>Original, Large, Medium, Small or Smaller.</summary>
    Public Shared Property CurrentResize() As String = "Original"

    ''' <summary>
    ''' Deletes the working folder and everything in it; errors are only logged.
    ''' </summary>
    Public Shared Sub CleanupWorkingFolder()
        WriteLog("Entering RunSettings.CleanupWorkingFolder..")
        Try
            If String.IsNullOrEmpty(WorkingFolder) Then Return
            Dim folder As String = WorkingFolder
            If Path.DirectorySeparatorChar = "/"c Then folder = folder.Replace("\"c, "/"c)
            folder = folder.TrimEnd("/"c, "\"c)
            If folder.Length > 0 AndAlso Directory.Exists(folder) Then
                Directory.Delete(folder, True)
            End If
        Catch ex As Exception
            WriteLog("Could not remove the working folder: " & ex.Message)
        End Try
    End Sub

    Private Delegate Sub foregroundDelegate(ByVal frm As Form)

    ''' <summary>
    ''' Brings the form that owns the window handle to the front.
    ''' </summary>
    Public Shared Sub SetForeground(ByVal handle As IntPtr)
        Try
            Dim ctl As Control = Control.FromHandle(handle)
            If ctl Is Nothing Then Return
            Dim frm As Form = TryCast(ctl, Form)
            If frm Is Nothing Then frm = ctl.FindForm
            If frm Is Nothing Then Return
            If frm.InvokeRequired Then
                frm.BeginInvoke(New foregroundDelegate(AddressOf bringToFront), frm)
            Else
                bringToFront(frm)
            End If
        Catch ex As Exception
            WriteLog("SetForeground failed: " & ex.Message)
        End Try
    End Sub

    Private Shared Sub bringToFront(ByVal frm As Form)
        If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
        frm.Activate()
        frm.BringToFront()
    End Sub

    Private Shared m_theme As ComponentFactory.Krypton.Toolkit.KryptonPalette = Nothing

    ''' <summary>
    ''' The palette every Krypton control of the programs paints with.
    ''' </summary>
    Public Shared Function GetTheme() As ComponentFactory.Krypton.Toolkit.KryptonPalette
        If m_theme Is Nothing Then
            m_theme = New ComponentFactory.Krypton.Toolkit.KryptonPalette
        End If
        Return m_theme
    End Function
#End Region

End Class
