Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

''' <summary>JalraRex run as the tray program, MAPI and mailto run it.</summary>
Public Class JalraRexTests
    Friend Const Plain = "<recipients>x@x.com</recipients><subject/><text/>"

    ''' <summary>A new account made the default, which JalraRex takes.</summary>
    Friend Shared Function Account(email As String) As IAccount
        Dim acc = Stand.AddAccount(email)
        RunSettings.SetDefaultAccount(acc.AccountID)
        Return acc
    End Function

    ''' <summary>A working folder as the tray's Send writes it.</summary>
    Friend Shared Function Mapi(xml As String, ParamArray files() As String) As String
        Dim folder = IO.Path.Combine(Stand.ConfigDir, "Mapi2Xml", Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "message.xml"), "<message>" & xml & "<attachments>" & String.Concat(files.Select(Function(f) "<attachment><![CDATA[" & f & "]]></attachment>")) & "</attachments></message>")
        Return folder
    End Function

    Friend Shared Function Send(folder As String) As Process
        Return Stand.Start("JalraRex", "/MAPI """ & folder & """")
    End Function

    Friend Shared Function Ended(p As Process) As Integer
        If Not p.WaitForExit(60000) Then p.Kill() : Return -1
        Return p.ExitCode
    End Function

    Friend Shared Function Draft(email As String) As JToken
        Return Stand.Mailbox(email).Single
    End Function

    ''' <summary>Just these files, byte for byte.</summary>
    Friend Shared Sub Holds(d As JToken, files() As String)
        Assert.Equal(files.Select(Function(f) IO.Path.GetFileName(f) & Convert.ToBase64String(IO.File.ReadAllBytes(f))), d("attachments").Select(Function(a) CStr(a("name")) & CStr(a("contentBytes"))))
    End Sub

    Private Shared Function hosted(d As JToken) As MatchCollection
        Return Regex.Matches(CStr(d("body")("content")), "http://files\.vendor\.example/f/\S+")
    End Function

    <Fact>
    Public Sub SendABasket()
        Dim acc = Account("basket@x.com")
        Dim files = {Stand.NewFile("photo.jpg", 300000), Stand.NewFile("notes.txt", 10)}
        Dim folder = Mapi("<recipients/><subject/><text/><config><zip>False</zip><fileHost>False</fileHost><resize>Original</resize><account>" & acc.AccountID.ToString & "</account></config>", files)
        Assert.Equal(0, Ended(Send(folder)))
        Holds(Draft("basket@x.com"), files)
        Assert.False(IO.Directory.Exists(folder))
    End Sub

    <Fact>
    Public Sub MapiMessageWithTheAutoRecipients()
        Dim acc = Account("auto@x.com")
        RunSettings.SetAccountSettingValue(acc.AccountID, "AutoTo", "boss@x.com")
        Assert.Equal(0, Ended(Send(Mapi("<recipients><recipient>a@x.com</recipient><recipient>b@x.com</recipient></recipients><subject>Report</subject><text>See below</text>"))))
        Dim d = Draft("auto@x.com")
        Assert.Equal({"a@x.com", "b@x.com", "boss@x.com"}, d("toRecipients").Select(Function(r) CStr(r("emailAddress")("address"))))
        Assert.Equal("Report|See below", CStr(d("subject")) & "|" & CStr(d("body")("content")))
    End Sub

    <Fact>
    Public Sub MailtoAddressesBecomeDrafts()
        Account("mailto@x.com")
        Assert.Equal(0, Stand.Run("JalraRex", "mailto:someone@x.com?subject=Hello", 60000))
        Assert.Equal(0, Stand.Run("JalraRex", "/MAILTO other@x.com", 60000))
        Assert.Equal({"someone@x.com|Hello|True", "other@x.com||True"}, Stand.Mailbox("mailto@x.com").Select(Function(m) CStr(m("toRecipients")(0)("emailAddress")("address")) & "|" & CStr(m("subject")) & "|" & CStr(m("isDraft"))))
    End Sub

    <Fact>
    Public Sub AloneOpensTheMailbox()
        Dim acc = Account("alone@x.com")
        Const url = "https://outlook.office.com/mail/?alone"
        RunSettings.SetAccountSettingValue(acc.AccountID, "OWAurl", url)
        Assert.Equal(0, Stand.Run("JalraRex", "", 60000))
        Assert.True(Stand.WaitFor(Function() Stand.Log("browser.log").Contains(RunSettings.ResolveAddress(url) & " -> 200")))
    End Sub

    <Fact>
    Public Sub ThePickerChoosesOrCancels()
        Using Stand.Keep()
            Account("picker@x.com")
            RunSettings.AlwaysShowAccountPicker = True
            Dim folder = Mapi(Plain)
            Using p = Send(folder)
                Assert.True(Stand.CloseWindow("Choose an account"))
                Assert.Equal(100, Ended(p))
            End Using
            Assert.False(IO.Directory.Exists(folder))
            Assert.Empty(Stand.Mailbox("picker@x.com"))
            Using p = Send(Mapi(Plain))
                ' Choose, where the picker's layout puts it: 303, 281 of its 360 x 306.
                Dim id = Stand.Window("Choose an account")
                Dim size = Process.Start(New ProcessStartInfo("xdotool", "getwindowgeometry --shell " & id) With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd
                Dim w = CInt(Regex.Match(size, "WIDTH=(\d+)").Groups(1).Value), h = CInt(Regex.Match(size, "HEIGHT=(\d+)").Groups(1).Value)
                Process.Start(New ProcessStartInfo("xdotool", String.Format("mousemove --window {0} {1} {2} click 1", id, w * 303 \ 360, h * 281 \ 306)) With {.UseShellExecute = False}).WaitForExit()
                Assert.Equal(0, Ended(p))
            End Using
            Assert.Equal("x@x.com", CStr(Draft("picker@x.com")("toRecipients")(0)("emailAddress")("address")))
        End Using
    End Sub

    <Fact>
    Public Sub UsersRulesSendFilesToTheFileHost()
        Using Stand.Keep()
            Account("rules@x.com")
            Dim file = Stand.NewFile("notes.txt", 2000)
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", True)
            RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", ".txt;")
            Using p = Send(Mapi(Plain, file))
                Assert.True(Stand.Keys("Files go to the file host", "Return"))
                Assert.Equal(0, Ended(p))
            End Using
            Dim d = Draft("rules@x.com")
            Holds(d, {})
            Assert.Equal(IO.File.ReadAllBytes(file), New Net.WebClient().DownloadData(RunSettings.ResolveAddress(hosted(d)(0).Value)))
        End Using
    End Sub

    ''' <summary>Cancel at the warning: nothing sent; too many files: all to the file host.</summary>
    <Fact>
    Public Sub FileHostWarningCancelAndRulesOnAllFiles()
        Using Stand.Keep()
            Account("split@x.com")
            Dim files = {Stand.NewFile("one.txt", 100), Stand.NewFile("two.txt", 100)}
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", True)
            RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", 1)
            Using p = Send(Mapi(Plain, files))
                Assert.True(Stand.Keys("Files go to the file host", "Escape"))
                Assert.Equal(100, Ended(p))
            End Using
            Assert.Empty(Stand.Mailbox("split@x.com"))
            RunSettings.SuppressDropIOWarning = True
            Assert.Equal(0, Ended(Send(Mapi(Plain, files))))
            Dim d = Draft("split@x.com")
            Holds(d, {})
            Assert.Equal(2, hosted(d).Count)
        End Using
    End Sub

    <Fact>
    Public Sub SecurityPasswordFirstCancelEnds()
        Account("secure@x.com")
        RunSettings.ChangeSecurityPassword("secret", 1)
        Try
            Assert.False(RunSettings.Unlock("wrong"))
            Using p = Stand.Start("JalraRex", "/MAILTO locked@x.com")
                Assert.True(Stand.Keys("security password", "Escape"))
                Assert.NotEqual(-1, Ended(p))
            End Using
            Assert.Empty(Stand.Mailbox("secure@x.com"))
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
