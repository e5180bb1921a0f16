Imports System.Runtime.CompilerServices

''' <summary>The tray program's main form run in this process, as My.Application runs it.</summary>
Friend Module Tray
    ''' <summary>No dialog at start and the accounts to send from (the caller keeps the settings).</summary>
    Sub Quiet(Optional ByVal accounts As Integer = 1)
        RunSettings.PromptWhenNotDefault = False
        RunSettings.AlertTray = False
        While RunSettings.GetAccounts.Count < accounts
            Stand.AddAccount("tray" & RunSettings.GetAccounts.Count & "@example.com")
        End While
    End Sub

    ''' <summary>Shows the form, which starts up in its Load; what it logged meanwhile.</summary>
    Function Start(ByVal m As Main) As String
        Dim before = Stand.Log("Jaldelin.log").Length
        m.Show()
        ' Here no message loop brings back the window that hiding to the tray recreates.
        If Not m.IsDisposed Then m.Handle.ToString()
        Return Stand.Log("Jaldelin.log").Substring(before)
    End Function

    Function Basket(ByVal m As Main) As AttachmentBasket
        Return CType(Tabs(m).SelectedTab.Controls(0), AttachmentBasket)
    End Function

    Function Tabs(ByVal m As Main) As TabControl
        Return CType(Stand.Member(m, "tabBaskets"), TabControl)
    End Function

    ''' <summary>Clicks a button or menu item of the form or control by its name.</summary>
    Sub Click(ByVal owner As Object, ByVal name As String)
        Dim c = Stand.Member(owner, name)
        If TypeOf c Is ToolStripItem Then CType(c, ToolStripItem).PerformClick() Else Stand.Member(c, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Answers the next message box with the result; its text once it showed.</summary>
    Function Reply(ByVal result As DialogResult) As StrongBox(Of String)
        Dim said As New StrongBox(Of String)
        Stand.Answer(Function(f) f.GetType.Name = "MessageBoxForm", Sub(f)
                                                                      said.Value = CStr(Stand.Member(f, "msgbox_text"))
                                                                      f.DialogResult = result
                                                                  End Sub)
        Return said
    End Function
End Module

''' <summary>Issue 2: the tray program starts, and its tray, baskets and files work.</summary>
Public Class TrayTests

    <Fact>
    Public Sub StartKeepsTheAlertChoicesAndHidesToTheTray()
        Using Stand.Keep()
            Tray.Quiet()
            RunSettings.AlertTray = True
            Stand.Answer(Function(f) TypeOf f Is Alert, Sub(f)
                                                            CType(Stand.Member(f, "chkAlert"), CheckBox).Checked = False
                                                            CType(Stand.Member(f, "chkStart"), CheckBox).Checked = True
                                                            Tray.Click(f, "btnOK")
                                                        End Sub)
            Using m As New Main
                Assert.Contains("Start-up complete!", Tray.Start(m))
                Assert.False(RunSettings.AlertTray)
                Assert.True(RunSettings.StartTray)
                Assert.False(m.Visible)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FirstLaunchEndsAtOnceWhenNotStartedWithWindows()
        Using Stand.Keep()
            Tray.Quiet()
            RunSettings.StartTray = False
            Dim p = Stand.Start("JaldelinTray", "/FIRSTLAUNCH")
            Assert.True(p.WaitForExit(30000))
            Assert.DoesNotContain("[" & p.Id & "] Standard: Setting theme", Stand.Log("Jaldelin.log"))
        End Using
    End Sub

    <Fact>
    Public Sub TrayShowsAndHidesKeepsOnTopAndExitSavesTheBaskets()
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet()
            Tray.Start(m)
            Stand.Member(m, "trayIcon_DoubleClick", Nothing, EventArgs.Empty)
            Assert.True(m.Visible AndAlso m.ShowInTaskbar)
            m.Close()
            Assert.False(m.Visible Or m.IsDisposed)
            Tray.Click(m, "tsmiOpen")
            Assert.True(m.Visible)
            Assert.True(m.TopMost)
            Tray.Click(m, "tsbOnTop")
            Assert.False(m.TopMost Or CType(Stand.Member(m, "tsbOnTop"), ToolStripButton).Checked)
            Tray.Click(m, "tsmiExit")
            Assert.Contains("topmost=""False""", Stand.Log("Baskets.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub BasketsAreAddedRenamedStarredClosedAndComeBack()
        Dim m As New Main
        Using Stand.Keep()
            Dim file = IO.Path.Combine(Stand.ConfigDir, "basket.txt")
            IO.File.WriteAllText(file, "x")
            Tray.Quiet()
            Tray.Start(m)
            Tray.Click(m, "tsbNewBasket")
            Assert.Equal(2, Tray.Tabs(m).TabCount)
            Stand.Answer(Function(f) TypeOf f Is Rename, Sub(f)
                                                             CType(f, Rename).BasketName = "Holiday"
                                                             Tray.Click(f, "btnOK")
                                                         End Sub)
            Tray.Click(m, "tsbRenameBasket")
            Assert.Equal("Holiday", Tray.Tabs(m).SelectedTab.Text)
            Tray.Click(Tray.Basket(m), "btnFavourite")
            Tray.Tabs(m).SelectedIndex = 0
            Stand.Member(Tray.Basket(m), "addItems", New Object() {New String() {file}})
            Dim asked = Tray.Reply(DialogResult.No)
            Tray.Click(m, "tsbCloseBasket")
            Assert.NotNull(asked.Value)
            m.Dispose()
            m = New Main
            Tray.Start(m)
            Assert.Equal({"Basket 1", "Holiday"}, Tray.Tabs(m).TabPages.Cast(Of TabPage).Select(Function(t) t.Text).OrderBy(Function(t) t))
            Assert.Equal(1, Stand.Member(CType(Tray.Tabs(m).TabPages.Cast(Of TabPage).First(Function(t) t.Text = "Basket 1").Controls(0), AttachmentBasket), "FileCount"))
            Tray.Tabs(m).SelectedTab = Tray.Tabs(m).TabPages.Cast(Of TabPage).First(Function(t) t.Text = "Holiday")
            Tray.Click(m, "tsbCloseBasket")
            Assert.Equal(1, Tray.Tabs(m).TabCount)
            CType(Stand.Member(m, "tsddbFavourites"), ToolStripDropDownButton).DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Holiday").PerformClick()
            Assert.Equal("Holiday", Tray.Tabs(m).SelectedTab.Text)
        End Using
        m.Dispose()
    End Sub

    <Fact>
    Public Sub FilesArePastedDroppedCutCopiedAndDeletedWithTheirTypesIcons()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(Stand.ConfigDir, "files")).FullName
        Dim txt = IO.Path.Combine(dir, "a.txt"), pdf = IO.Path.Combine(dir, "b.pdf"), folder = IO.Path.Combine(dir, "docs")
        IO.File.WriteAllText(txt, "a") : IO.File.WriteAllText(pdf, "b") : IO.Directory.CreateDirectory(folder)
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet()
            Tray.Start(m)
            Dim b = Tray.Basket(m)
            Dim list = CType(Stand.Member(b, "lstFiles"), ListView)
            Clipboard.SetFileDropList(New Specialized.StringCollection From {txt, folder})
            Tray.Click(m, "tsbPaste")
            Tray.Click(m, "tsbPaste")
            Dim drop As New DataObject(DataFormats.FileDrop, New String() {pdf, txt})
            Stand.Member(b, "lstFiles_DragDrop", list, New DragEventArgs(drop, 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
            Assert.Equal({"a.txt", "b.pdf", "docs"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))
            Assert.Equal({".txt", ".pdf", "folder"}, list.Items.Cast(Of ListViewItem).OrderBy(Function(i) i.Text).Select(Function(i) i.ImageKey))
            Assert.All(CType(Stand.Member(b, "iconList"), ImageList).Images.Cast(Of Drawing.Image), Sub(i) Assert.True(i.Width > 0))
            list.Items(txt).Selected = True
            Tray.Click(m, "tsbCut")
            Assert.Equal(txt, Clipboard.GetFileDropList()(0))
            list.Items(pdf).Selected = True
            Tray.Click(m, "tsbCopy")
            Assert.Equal(pdf, Clipboard.GetFileDropList()(0))
            Stand.Member(b, "lstFiles_KeyUp", list, New KeyEventArgs(Keys.Delete))
            Assert.Equal({"docs"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.DoesNotContain("b.pdf", Stand.Log("Baskets.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub StartUpErrorIsLoggedAndShownAndEndsTheProgram()
        Dim blocker = IO.Path.Combine(Stand.DataFolder, "Settings.xml." & Process.GetCurrentProcess.Id & ".tmp")
        Using k = Stand.Keep(), m As New Main
            Tray.Quiet()
            RunSettings.AlertTray = True
            Try
                ' Settings can no longer be saved: the Alert's choices fail to save on OK.
                IO.Directory.CreateDirectory(blocker)
                Stand.Answer(Function(f) TypeOf f Is Alert, Sub(f) Tray.Click(f, "btnOK"))
                Dim said = Tray.Reply(DialogResult.OK)
                Dim log = Tray.Start(m)
                Assert.StartsWith("Your settings could not be saved", said.Value)
                Assert.Contains("Error: Jaldelin.ManagedException: Your settings could not be saved", log)
                Assert.Equal(100, Environment.ExitCode)
                Assert.True(m.IsDisposed)
            Finally
                Environment.ExitCode = 0
                IO.Directory.Delete(blocker)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnhandledErrorIsLoggedAndShownInTheErrorAlert()
        Using Stand.Keep()
            RunSettings.ErrorAlertEnabled = True
            Dim app = GetType(Main).Assembly.GetType("Jaldelin.My.MyProject").GetProperty("Application", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
            Dim shown As String = Nothing
            Stand.Answer(Function(f) TypeOf f Is ErrorAlert, Sub(f)
                                                                 shown = CType(Stand.Member(f, "txtDetails"), TextBox).Text
                                                                 f.Close()
                                                             End Sub)
            Stand.Member(app, "OnUnhandledException", New ApplicationServices.UnhandledExceptionEventArgs(True, New InvalidOperationException("Disk on fire")))
            Assert.Contains("Critical: System.InvalidOperationException: Disk on fire", Stand.Log("Jaldelin.log"))
            Assert.Contains("Disk on fire", shown)
        End Using
    End Sub

End Class
