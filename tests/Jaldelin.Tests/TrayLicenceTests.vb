Imports System.Net

''' <summary>Issue 4: About, the update check and the licence, which stays unregistered.</summary>
Public Class TrayLicenceTests

    Private Shared Function isBox(ByVal f As Form) As Boolean
        Return f.GetType.Name = "MessageBoxForm"
    End Function

    ''' <summary>Whether the stand-in browser fetched the text in what it logged after the offset.</summary>
    Private Shared Function browsed(ByVal since As Integer, ByVal text As String) As Boolean
        Return Stand.WaitFor(Function() Stand.Log("browser.log").Substring(since).Contains(text))
    End Function

    Private Shared Function services() As String
        Using c As New WebClient
            Return c.DownloadString(Stand.Base & "/stub/log")
        End Using
    End Function

    <Fact>
    Public Sub AboutShowsTheVersionYearAndSiteAndTellsWhenUpToDate()
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet()
            Tray.Start(m)
            Dim since = Stand.Log("browser.log").Length, shown As String = Nothing
            Dim said = Tray.Reply(DialogResult.OK)
            Stand.Answer(Function(f) TypeOf f Is AboutForm, Sub(f)
                                                                Dim a = Stand.Member(f, "ctrlAbout")
                                                                shown = CType(Stand.Member(a, "lblVersion"), Label).Text & " " & CType(Stand.Member(a, "lblCopyright"), Label).Text & " " & CType(Stand.Member(a, "lblExpiresDate"), Label).Visible
                                                                Stand.Member(a, "lblLink_LinkClicked", Nothing, Nothing)
                                                                Tray.Click(a, "btnUpdates")
                                                                Tray.Click(f, "btnClose")
                                                            End Sub)
            Tray.Click(m, "AboutToolStripMenuItem")
            Assert.Contains(Reflection.AssemblyName.GetAssemblyName(IO.Path.Combine(Stand.ProgramFolder, "Jaldelin.dll")).Version.ToString & " ", shown)
            Assert.Contains(Now.Year & " ", shown)
            Assert.EndsWith("False", shown)
            Assert.StartsWith("You have the newest version", said.Value)
            Assert.True(browsed(since, Stand.Base & "/ -> 200"))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheckOffersANewerVersionAndIsSilentAtStartWhenUpToDate()
        Using Stand.Keep()
            Dim shown As String = Nothing
            Using t = Stand.Answer(AddressOf isBox, Sub(f) shown = f.Text)
                RunSettings.UpdateCheck()
            End Using
            Assert.Null(shown)
            Dim port = Stand.freePort(), since = Stand.Log("browser.log").Length
            Using newer = Stand.Start("StubServices", port & " --newest 9.9.9.9")
                Try
                    Assert.True(Stand.WaitFor(Function() services() <> "" AndAlso New WebClient().DownloadString("http://127.0.0.1:" & port & "/update/version") = "9.9.9.9"))
                    RunSettings.SetSettingValue("Address.www.vendor.example", "http://127.0.0.1:" & port)
                    Dim said = Tray.Reply(DialogResult.Yes)
                    RunSettings.UpdateCheck()
                    Assert.Contains("(9.9.9.9)", said.Value)
                    Assert.True(browsed(since, "127.0.0.1:" & port & "/download/"))
                Finally
                    newer.Kill()
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UnregisteredOffersPurchaseDisablesZipAndResizeAndOnlyTheDefaultAccount()
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet(2)
            Tray.Start(m)
            Assert.Equal(0, RunSettings.Client.dl)
            Assert.True(CType(Stand.Member(m, "tsbPurchase"), ToolStripItem).Available AndAlso CType(Stand.Member(m, "UpgradeToolStripMenuItem"), ToolStripItem).Available)
            Dim b = Tray.Basket(m)
            Dim zip = CType(Stand.Member(b, "btnZip"), Control), resize = CType(Stand.Member(b, "btnResize"), Control)
            Assert.False(zip.Enabled Or resize.Enabled)
            Assert.NotEmpty(CType(Stand.Member(b, "tTip"), ToolTip).GetToolTip(resize))
            Assert.Equal({RunSettings.DefaultAccount.ToString}, CType(Stand.Member(b, "Accounts"), ComponentFactory.Krypton.Toolkit.KryptonContextMenu).Items.Cast(Of ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton).Select(Function(i) CStr(i.Tag)))
            Dim since = Stand.Log("browser.log").Length
            Tray.Click(m, "UpgradeToolStripMenuItem")
            Assert.True(browsed(since, "/buy-now/ -> 200"))
        End Using
    End Sub

    <Fact>
    Public Sub ActivateSendsTheCleanedCodeAndTheRefusalReachesTheUser()
        Using Stand.Keep()
            Dim said = Tray.Reply(DialogResult.OK)
            Stand.Answer(Function(f) TypeOf f Is Activate, Sub(f)
                                                               CType(Stand.Member(f, "txtCode"), TextBox).Text = "abcd-EFGH-1234-5678-ijkl-MNOP-9012-qrst"
                                                               Tray.Click(f, "btnActivate")
                                                               f.Close()
                                                           End Sub)
            Using s As New Subscribe
                Tray.Click(s, "btnEnterCode")
            End Using
            Assert.Equal("This activation code is not valid.", said.Value)
            Assert.Contains("code=abcdEFGH12345678ijklMNOP9012qrst ", services())
            Assert.Equal(0, RunSettings.Client.dl)
        End Using
    End Sub

    <Fact>
    Public Sub ActivateRefusesCodesNotOf32LettersOrDigitsWithoutSendingThem()
        Using Stand.Keep()
            Dim sent = services().Split({"licence activation"}, StringSplitOptions.None).Length
            For Each code In {"abcd-1234", "abcd1234abcd1234abcd1234abcd1234x", "++++ ++++ ++++ ++++ ++++ ++++ ++++ ++++"}
                Dim said = Tray.Reply(DialogResult.OK), marked As String = Nothing
                Stand.Answer(Function(f) TypeOf f Is Activate, Sub(f)
                                                                   Dim box = CType(Stand.Member(f, "txtCode"), TextBox)
                                                                   box.Text = code
                                                                   Tray.Click(f, "btnActivate")
                                                                   marked = CType(Stand.Member(f, "errProv"), ErrorProvider).GetError(box)
                                                                   f.Close()
                                                               End Sub)
                Using a As New Activate
                    a.ShowDialog()
                End Using
                Assert.NotEmpty(said.Value)
                Assert.Equal(said.Value, marked)
            Next
            Assert.Equal(sent, services().Split({"licence activation"}, StringSplitOptions.None).Length)
        End Using
    End Sub

    <Fact>
    Public Sub PanelsLoadOnlyTheirOwnPageAndOpenOtherLinksOutside()
        Using Stand.Keep()
            Dim since = Stand.Log("browser.log").Length
            For Each panel As Control In {New Subscribe, New Renew}
                Dim own = "http://assets.vendor.example/mini/" & panel.GetType.Name & ".aspx"
                For Each url In {own, "http://www.vendor.example/buy-now/", "mailto:sales@vendor.example", "ftp://files.vendor.example/x"}
                    Dim e As New WebBrowserNavigatingEventArgs(New Uri(url), "")
                    Stand.Member(panel, "wbContent_Navigating", Nothing, e)
                    Assert.Equal(url <> own, e.Cancel)
                Next
                panel.Dispose()
            Next
            Assert.True(browsed(since, "/buy-now/?RenewalID=" & RunSettings.Client.RenewalID & " -> 200"))
            Dim log = Stand.Log("browser.log").Substring(since)
            Assert.Contains("/buy-now/ -> 200", log)
            Assert.Equal(3, log.Split({"mailto:sales@vendor.example"}, StringSplitOptions.None).Length)
            Assert.DoesNotContain("ftp:", log)
        End Using
    End Sub

    <Fact>
    Public Sub HonestClockCheckAtStartLetsTheStartComplete()
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet()
            Dim since = Stand.Log("Jaldelin.log").Length
            Assert.Contains("Start-up complete!", Tray.Start(m))
            Assert.True(Stand.WaitFor(Function() Stand.Log("Jaldelin.log").Substring(since).Contains("Clock check passed.")))
            Assert.Equal(0, RunSettings.Client.dl)
        End Using
    End Sub

End Class
