Imports System.Runtime.CompilerServices

''' <summary>The tray program's forms, run in this process as its My.Application runs them.</summary>
Friend Module Tray
    ''' <summary>No dialog at start, and the accounts to send from.</summary>
    Sub Quiet(Optional accounts As Integer = 1)
        RunSettings.PromptWhenNotDefault = False
        RunSettings.AlertTray = False
        While RunSettings.GetAccounts.Count < accounts
            Stand.AddAccount("tray" & RunSettings.GetAccounts.Count & "@example.com")
        End While
    End Sub

    ''' <summary>Shows the form, whose Load starts the program; what that logged.</summary>
    Function StartTray(m As Main) As String
        Dim since = Stand.Log("Jaldelin.log").Length
        m.Show()
        ' No message loop here brings back the window that hiding to the tray recreates.
        If Not m.IsDisposed Then m.Handle.ToString()
        Return Stand.Log("Jaldelin.log").Substring(since)
    End Function

    Function Started(Optional accounts As Integer = 1) As Main
        Quiet(accounts)
        Started = New Main
        StartTray(Started)
    End Function

    Function Part(owner As Object, name As String, ParamArray args() As Object) As Object
        Return Stand.Member(owner, name, args)
    End Function

    Function Basket(m As Main) As AttachmentBasket
        Return Part(m, "tabBaskets").SelectedTab.Controls(0)
    End Function

    Sub Click(owner As Object, name As String)
        Dim c = Part(owner, name)
        If TypeOf c Is ToolStripItem Then c.PerformClick() Else Part(c, "OnClick", EventArgs.Empty)
    End Sub

    Function IsBox(f As Form) As Boolean
        Return f.GetType.Name = "MessageBoxForm"
    End Function

    Function Answer(Of T As Form)(action As Action(Of Form)) As IDisposable
        Return Stand.Answer(Function(f) TypeOf f Is T, action)
    End Function

    ''' <summary>Answers the next message box; its text once shown.</summary>
    Function Reply(result As DialogResult) As StrongBox(Of String)
        Dim said As New StrongBox(Of String)
        Stand.Answer(AddressOf IsBox, Sub(f)
            said.Value = Part(f, "msgbox_text")
            f.DialogResult = result
        End Sub)
        Return said
    End Function
End Module

''' <summary>Issue 2: the tray program starts, and its tray, baskets and files work.</summary>
Public Class TrayTests

    <Fact>
    Public Sub StartKeepsAlertChoicesAndHidesToTray()
        Using k = Stand.Keep(), m As New Main
            Quiet()
            RunSettings.AlertTray = True
            Answer(Of Alert)(Sub(f)
                Part(f, "chkAlert").Checked = False
                Part(f, "chkStart").Checked = True
                Click(f, "btnOK")
            End Sub)
            Assert.Contains("Start-up complete!", StartTray(m))
            Assert.Equal({False, True, False}, {RunSettings.AlertTray, RunSettings.StartTray, m.Visible})
        End Using
    End Sub

    <Fact>
    Public Sub FirstLaunchEndsUnlessStartedWithWindows()
        Using Stand.Keep()
            Quiet()
            RunSettings.StartTray = False
            Dim p = Stand.Start("JaldelinTray", "/FIRSTLAUNCH"), ended = p.WaitForExit(30000)
            If Not ended Then p.Kill()
            Assert.True(ended)
            Assert.DoesNotContain("[" & p.Id & "] Standard: Setting theme", Stand.Log("Jaldelin.log"))
        End Using
    End Sub

    <Fact>
    Public Sub TrayShowsHidesKeepsOnTopAndExitSavesBaskets()
        Using k = Stand.Keep(), m = Started()
            IO.File.Delete(IO.Path.Combine(Stand.DataFolder, "Baskets.xml"))
            Part(m, "trayIcon_DoubleClick", Nothing, EventArgs.Empty)
            Assert.True(m.Visible AndAlso m.ShowInTaskbar)
            m.Close()
            Assert.False(m.Visible Or m.IsDisposed)
            Click(m, "tsmiOpen")
            Assert.True(m.Visible AndAlso m.TopMost)
            Click(m, "tsbOnTop")
            Assert.False(m.TopMost Or Part(m, "tsbOnTop").Checked)
            Click(m, "tsmiExit")
            Assert.Contains("topmost=""False""", Stand.Log("Baskets.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub BasketsAreAddedRenamedStarredClosedAndReopened()
        Using k = Stand.Keep(), m = Started()
            Click(m, "tsbNewBasket")
            Answer(Of Rename)(Sub(f)
                CType(f, Rename).BasketName = "Holiday"
                Click(f, "btnOK")
            End Sub)
            Click(m, "tsbRenameBasket")
            Click(Basket(m), "btnFavourite")
            Part(m, "tabBaskets").SelectedIndex = 0
            Part(Basket(m), "addItems", New Object() {New String() {IO.Path.Combine(Stand.ProgramFolder, "Jaldelin.dll")}})
            Dim asked = Reply(DialogResult.No)
            Click(m, "tsbCloseBasket")
            Assert.NotNull(asked.Value)
            m.Dispose()
            Using again = Started()
                Dim tabs As TabControl = Part(again, "tabBaskets")
                Dim names = tabs.TabPages.Cast(Of TabPage).ToDictionary(Function(t) t.Text)
                Assert.Equal({"Basket 1", "Holiday"}, names.Keys.OrderBy(Function(t) t))
                Assert.Equal(1, Part(names("Basket 1").Controls(0), "FileCount"))
                tabs.SelectedTab = names("Holiday")
                Click(again, "tsbCloseBasket")
                Assert.Equal(1, tabs.TabCount)
                Part(again, "tsddbFavourites").DropDownItems(0).PerformClick()
                Assert.Equal("Holiday", tabs.SelectedTab.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FilesArePastedDroppedCutCopiedDeletedWithIcons()
        Using k = Stand.Keep(), m = Started()
            Dim d = Stand.ConfigDir & "/", txt = d & "a.txt", pdf = d & "b.pdf", folder = d & "docs"
            IO.File.WriteAllText(txt, "a") : IO.File.WriteAllText(pdf, "b") : IO.Directory.CreateDirectory(folder)
            Dim list As ListView = Part(Basket(m), "lstFiles")
            Clipboard.SetFileDropList(New Specialized.StringCollection From {txt, folder})
            Click(m, "tsbPaste")
            Part(Basket(m), "lstFiles_DragDrop", list, New DragEventArgs(New DataObject(DataFormats.FileDrop, {pdf, txt}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
            Dim items = list.Items.Cast(Of ListViewItem).OrderBy(Function(i) i.Text)
            Assert.Equal({"a.txt", "b.pdf", "docs"}, items.Select(Function(i) i.Text))
            Assert.Equal({".txt", ".pdf", "folder"}, items.Select(Function(i) i.ImageKey))
            list.Items(txt).Selected = True
            Click(m, "tsbCut")
            Assert.Equal(txt, Clipboard.GetFileDropList()(0))
            list.Items(pdf).Selected = True
            Click(m, "tsbCopy")
            Assert.Equal(pdf, Clipboard.GetFileDropList()(0))
            Part(Basket(m), "lstFiles_KeyUp", list, New KeyEventArgs(Keys.Delete))
            Assert.Equal("docs", list.Items.Cast(Of ListViewItem).Single.Text)
            Assert.DoesNotContain("b.pdf", Stand.Log("Baskets.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub StartUpErrorIsLoggedShownAndEndsTheProgram()
        Dim blocker = IO.Path.Combine(Stand.DataFolder, "Settings.xml." & Process.GetCurrentProcess.Id & ".tmp")
        Using k = Stand.Keep(), m As New Main
            Quiet()
            RunSettings.AlertTray = True
            Try
                ' Settings can no longer be saved, so keeping the Alert's choices fails.
                IO.Directory.CreateDirectory(blocker)
                Answer(Of Alert)(Sub(f) Click(f, "btnOK"))
                Dim said = Reply(DialogResult.OK)
                Assert.Contains("Error: Jaldelin.ManagedException: Your settings could not be saved", StartTray(m))
                Assert.StartsWith("Your settings could not be saved", said.Value)
                Assert.Equal(New Object() {100, True}, {Environment.ExitCode, m.IsDisposed})
            Finally
                Environment.ExitCode = 0
                IO.Directory.Delete(blocker)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnhandledErrorIsLoggedAndShownInErrorAlert()
        Using Stand.Keep()
            RunSettings.ErrorAlertEnabled = True
            Dim app = Activator.CreateInstance(GetType(Main).Assembly.GetType("Jaldelin.My.MyApplication"), True)
            Dim shown = ""
            Answer(Of ErrorAlert)(Sub(f)
                shown = Part(f, "txtDetails").Text
                f.Close()
            End Sub)
            Part(app, "OnUnhandledException", New ApplicationServices.UnhandledExceptionEventArgs(True, New InvalidOperationException("Disk on fire")))
            Assert.Contains("Critical: System.InvalidOperationException: Disk", Stand.Log("Jaldelin.log"))
            Assert.Contains("Disk on fire", shown)
        End Using
    End Sub

End Class
