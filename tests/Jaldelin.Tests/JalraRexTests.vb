Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

''' <summary>
''' The mail handler run as the tray program, MAPI and mailto run it: the message lands in the
''' mail service through the default account.
''' </summary>
Public Class JalraRexTests

    ''' <summary>A new account, made the default (JalraRex takes it without a licence).</summary>
    Friend Shared Function Account(ByVal email As String) As IAccount
        Dim acc = Stand.AddAccount(email)
        RunSettings.SetDefaultAccount(acc.AccountID)
        Return acc
    End Function

    ''' <summary>A working folder as the tray's Send writes it: message.xml in a new &lt;AppData&gt;/Mapi2Xml/&lt;guid&gt;.</summary>
    Friend Shared Function Mapi(ByVal xml As String, ParamArray files() As String) As String
        Dim folder = IO.Path.Combine(Stand.ConfigDir, "Mapi2Xml", Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(folder)
        Dim att = String.Concat(files.Select(Function(f) "<attachment><![CDATA[" & f & "]]></attachment>"))
        IO.File.WriteAllText(IO.Path.Combine(folder, "message.xml"), "<message>" & xml & "<attachments>" & att & "</attachments></message>")
        Return folder
    End Function

    Friend Shared Function StartMapi(ByVal folder As String) As Process
        Return Stand.Start("JalraRex", "/MAPI """ & folder & """")
    End Function

    Friend Shared Function Draft(ByVal email As String) As JObject
        Return CType(Stand.Mailbox(email).Single, JObject)
    End Function

    Private Shared Function ended(ByVal p As Process) As Integer
        If Not p.WaitForExit(60000) Then p.Kill() : Return -1
        Return p.ExitCode
    End Function

    <Fact>
    Public Sub SendABasketDraftsEveryFileAndRemovesTheFolder()
        Dim acc = Account("basket@example.com")
        Dim files = {Stand.NewFile("photo.jpg", 300000), Stand.NewFile("notes.txt", 10), Stand.NewFile("data.bin", 5000)}
        Dim folder = Mapi("<recipients></recipients><subject></subject><text></text><config><zip>False</zip><fileHost>False</fileHost><resize>Original</resize><account>" & acc.AccountID.ToString & "</account></config>", files)
        Assert.Equal(0, ended(StartMapi(folder)))
        Dim att = Draft("basket@example.com")("attachments")
        Assert.Equal(files.Length, att.Count)
        For Each f In files
            Assert.Equal(IO.File.ReadAllBytes(f), Convert.FromBase64String(CStr(att.Single(Function(a) CStr(a("name")) = IO.Path.GetFileName(f))("contentBytes"))))
        Next
        Assert.False(IO.Directory.Exists(folder))
    End Sub

    <Fact>
    Public Sub MapiMessageKeepsItsRecipientsSubjectAndTextAndGetsTheAutoRecipients()
        Dim acc = Account("auto@example.com")
        RunSettings.SetAccountSettingValue(acc.AccountID, "AutoTo", "boss@example.com")
        Dim folder = Mapi("<recipients><recipient>a@example.com</recipient><recipient>b@example.com</recipient></recipients><subject>Report</subject><text>See below</text>")
        Assert.Equal(0, ended(StartMapi(folder)))
        Dim d = Draft("auto@example.com")
        Assert.Equal({"a@example.com", "b@example.com", "boss@example.com"}, d("toRecipients").Select(Function(r) CStr(r("emailAddress")("address"))))
        Assert.Equal("Report", CStr(d("subject")))
        Assert.Equal("See below", CStr(d("body")("content")))
    End Sub

    <Fact>
    Public Sub MailtoAddressesBecomeDrafts()
        Account("mailto@example.com")
        Assert.Equal(0, Stand.Run("JalraRex", "mailto:someone@example.com?subject=Hello", 60000))
        Assert.Equal(0, Stand.Run("JalraRex", "/MAILTO other@example.com", 60000))
        Dim box = Stand.Mailbox("mailto@example.com")
        Assert.Equal({"someone@example.com|Hello", "other@example.com|"}, box.Select(Function(m) CStr(m("toRecipients")(0)("emailAddress")("address")) & "|" & CStr(m("subject"))))
        Assert.True(box.All(Function(m) CBool(m("isDraft"))))
    End Sub

    <Fact>
    Public Sub AloneItOpensTheMailbox()
        Dim acc = Account("alone@example.com")
        Dim url = "https://outlook.office.com/mail/?alone=" & acc.AccountID.ToString("N")
        RunSettings.SetAccountSettingValue(acc.AccountID, "OWAurl", url)
        Assert.Equal(0, Stand.Run("JalraRex", "", 60000))
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(url) & " -> 200")))
    End Sub

    <Fact>
    Public Sub ClosingThePickerWithoutAnAccountCancels()
        Account("picker@example.com")
        RunSettings.AlwaysShowAccountPicker = True
        Try
            Dim folder = Mapi("<recipients>x@example.com</recipients><subject>picked</subject><text></text>")
            Using p = StartMapi(folder)
                Assert.True(Stand.CloseWindow("Choose an account"))
                Assert.Equal(100, ended(p))
            End Using
            Assert.False(IO.Directory.Exists(folder))
            Assert.Empty(Stand.Mailbox("picker@example.com"))
        Finally
            RunSettings.AlwaysShowAccountPicker = False
        End Try
    End Sub

    <Fact>
    Public Sub FilesBreakingTheUsersRulesGoToTheFileHostAfterTheWarning()
        Account("rules@example.com")
        Dim file = Stand.NewFile("notes.txt", 2000)
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", True)
        RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", ".txt;")
        Try
            Using p = StartMapi(Mapi("<recipients>x@example.com</recipients><subject>hosted</subject><text>Files:</text>", file))
                Assert.True(Stand.Keys("Files go to the file host", "Return"))
                Assert.Equal(0, ended(p))
            End Using
            Dim d = Draft("rules@example.com")
            Assert.Empty(d("attachments"))
            Dim link = Regex.Match(CStr(d("body")("content")), "http://files\.vendor\.example/f/\S+").Value
            Using c As New Net.WebClient
                Assert.Equal(IO.File.ReadAllBytes(file), c.DownloadData(RunSettings.ResolveAddress(link)))
            End Using
        Finally
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", "")
            RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", "")
        End Try
    End Sub

    ''' <summary>Too many files together: all go to the file host; cancelling at the warning sends nothing.</summary>
    <Fact>
    Public Sub FileHostRulesOnAllFilesAndCancellingAtTheWarning()
        Account("split@example.com")
        Dim files = {Stand.NewFile("one.txt", 100), Stand.NewFile("two.txt", 100)}
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", True)
        RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", 1)
        Try
            Dim folder = Mapi("<recipients>x@example.com</recipients><subject>cancelled</subject><text></text>", files)
            Using p = StartMapi(folder)
                Assert.True(Stand.Keys("Files go to the file host", "Escape"))
                Assert.Equal(100, ended(p))
            End Using
            Assert.False(IO.Directory.Exists(folder))
            Assert.Empty(Stand.Mailbox("split@example.com"))
            RunSettings.SuppressDropIOWarning = True
            Assert.Equal(0, ended(StartMapi(Mapi("<recipients>x@example.com</recipients><subject>all</subject><text></text>", files))))
            Dim d = Draft("split@example.com")
            Assert.Empty(d("attachments"))
            Assert.Equal(2, Regex.Matches(CStr(d("body")("content")), "/f/").Count)
        Finally
            RunSettings.SuppressDropIOWarning = False
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", "")
            RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", "")
        End Try
    End Sub

    <Fact>
    Public Sub TheSecurityPasswordIsAskedFirstAndCancellingEnds()
        Account("secure@example.com")
        RunSettings.ChangeSecurityPassword("secret", 1)
        Try
            Assert.False(RunSettings.Unlock("wrong"))
            Using p = Stand.Start("JalraRex", "/MAILTO locked@example.com")
                Assert.True(Stand.Keys("security password", "Escape"))
                Assert.NotEqual(-1, ended(p))
            End Using
            Assert.Empty(Stand.Mailbox("secure@example.com"))
        Finally
            RunSettings.ChangeSecurityPassword("", 0)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyPersonalAndOptionsEndAtOnce()
        Stand.Up()
        Assert.Equal(0, Stand.Run("JalraRex", "/APPLYPERSONAL", 20000))
        Assert.Equal(0, Stand.Run("JalraRex", "/OPTIONS", 20000))
    End Sub

End Class
