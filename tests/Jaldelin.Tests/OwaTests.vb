Imports System.Net
Imports Jaldelin.OWA

''' <summary>The Outlook-on-the-web plug-in driven as Options and JalraRex drive it.</summary>
Public Class OwaTests

    ''' <summary>The account's page as Options opens it; allow(0) keeps what it last said of saving.</summary>
    Private Shared Function page(ByVal acc As IAccount, ByVal allow() As Boolean) As ISettingsForm
        Dim sf = acc.Factory.GetSettingsFormClass()
        AddHandler sf.OnAllowSaveChange, Sub(a) allow(0) = a
        sf.Account = acc
        Return sf
    End Function

    ''' <summary>Answers AccountSetup with each address and Next; errors gets the error shown after each.</summary>
    Private Shared Function setup(ByVal errors As List(Of String), ParamArray addresses() As String) As IDisposable
        Return Stand.Answer(Function(f) TypeOf f Is AccountSetup,
            Sub(f)
                Dim box = f.Controls.Find("txtEmailAddress", True)(0)
                For Each a In addresses
                    box.Text = a
                    CType(f.Controls.Find("btnNext", True)(0), Button).PerformClick()
                    errors.Add(CType(f, AccountSetup).ErrorProvider.GetError(box))
                Next
                ' No sign-in within a minute: give up.
                Dim t As New Windows.Forms.Timer With {.Interval = 60000, .Enabled = True}
                AddHandler t.Tick, Sub()
                                       t.Dispose()
                                       f.Close()
                                   End Sub
            End Sub)
    End Function

    <Fact>
    Public Sub AddAccountSignsInThroughTheBrowserAndKeepsTheTokenEncrypted()
        Stand.Up()
        Dim acc = RunSettings.CreateAccount(RunSettings.GetFactories().Cast(Of IFactory).First(Function(f) f.InternalName = "OWA"))
        Dim allow(0) As Boolean, errors As New List(Of String)
        Dim sf = page(acc, allow)
        Using setup(errors, "", "not-an-address", "added@example.com")
            sf.Initialise()
        End Using
        Assert.NotEqual("", errors(0))
        Assert.NotEqual("", errors(1))
        Assert.Equal("", errors(2))
        Assert.True(allow(0))
        Assert.True(sf.Save())
        RunSettings.SaveAccount(acc)
        Dim stored = RunSettings.GetAccountSettingValue(acc.AccountID, "Password")
        Assert.NotEqual(RunSettings.Decrypt(stored), stored)
        Dim saved = RunSettings.GetAccount(acc.AccountID)
        Assert.Contains("mail", saved.Login(saved.Credentials))
        Dim again = page(saved, allow)
        again.Initialise()
        Assert.Equal("added@example.com", CType(Stand.Member(again, "lblEmail"), Label).Text)
    End Sub

    <Fact>
    Public Sub SignInWithoutACodeSavesNothing()
        Dim acc = Stand.AddAccount("denied@example.com")
        Dim secret = RunSettings.GetAccountSettingValue(acc.AccountID, "Password")
        Dim allow(0) As Boolean
        Dim sf = page(RunSettings.GetAccount(acc.AccountID), allow)
        sf.Initialise()
        Using c As New WebClient, host As New Form
            host.Controls.Add(CType(sf, Control))
            host.Show()
            Try
                c.DownloadString(Stand.Base & "/stub/signin?answer=deny")
                Using setup(New List(Of String), "other@example.com")
                    CType(Stand.Member(sf, "btnAuthorise"), Button).PerformClick()
                End Using
            Finally
                c.DownloadString(Stand.Base & "/stub/signin?answer=allow")
            End Try
        End Using
        Assert.False(allow(0))
        Assert.Equal("denied@example.com", RunSettings.GetAccountSettingValue(acc.AccountID, "EmailAddress"))
        Assert.Equal(secret, RunSettings.GetAccountSettingValue(acc.AccountID, "Password"))
    End Sub

    <Fact>
    Public Sub TheServiceRefusesACodeOrTokenItDidNotIssue()
        Stand.Up()
        Dim client As New OAuthClient("tests", Nothing, New OWAService(New Uri("http://127.0.0.1:9/")))
        Assert.Throws(Of WebException)(Sub() client.ProcessAuthorizationCode("forged"))
        Dim acc = RunSettings.CreateAccount(RunSettings.GetFactories().Cast(Of IFactory).First(Function(f) f.InternalName = "OWA"))
        RunSettings.SetAccountSettingValue(acc.AccountID, "Password", RunSettings.Encrypt("forged"))
        Assert.Throws(Of ManagedException)(Sub() acc.Login(acc.Credentials))
    End Sub

    <Fact>
    Public Sub AMessageLandsAsADraftWithEveryAttachmentThenOpens()
        Dim acc = Stand.AddAccount("draft@example.com")
        Dim files = {Stand.NewFile("big.bin", 200000), Stand.NewFile("small.txt", 3)}
        Dim msg = acc.Factory.GetMessageClass()
        msg.Account = acc
        msg.Content = New MessageContent With {.Recipients = "to1@example.com; to2@example.com", .CC = "cc@example.com", .Subject = "Draft", .Text = "Hello", .Attachments = New ArrayList(files)}
        Assert.True(msg.Send())
        Dim d = JalraRexTests.Draft("draft@example.com")
        Assert.True(CBool(d("isDraft")))
        Assert.Equal({"to1@example.com", "to2@example.com", "cc@example.com"}, d("toRecipients").Concat(d("ccRecipients")).Select(Function(r) CStr(r("emailAddress")("address"))))
        Assert.Equal("Draft|Hello", CStr(d("subject")) & "|" & CStr(d("body")("content")))
        For Each f In files
            Assert.Equal(IO.File.ReadAllBytes(f), Convert.FromBase64String(CStr(d("attachments").Single(Function(a) CStr(a("name")) = IO.Path.GetFileName(f))("contentBytes"))))
        Next
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(CStr(d("webLink"))))))
    End Sub

    <Fact>
    Public Sub ProcessingModeAndCriteriaDecideWhatIsSent()
        Dim acc = CType(Stand.AddAccount("modes@example.com"), Account)
        acc.LaunchMail = False
        For Each c In {"AllSendToMulti||all|a@example.com", "SendWhenCriteriaMet|Recipients,Subject|met|a@example.com",
                       "SendWhenCriteriaMet|Attachments|unmet|a@example.com", "AllSendToMulti||nobody|", "DraftAll||draft|a@example.com"}
            Dim v = c.Split("|"c)
            acc.ProcessingMode = CType([Enum].Parse(GetType(RunSettings.SendProcessingMode), v(0)), RunSettings.SendProcessingMode)
            acc.SendCriteria = SendCriteria.Parse(v(1))
            Dim msg = acc.Factory.GetMessageClass()
            msg.Account = acc
            msg.Content = New MessageContent With {.Subject = v(2), .Recipients = v(3)}
            msg.Send()
        Next
        Dim box = Stand.Mailbox("modes@example.com")
        Assert.Equal(5, box.Count)
        Assert.Equal({"all", "met"}, box.Where(Function(m) Not CBool(m("isDraft"))).Select(Function(m) CStr(m("subject"))))
    End Sub

    <Fact>
    Public Sub ReadMailOpensTheWebMailbox()
        Dim acc = Stand.AddAccount("read@example.com")
        Dim url = "https://outlook.office.com/mail/?read=" & acc.AccountID.ToString("N")
        RunSettings.SetAccountSettingValue(acc.AccountID, "OWAurl", url)
        acc.DoReadMail()
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(url) & " -> 200")))
    End Sub

    ''' <summary>The user's rules are off: only the account's policy bans the .bat file.</summary>
    <Fact>
    Public Sub TheAccountsFilePolicyIsWhatTheSendingChecksUse()
        JalraRexTests.Account("policy@example.com")
        Dim files = {Stand.NewFile("run.bat", 100), Stand.NewFile("ok.txt", 100)}
        RunSettings.SuppressDropIOWarning = True
        Try
            Assert.Equal(0, Stand.Run("JalraRex", "/MAPI """ & JalraRexTests.Mapi("<recipients>x@example.com</recipients><subject>p</subject><text></text>", files) & """", 60000))
        Finally
            RunSettings.SuppressDropIOWarning = False
        End Try
        Dim d = JalraRexTests.Draft("policy@example.com")
        Assert.Equal({"ok.txt"}, d("attachments").Select(Function(a) CStr(a("name"))))
        Assert.Contains("/run.bat", CStr(d("body")("content")))
    End Sub

End Class
