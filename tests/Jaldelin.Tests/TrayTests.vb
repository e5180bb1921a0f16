Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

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

    ''' <summary>Answers the next message box of this test; its text once shown.</summary>
    Function Reply(result As DialogResult) As StrongBox(Of String)
        Dim said As New StrongBox(Of String)
        Stand.Answer(AddressOf IsBox, Sub(f)
            said.Value = Part(f, "msgbox_text")
            f.DialogResult = result
        End Sub)
        Return said
    End Function

    ''' <summary>Whether every window of the tray program is off the X display (given a moment to go).</summary>
    Function Hidden() As Boolean
        Return Stand.WaitFor(Function() Not Stand.Viewable("^Jaldelin$"), 5000)
    End Function

    ''' <summary>Clicks the X display at a point (xdotool button 1 left, 3 right).</summary>
    Sub ClickAt(x As Integer, y As Integer, Optional button As Integer = 1)
        Stand.Xdotool(String.Format("mousemove {0} {1} click {2}", x, y, button))
    End Sub

    ''' <summary>xdotool getwindowgeometry of the window: X, Y, WIDTH and HEIGHT.</summary>
    Function Geometry(id As Long) As Dictionary(Of String, Integer)
        Return Regex.Matches(Stand.Xdotool("getwindowgeometry --shell " & id), "(\w+)=(\d+)").Cast(Of Match).ToDictionary(Function(m) m.Groups(1).Value, Function(m) CInt(m.Groups(2).Value))
    End Function
End Module

''' <summary>The tray program starts, and its tray, baskets and files work.</summary>
Public Class TrayTests
    Inherits Kept

    <Fact>
    Public Sub StartKeepsAlertChoicesAndHidesToTray()
        Using m As New Main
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
        Quiet()
        RunSettings.StartTray = False
        Dim p = Stand.Start("JaldelinTray", "/FIRSTLAUNCH"), ended = p.WaitForExit(30000)
        If Not ended Then p.Kill()
        Assert.True(ended)
        Assert.Contains("[" & p.Id & "] Standard: About to evaluate both DefaultMailApp", Stand.Log("Jaldelin.log"))
        Assert.DoesNotContain("[" & p.Id & "] Standard: Setting theme", Stand.Log("Jaldelin.log"))
    End Sub

    <Fact>
    Public Sub TrayShowsHidesKeepsOnTopAndExitSavesBaskets()
        Using m = Started()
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
        Using m = Started()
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
        Using m = Started()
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

    ''' <summary>
    ''' As a user: a double-click on the tray icon opens the window, hidden at start; files copied in a
    ''' file manager are pasted into the basket, and Send in the window makes the draft and closes the
    ''' basket; the window closes to the tray and opens from the icon again, and Exit from the tray menu
    ''' ends the program.
    ''' </summary>
    <Fact>
    Public Sub TheTrayProgramSendsPastedFilesAndExits()
        Quiet(0)
        JalraRexTests.Account("tray-send@x.com")
        Dim files = {Stand.NewFile("photo.jpg", 300000), Stand.NewFile("my notes.txt", 10)}
        IO.File.Delete(IO.Path.Combine(Stand.DataFolder, "Baskets.xml"))
        ' A window manager, without which Mono reports no double-click on the tray icon, and a system
        ' tray at the bottom right of the screen: the program's icon is its only one.
        Dim wm = Process.Start(New ProcessStartInfo("openbox") With {.UseShellExecute = False})
        Dim tray = Process.Start(New ProcessStartInfo("trayer", "--edge bottom --align right --widthtype pixel --width 48 --height 24") With {.UseShellExecute = False})
        Dim p As Process = Nothing
        Try
            Dim screen = Windows.Forms.Screen.PrimaryScreen.Bounds, iconX = screen.Right - 12, iconY = screen.Bottom - 12
            ' Each click shows the window, which its taskbar change makes anew: it is looked for once they
            ' are done. The pointer leaves the icon, whose tooltip is a window called Jaldelin too.
            Dim openFromIcon = Function() As Long
                                   Stand.Xdotool(String.Format("mousemove {0} {1} click --repeat 2 --delay 150 1 mousemove 0 0 sleep 1", iconX, iconY))
                                   Return Stand.Window("^Jaldelin$")
                               End Function
            ' Away from where the window shows: a move there would make a lost window again.
            Stand.Xdotool("mousemove 0 0")
            p = Stand.Start("JaldelinTray", "")
            Assert.True(Stand.WaitFor(Function() Stand.Log("Jaldelin.log").Contains("[" & p.Id & "] Standard: Start-up complete!"), 30000))
            Assert.True(Hidden())
            Dim w = openFromIcon()
            Assert.NotEqual(0L, w)
            Using xclip = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -t text/uri-list") With {.UseShellExecute = False, .RedirectStandardInput = True})
                xclip.StandardInput.Write(String.Concat(files.Select(Function(f) New Uri(f).AbsoluteUri & vbCrLf)))
                xclip.StandardInput.Close()
                xclip.WaitForExit()
            End Using
            ' Paste on the toolbar, then Send at the bottom right of the basket, placed in the window
            ' (the window manager's frame is around it).
            Dim size = Geometry(w)
            Stand.Xdotool(String.Format("mousemove --window {0} 341 13 click 1", w))
            Threading.Thread.Sleep(1000)
            Stand.Xdotool(String.Format("mousemove --window {0} {1} {2} click 1", w, size("WIDTH") - 45, size("HEIGHT") - 25))
            Assert.True(Stand.WaitFor(Function() Stand.Log("Jaldelin.log").Contains("[" & p.Id & "] Standard: Exiting Main.closeBasket"), 60000))
            JalraRexTests.Holds(JalraRexTests.Draft("tray-send@x.com"), files)
            Assert.DoesNotContain("photo.jpg", Stand.Log("Baskets.xml"))
            Assert.Empty(IO.Directory.GetDirectories(IO.Path.Combine(Stand.ConfigDir, "Mapi2Xml")))
            Assert.True(Stand.CloseWindow("^Jaldelin$"))
            Assert.True(Hidden())
            Assert.NotEqual(0L, openFromIcon())
            Assert.True(Stand.CloseWindow("^Jaldelin$"))
            Assert.True(Hidden())
            ' Exit: the second item of the menu that opens above and left of the icon.
            ClickAt(iconX, iconY, 3)
            Threading.Thread.Sleep(700)
            ClickAt(iconX - 68, iconY - 14)
            Assert.True(p.WaitForExit(15000))
        Finally
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
            tray.Kill()
            wm.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub StartUpErrorIsLoggedShownAndEndsTheProgram()
        Dim settings = IO.Path.Combine(Stand.DataFolder, "Settings.xml")
        Using m As New Main
            Quiet()
            RunSettings.AlertTray = True
            Try
                ' The settings can no longer be written, so keeping the Alert's choices fails.
                Answer(Of Alert)(Sub(f)
                    IO.File.Delete(settings)
                    IO.Directory.CreateDirectory(settings)
                    Click(f, "btnOK")
                End Sub)
                Dim said = Reply(DialogResult.OK)
                Assert.Contains("Error: Jaldelin.ManagedException: Your settings could not be saved", StartTray(m))
                Assert.StartsWith("Your settings could not be saved", said.Value)
                Assert.Equal(New Object() {100, True}, {Environment.ExitCode, m.IsDisposed})
            Finally
                Environment.ExitCode = 0
                If IO.Directory.Exists(settings) Then IO.Directory.Delete(settings)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnhandledErrorIsLoggedAndShownInErrorAlert()
        RunSettings.ErrorAlertEnabled = True
        Dim app = Activator.CreateInstance(GetType(Main).Assembly.GetType("Jaldelin.My.MyApplication"), True)
        Dim shown = ""
        Answer(Of ErrorAlert)(Sub(f)
            shown = Part(f, "txtDetails").Text
            f.Close()
        End Sub)
        Try
            Part(app, "OnUnhandledException", New ApplicationServices.UnhandledExceptionEventArgs(True, New InvalidOperationException("Disk on fire")))
        Finally
            ' The application's handler takes this process's unhandled errors until it is removed.
            Dim ev = app.GetType.GetEvent("UnhandledException")
            ev.RemoveEventHandler(app, [Delegate].CreateDelegate(ev.EventHandlerType, app, "MyApplication_UnhandledException"))
        End Try
        Assert.Contains("Critical: System.InvalidOperationException: Disk", Stand.Log("Jaldelin.log"))
        Assert.Contains("Disk on fire", shown)
    End Sub

End Class
