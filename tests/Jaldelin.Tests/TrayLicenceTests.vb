Imports System.Net

''' <summary>About, the update check and the licence, which stays unregistered.</summary>
Public Class TrayLicenceTests
    Inherits Kept

    ''' <summary>From now on: whether the stand-in browser fetched an address holding the text.</summary>
    Private Shared Function browser() As Func(Of String, Boolean)
        ' The log's length now marks where this test starts reading, so fetches left by earlier
        ' tests never match; the returned function then waits up to WaitFor's default 20 s for the
        ' text to appear after that point.
        Dim since = Stand.Log("browser.log").Length
        Return Function(text) Stand.WaitFor(Function() Stand.Log("browser.log").Substring(since).Contains(text))
    End Function

    ''' <summary>What the services on the port answer at the path; "" while they do not.</summary>
    Private Shared Function served(path As String, Optional port As Integer = 0) As String
        Try
            Using c As New WebClient
                ' A port of 0 asks the stand's own services; any other port reaches a second
                ' instance, such as one started to report a newer version.
                Return c.DownloadString("http://127.0.0.1:" & If(port = 0, Stand.Port, port) & path)
            End Using
        Catch ex As WebException
            ' A refused connection and an error status both read as "", so a WaitFor loop can poll
            ' until the services answer.
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub AboutShowsVersionYearSiteAndTellsUpToDate()
        Using m = Started()
            Dim seen = browser(), shown = ""
            Dim said = Reply(DialogResult.OK)
            Answer(Of AboutForm)(Sub(f)
                Dim a = Part(f, "ctrlAbout")
                ' The three parts are joined with spaces so each can be checked alone: the version
                ' followed by a space, the year followed by a space, and "False" at the end for
                ' the hidden expiry date.
                shown = Part(a, "lblVersion").Text & " " & Part(a, "lblCopyright").Text & " " & Part(a, "lblExpiresDate").Visible
                Part(a, "lblLink_LinkClicked", Nothing, Nothing)
                Click(a, "btnUpdates")
                Click(f, "btnClose")
            End Sub)
            Click(m, "AboutToolStripMenuItem")
            Assert.Contains(GetType(RunSettings).Assembly.GetName.Version.ToString & " ", shown)
            Assert.Contains(Now.Year & " ", shown)
            Assert.EndsWith("False", shown)
            Assert.StartsWith("You have the newest version", said.Value)
            Assert.True(seen(Stand.Base & "/ -> 200"))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheckOffersNewerAndIsSilentWhenUpToDate()
        Dim shown = ""
        Using t = Stand.Answer(AddressOf IsBox, Sub(f)
            shown = f.Text
            f.Close()
        End Sub)
            RunSettings.UpdateCheck()
        End Using
        Assert.Empty(shown)
        Dim port = Stand.freePort(), seen = browser()
        Using newer = Stand.Start("StubServices", port & " --newest 9.9.9.9")
            Try
                ' The new process answers only after it has started, so the test waits for it
                ' before pointing the check at it.
                Assert.True(Stand.WaitFor(Function() served("/update/version", port) = "9.9.9.9"))
                RunSettings.SetSettingValue("Address.www.vendor.example", "http://127.0.0.1:" & port)
                Dim said = Reply(DialogResult.Yes)
                RunSettings.UpdateCheck()
                Assert.Contains("(9.9.9.9)", said.Value)
                Assert.True(seen("127.0.0.1:" & port & "/download/ -> 200"))
            Finally
                ' Killed in Finally so a failed assertion does not leave the second instance
                ' running on its port.
                newer.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnregisteredOffersPurchaseAndLocksExtras()
        Using m = Started(2)
            Assert.True(Part(m, "tsbPurchase").Available AndAlso Part(m, "UpgradeToolStripMenuItem").Available)
            Dim b = Basket(m)
            ' Or evaluates both sides, so the assertion holds only when both buttons are disabled.
            Assert.False(Part(b, "btnZip").Enabled Or Part(b, "btnResize").Enabled)
            Assert.NotEmpty(Part(b, "tTip").GetToolTip(Part(b, "btnResize")))
            ' The account list must hold exactly one item, tagged with the default account's ID.
            Assert.Equal({RunSettings.DefaultAccount.ToString}, CType(Part(b, "Accounts").Items, IEnumerable).Cast(Of Object).Select(Function(i) CStr(i.Tag)))
            Dim seen = browser()
            Click(m, "UpgradeToolStripMenuItem")
            Assert.True(seen("/buy-now/ -> 200"))
        End Using
    End Sub

    <Fact>
    Public Sub ActivateChecksAndCleansCodesAndShowsRefusal()
        ' Split gives one more piece than there are matches, so sent counts activation requests
        ' plus one; only its difference from before is compared.
        Dim sent = Function() served("/stub/log").Split({"licence activation"}, StringSplitOptions.None).Length, before = sent()
        Dim bad, said, marked As Object
        Answer(Of Activate)(Sub(f)
            ' Nine groups with a one-character tail; this code must be refused without a request,
            ' and the box's text must equal the error marked on the field.
            Part(f, "txtCode").Text = "abcd-1234-EFGH-5678-ijkl-9012-MNOP-3456-q"
            bad = Reply(DialogResult.OK)
            Click(f, "btnActivate")
            marked = Part(f, "errProv").GetError(Part(f, "txtCode"))
            ' Eight groups of four; the hyphens are stripped and the letter case is kept before
            ' sending, as the services' log shows.
            Part(f, "txtCode").Text = "abcd-EFGH-1234-5678-ijkl-MNOP-9012-qrst"
            said = Reply(DialogResult.OK)
            Click(f, "btnActivate")
            f.Close()
        End Sub)
        ' The Activate dialog is reached through the Subscribe panel's enter-code button, and the
        ' answer registered above acts on it.
        Using s As New Subscribe
            Click(s, "btnEnterCode")
        End Using
        Assert.Equal(bad.Value, marked)
        Assert.Equal("This activation code is not valid.", said.Value)
        ' Exactly one more request: only the well-formed code reached the services.
        Assert.Equal(before + 1, sent())
        Assert.Contains("code=abcdEFGH12345678ijklMNOP9012qrst ", served("/stub/log"))
        Assert.Equal(0, RunSettings.Client.dl)
    End Sub

    <Fact>
    Public Sub PanelsLoadOnlyOwnPageAndOpenLinksOutside()
        Dim since = Stand.Log("browser.log").Length, seen = browser()
        ' Each panel must let navigation through only to its own page; every other address is
        ' cancelled.
        For Each panel As Control In {New Subscribe, New Renew}
            Dim own = "http://assets.vendor.example/mini/" & panel.GetType.Name & ".aspx"
            For Each url In {own, "http://www.vendor.example/buy-now/", "mailto:sales@vendor.example", "ftp://files.vendor.example/x"}
                Dim e As New WebBrowserNavigatingEventArgs(New Uri(url), "")
                Part(panel, "wbContent_Navigating", Nothing, e)
                Assert.Equal(url <> own, e.Cancel)
            Next
            panel.Dispose()
        Next
        ' One panel's buy-now link is opened with the client's renewal ID appended and the other's
        ' without it.
        Assert.True(seen("/buy-now/?RenewalID=" & RunSettings.Client.RenewalID & " -> 200") AndAlso seen("/buy-now/ -> 200"))
        Dim log = Stand.Log("browser.log").Substring(since)
        ' Three pieces mean the mailto address was passed to the browser exactly twice, once per
        ' panel, while the ftp address was cancelled without being passed on.
        Assert.Equal(3, log.Split({"mailto:sales@vendor.example"}, StringSplitOptions.None).Length)
        Assert.DoesNotContain("ftp:", log)
    End Sub

    <Fact>
    Public Sub HonestClockCheckLetsTheStartComplete()
        ' Only log text written after this point is read, so an earlier start's lines cannot
        ' satisfy the check.
        Dim since = Stand.Log("Jaldelin.log").Length, logged = Function() Stand.Log("Jaldelin.log").Substring(since)
        Using m = Started()
            Assert.True(Stand.WaitFor(Function() logged().Contains("Clock check passed.")))
            Assert.Contains("Start-up complete!", logged())
            Assert.False(Part(RunSettings.Client, "m_clockFailed"))
        End Using
    End Sub

End Class
