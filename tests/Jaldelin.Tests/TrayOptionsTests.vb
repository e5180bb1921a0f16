''' <summary>Options and accounts, the file-host rules and the default-mail prompt.</summary>
Public Class TrayOptionsTests
    Inherits Kept

    Private Shared Function find(Of T As Control)(root As Control) As T
        ' Depth-first: each child is replaced by itself if it is a T, else by the first T found
        ' beneath it; the first non-Nothing wins, and Nothing comes back when no descendant is a
        ' T.
        Return root.Controls.Cast(Of Control).Select(Function(c) If(TypeOf c Is T, c, find(Of T)(c))).FirstOrDefault(Function(c) c IsNot Nothing)
    End Function

    Private Shared Sub show(f As Form)
        Using f
            ' Answers registered before this call act on the form while ShowDialog runs its modal
            ' loop; the form is disposed once it closes.
            f.ShowDialog()
        End Using
    End Sub

    <Fact>
    Public Sub OptionsOkSavesBasketsAndRestartsTheTray()
        ' Holds the process ID of the tray that restarts after OK; it stays 0 when none is seen,
        ' so the Finally block kills only a real restart.
        Dim again = 0
        Quiet()
        ' With Baskets.xml gone, its reappearance proves that OK wrote it; Kept puts the old file
        ' back afterwards.
        IO.File.Delete(IO.Path.Combine(Stand.DataFolder, "Baskets.xml"))
        Dim p = Stand.Start("JaldelinTray", "")
        Try
            ' The bracketed process ID ties the completion line to this start and not to another
            ' one.
            Assert.True(Stand.WaitFor(Function() Stand.Log("Jaldelin.log").Contains("[" & p.Id & "] Standard: Start-up complete!")))
            ' A second start hands /OPTIONS to the running one and ends.
            Assert.Equal(0, Stand.Run("JaldelinTray", "/OPTIONS", 30000))
            ' xdotool waits for the Options window, focuses it and presses Return as the user
            ' would to confirm.
            Using x = Process.Start("xdotool", "search --sync --onlyvisible --name ""Jaldelin Options"" windowfocus key Return")
                Assert.True(x.WaitForExit(30000))
            End Using
            Assert.True(p.WaitForExit(30000))
            Assert.Contains("<basket id=", Stand.Log("Baskets.xml"))
            Assert.True(Stand.WaitFor(Function()
                ' The last completion line written by a JaldelinTray process; Val reads the digits
                ' after "[" and stops at "]", so "[4321] ..." gives 4321.
                Dim done = Stand.Log("Jaldelin.log").Split(vbLf).Last(Function(l) l.Contains("JaldelinTray.exe[") AndAlso l.EndsWith("Start-up complete!"))
                again = Val(done.Substring(done.IndexOf("[") + 1))
                ' Waits up to 60 s for a start whose ID differs from the first process's.
                Return again <> p.Id
            End Function, 60000))
        Finally
            If Not p.HasExited Then p.Kill()
            ' The restarted tray is ended so it does not outlive the test.
            If again <> 0 AndAlso again <> p.Id Then Process.GetProcessById(again).Kill()
        End Try
    End Sub

    <Fact>
    Public Sub FirstStartWithoutAccountOpensOptionsOfferingOwa()
        Using m As New Main
            Quiet(0)
            ' With every account removed, the start becomes a first start without accounts.
            For Each a In RunSettings.GetAccounts : RunSettings.RemoveAccount(a.AccountID) : Next
            Dim offered As String = Nothing
            Answer(Of Options)(Sub(f)
                offered = Part(f, "cmsAddAccount").Items(0).Text
                Click(f, "btnCancel")
            End Sub)
            Assert.Contains("Start-up complete!", StartTray(m))
            Assert.Equal(RunSettings.GetFactories(0).AccountTypeName, offered)
        End Using
    End Sub

    <Fact>
    Public Sub AccountNameAndAutoRecipientsTabsStore()
        Quiet()
        Dim id = RunSettings.DefaultAccount
        Answer(Of Options)(Sub(f)
            Part(find(Of AccountName)(f), "txtCustomName").Text = "Work mail"
            ' Display names are stripped, commas and semicolons both separate, and the entry
            ' without an address is dropped; the stored form is comma-separated.
            Part(find(Of AutoRecipients)(f), "txtTo").Text = "Boss <boss@example.com>; ann@example.org, team@example.travel, not an address"
            Part(find(Of AutoRecipients)(f), "txtCC").Text = "nobody"
            Click(f, "btnOK")
        End Sub)
        ' ShowDialog returns only after the answer has filled both tabs and clicked OK.
        show(New Options)
        Assert.Equal("Work mail", RunSettings.GetAccountSettingValue(id, "AccountName"))
        Assert.Equal("boss@example.com, ann@example.org, team@example.travel", RunSettings.GetAccountSettingValue(id, "AutoTo"))
        Assert.Equal("", RunSettings.GetAccountSettingValue(id, "AutoCC"))
        Using b As New AttachmentBasket
            Assert.Equal("Work mail", Part(b, "Accounts").Items(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub FileHostRulesValidateStoreAndReturnToDefaults()
        ' The same policy object is read before and after the dialogs, so saved changes must show
        ' on it.
        Dim p = RunSettings.UserPolicy, refused = "", shown = ""
        Answer(Of Options)(Sub(f)
            Click(f, "btnFileHostRules")
            Click(f, "btnCancel")
        End Sub)
        Answer(Of FileHostRules)(Sub(f)
            Part(f, "chkRFileTypes").Checked = True
            Part(f, "chkRLookInside").Checked = True
            ' A blank list with type checking on is refused: the error is marked and the dialog
            ' stays open for the second try.
            Part(f, "txtRFileTypes").Text = " "
            Click(f, "btnOK")
            refused = Part(f, "errProv").GetError(Part(f, "txtRFileTypes"))
            ' Expected to keep ".bat" from "*.bat" and ".com" as given, and not to keep "exe",
            ' which has neither dot nor star.
            Part(f, "txtRFileTypes").Text = "exe; *.bat, .com"
            Click(f, "btnOK")
        End Sub)
        show(New Options)
        Assert.NotEmpty(refused)
        Assert.True(p.CheckFileTypes AndAlso p.LookInsideArchives)
        Assert.Equal({".bat", ".com"}, p.BannedFileTypes.Cast(Of String))
        Answer(Of FileHostRules)(Sub(f)
            Click(f, "btnDefaults")
            ' Defaults empty the list and untick the box, so the result is "" & "False".
            shown = Part(f, "txtRFileTypes").Text & Part(f, "chkRFileTypes").Checked
            Click(f, "btnCancel")
        End Sub)
        show(New FileHostRules)
        Assert.Equal("False", shown)
        ' Emptied rules read as their defaults.
        Assert.Equal(New Object() {False, False, True, 10, 10, 20, 0}, {p.CheckFileTypes, p.LookInsideArchives, p.AllowEncryptedZip, p.AllSize, p.IndividualSize, p.MaxAttachments, p.BannedFileTypes.Count})
    End Sub

    <Fact>
    Public Sub DefaultMailPromptKeepsItsBoxOnOkAndCancel()
        Quiet()
        ' The unticked prompt box must be kept on both buttons, while the default-app setting
        ' follows the button: OK sets it, Cancel leaves it False.
        For Each ok In {True, False}
            ' Both settings are reset each round, so the Cancel pass starts from the same state as
            ' the OK pass.
            RunSettings.PromptWhenNotDefault = True
            RunSettings.DefaultPersonalMailApp = False
            Answer(Of DefaultMailAlert)(Sub(f)
                Part(f, "chkPrompt").Checked = False
                Click(f, If(ok, "OK_Button", "Cancel_Button"))
            End Sub)
            Using m As New Main
                StartTray(m)
            End Using
            Assert.False(RunSettings.PromptWhenNotDefault)
            Assert.Equal(ok, RunSettings.DefaultPersonalMailApp)
        Next
    End Sub

    <Fact>
    Public Sub OptionsSettingsChangeTheNextStart()
        Quiet()
        RunSettings.AlertTray = True
        Dim held = False
        Answer(Of Options)(Sub(f)
            ' Open Options keeps JalraRex from running.
            Threading.Mutex.OpenExisting("JALDELIN-OPTIONS").Close()
            held = True
            Part(f, "chkAlertTray").Checked = False
            Part(f, "chkAlwaysUseFH").Checked = True
            Click(f, "btnOK")
        End Sub)
        show(New Options)
        Assert.True(held)
        ' Once Options has closed, the mutex no longer exists.
        Assert.Throws(Of Threading.WaitHandleCannotBeOpenedException)(Function() Threading.Mutex.OpenExisting("JALDELIN-OPTIONS"))
        ' Any alert that does show is closed, so it cannot wait for a user while the log is
        ' checked.
        Using t = Answer(Of Alert)(Sub(f) f.Close()), m As New Main
            Assert.Contains("Not showing the tray alert", StartTray(m))
            ' The stored choice must leave the basket's drop button checked on the next start.
            Assert.True(Part(Basket(m), "btnDropIO").Checked)
        End Using
    End Sub

End Class
