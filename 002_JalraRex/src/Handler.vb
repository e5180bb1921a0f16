' Runs a mail-handling helper window that reads its command line and then does one of three
' things: opens the read-mail flow, sends a /MAPI or mailto message, or applies settings and
' quits. The Load handler does the single-instance, runtime and password checks on the UI thread,
' then starts a worker thread running doReadMail or doLogin. Those workers pick an account through
' chooseAccount, build a MessageContent, prepare its attachments and send it. They call back into
' the form through the Invoke-based helpers. Both workers end by posting Application.Exit to the
' form's thread, and an exit code of 100 reports a cancelled or failed send to the caller.
Imports Jaldelin
Imports System.Xml
Imports System.Threading
Imports System.Windows.Forms
Imports System.Globalization
Imports ComponentFactory.Krypton.Toolkit
Imports SHDocVw

Public Class Handler

    ''' <summary>
    ''' Shared, so handlers see it from every instance; raised on the worker thread after
    ''' attachments are prepared and just before the message object is built.
    ''' </summary>
    Shared Event OnPreSend(content As MessageContent)
    ''' <summary>
    ''' Raised after Send returns, whether it returned True or False, but not when an exception
    ''' escapes before that point.
    ''' </summary>
    Shared Event OnPostSend()

    ''' <summary>
    ''' Wakes a worker waiting in chooseAccount; btnAccounts_Click sets it and nothing here resets
    ''' it, so any later wait returns at once.
    ''' </summary>
    Dim m_reset As New ManualResetEvent(False)

#Region " Synchronised calling code "
    Private Delegate Sub setStatusTextDelegate(text As String)
    Private Delegate Sub setAccountButtonInvisibilityDelegate()
    Private Delegate Sub handleProgressUpdateDelegate(percentage As Integer)
    Private Delegate Function chooseAccountDelegate(showButtons As Boolean) As Boolean
    Private Delegate Function showMessageBoxDelegate(ByVal text As [String], ByVal caption As [String], ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
    Private Delegate Function showFormDelegate(ByVal frm As Form, ByVal modal As Boolean) As Object
    Private Delegate Function handleIELaunchDelegate(ByVal url As Uri) As Boolean

    ''' <summary>
    ''' Delegate instances are built once and passed to Control.Invoke, so each UI helper can
    ''' re-enter itself on the form's thread when a worker calls it.
    ''' </summary>
    Private sstd As New setStatusTextDelegate(AddressOf setStatusText)
    Private sabtd As New setAccountButtonInvisibilityDelegate(AddressOf setAccountButtonInvisibility)
    Private hpud As New handleProgressUpdateDelegate(AddressOf handleProgressUpdate)
    Private cad As New chooseAccountDelegate(AddressOf chooseAccount)
    Private smbd As New showMessageBoxDelegate(AddressOf ShowMessageBox)
    Private sfd As New showFormDelegate(AddressOf Me.ShowForm)
    Private hield As New handleIELaunchDelegate(AddressOf handleIELaunch)
#End Region

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' check the personal user config
            Dim bConfirmedUser As Boolean = False
            RunSettings.MainWindow = Me

            ' check whether we already have an instance running:
            Dim isNew As Boolean = False
            ' The named mutex is created already owned, and isNew tells whether this process
            ' created it; a second launch finds it false, shows the warning and quits before any
            ' other setup.
            Dim m As New Mutex(True, "JALDELIN-OPTIONS", isNew)

            If (isNew) Then
                ' first instance: holds the mutex until its window closes
                AddHandler Me.FormClosed, Sub() m.Close()
            Else
                ' already running
                MessageBox.Show(My.Resources.CannotRun, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.Close()
                Application.Exit()
                Return
            End If

            ' The global palette is set before any password or error form appears, so the forms
            ' shown afterwards use the configured theme.
            KryptonManager.GlobalPaletteMode = PaletteModeManager.Custom
            KryptonManager.GlobalPalette = RunSettings.GetTheme

            ' only check there's a password in place if we're NOT just applying personal settings
            If My.Application.CommandLineArgs.Count = 0 OrElse My.Application.CommandLineArgs(0) <> "/APPLYPERSONAL" Then
                ' check to see whether .NET 2.0 is installed:
                If Not RunSettings.HasNetVersion() Then
                    ' Both runtime branches exit; they differ only in whether the user is offered
                    ' a Yes/No choice to open a help page or just the administrator text with OK.
                    Dim msg As String = My.Resources.NetFrameworkMissing + vbCrLf + vbCrLf

                    ' if this is NOT the default account, and updates are hidden, don't offer the option to download
                    If Not RunSettings.IsTemplateAccount(RunSettings.DefaultAccount) And Not RunSettings.CheckUIVisibility("UI.About.btnUpdates") Then
                        msg += My.Resources.NetFrameworkAdmin

                        MessageBox.Show(msg, My.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Application.Exit()
                        Return
                    Else
                        msg += My.Resources.NetFrameworkInfo

                        If MessageBox.Show(msg, My.Resources.Oops, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                            Process.Start("http://support.example/kb/242") ' kb entry for solution to this problem
                        End If

                        Application.Exit()
                        Return
                    End If
                End If

                ' first check to see if the crypto provider will initialise - if NOT, prompt for a security password
                bConfirmedUser = RunSettings.InitialiseCrypto()

                ' When the crypto provider fails to initialise, the user is asked for the password
                ' if a security nonce exists, or else sets a new one at the configured security
                ' level. Cancel in either dialog sets exit code 100 and quits.
                If Not bConfirmedUser Then
                    If RunSettings.SecurityNonceExists Then
                        ' prompt for password
                        Dim pwd As New Password
                        pwd.ShowDialog()

                        If pwd.Result = Password.FormResult.Cancel Then
                            Environment.ExitCode = 100 'cancel send
                            Application.Exit()
                            Return
                        Else
                            bConfirmedUser = True
                        End If
                    Else
                        ' no nonce - this should probably never occur - it means that the configuration file has
                        ' been lost or manually changed

                        Dim setpwd As New SetPassword
                        setpwd.Mode = SetPassword.SetPasswordMode.Initialise
                        setpwd.TargetLevel = RunSettings.UserSecurityLevel
                        setpwd.ShowDialog()

                        If setpwd.Result = SetPassword.FormResult.Cancel Then
                            Environment.ExitCode = 100 'cancel send
                            Application.Exit()
                            Return
                        Else
                            bConfirmedUser = True
                        End If
                    End If
                End If
            End If

            RunSettings.WriteLog(RunSettings.LogLevels.Standard, RunSettings.SystemDescription())
            RunSettings.WriteLog("Entering Form1_Load.")

            'test whether we've been passed command line arguments
            For Each arg As String In My.Application.CommandLineArgs
                RunSettings.WriteLog("Argument: " + arg)
            Next

            ' apply any mandatory personal options
            RunSettings.WriteLog("Applying mandatory personal settings.")
            RunSettings.ApplyMandatoryPersonalConfig()

            'Configure the new flag to allow an unsafe header characters hack for old
            'proxy configurations
            RunSettings.SetAllowUnsafeHeaderParsing20()
            RunSettings.CheckClock()

            ' The accounts button appears only when all of these hold: the user is confirmed,
            ' RunSettings.Client.dl is positive, the picker isn't forced, UI policy doesn't hide
            ' the button, and at least one account exists. A click during chooseAccount's wait
            ' ends that wait early.
            If bConfirmedUser AndAlso RunSettings.Client.dl > 0 AndAlso Not RunSettings.AlwaysShowAccountPicker AndAlso RunSettings.CheckUIVisibility("UI.Handler.btnAccounts") AndAlso RunSettings.GetAccounts().Count > 0 Then
                btnAccounts.Visible = True
                setStatusText(My.Resources.WaitingForAccount)
            End If

            ' For "/MAPI folder" the quotes are stripped and a trailing backslash ensured, so
            ' "C:\Temp\job" becomes C:\Temp\job\; readMessage appends message.xml straight onto
            ' this path.
            If My.Application.CommandLineArgs.Count = 2 AndAlso My.Application.CommandLineArgs(0).ToUpper(New Globalization.CultureInfo("en-GB", False)) = "/MAPI" Then
                RunSettings.WriteLog("Determining working folder for MAPI.")
                RunSettings.WorkingFolder = My.Application.CommandLineArgs(1).Replace("""", "")
                If Not RunSettings.WorkingFolder.EndsWith("\") Then
                    RunSettings.WorkingFolder += "\"
                End If
                RunSettings.WriteLog("Working folder: " + RunSettings.WorkingFolder)
            End If

            ' /OPTIONS and /APPLYPERSONAL need only the setup above, then quit. No arguments, or
            ' /MAILTO without exactly one address argument, opens read mail. /MAILTO with an
            ' address, or a single mailto: argument, sends through doLogin. Anything else, such as
            ' /MAPI with its folder, also goes to doLogin, but only when a network is available.
            If (My.Application.CommandLineArgs.Count >= 1) AndAlso (My.Application.CommandLineArgs(0) = "/OPTIONS") Then
                Me.Close()
                Application.Exit()
            ElseIf (My.Application.CommandLineArgs.Count >= 1) AndAlso (My.Application.CommandLineArgs(0) = "/APPLYPERSONAL") Then
                ' don't do anything
                Me.Close()
                Application.Exit()
            ElseIf My.Application.CommandLineArgs.Count = 0 OrElse (My.Application.CommandLineArgs(0).ToUpper(New Globalization.CultureInfo("en-GB", False)) = "/MAILTO" And My.Application.CommandLineArgs.Count <> 2) Then
                RunSettings.WriteLog("Launching Mail.")

                ' The mail flows run on worker threads so the form keeps pumping messages; their
                ' dialogs and progress updates come back through Invoke.
                Dim doReadThread As New Thread(AddressOf doReadMail)

                doReadThread.Start()
            ElseIf (My.Application.CommandLineArgs.Count = 2 AndAlso (My.Application.CommandLineArgs(0).ToUpper(New Globalization.CultureInfo("en-GB", False)) = "/MAILTO")) OrElse ((My.Application.CommandLineArgs.Count = 1) AndAlso (My.Application.CommandLineArgs(0).ToLower(New Globalization.CultureInfo("en-GB", False)).StartsWith("mailto:"))) Then
                RunSettings.WriteLog("Handling MAILTO.")

                Dim loginThread As New Thread(AddressOf doLogin)

                loginThread.Start()
            Else
                ' WinXPSP2 has forgotten that it spawns MAPIs with UNC working folders, and so won't let them see the network
                ' We blanket-assume here because the file dialog will stop people getting to files they can't reach
                ' making this a problem only for death-wish power users

                If My.Computer.Network.IsAvailable Then
                    RunSettings.WriteLog("Handling MAPI.")

                    Dim sendThread As New Thread(AddressOf doLogin)

                    sendThread.Start()
                Else
                    RunSettings.WriteLog("No network connection.")
                    ' This branch runs on the UI thread, so ShowMessageBox shows the box directly.
                    ShowMessageBox(My.Resources.NotConnectedInternet, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Application.Exit()
                End If
            End If

        Catch ex As ManagedException
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            ShowMessageBox(ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)

            End If

            Environment.ExitCode = 100 'cancel send
            Application.Exit()

        Catch ex As Exception When TypeOf ex Is MissingMethodException Or TypeOf ex Is MissingMemberException Or TypeOf ex Is MissingFieldException
            ' Missing method, member or field exceptions get the installation-problem text rather
            ' than the exception's own message; each handler here ends with exit code 100 and
            ' Application.Exit.
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            ShowMessageBox(My.Resources.InstallationProblem, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)

            End If

            Environment.ExitCode = 100 'cancel send
            Application.Exit()

        Catch ex As Exception
            ' Any other exception opens the detailed ErrorAlert form when it is enabled or
            ' debugging is forced, and only otherwise the generic message box.
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            If RunSettings.ErrorAlertEnabled Or RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)

            Else
                ShowMessageBox(My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Environment.ExitCode = 100 'cancel send
            Application.Exit()

        End Try
    End Sub

    ' process the information retrieved from the Jaldelin configuration page:
    Private Sub parseConfig(ByVal html As String)
        RunSettings.WriteLog("Entering ParseConfig.")

        ' The HTML is the page returned by the account's Login in doLogin; the account object
        ' interprets it.
        RunSettings.Account.ParseConfig(html)
    End Sub

    ''' <summary>
    ''' Only a /MAPI call with exactly two arguments can be preconfigured, and only when message.xml
    ''' holds a config element nested below another element. That element names the account by GUID
    ''' and fixes the file-host, zip and resize choices, so doLogin skips the picker. Any other call
    ''' returns False and leaves those choices as RunSettings already holds them.
    ''' </summary>
    Private Function checkPreconfigured() As Boolean
        Dim preConfigured As Boolean = False

        If My.Application.CommandLineArgs.Count = 2 AndAlso My.Application.CommandLineArgs(0).ToUpper(New Globalization.CultureInfo("en-GB", False)) = "/MAPI" Then
            Dim config As XmlElement
            Dim doc As New XmlDocument
            ' The path is rebuilt from the raw argument rather than from WorkingFolder, so it adds
            ' its own backslash before message.xml.
            doc.Load((My.Application.CommandLineArgs(1).Replace("""", "") + "\message.xml"))

            config = CType(doc.SelectSingleNode("//*/config"), XmlElement)

            If Not config Is Nothing Then
                Dim accountID As New Guid(config.SelectSingleNode("account").InnerText)
                RunSettings.Account = RunSettings.GetAccount(accountID)
                RunSettings.Factory = RunSettings.Account.Factory

                ' The texts "True" and "False" convert through CType to Boolean; resize stays a
                ' string that prepareAttachments compares against "Original" and resizeImage
                ' against Large, Medium and Small.
                RunSettings.CurrentFileHost = CType(config.SelectSingleNode("fileHost").InnerText, Boolean)
                RunSettings.CurrentZip = CType(config.SelectSingleNode("zip").InnerText, Boolean)
                RunSettings.CurrentResize = config.SelectSingleNode("resize").InnerText

                ' A preset account makes the picker unnecessary, so the button that would open it
                ' is hidden.
                setAccountButtonInvisibility()

                preConfigured = True
            End If
        End If
        Return preConfigured
    End Function

#Region " UI methods "
    ''' <summary>
    ''' Callable from any thread: off the UI thread it re-enters itself through Invoke, which blocks
    ''' until the label is set.
    ''' </summary>
    Private Sub setStatusText(ByVal text As String)
        If Me.InvokeRequired Then
            Me.Invoke(sstd, New Object() {text})
        Else
            lblStatus.Text = text
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Same marshalling pattern; checkPreconfigured and chooseAccount both reach it from the worker
    ''' thread.
    ''' </summary>
    Private Sub setAccountButtonInvisibility()
        If Me.InvokeRequired Then
            Me.Invoke(sabtd)
        Else
            btnAccounts.Visible = False
        End If
    End Sub

#Region " Internal posting code "

    ''' <summary>
    ''' Creates the message of a /MAPI or mailto call through the chosen account. Exit code 0 on
    ''' success, 100 when cancelled or failed; the working folder is removed and the program ends.
    ''' </summary>
    Private Sub doLogin()
        Try
            ' Set before anything can fail or return early, so cancelling the picker, cancelling
            ' the file-host warning or any exception leaves 100; only a Send that returns True
            ' changes it to 0.
            Environment.ExitCode = 100 'cancel send unless the message is created
            ' OrElse means the picker runs only when message.xml did not preset an account.
            If checkPreconfigured() OrElse chooseAccount(True) Then
                ' Login comes before reading the message, and readMessage needs
                ' RunSettings.Account for SuppressWindowsContent and the auto recipients.
                parseConfig(RunSettings.Account.Login(RunSettings.Account.Credentials))

                Dim content As MessageContent = readMessage()
                ' False here means the user cancelled at the file-host warning; Return still
                ' passes through Finally, so the folder is cleaned and the app exits with 100.
                If Not prepareAttachments(content) Then Return

                RaiseEvent OnPreSend(content)
                ' The factory stored with the chosen account supplies the message class; Account,
                ' Content and Progress must all be set before Send.
                Dim msg As IMessage = RunSettings.Factory.GetMessageClass()
                msg.Account = RunSettings.Account
                msg.Content = content
                ' handleProgressUpdate marshals itself to the UI thread, so the message may report
                ' progress from whatever thread it sends on.
                msg.Progress = AddressOf handleProgressUpdate
                If msg.Send() Then Environment.ExitCode = 0
                RaiseEvent OnPostSend()
            End If

        Catch ex As Net.WebException
            ' These handlers match Form1_Load's. A WebException or ManagedException shows its own
            ' message; anything else shows the ErrorAlert or the generic text.
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)
            ShowMessageBox(ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If RunSettings.ForceDebug Then ShowForm(New ErrorAlert, True)
            Environment.ExitCode = 100 'cancel send

        Catch ex As ManagedException
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)
            ShowMessageBox(ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If RunSettings.ForceDebug Then ShowForm(New ErrorAlert, True)
            Environment.ExitCode = 100 'cancel send

        Catch ex As Exception
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)
            If RunSettings.ErrorAlertEnabled Or RunSettings.ForceDebug Then
                ShowForm(New ErrorAlert, True)
            Else
                ShowMessageBox(My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Environment.ExitCode = 100 'cancel send

        Finally
            ' Runs on every outcome, so the working folder, with the zips and resized copies made
            ' in it, is always handed to CleanupWorkingFolder before exit.
            RunSettings.CleanupWorkingFolder()
            ' Posted to the form's thread: from this one, Mono disposes the form without closing its
            ' window, and the form's message loop can then wait forever.
            Me.BeginInvoke(New MethodInvoker(AddressOf Application.Exit))
        End Try
    End Sub

    ''' <summary>
    ''' The message from the working folder's message.xml (/MAPI) or from the mailto address, with
    ''' the account's auto recipients added.
    ''' </summary>
    Private Function readMessage() As MessageContent
        Dim content As New MessageContent
        Dim args = My.Application.CommandLineArgs
        ' A /MAPI call reads message.xml from the working folder; a /MAILTO or bare mailto: call
        ' takes the else branch.
        If args(0).ToUpper(New CultureInfo("en-GB", False)) = "/MAPI" Then
            Dim doc As New XmlDocument
            doc.Load(RunSettings.WorkingFolder & "message.xml")
            Dim recipients As New ArrayList
            ' Each recipient element is trimmed. When the recipients element has no recipient
            ' children, its own text becomes the single recipient, and all are joined with "; ".
            For Each n As XmlNode In doc.SelectNodes("/message/recipients/recipient")
                recipients.Add(n.InnerText.Trim)
            Next
            If recipients.Count = 0 Then recipients.Add(doc.SelectSingleNode("/message/recipients").InnerText.Trim)
            content.Recipients = String.Join("; ", CType(recipients.ToArray(GetType(String)), String()))
            content.Subject = doc.SelectSingleNode("/message/subject").InnerText
            content.Text = doc.SelectSingleNode("/message/text").InnerText
            For Each n As XmlNode In doc.SelectNodes("/message/attachments/attachment")
                content.Attachments.Add(n.InnerText.Trim)
            Next
            ' Windows fills in its own subject and text for "Send to mail recipient".
            If RunSettings.Account.SuppressWindowsContent Then
                content.Subject = ""
                content.Text = ""
            End If
        Else
            ' The address is the last argument: the one after /MAILTO, or the only one when it is
            ' a bare mailto: URL.
            Dim address As String = args(args.Count - 1)
            ' "mailto:" is 7 characters, so Substring(7) keeps only what follows it.
            If address.ToLower(New CultureInfo("en-GB", False)).StartsWith("mailto:") Then address = address.Substring(7)
            Dim parts() As String = address.Split(New Char() {"?"c}, 2)
            content.Recipients = Uri.UnescapeDataString(parts(0))
            If parts.Length > 1 Then
                For Each pair As String In parts(1).Split("&"c)
                    Dim kv() As String = pair.Split(New Char() {"="c}, 2)
                    ' Plus signs become spaces before unescaping, so an encoded %2B still yields a
                    ' literal plus; a key with no "=" gets an empty value.
                    Dim value As String = If(kv.Length > 1, Uri.UnescapeDataString(kv(1).Replace("+", " ")), "")
                    ' Keys match case-insensitively and unknown keys are ignored; a repeated
                    ' subject or body keeps its last value, while to, cc and bcc accumulate.
                    Select Case kv(0).ToLower(New CultureInfo("en-GB", False))
                        Case "subject" : content.Subject = value
                        Case "body" : content.Text = value
                        Case "to" : content.Recipients = joinAddresses(content.Recipients, value)
                        Case "cc" : content.CC = joinAddresses(content.CC, value)
                        Case "bcc" : content.BCC = joinAddresses(content.BCC, value)
                    End Select
                Next
            End If
        End If

        ' Both paths then append the account's AutoTo, AutoCC and AutoBCC settings after any
        ' addresses already present.
        Dim id As Guid = RunSettings.Account.AccountID
        content.Recipients = joinAddresses(content.Recipients, RunSettings.GetAccountSettingValue(id, "AutoTo"))
        content.CC = joinAddresses(content.CC, RunSettings.GetAccountSettingValue(id, "AutoCC"))
        content.BCC = joinAddresses(content.BCC, RunSettings.GetAccountSettingValue(id, "AutoBCC"))
        Return content
    End Function

    ''' <summary>
    ''' Treats Nothing like an empty string: ("a@x", "") gives "a@x", ("", "b@y") gives "b@y", and
    ''' ("a@x", "b@y") gives "a@x; b@y".
    ''' </summary>
    Private Shared Function joinAddresses(ByVal first As String, ByVal second As String) As String
        If String.IsNullOrEmpty(first) Then Return second
        If String.IsNullOrEmpty(second) Then Return first
        Return first & "; " & second
    End Function

    ''' <summary>
    ''' Resizes images and zips as chosen, then sends the files that break the account's file policy
    ''' or the user's file-host rules (all of them when the file host is chosen) to the file host,
    ''' putting their addresses in the text. False when the user cancels at the warning.
    ''' </summary>
    Private Function prepareAttachments(ByVal content As MessageContent) As Boolean
        ' A mailto call has no working folder: one in the temporary folder is cleaned up the same way.
        If String.IsNullOrEmpty(RunSettings.WorkingFolder) Then RunSettings.WorkingFolder = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString) & "\"
        ' Every file this method creates goes into this folder, so the cleanup in doLogin's
        ' Finally covers them too.
        Dim folder As String = RunSettings.WorkingFolder
        IO.Directory.CreateDirectory(folder)

        Dim files As New ArrayList
        For Each path As String In content.Attachments
            If IO.Directory.Exists(path) Then
                ' A folder can't be attached: it goes as a zip of its own.
                Dim zipPath As String = folder & IO.Path.GetFileName(path.TrimEnd("\"c, "/"c)) & ".zip"
                IO.Compression.ZipFile.CreateFromDirectory(path, zipPath)
                files.Add(zipPath)
            ElseIf RunSettings.CurrentResize <> "Original" AndAlso Not String.IsNullOrEmpty(RunSettings.CurrentResize) AndAlso isImage(path) Then
                files.Add(resizeImage(path, folder))
            Else
                files.Add(path)
            End If
        Next

        ' With zipping chosen, everything gathered so far goes into one Attachments.zip stored by
        ' file name only, including folder zips and resized copies. That archive alone then
        ' replaces the list.
        If RunSettings.CurrentZip AndAlso files.Count > 0 Then
            Dim zipPath As String = folder & "Attachments.zip"
            Using zip = IO.Compression.ZipFile.Open(zipPath, IO.Compression.ZipArchiveMode.Create)
                For Each path As String In files
                    IO.Compression.ZipFileExtensions.CreateEntryFromFile(zip, path, IO.Path.GetFileName(path))
                Next
            End Using
            files = New ArrayList(New String() {zipPath})
        End If

        Dim toHost As New ArrayList
        ' Choosing the file host sends every file there without a warning. Otherwise the union of
        ' files breaking the account policy and the user policy goes, each path once, and the user
        ' may cancel at the FileHostSwitchAlert.
        If RunSettings.CurrentFileHost Then
            toHost.AddRange(files)
        Else
            toHost = breaksPolicy(files, RunSettings.Account.FilePolicy)
            For Each path As String In breaksPolicy(files, RunSettings.UserPolicy)
                If Not toHost.Contains(path) Then toHost.Add(path)
            Next
            If toHost.Count > 0 AndAlso Not RunSettings.SuppressDropIOWarning Then
                ' While the form is disposing, ShowForm returns OK without showing the alert, and
                ' the upload then goes ahead.
                If ShowForm(New FileHostSwitchAlert, True) <> DialogResult.OK Then Return False
            End If
        End If

        ' Each uploaded file leaves the attachment list, and its address becomes its own line. For
        ' example, text "Hello" and one link L give "Hello", a blank line, then L and a line
        ' break; empty text gives just the links.
        Dim links As New StringBuilder
        For Each path As String In toHost
            links.AppendLine(uploadToFileHost(path))
            files.Remove(path)
        Next
        If links.Length > 0 Then content.Text = If(String.IsNullOrEmpty(content.Text), "", content.Text & vbCrLf & vbCrLf) & links.ToString

        ' The content's attachment list becomes this ArrayList, which holds only the files still
        ' to be attached.
        content.Attachments = files
        Return True
    End Function

    ''' <summary>
    ''' The files that break the policy: a banned type (also inside an archive of a type looked into),
    ''' an encrypted zip where none is allowed, or too large alone; all of them when together they are
    ''' too many or too large.
    ''' </summary>
    Private Shared Function breaksPolicy(ByVal files As ArrayList, ByVal policy As IFilePolicy) As ArrayList
        ' Each type, archive, size and count rule applies only when its policy flag is on;
        ' extensions are compared in lower case, including their dot.
        Dim broken As New ArrayList
        Dim total As Long = 0
        Dim banned As ArrayList = policy.BannedFileTypes
        For Each path As String In files
            Dim size As Long = New IO.FileInfo(path).Length
            total += size
            Dim ext As String = IO.Path.GetExtension(path).ToLower
            Dim explore As Boolean = policy.CheckFileTypes AndAlso policy.ExplorableArchiveTypes.Contains(ext)
            Dim encrypted As Boolean = False
            Dim inside As New ArrayList
            ' A zip is read only when the policy looks inside it or refuses encrypted ones.
            If ext = ".zip" AndAlso (explore OrElse Not policy.AllowEncryptedZip) Then inside = zipEntries(path, encrypted)
            If (policy.CheckFileTypes AndAlso banned.Contains(ext)) OrElse
               (explore AndAlso inside.Cast(Of String).Any(Function(n) banned.Contains(IO.Path.GetExtension(n).ToLower))) OrElse
               (encrypted AndAlso Not policy.AllowEncryptedZip) OrElse
               (policy.CheckIndividualSize AndAlso size > policy.IndividualSize * 1048576L) Then
                broken.Add(path)
            End If
        Next
        ' The total-size and count limits break the whole set: with MaxAttachments 5, six small
        ' files are all returned. A copy is returned because prepareAttachments removes uploaded
        ' paths from its own list while looping over this one.
        If (policy.CheckAllSize AndAlso total > policy.AllSize * 1048576L) OrElse
           (policy.CheckNumberAttachments AndAlso files.Count > policy.MaxAttachments) Then
            Return New ArrayList(files)
        End If
        Return broken
    End Function

    ''' <summary>
    ''' The names of a zip's entries, read from its central directory; encrypted is set when an entry
    ''' is encrypted (bit 0 of its flags).
    ''' </summary>
    Private Shared Function zipEntries(ByVal path As String, ByRef encrypted As Boolean) As ArrayList
        Dim names As New ArrayList
        Dim data() As Byte = IO.File.ReadAllBytes(path)
        ' The end of central directory record, found by its signature from the end.
        Dim i As Integer = data.Length - 22
        While i >= 0 AndAlso BitConverter.ToUInt32(data, i) <> &H6054B50UI
            i -= 1
        End While
        If i < 0 Then Return names
        ' As the ZIP format defines, offset 16 of the end record holds where the central directory
        ' starts, and offset 10 holds the total number of entries.
        Dim p As Integer = CInt(BitConverter.ToUInt32(data, i + 16))
        For n As Integer = 1 To BitConverter.ToUInt16(data, i + 10)
            ' Each central directory header is 46 bytes plus its name, extra field and comment;
            ' bytes 8, 28, 30 and 32 hold the flags and those three lengths. For example, a name
            ' of 8, extra of 24 and comment of 0 move p by 78. encrypted is only ever set to True,
            ' so callers start it at False.
            If (BitConverter.ToUInt16(data, p + 8) And 1) <> 0 Then encrypted = True
            Dim nameLength As Integer = BitConverter.ToUInt16(data, p + 28)
            names.Add(Encoding.UTF8.GetString(data, p + 46, nameLength))
            p += 46 + nameLength + BitConverter.ToUInt16(data, p + 30) + BitConverter.ToUInt16(data, p + 32)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Posts the file to the file host and returns the address it answers.
    ''' </summary>
    Private Shared Function uploadToFileHost(ByVal path As String) As String
        ' The file name is escaped into the query, the address passes through
        ' RunSettings.ResolveAddress, and the whole file is sent as the POST body. The reply body,
        ' decoded as UTF-8 and trimmed, becomes the link placed in the message.
        Using client As New Net.WebClient
            Dim url As String = RunSettings.ResolveAddress("http://files.vendor.example/upload?name=" & Uri.EscapeDataString(IO.Path.GetFileName(path)))
            Return Encoding.UTF8.GetString(client.UploadData(url, "POST", IO.File.ReadAllBytes(path))).Trim
        End Using
    End Function

    Private Shared Function isImage(ByVal path As String) As Boolean
        ' The match ignores case, so Photo.JPG counts; the file's content is not inspected.
        Return New String() {".jpg", ".jpeg", ".png", ".bmp", ".gif"}.Contains(IO.Path.GetExtension(path).ToLower)
    End Function

    ''' <summary>
    ''' A copy of the image in the working folder that fits the chosen size; smaller images keep
    ''' theirs. Large, Medium, Small and Smaller are the picker's 1280x1024 to 640x480.
    ''' </summary>
    Private Shared Function resizeImage(ByVal path As String, ByVal folder As String) As String
        Dim box As Size
        ' Any value other than Large, Medium or Small, including Smaller, gets the 640x480 box.
        Select Case RunSettings.CurrentResize
            Case "Large" : box = New Size(1280, 1024)
            Case "Medium" : box = New Size(1024, 768)
            Case "Small" : box = New Size(800, 600)
            Case Else : box = New Size(640, 480)
        End Select
        ' The copy keeps the original file name, placed in the working folder.
        Dim target As String = folder & IO.Path.GetFileName(path)
        ' Image.FromFile takes no backslash paths under Mono.
        Using original As System.Drawing.Image = System.Drawing.Image.FromFile(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
            ' "/" on integers is floating-point division in VB, so the ratios aren't truncated. A
            ' 4000x3000 photo at Large gives min(0.32, 0.341) = 0.32, and so 1280x960; a 600x400
            ' image scales by 1 and keeps its size.
            Dim scale As Double = Math.Min(1.0, Math.Min(box.Width / original.Width, box.Height / original.Height))
            Using resized As New Bitmap(original, CInt(original.Width * scale), CInt(original.Height * scale))
                ' Saving with the original's RawFormat keeps the copy in the same image format as
                ' its source.
                resized.Save(target.Replace("\"c, IO.Path.DirectorySeparatorChar), original.RawFormat)
            End Using
        End Using
        Return target
    End Function


    ''' <summary>
    ''' Runs on a worker thread for launches with no arguments or a short /MAILTO. The picker, if
    ''' shown, appears without its buttons, and the chosen account's DoReadMail does the rest.
    ''' </summary>
    Private Sub doReadMail()
        Try
            ' we need to account pick at this point
            If chooseAccount(False) Then
                RunSettings.Account.DoReadMail()
            End If

        Catch ex As Net.WebException
            ' Errors are reported as in doLogin and set exit code 100; Finally then ends the
            ' application.
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            ShowMessageBox(ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)
            End If

            Environment.ExitCode = 100 'cancel send

        Catch ex As ManagedException
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            ShowMessageBox(ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

            If RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)
            End If

            Environment.ExitCode = 100 'cancel send

        Catch ex As Exception
            RunSettings.WriteLog(RunSettings.LogLevels.Standard, ex.ToString)

            If RunSettings.ErrorAlertEnabled Or RunSettings.ForceDebug Then
                Dim ae As New ErrorAlert
                ShowForm(ae, True)
            Else
                ShowMessageBox(My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Environment.ExitCode = 100 'cancel send

        Finally
            ' The read-mail thread always ends the application, whether it succeeded or failed.
            ' Posted to the form's thread, as in doLogin.
            Me.BeginInvoke(New MethodInvoker(AddressOf Application.Exit))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The first update switches the bar to Continuous and zeroes it. Later updates only set Value,
    ''' which must lie within the bar's Minimum and Maximum or the ProgressBar setter throws.
    ''' </summary>
    Private Sub handleProgressUpdate(ByVal percentage As Integer)
        RunSettings.WriteLog("Entered handleProgressUpdate(percentage)")

        'handle progress update on main thread
        If Me.InvokeRequired Then
            RunSettings.WriteLog("Invoke is Required")
            Me.Invoke(hpud, New Object() {percentage})
        Else
            RunSettings.WriteLog("Invoke not required")

            If ProgressBar1.Style <> ProgressBarStyle.Continuous Then
                RunSettings.WriteLog("Setting style to continuous..")
                ProgressBar1.Style = ProgressBarStyle.Continuous
                ProgressBar1.Value = 0
            End If
            RunSettings.WriteLog("Setting progress..")
            ProgressBar1.Value = percentage
        End If
    End Sub

    ''' <summary>
    ''' Called from a worker, it first waits on m_reset for up to ShowAccountPickerTimeout seconds
    ''' (a setting of 5 waits 5000 ms), ending early when btnAccounts is clicked. It then runs
    ''' itself again on the UI thread and returns that result.
    ''' </summary>
    Private Function chooseAccount(showButtons As Boolean) As Boolean
        RunSettings.WriteLog("Entered chooseAccount(showButtons)")

        'account choice must take place on the main GUI dispatching thread - we block based on whether the timeout occurred
        If Me.InvokeRequired Then
            RunSettings.WriteLog("Invoke is Required")

            If RunSettings.Client.dl > 0 And Not RunSettings.AlwaysShowAccountPicker And RunSettings.CheckUIVisibility("UI.Handler.btnAccounts") Then
                m_reset.WaitOne(RunSettings.ShowAccountPickerTimeout * 1000, False)
            End If

            Return CType(Me.Invoke(cad, New Object() {showButtons}), Boolean)
        End If

        RunSettings.WriteLog("Invoke not required")
        ' get the current set of accounts:
        Dim accts As ArrayList = RunSettings.GetAccounts()
        RunSettings.WriteLog("Got Accounts")
        ' No accounts is fatal: the ManagedException reaches the calling worker's handler, which
        ' shows its message and sets exit code 100.
        If accts.Count = 0 Then
            RunSettings.WriteLog("No Accounts")
            Throw New ManagedException(My.Resources.NoAccounts)
        ElseIf (accts.Count = 1 Or RunSettings.Client.dl <= 0) And Not RunSettings.AlwaysShowAccountPicker Then
            RunSettings.WriteLog("Only one account")
            RunSettings.Account = RunSettings.GetAccount(RunSettings.DefaultAccount())
            RunSettings.WriteLog("Account is nothing?: " & CStr(RunSettings.Account Is Nothing))
            RunSettings.Factory = RunSettings.Account.Factory

            Return True
        Else
            Dim accountChosen As Boolean = False
            ' A checked accounts button, or a forced picker, opens the picker; otherwise the
            ' default account is taken, as after a timeout.
            If btnAccounts.Checked Or RunSettings.AlwaysShowAccountPicker Then
                RunSettings.WriteLog("Show picker")
                Accounts.AccountList = accts

                If Not showButtons Then
                    Accounts.HideButtons()
                End If

                Accounts.ShowDialog(Me)

                ' Closing the picker without an account cancels: the working folder is cleaned
                ' here and exit code 100 is set before returning False.
                If Accounts.Account Is Nothing Then
                    RunSettings.CleanupWorkingFolder()

                    Environment.ExitCode = 100 'cancel send
                    accountChosen = False
                Else
                    RunSettings.Account = Accounts.Account
                    RunSettings.Factory = Accounts.Account.Factory

                    accountChosen = True
                End If
            Else
                ' timed out  - default account
                RunSettings.WriteLog("Timed out waiting for account choice - using default")
                RunSettings.Account = RunSettings.GetAccount(RunSettings.DefaultAccount())
                RunSettings.Factory = RunSettings.Account.Factory

                accountChosen = True
            End If

            ' Whichever way the account was settled, the choice is over, so the button is hidden.
            setAccountButtonInvisibility()

            Return accountChosen
        End If
    End Function

    ''' <summary>
    ''' Callable from any thread; while the form is disposing, no box appears and OK is returned.
    ''' </summary>
    Public Function ShowMessageBox(ByVal text As [String], ByVal caption As [String], ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        If Me.InvokeRequired Then
            Return CType(Me.Invoke(smbd, New Object() {text, caption, buttons, icon}), DialogResult)
        Else
            If Me.Disposing Then
                Return DialogResult.OK
            Else
                Return MessageBox.Show(text, caption, buttons, icon)
            End If
        End If
    End Function

    ''' <summary>
    ''' Modal forms return their ShowDialog result, and modeless ones are shown and return None at
    ''' once. While the form is disposing, modal calls return OK and modeless calls show nothing.
    ''' </summary>
    Public Function ShowForm(ByVal frm As Form, ByVal modal As Boolean) As DialogResult
        If Me.InvokeRequired Then
            Return CType(Me.Invoke(sfd, New Object() {frm, modal}), DialogResult)
        Else
            If modal Then
                If Me.Disposing Then
                    Return DialogResult.OK
                Else
                    Return frm.ShowDialog()
                End If
            Else
                If Not Me.Disposing Then
                    frm.Show()
                End If
                Return DialogResult.None
            End If
        End If
    End Function

    ''' <summary>
    ''' Searches the open shell windows for an Internet Explorer window whose current host matches
    ''' the URL's host, ignoring case, and opens the URL from it by script. When none matches, it
    ''' starts a new 720x594 browser window. Any exception, such as a window location that isn't an
    ''' absolute URI, makes it return False.
    ''' </summary>
    Private Function handleIELaunch(ByVal url As Uri) As Boolean
        If Me.InvokeRequired Then
            Return CType(Me.Invoke(hield, New Object() {url}), Boolean)
        Else
            Try
                Dim shellWins As New ShellWindowsClass()

                Dim targetWin As InternetExplorer = Nothing

                For i As Integer = 0 To shellWins.Count - 1
                    Dim ie As InternetExplorer = CType(shellWins.Item(i), InternetExplorer)

                    If ie IsNot Nothing Then
                        If Not String.IsNullOrEmpty(ie.LocationURL) Then
                            Dim curTab As New Uri(ie.LocationURL)
                            If curTab.Host.ToLower() = url.Host.ToLower() Then
                                targetWin = ie
                                Exit For
                            End If
                        End If
                    End If
                Next
                If targetWin Is Nothing Then
                    'no tab, open a new window
                    Dim app As New InternetExplorer
                    app.MenuBar = False
                    app.StatusBar = True
                    app.ToolBar = 0
                    app.Width = 720
                    app.Height = 594
                    app.RegisterAsBrowser = True
                    app.Visible = True
                    app.Navigate2(url.AbsoluteUri)
                Else
                    'we open a new tab to broaden hijinx when a new federated login is needed
                    targetWin.Document.parentWindow.execScript("window.open ('" + url.AbsoluteUri + "','win1','width=720,height=594,location=0,menubar=0,scrollbars=1,status=1,toolbar=0,resizable=1');", "JScript")
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function


    ''' <summary>
    ''' Releases a worker waiting in chooseAccount, so the account decision is made without waiting
    ''' out the timeout.
    ''' </summary>
    Private Sub btnAccounts_Click(sender As Object, e As EventArgs) Handles btnAccounts.Click
        m_reset.Set()
    End Sub
End Class
