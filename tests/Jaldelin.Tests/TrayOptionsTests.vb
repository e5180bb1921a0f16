Imports System.Text.RegularExpressions

''' <summary>Issue 3: Options and accounts, the file-host rules and the default-mail prompt.</summary>
Public Class TrayOptionsTests

    Private Shared Function find(Of T As Control)(ByVal root As Control) As T
        Return root.Controls.Cast(Of Control).Select(Function(c) If(TypeOf c Is T, CType(c, T), find(Of T)(c))).FirstOrDefault(Function(c) c IsNot Nothing)
    End Function

    Private Shared Sub check(ByVal f As Form, ByVal name As String, ByVal value As Boolean)
        CType(Stand.Member(f, name), CheckBox).Checked = value
    End Sub

    <Fact>
    Public Sub OptionsOkSavesTheBasketsAndTheTrayComesBackThroughJaldelinRestart()
        Dim again As Integer = 0
        Using Stand.Keep()
            Tray.Quiet()
            IO.File.Delete(IO.Path.Combine(Stand.DataFolder, "Baskets.xml"))
            Dim p = Stand.Start("JaldelinTray", "")
            Try
                Assert.True(Stand.WaitFor(Function() Stand.Log("Jaldelin.log").Contains("[" & p.Id & "] Standard: Start-up complete!")))
                ' A second start hands /OPTIONS to the running one and ends.
                Assert.Equal(0, Stand.Run("JaldelinTray", "/OPTIONS", 30000))
                Using x = Process.Start("xdotool", "search --sync --onlyvisible --name ""Jaldelin Options"" windowfocus key Return")
                    Assert.True(x.WaitForExit(30000))
                End Using
                Assert.True(p.WaitForExit(30000))
                Assert.Contains("<basket id=", Stand.Log("Baskets.xml"))
                Assert.True(Stand.WaitFor(Function()
                                              Dim m = Regex.Match(Stand.Log("Jaldelin.log"), "\[(\d+)\] Standard: Start-up complete!", RegexOptions.RightToLeft)
                                              again = If(m.Success, CInt(m.Groups(1).Value), 0)
                                              Return again <> 0 AndAlso again <> p.Id
                                          End Function, 60000))
            Finally
                If Not p.HasExited Then p.Kill()
                If again <> 0 AndAlso again <> p.Id Then Process.GetProcessById(again).Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FirstStartWithoutAnAccountOpensOptionsOfferingTheOwaType()
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet(0)
            For Each a As IAccount In RunSettings.GetAccounts
                RunSettings.RemoveAccount(a.AccountID)
            Next
            Dim offered As String() = Nothing
            Stand.Answer(Function(f) TypeOf f Is Options, Sub(f)
                                                              offered = CType(Stand.Member(f, "cmsAddAccount"), ContextMenuStrip).Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray
                                                              Tray.Click(f, "btnCancel")
                                                          End Sub)
            Assert.Contains("Start-up complete!", Tray.Start(m))
            Assert.Contains(RunSettings.GetFactories.Cast(Of IFactory).Single(Function(f) f.InternalName = "OWA").AccountTypeName, offered)
        End Using
    End Sub

    <Fact>
    Public Sub AccountNameAndAutoRecipientsTabsAreStoredAndNameTheAccountInTheBasket()
        Using Stand.Keep()
            Tray.Quiet()
            Dim id = RunSettings.DefaultAccount
            Stand.Answer(Function(f) TypeOf f Is Options, Sub(f)
                                                              CType(Stand.Member(find(Of AccountName)(f), "txtCustomName"), TextBox).Text = "Work mail"
                                                              CType(Stand.Member(find(Of AutoRecipients)(f), "txtTo"), TextBox).Text = "boss@example.com"
                                                              Tray.Click(f, "btnOK")
                                                          End Sub)
            Using o As New Options
                Assert.Equal(DialogResult.OK, o.ShowDialog())
            End Using
            Assert.Equal("Work mail", RunSettings.GetAccountSettingValue(id, "AccountName"))
            Assert.Equal("boss@example.com", RunSettings.GetAccountSettingValue(id, "AutoTo"))
            Using b As New AttachmentBasket
                Assert.Contains("Work mail", CType(Stand.Member(b, "Accounts"), ComponentFactory.Krypton.Toolkit.KryptonContextMenu).Items.Cast(Of ComponentFactory.Krypton.Toolkit.KryptonContextMenuRadioButton).Select(Function(i) i.Text))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoRecipientsKeepOnlyTheAddressesInEachBox()
        Using Stand.Keep()
            Tray.Quiet()
            Dim acc = RunSettings.GetAccount(RunSettings.DefaultAccount)
            Using c As New AutoRecipients With {.Account = acc}
                CType(Stand.Member(c, "txtTo"), TextBox).Text = "Ann <ann@example.com>; bob@example.org, not an address"
                CType(Stand.Member(c, "txtCC"), TextBox).Text = "nobody"
                Assert.True(c.Save())
            End Using
            Assert.Equal("ann@example.com, bob@example.org", RunSettings.GetAccountSettingValue(acc.AccountID, "AutoTo"))
            Assert.Equal("", RunSettings.GetAccountSettingValue(acc.AccountID, "AutoCC"))
        End Using
    End Sub

    <Fact>
    Public Sub FileHostRulesValidateStoreEachRuleAndGoBackToTheDefaults()
        Using Stand.Keep()
            Dim refused As String = Nothing, shown As String = Nothing
            Stand.Answer(Function(f) TypeOf f Is Options, Sub(f)
                                                              Tray.Click(f, "btnFileHostRules")
                                                              Tray.Click(f, "btnCancel")
                                                          End Sub)
            Stand.Answer(Function(f) TypeOf f Is FileHostRules, Sub(f)
                                                                    Dim types = CType(Stand.Member(f, "txtRFileTypes"), TextBox)
                                                                    check(f, "chkRFileTypes", True)
                                                                    check(f, "chkRLookInside", True)
                                                                    types.Text = " "
                                                                    Tray.Click(f, "btnOK")
                                                                    refused = CType(Stand.Member(f, "errProv"), ErrorProvider).GetError(types)
                                                                    types.Text = "exe; *.bat, .com"
                                                                    Tray.Click(f, "btnOK")
                                                                End Sub)
            Using o As New Options
                o.ShowDialog()
            End Using
            Assert.NotEmpty(refused)
            Assert.True(RunSettings.UserPolicy.CheckFileTypes AndAlso RunSettings.UserPolicy.LookInsideArchives)
            Assert.Equal({".bat", ".com"}, RunSettings.UserPolicy.BannedFileTypes.Cast(Of String))
            Stand.Answer(Function(f) TypeOf f Is FileHostRules, Sub(f)
                                                                    Tray.Click(f, "btnDefaults")
                                                                    shown = CType(Stand.Member(f, "txtRFileTypes"), TextBox).Text & CType(Stand.Member(f, "chkRFileTypes"), CheckBox).Checked
                                                                    Tray.Click(f, "btnCancel")
                                                                End Sub)
            Using r As New FileHostRules
                r.ShowDialog()
            End Using
            Assert.Equal("False", shown)
            Assert.Null(RunSettings.GetSettingValue("FileHost.LookInsideArchives", Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub UserPolicyReadsEmptiedOrUnreadableRulesAsTheirDefaults()
        Using Stand.Keep()
            Dim p = RunSettings.UserPolicy
            Dim keys = {"CheckFileTypes", "AllowEncryptedZip", "AllSize", "IndividualSize", "MaxAttachments", "BannedFileTypes"}
            Dim read = Function() New Object() {p.CheckFileTypes, p.AllowEncryptedZip, p.AllSize, p.IndividualSize, p.MaxAttachments, p.BannedFileTypes.Count}
            For i = 0 To 5
                p.SetSettingValue("FileHost." & keys(i), {"True", "False", "3", "4", "5", ".zip;"}(i))
            Next
            Assert.Equal(New Object() {True, False, 3, 4, 5, 1}, read())
            For Each key In keys
                p.SetSettingValue("FileHost." & key, "")
            Next
            p.SetSettingValue("FileHost.MaxAttachments", "lots")
            Assert.Equal(New Object() {False, True, 10, 10, 20, 0}, read())
            p.SetSettingValue("FileHost.BannedFileTypes", ".EXE; .exe;.bat;")
            Assert.Equal({".exe", ".bat"}, p.BannedFileTypes.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub DefaultMailPromptKeepsItsCheckBoxOnOkAndOnCancel()
        Using Stand.Keep()
            Tray.Quiet()
            For Each ok In {True, False}
                RunSettings.PromptWhenNotDefault = True
                RunSettings.DefaultPersonalMailApp = False
                Stand.Answer(Function(f) TypeOf f Is DefaultMailAlert, Sub(f)
                                                                           check(f, "chkPrompt", False)
                                                                           Tray.Click(f, If(ok, "OK_Button", "Cancel_Button"))
                                                                       End Sub)
                Using m As New Main
                    Tray.Start(m)
                End Using
                Assert.False(RunSettings.PromptWhenNotDefault)
                Assert.Equal(ok, RunSettings.DefaultPersonalMailApp)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SettingsChangedInOptionsChangeTheNextStart()
        Using Stand.Keep()
            Tray.Quiet()
            RunSettings.AlertTray = True
            Stand.Answer(Function(f) TypeOf f Is Options, Sub(f)
                                                              check(f, "chkAlertTray", False)
                                                              check(f, "chkAlwaysUseFH", True)
                                                              Tray.Click(f, "btnOK")
                                                          End Sub)
            Using o As New Options
                o.ShowDialog()
            End Using
            Using t = Stand.Answer(Function(f) TypeOf f Is Alert, Sub(f) f.Close()), m As New Main
                Assert.Contains("Not showing the tray alert", Tray.Start(m))
                Assert.True(CBool(Stand.Member(Stand.Member(Tray.Basket(m), "btnDropIO"), "Checked")))
            End Using
        End Using
    End Sub

End Class
