Imports Jaldelin.OWA

''' <summary>The Outlook-on-the-web plug-in as Options and JalraRex drive it.</summary>
Public Class OwaTests
    Inherits Kept

    Private Shared Function owa() As IFactory
        ' First throws if no factory has the internal name OWA.
        Return RunSettings.GetFactories().Cast(Of IFactory).First(Function(f) f.InternalName = "OWA")
    End Function

    ''' <summary>The account's page as Options opens it; allow(0): may Options save it.</summary>
    Private Shared Function page(acc As IAccount, allow() As Boolean) As ISettingsForm
        Dim sf = acc.Factory.GetSettingsFormClass()
        ' allow is a one-element array so the handler can write back what the caller reads.
        AddHandler sf.OnAllowSaveChange, Sub(a) allow(0) = a
        sf.Account = acc
        Return sf
    End Function

    ''' <summary>Answers AccountSetup: each address, Next, the error shown; closes it after 50 s.</summary>
    Private Shared Function setup(errors As List(Of String), ParamArray addresses() As String) As IDisposable
        Return Stand.Answer(Function(f) TypeOf f Is AccountSetup,
            Sub(f)
                ' The same box is reused for every address; each click's ErrorProvider text is
                ' recorded, empty when the address was accepted.
                Dim box = f.Controls.Find("txtEmailAddress", True)(0)
                For Each a In addresses
                    box.Text = a
                    CType(f.Controls.Find("btnNext", True)(0), Button).PerformClick()
                    errors.Add(CType(f, AccountSetup).ErrorProvider.GetError(box))
                Next
                Dim limit = DateTime.Now.AddSeconds(50)
                ' A second answer closes this form only after the limit, so Initialise can't wait
                ' on it forever.
                Stand.Answer(Function(x) x Is f AndAlso DateTime.Now > limit, Sub(x) x.Close())
            End Sub)
    End Function

    <Fact>
    Public Sub AddAnAccount()
        Stand.Up()
        Dim acc = RunSettings.CreateAccount(owa())
        Dim allow(0) As Boolean, errors As New List(Of String)
        Dim sf = page(acc, allow)
        Using setup(errors, "", "not-an-address", "added@x.com")
            sf.Initialise()
        End Using
        Assert.Equal({False, False, True}, errors.Select(Function(e) e = ""))
        Assert.True(allow(0) AndAlso sf.Save())
        RunSettings.SaveAccount(acc)
        Dim stored = RunSettings.GetAccountSettingValue(acc.AccountID, "Password")
        ' The stored password differs from its decrypted form, so it is not kept as plain text.
        Assert.NotEqual(RunSettings.Decrypt(stored), stored)
        Dim saved = RunSettings.GetAccount(acc.AccountID)
        ' Reloading from settings and signing in with stored credentials proves the saved account
        ' works on a fresh page.
        saved.Login(saved.Credentials)
        Dim again = page(saved, allow)
        again.Initialise()
        Assert.Equal("added@x.com", CType(Stand.Member(again, "lblEmail"), Label).Text)
    End Sub

    <Fact>
    Public Sub SignInWithoutACodeSavesNothing()
        Dim acc = Stand.AddAccount("denied@x.com")
        ' Email and password are joined so a change to either shows.
        Dim kept = Function() RunSettings.GetAccountSettingValue(acc.AccountID, "EmailAddress") & RunSettings.GetAccountSettingValue(acc.AccountID, "Password")
        Dim before = kept()
        Dim allow(0) As Boolean
        Dim sf = page(acc, allow)
        sf.Initialise()
        ' Only log text written after this point is searched.
        Dim since = Stand.Log("Jaldelin.log").Length
        Dim c As New Net.WebClient
        ' The stub is told to deny; Finally restores allow so later tests can sign in.
        c.DownloadString(Stand.Base & "/stub/signin?answer=deny")
        Try
            Using setup(New List(Of String), "other@x.com")
                ' The click handler is called directly through Stand.Member.
                Stand.Member(sf, "btnAuthorise_Click", Nothing, EventArgs.Empty)
            End Using
        Finally
            c.DownloadString(Stand.Base & "/stub/signin?answer=allow")
        End Try
        ' What Options' OK does, when the page allows it.
        If allow(0) Then sf.Save()
        Assert.Contains("Sign-in returned no code: access_denied", Stand.Log("Jaldelin.log").Substring(since))
        Assert.Equal(before, kept())
    End Sub

    <Fact>
    Public Sub CodeOrTokenNotIssuedIsRefused()
        Stand.Up()
        Dim client As New OAuthClient("tests", Nothing, New OWAService(New Uri("http://127.0.0.1:9/")))
        ' A code the service never issued is refused with a WebException.
        Assert.Throws(Of Net.WebException)(Sub() client.ProcessAuthorizationCode("forged"))
        Dim acc = RunSettings.CreateAccount(owa())
        RunSettings.SetAccountSettingValue(acc.AccountID, "Password", RunSettings.Encrypt("forged"))
        ' A stored token the service never issued makes Login throw ManagedException.
        Assert.Throws(Of ManagedException)(Sub() acc.Login(acc.Credentials))
    End Sub

    <Fact>
    Public Sub MessageLandsAsADraftThenOpens()
        Dim acc = Stand.AddAccount("draft@x.com")
        ' A 200000-byte and a 3-byte file must both arrive byte for byte.
        Dim files = {Stand.NewFile("big.bin", 200000), Stand.NewFile("small.txt", 3)}
        Dim msg = acc.Factory.GetMessageClass()
        msg.Account = acc
        msg.Content = New MessageContent With {.Recipients = "to1@x.com; to2@x.com", .CC = "cc@x.com", .Subject = "Draft", .Text = "Hello", .Attachments = New ArrayList(files)}
        Assert.True(msg.Send())
        Dim d = JalraRexTests.Draft("draft@x.com")
        ' To recipients come first, then CC.
        Assert.Equal({"to1@x.com", "to2@x.com", "cc@x.com"}, d("toRecipients").Concat(d("ccRecipients")).Select(Function(r) CStr(r("emailAddress")("address"))))
        Assert.Equal("Draft|Hello|True", CStr(d("subject")) & "|" & CStr(d("body")("content")) & "|" & CStr(d("isDraft")))
        JalraRexTests.Holds(d, files)
        ' After saving, the draft's webLink is opened, seen in browser.log.
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(CStr(d("webLink"))))))
    End Sub

    <Fact>
    Public Sub ModeAndCriteriaDecideWhatIsSent()
        Dim acc = CType(Stand.AddAccount("modes@x.com"), Account)
        ' Each case is mode|criteria|subject|recipients; Attachments is unmet since no files are
        ' sent, and the last case has no recipients.
        For Each c In {"AllSendToMulti||all|a@x.com", "SendWhenCriteriaMet|Recipients,Subject|met|a@x.com", "SendWhenCriteriaMet|Attachments|unmet|a@x.com", "AllSendToMulti||nobody|"}
            Dim v = c.Split("|"c)
            acc.ProcessingMode = [Enum].Parse(GetType(RunSettings.SendProcessingMode), v(0))
            acc.SendCriteria = SendCriteria.Parse(v(1))
            Dim msg = acc.Factory.GetMessageClass()
            msg.Account = acc
            msg.Content = New MessageContent With {.Subject = v(2), .Recipients = v(3)}
            msg.Send()
        Next
        ' Sent messages show isDraft False; the unmet and recipient-less ones stay drafts.
        Assert.Equal({"all|False", "met|False", "unmet|True", "nobody|True"}, Stand.Mailbox("modes@x.com").Select(Function(m) CStr(m("subject")) & "|" & CStr(m("isDraft"))))
    End Sub

    <Fact>
    Public Sub ReadMailOpensTheWebMailbox()
        Dim acc = Stand.AddAccount("read@x.com")
        Const url = "https://outlook.office.com/mail/?read"
        RunSettings.SetAccountSettingValue(acc.AccountID, "OWAurl", url)
        ' DoReadMail opens the account's OWAurl, checked in browser.log.
        acc.DoReadMail()
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(url) & " -> 200")))
    End Sub

    ''' <summary>Only the account's policy bans .bat files.</summary>
    <Fact>
    Public Sub TheAccountsFilePolicyIsWhatTheSendingChecksUse()
        JalraRexTests.Account("policy@x.com")
        ' No user policy is set here, so only the account's rules can send run.bat away.
        Dim files = {Stand.NewFile("run.bat", 100), Stand.NewFile("ok.txt", 100)}
        RunSettings.SuppressDropIOWarning = True
        Assert.Equal(0, JalraRexTests.Ended(JalraRexTests.Send(JalraRexTests.Mapi(JalraRexTests.Plain, files))))
        Dim d = JalraRexTests.Draft("policy@x.com")
        JalraRexTests.Holds(d, {files(1)})
        ' run.bat is replaced by a link ending in its name, while ok.txt stays attached.
        Assert.Contains("/run.bat", CStr(d("body")("content")))
    End Sub

End Class
