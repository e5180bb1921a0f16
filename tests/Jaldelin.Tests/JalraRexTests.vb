Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

''' <summary>JalraRex run as the tray program, MAPI and mailto run it.</summary>
Public Class JalraRexTests
    Inherits Kept
    ''' <summary>
    ''' Plain gives one recipient with an empty subject and body; Mapi wraps such a fragment in
    ''' &lt;message&gt; and appends the &lt;attachments&gt; element after it.
    ''' </summary>
    Friend Const Plain = "<recipients>x@x.com</recipients><subject/><text/>"

    ''' <summary>A new account made the default, which JalraRex takes.</summary>
    Friend Shared Function Account(email As String) As IAccount
        ' Once it is the default, a send with no picker lands in this account's mailbox, which
        ' Draft and Stand.Mailbox then read by the same address.
        Dim acc = Stand.AddAccount(email)
        RunSettings.SetDefaultAccount(acc.AccountID)
        Return acc
    End Function

    ''' <summary>A working folder as the tray's Send writes it.</summary>
    Friend Shared Function Mapi(xml As String, ParamArray files() As String) As String
        ' A fresh Guid folder under Mapi2Xml keeps every call's message.xml apart, so two sends in
        ' one test never share a folder; ThePickerChoosesOrCancels checks that a cancelled send
        ' deletes it.
        Dim folder = IO.Path.Combine(Stand.ConfigDir, "Mapi2Xml", Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(folder)
        ' Each path sits in CDATA so characters such as & or < need no escaping; with no files the
        ' element is an empty <attachments></attachments>. For example, Mapi(Plain, "a.txt")
        ' writes
        ' <message>…<text/><attachments><attachment><![CDATA[a.txt]]></attachment></attachments></message>.
        IO.File.WriteAllText(IO.Path.Combine(folder, "message.xml"), "<message>" & xml & "<attachments>" & String.Concat(files.Select(Function(f) "<attachment><![CDATA[" & f & "]]></attachment>")) & "</attachments></message>")
        Return folder
    End Function

    Friend Shared Function Send(folder As String) As Process
        ' The folder is quoted so a path with spaces reaches JalraRex as one argument; the process
        ' is returned unwaited so a test can answer its windows before calling Ended.
        Return Stand.Start("JalraRex", "/MAPI """ & folder & """")
    End Function

    Friend Shared Function Ended(p As Process) As Integer
        ' A run still going after 60 s is killed and reported as -1, which no test expects, so a
        ' hang fails the assert instead of stalling the suite; tests expect 0 for a finished send
        ' and 100 for a cancel or error.
        If Not p.WaitForExit(60000) Then p.Kill() : Return -1
        Return p.ExitCode
    End Function

    Friend Shared Function Draft(email As String) As JToken
        ' Single throws unless the mailbox holds exactly one message, so every caller also proves
        ' that just one draft was made.
        Return Stand.Mailbox(email).Single
    End Function

    ''' <summary>Just these files, byte for byte, in any order.</summary>
    Friend Shared Sub Holds(d As JToken, files() As String)
        ' Both sides become name followed by Base64 of the bytes, then are sorted, so order
        ' doesn't matter but a missing, extra, renamed or altered file fails; Holds(d, {}) passes
        ' only when nothing stayed attached.
        Assert.Equal(files.Select(Function(f) IO.Path.GetFileName(f) & Convert.ToBase64String(IO.File.ReadAllBytes(f))).OrderBy(Function(a) a), d("attachments").Select(Function(a) CStr(a("name")) & CStr(a("contentBytes"))).OrderBy(Function(a) a))
    End Sub

    Private Shared Function hosted(d As JToken) As MatchCollection
        ' Each match runs up to the next whitespace, giving one match per link the body carries to
        ' the file host.
        Return Regex.Matches(CStr(d("body")("content")), "http://files\.vendor\.example/f/\S+")
    End Function

    <Fact>
    Public Sub MapiMessageWithTheAutoRecipients()
        Dim acc = Account("auto@x.com")
        ' AutoTo is expected after the message's own recipients, in that order.
        RunSettings.SetAccountSettingValue(acc.AccountID, "AutoTo", "boss@x.com")
        Assert.Equal(0, Ended(Send(Mapi("<recipients><recipient>a@x.com</recipient><recipient>b@x.com</recipient></recipients><subject>Report</subject><text>See below</text>"))))
        Dim d = Draft("auto@x.com")
        Assert.Equal({"a@x.com", "b@x.com", "boss@x.com"}, d("toRecipients").Select(Function(r) CStr(r("emailAddress")("address"))))
        Assert.Equal("Report|See below", CStr(d("subject")) & "|" & CStr(d("body")("content")))
    End Sub

    <Fact>
    Public Sub MailtoAddressesBecomeDrafts()
        Account("mailto@x.com")
        ' A mailto: URL and /MAILTO with a bare address both become drafts; Stand.Run waits up to
        ' 60 s for the exit code.
        Assert.Equal(0, Stand.Run("JalraRex", "mailto:someone@x.com?subject=Hello", 60000))
        Assert.Equal(0, Stand.Run("JalraRex", "/MAILTO other@x.com", 60000))
        ' Mailbox order follows the order of the runs; the /MAILTO form carries no subject, so its
        ' middle field is empty.
        Assert.Equal({"someone@x.com|Hello|True", "other@x.com||True"}, Stand.Mailbox("mailto@x.com").Select(Function(m) CStr(m("toRecipients")(0)("emailAddress")("address")) & "|" & CStr(m("subject")) & "|" & CStr(m("isDraft"))))
    End Sub

    <Fact>
    Public Sub AloneOpensTheMailbox()
        Dim acc = Account("alone@x.com")
        Const url = "https://outlook.office.com/mail/?alone"
        RunSettings.SetAccountSettingValue(acc.AccountID, "OWAurl", url)
        Assert.Equal(0, Stand.Run("JalraRex", "", 60000))
        ' WaitFor polls browser.log until the resolved mailbox address shows as fetched with
        ' status 200.
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(url) & " -> 200")))
    End Sub

    <Fact>
    Public Sub ThePickerChoosesOrCancels()
        Account("picker@x.com")
        ' With this set the picker appears even though only one account exists.
        RunSettings.AlwaysShowAccountPicker = True
        Dim folder = Mapi(Plain)
        Using p = Send(folder)
            ' Closing the picker counts as cancelling: exit 100, the working folder removed and no
            ' draft written.
            Assert.True(Stand.CloseWindow("Choose an account"))
            Assert.Equal(100, Ended(p))
        End Using
        Assert.False(IO.Directory.Exists(folder))
        Assert.Empty(Stand.Mailbox("picker@x.com"))
        ' A second, new folder, since the first was removed by the cancel.
        Using p = Send(Mapi(Plain))
            ' Choose, where the picker's layout puts it: 303, 281 of its 360 x 306.
            Dim w = Geometry(Stand.Window("Choose an account"))
            ' Integer division scales the layout's point to the window's real size; a window 720
            ' wide is clicked 606 px from its left edge.
            ClickAt(w("X") + w("WIDTH") * 303 \ 360, w("Y") + w("HEIGHT") * 281 \ 306)
            Assert.Equal(0, Ended(p))
        End Using
        Assert.Equal("x@x.com", CStr(Draft("picker@x.com")("toRecipients")(0)("emailAddress")("address")))
    End Sub

    ''' <summary>
    ''' The user's rules: a banned type, a zip holding one (looked inside) and an encrypted zip go to
    ''' the file host; a zip holding nothing banned stays attached.
    ''' </summary>
    <Fact>
    Public Sub UsersRulesSendFilesToTheFileHost()
        Account("rules@x.com")
        ' notes.txt is sent away because .txt is on the banned list.
        Dim file = Stand.NewFile("notes.txt", 2000)
        ' tools.zip holds a banned .exe, found only because archives are looked inside; secret.zip
        ' is refused as encrypted; plain.zip holds only a .doc and stays attached.
        Dim zips = {zip("tools.zip", "bin/setup.exe", False), zip("secret.zip", "a.doc", True), zip("plain.zip", "readme.doc", False)}
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", True)
        RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", ".txt;.exe;")
        RunSettings.UserPolicy.SetSettingValue("FileHost.LookInsideArchives", True)
        RunSettings.UserPolicy.SetSettingValue("FileHost.AllowEncryptedZip", False)
        Using p = Send(Mapi(Plain, {file}.Concat(zips).ToArray))
            ' Return accepts the warning, letting the send go on.
            Assert.True(Stand.Keys("Files go to the file host", "Return"))
            Assert.Equal(0, Ended(p))
        End Using
        Dim d = Draft("rules@x.com")
        Holds(d, {zips(2)})
        ' Each link is resolved to the address the tests serve and downloaded; the contents must
        ' match notes.txt, tools.zip and secret.zip in that order, so links follow the attachment
        ' order.
        Dim links = hosted(d).Cast(Of Match).Select(Function(m) RunSettings.ResolveAddress(m.Value)).ToArray
        Assert.Equal({file, zips(0), zips(1)}.Select(Function(f) Convert.ToBase64String(IO.File.ReadAllBytes(f))), links.Select(Function(l) Convert.ToBase64String(New Net.WebClient().DownloadData(l))))
    End Sub

    ''' <summary>A zip of its own holding one entry; encrypted sets the entry's encrypted flag, as a zip program does.</summary>
    Private Shared Function zip(name As String, entry As String, encrypted As Boolean) As String
        Dim path = Stand.NewFile(name, 1)
        ' ZipArchiveMode.Create fails on an existing file, so the file NewFile made is deleted
        ' first and only its path is kept.
        IO.File.Delete(path)
        Using z = IO.Compression.ZipFile.Open(path, IO.Compression.ZipArchiveMode.Create)
            ' Disposing the archive writes its central directory, so patching must wait until both
            ' Using blocks end.
            Using w As New IO.StreamWriter(z.CreateEntry(entry).Open())
                w.Write("content")
            End Using
        End Using
        If encrypted Then
            Dim data = IO.File.ReadAllBytes(path)
            ' Stopping at Length - 4 keeps i + 3 inside the array; with a single entry there is a
            ' single central record to mark, and bit 0 of its flags means encrypted in the zip
            ' format while the stored bytes stay plain.
            For i = 0 To data.Length - 4
                ' The central directory record's flags, after its signature PK 1 2 and two versions.
                If data(i) = &H50 AndAlso data(i + 1) = &H4B AndAlso data(i + 2) = 1 AndAlso data(i + 3) = 2 Then data(i + 8) = data(i + 8) Or CByte(1)
            Next
            IO.File.WriteAllBytes(path, data)
        End If
        Return path
    End Function

    ''' <summary>Cancel at the warning: nothing sent; too many files: all to the file host.</summary>
    <Fact>
    Public Sub FileHostWarningCancelAndRulesOnAllFiles()
        Account("split@x.com")
        Dim files = {Stand.NewFile("one.txt", 100), Stand.NewFile("two.txt", 100)}
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", True)
        ' Two attachments exceed the limit of one.
        RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", 1)
        Using p = Send(Mapi(Plain, files))
            ' Escape cancels at the warning: exit 100 and an empty mailbox.
            Assert.True(Stand.Keys("Files go to the file host", "Escape"))
            Assert.Equal(100, Ended(p))
        End Using
        Assert.Empty(Stand.Mailbox("split@x.com"))
        ' With the warning suppressed the same send finishes without any key presses.
        RunSettings.SuppressDropIOWarning = True
        Assert.Equal(0, Ended(Send(Mapi(Plain, files))))
        Dim d = Draft("split@x.com")
        ' Both files go to the host, not only the one past the limit.
        Holds(d, {})
        Assert.Equal(2, hosted(d).Count)
    End Sub

    ''' <summary>
    ''' At security level 1 with no security settings JalraRex has a password set (the account must
    ''' then sign in again); later runs ask for it, and Cancel ends the send with 100.
    ''' </summary>
    <Fact>
    Public Sub SecurityPasswordIsSetThenAskedAndCancelEnds()
        Account("secure@x.com")
        RunSettings.UserSecurityLevel = 1
        ' An empty nonce and level 1 make the first run ask for a new password, typed twice with
        ' Tab between the boxes.
        RunSettings.SetSettingValue("SecurityNonce", "")
        Using p = Stand.Start("JalraRex", "/MAILTO locked@x.com")
            Assert.True(Stand.Keys("set security password", "s e c r e t Tab s e c r e t Return"))
            ' After the password is set an Error dialog follows and the run ends with 100, as the
            ' account must sign in again.
            Assert.True(Stand.Keys("^Error$", "Return"))
            Assert.Equal(100, Ended(p))
        End Using
        Assert.True(RunSettings.SecurityNonceExists)
        Using p = Stand.Start("JalraRex", "/MAILTO locked@x.com")
            ' The second run asks for the password now set; Escape cancels it.
            Assert.True(Stand.Keys("security password$", "Escape"))
            Assert.Equal(100, Ended(p))
        End Using
        Assert.Empty(Stand.Mailbox("secure@x.com"))
    End Sub

    ''' <summary>The sign-in service can't be reached: the network's own message, not a call to set the account up again.</summary>
    <Fact>
    Public Sub NoConnectionShowsTheNetworkMessage()
        Account("offline@x.com")
        ' The sign-in address points to a free local port, so the connection itself fails.
        RunSettings.SetSettingValue("Address.login.microsoftonline.com", "http://127.0.0.1:" & Stand.freePort())
        Using p = Stand.Start("JalraRex", "/MAILTO someone@x.com")
            Assert.True(Stand.Keys("^Error$", "Return"))
            Assert.Equal(100, Ended(p))
            ' Only lines tagged with this process id count, so log lines from other runs can't
            ' satisfy the asserts.
            Dim logged = Stand.Log("Jaldelin.log").Split(vbLf).Where(Function(l) l.Contains("[" & p.Id & "]")).ToArray
            Assert.Contains(logged, Function(l) l.Contains("Standard: System.Net.WebException"))
            Assert.DoesNotContain(logged, Function(l) l.Contains("ManagedException"))
        End Using
    End Sub

    <Fact>
    Public Sub ApplyPersonalAndOptionsEndAtOnce()
        ' These switches finish without any sending, so 20 s is allowed.
        Assert.Equal(0, Stand.Run("JalraRex", "/APPLYPERSONAL", 20000))
        Assert.Equal(0, Stand.Run("JalraRex", "/OPTIONS", 20000))
    End Sub

End Class
