' Runs the tray-resident main window that holds file "baskets" as tabs, each tab carrying one
' AttachmentBasket control as its first child. Main_Load drives start-up in a fixed order:
' framework check, settings or crypto set-up, command-line switches, theme, default-mail and tray
' prompts, reopening saved baskets, then hiding the window into the tray. Basket state lives in
' Baskets.xml under the per-user application-data folder. saveBaskets merges the open tabs into
' that file; loadBaskets rebuilds the Favourites menu from it and can reopen baskets; openBasket
' recreates a single tab from it. Closing, renaming and leaving all save first, so the file
' reflects the tabs before they change.
Imports System.Threading
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports Jaldelin.RunSettings
Imports Jaldelin.ErrorAlert

Public Class Main

    Private Const CSIDL_WINDOWS As Integer = 36
    ''' <summary>
    ''' Folder identifier that loadBaskets, openBasket and saveBaskets pass to
    ''' SHGetSpecialFolderPath to find the per-user folder under which the Jaldelin directory and
    ''' Baskets.xml live.
    ''' </summary>
    Private Const CSIDL_APPDATA As Integer = 26

    ''' <summary>
    ''' Writes the folder path into the caller's StringBuilder, which each caller sizes at 255
    ''' characters; callers pass fCreate = 0, so the folder is not created by this call.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="SHGetSpecialFolderPath", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SHGetSpecialFolderPath(ByVal hwndOwner As Integer, _
    ByVal lpszPath As StringBuilder, _
    ByVal nFolder As Integer, _
    ByVal fCreate As Integer) As Integer
    End Function

    Private m_previousState As FormWindowState = FormWindowState.Normal

    ''' <summary>
    ''' Matches CheckClock's signature so Main_Load can start it with BeginInvoke on a pool thread
    ''' and carry on without waiting.
    ''' </summary>
    Private Delegate Sub checkClockDel()

    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' if the form is closed by the user, hide instead (and show in tray)
        If Not e.CloseReason = CloseReason.UserClosing Then Return
        ' Only a user close is turned into a hide; closes for any other reason, such as
        ' Application.Exit or system shutdown, go ahead unchanged.
        Me.hideForm()
        e.Cancel = True
    End Sub

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono's NotifyIcon(container) stays out of the container, so closing the form leaves the tray icon
        ' to Mono's finalizer at exit, which can keep the process alive: it goes when the program ends.
        AddHandler Application.ApplicationExit, Sub() Me.trayIcon.Dispose()
        WriteLog("Setting main window..")
        ' Set before the framework check, so RunSettings holds this form from the first start-up
        ' step on.
        RunSettings.MainWindow = Me

        ' 31/05/2011 BugzID-0452 Identify missing .NET Framework 2.0 and advise user to download it.
        If Not HasNetVersion() Then
            ' Built from a common message, a blank line, and then one of two follow-up texts
            ' chosen below.
            Dim NetFrameworkMissing As String
            NetFrameworkMissing = My.Resources.Resources.NetFrameworkMissing & vbCrLf & vbCrLf

            ' A non-template account that can see the updates button gets the admin text and an
            ' OK-only box; every other case gets a Yes/No box that can open the support page.
            If Not IsTemplateAccount(DefaultAccount) And CheckUIVisibility("UI.About.btnUpdates") Then
                NetFrameworkMissing = NetFrameworkMissing & My.Resources.Resources.NetFrameworkAdmin

                MessageBox.Show(NetFrameworkMissing, My.Resources.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' Application.Exit ends the message loop but does not stop this method, so Exit
                ' Sub is what keeps the rest of Load from running.
                Application.Exit()
                Exit Sub

            Else

                NetFrameworkMissing = NetFrameworkMissing & My.Resources.Resources.NetFrameworkInfo

                If MessageBox.Show(NetFrameworkMissing, My.Resources.Resources.Oops, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                    System.Diagnostics.Process.Start("http://support.vendor.example/kb/242")
                End If

                Application.Exit()
                Exit Sub

            End If

        End If

        ' When IsRealUser is false, nothing is loaded and the program exits straight away.
        If IsRealUser() Then

            Try
                WriteLog(LogLevels.Error, SystemDescription())

                WriteLog("Launching clock check..")
                Dim clockCheck As New checkClockDel(AddressOf CheckClock)
                ' Fire-and-forget: Load does not wait for CheckClock or read its outcome.
                clockCheck.BeginInvoke(Nothing, Nothing)

                ' Exactly one of the two set-up paths runs, chosen by UseProxyAuthentication.
                If RunSettings.UseProxyAuthentication Then
                    Me.initialiseCrypto()
                Else
                    RunSettings.Initialise()
                End If

                If My.Application.CommandLineArgs.Count >= 1 Then
                    ' This match is case-sensitive, unlike the /networkadmin check below, which
                    ' lower-cases the argument first.
                    If My.Application.CommandLineArgs.Item(0) = "/OPTIONS" Then
                        WriteLog("/OPTIONS parameter used")
                        trayIcon.Visible = False
                        ' Passing True makes launchOptions exit once the dialog closes; Exit Sub
                        ' skips theme, baskets and the tray set-up.
                        Me.launchOptions(True)
                        Exit Sub
                    ElseIf My.Application.CommandLineArgs.Item(0) = "/FIRSTLAUNCH" Then
                        ' 12/01/2011 0.0.5 - Ensure default e-mail is set to Jaldelin when first launched.
                        WriteLog("About to evaluate both DefaultMailApp and DefaultPersonalMailApp..")
                        ' When the machine-wide default flag is set but the personal one is not,
                        ' the personal flag is switched on; otherwise both flags are left as they
                        ' are.
                        If RunSettings.DefaultMailApp And Not RunSettings.DefaultPersonalMailApp Then
                            WriteLog("Both machine default and personal default.")
                            RunSettings.DefaultPersonalMailApp = True
                        Else
                            WriteLog("One of the checks returned false..")
                        End If

                        ' 1.0.0.4 - 13/05/2011 - bugzID-043
                        If RunSettings.StartTray = False OrElse RunSettings.GetSettingValue("SuppressInstallLaunch", False) Then
                            Application.Exit()
                            Exit Sub
                        End If

                    End If
                End If
                WriteLog("Setting theme..")
                ' The palette mode is set to Custom before the custom palette is assigned.
                Me.KryptonManager.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom
                Me.KryptonManager.GlobalPalette = RunSettings.GetTheme()

                ' The comparison lower-cases the argument with the en-GB culture, so /NetworkAdmin
                ' and /NETWORKADMIN also match.
                If My.Application.CommandLineArgs.Count > 0 AndAlso My.Application.CommandLineArgs.Item(0).ToLower(New System.Globalization.CultureInfo("en-GB")) = "/networkadmin" Then
                    WriteLog("We're in /NETOWRKADMIN mode..")
                    RunSettings.NetworkAdminMode = True
                End If

                ' Offer to become the default mail program, unless the user said not to ask.
                If Not RunSettings.NetworkAdminMode AndAlso RunSettings.PromptWhenNotDefault AndAlso Not RunSettings.DefaultPersonalMailApp Then
                    WriteLog("Not the default mail program, asking..")
                    ' Only an OK answer changes the setting; any other answer leaves the program
                    ' non-default, so the prompt can come back on a later start.
                    If DefaultMailAlert.ShowDialog(Me) = DialogResult.OK Then
                        RunSettings.DefaultPersonalMailApp = True
                    End If
                End If

                ' The alert is shown only when AlertTray is on and StartTray is off, and its two
                ' checkbox values are written back only on OK.
                If RunSettings.AlertTray And Not RunSettings.StartTray Then
                    If Alert.ShowDialog(Me) = DialogResult.OK Then

                        WriteLog("Need to show the tray alert..")

                        'Save checkbox states
                        RunSettings.AlertTray = Alert.AlertTray
                        RunSettings.StartTray = Alert.StartWithWindows

                    End If
                Else
                    WriteLog("Not showing the tray alert..")
                End If

                WriteLog("Loading baskets..")
                ' True reopens every basket whose stored open attribute is true; if none opens, an
                ' empty tab is added, because the toolbar handlers cast SelectedTab.Controls(0)
                ' and need a tab to exist.
                Me.loadBaskets(True)
                If Me.tabBaskets.TabCount = 0 Then
                    Me.addBasket()
                End If

                WriteLog("Working out screen position..")
                ' ensure in working area of screen
                Dim x As Integer = My.Computer.Screen.WorkingArea.Width - Me.Width
                Dim y As Integer = My.Computer.Screen.WorkingArea.Height - Me.Height

                WriteLog("Setting screen position..")
                Me.Location = New Point(x, y)
                WriteLog("Hiding the form..")

                ' Start-up ends hidden, with the tray icon as the way back in.
                Me.hideForm()

                If Not IsTemplateAccount(DefaultAccount) And CheckUIVisibility("UI.About.btnUpdates") Then
                    WriteLog("Starting update check..")
                    ' The update check runs on its own thread so Load is not held up by it.
                    Dim regThread As Thread = New Thread(AddressOf RunSettings.UpdateCheck)
                    regThread.Start()
                Else
                    WriteLog("Not performing update check..")
                End If

                WriteLog("Checking subscription..")
                ' A positive Client.dl hides the three purchase items and a zero or negative one
                ' shows them; for Client.dl = 5 the tray icon turns red and 5 is formatted into
                ' the tray text through DaysRemaining.
                If Client.dl > 0 Then
                    'Registered
                    WriteLog("Registered..")
                    Me.ToolStripSeparator3.Visible = False
                    Me.tsbPurchase.Visible = False
                    Me.UpgradeToolStripMenuItem.Visible = False

                    If (Client.dl < 7) Then
                        WriteLog("Less than 7 days left - setting icon red..")
                        Me.trayIcon.Icon = My.Resources.circle_red
                        Me.trayIcon.Text &= String.Format(My.Resources.DaysRemaining, Client.dl)
                    End If

                Else
                    'Not registered
                    WriteLog("Unregistered..")
                    Me.ToolStripSeparator3.Visible = True
                    Me.tsbPurchase.Visible = True
                    Me.UpgradeToolStripMenuItem.Visible = True
                End If

                ' Applied last, after the registration branch has set the other menu items.
                CheckUIVisibility(Me.OptionsToolStripMenuItem, "UI.Tray.OptionsToolStripMenuItem")

                WriteLog("Start-up complete!")
            Catch ex As ManagedException
                ' A ManagedException carries a message meant for the user, so its Message is shown
                ' directly rather than a generic text.
                WriteLog(LogLevels.Error, ex.ToString)
                MessageBox.Show(Me, ex.Message, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

                If RunSettings.ForceDebug Then
                    Dim x As New ErrorAlert
                    x.ShowDialog(Me)
                End If

                ' All three failure handlers set exit code 100 before exiting.
                Environment.ExitCode = 100
                Application.Exit()
            Catch ex As Exception When TypeOf ex Is MissingMethodException Or TypeOf ex Is MissingMemberException Or TypeOf ex Is MissingFieldException
                'BugzID-102 - No longer need separate handlers

                WriteLog(LogLevels.Error, ex.ToString)

                ' The missing-member family is reported as an installation problem instead of a
                ' general error.
                MessageBox.Show(My.Resources.InstallationProblem, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)

                If RunSettings.ForceDebug Then
                    Dim x As New ErrorAlert
                    x.ShowDialog(Me)
                End If

                Environment.ExitCode = 100
                Application.Exit()
            Catch ex As Exception
                WriteLog(LogLevels.Error, ex.ToString)

                ' The full ErrorAlert form appears when either flag is on; otherwise the user sees
                ' only a generic error box.
                If RunSettings.ErrorAlertEnabled Or RunSettings.ForceDebug Then
                    Dim frmErrorAlert As New ErrorAlert
                    frmErrorAlert.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                Environment.ExitCode = 100
                Application.Exit()
            End Try
        Else
            ' Reached when IsRealUser is false.
            Application.Exit()
        End If

    End Sub

    Private Sub tsbNewBasket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewBasket.Click
        ' add a new basket tab
        Me.addBasket()
    End Sub

    ''' <summary>
    ''' Creates a tab holding one docked AttachmentBasket, selects it and returns the page so
    ''' openBasket can rename it to a stored id.
    ''' </summary>
    Private Function addBasket() As TabPage

        WriteLog("Entering Main.addBasket..")
        Dim tabBasket As New TabPage
        Try
            ' Tab and basket share one new GUID string, the id saveBaskets stores and openBasket
            ' looks up by key.
            tabBasket.Name = Guid.NewGuid.ToString
            ' The label number is one more than the current tab count: with two tabs open, the new
            ' tab is labelled with 3.
            tabBasket.Text = String.Format(My.Resources.BasketLabel, (tabBaskets.TabCount + 1))

            Dim objBasket As New AttachmentBasket
            objBasket.Name = tabBasket.Name
            objBasket.Location = New Point(0, 0)
            objBasket.Dock = DockStyle.Fill
            ' The basket keeps a reference back to this form.
            objBasket.MainForm = Me

            ' create a new tab page and add it to the baskets tab control
            tabBasket.Controls.Add(objBasket)

            Me.tabBaskets.TabPages.Add(tabBasket)
            Me.tabBaskets.SelectedTab = tabBasket
        Catch ex As Exception
            WriteLog(ex.ToString)
            ' Logged and rethrown, so the caller still sees the failure.
            Throw
        End Try
        WriteLog("About to exit Main.addBasket..")
        Return tabBasket

    End Function

    Private Sub tsbCloseBasket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCloseBasket.Click

        ' close / delete the current basket
        Me.closeBasket()

    End Sub

    Friend Sub closeBasket()

        closeBasket(False)

    End Sub

    ''' <summary>
    ''' force = True skips the question about discarding files; starred baskets never get that
    ''' question either.
    ''' </summary>
    Friend Sub closeBasket(ByVal force As Boolean)

        WriteLog("Entering Main.closeBasket..")

        Dim basket As AttachmentBasket = DirectCast(tabBaskets.SelectedTab.Controls(0), AttachmentBasket)

        If Not basket.IsStarred Then
            If Not force Then

                ' Because of AndAlso, the question is asked only when the basket holds files, and
                ' any answer but Yes cancels the close.
                If basket.FileCount <> 0 AndAlso MessageBox.Show(Me, My.Resources.DeleteBasketQuestion, My.Resources.DeleteBasket, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    WriteLog("Exiting Main.closeBasket..")
                    Return
                End If

            End If
        End If

        ' The index is taken before removal so the neighbour to the left can be selected
        ' afterwards.
        Dim i As Integer = tabBaskets.TabPages.IndexOf(tabBaskets.SelectedTab)

        basket.IsOpen = False

        ' Saved while the tab is still present: saveBaskets only writes nodes for tabs that exist,
        ' so this is the last save that records this basket marked as not open.
        Me.saveBaskets()

        ' The focus leaves the page first: Mono moves it to the tab control, whose handler reads the removed page.
        tabBaskets.Focus()
        tabBaskets.TabPages.Remove(tabBaskets.SelectedTab)

        If Me.tabBaskets.TabCount = 0 Then
            Me.addBasket()
        Else
            ' Closing the tab at index 2 selects index 1; closing index 0 clamps to 0, which
            ' selects the tab that moved into first place.
            i = i - 1
            If i < 0 Then i = 0
            Me.tabBaskets.SelectedTab = Me.tabBaskets.TabPages(i)
        End If
        WriteLog("Exiting Main.closeBasket..")
    End Sub

    Private Sub tsbOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOnTop.Click
        ' set the form to always on top
        Me.TopMost = Not Me.TopMost
        ' The button's checked state mirrors TopMost, and showForm reads it back from there.
        Me.tsbOnTop.Checked = Me.TopMost

    End Sub

    Private Sub hideForm()
        Me.Hide()
        ' Taking the window out of the taskbar leaves only the tray icon.
        Me.ShowInTaskbar = False
    End Sub

    Private Sub showForm()
        ' Under Mono the window that hiding re-creates during Load (the first Show) is lost, and Show
        ' makes no new one: it is made here.
        If Not Me.IsHandleCreated Then Me.CreateHandle()
        Me.Show()
        Me.ShowInTaskbar = True
        ' TopMost is restored from the toolbar button, because launchOptions clears TopMost before
        ' opening the options dialog.
        Me.TopMost = Me.tsbOnTop.Checked
    End Sub

    ' click event for the tray icon
    Private Sub trayIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trayIcon.Click
        WriteLog("Entered trayIcon_Click")

        Try
            Dim numberSep As String = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' The first three characters of the version are read as a number in the current
            ' culture: "6.1.7601" gives 6.1, and the form opens; "6.0.6002" gives 6.0, and a
            ' single click does nothing.
            Dim osString As String = My.Computer.Info.OSVersion.Substring(0, 3)
            osString = osString.Replace(".", numberSep)
            Dim OS As Double = CDbl(osString)
            If OS >= 6.1 Then
                Me.showForm()
            End If
        Catch Ex As Exception
            ' A version string that cannot be parsed is only logged, and the click does nothing.
            WriteLog("Non-fatal exception getting OS version: " & Ex.ToString)
        End Try

    End Sub

    Private Sub trayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trayIcon.DoubleClick

        ' A double-click opens the window whatever the version check on a single click decided.
        Me.showForm()

    End Sub

    Private Sub tsmiOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiOpen.Click

        Me.showForm()

    End Sub

    Private Sub tsmiExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiExit.Click
        ' Baskets are saved before exit, since FormClosing only cancels user closes and nothing
        ' else writes the file on the way out.
        Me.saveBaskets()
        Application.Exit()
    End Sub

    Private Sub tsbCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCut.Click
        ' Relies on addBasket having put the AttachmentBasket as the first control of every tab
        ' page; the other toolbar handlers cast the same way.
        Dim basket As AttachmentBasket = DirectCast(tabBaskets.SelectedTab.Controls(0), AttachmentBasket)
        basket.CutItems()
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Dim basket As AttachmentBasket = DirectCast(tabBaskets.SelectedTab.Controls(0), AttachmentBasket)
        basket.DeleteItems()
    End Sub

    Private Sub tsbCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCopy.Click
        Dim basket As AttachmentBasket = DirectCast(tabBaskets.SelectedTab.Controls(0), AttachmentBasket)
        basket.CopyItems()
    End Sub

    Private Sub tsbPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPaste.Click
        Dim basket As AttachmentBasket = DirectCast(tabBaskets.SelectedTab.Controls(0), AttachmentBasket)
        basket.PasteItems()
    End Sub

    ''' <summary>
    ''' Reads Baskets.xml, restores the topmost setting, rebuilds the Favourites menu from starred
    ''' baskets and, when open is True, reopens baskets marked open.
    ''' </summary>
    Friend Sub loadBaskets(ByVal open As Boolean)

        WriteLog("Entering Main.loadBaskets..")

        Dim sb As New StringBuilder(255)
        SHGetSpecialFolderPath(0, sb, CSIDL_APPDATA, 0)

        ' The folder path is followed by "\Jaldelin\", so the file is read from inside the
        ' Jaldelin directory there.
        Dim basketPath As String = sb.ToString & "\Jaldelin\"

        Dim xmlDoc As New XmlDocument

        If File.Exists(basketPath & "Baskets.xml") Then
            Try
                xmlDoc.Load(basketPath & "Baskets.xml")
                ' The attribute is written by saveBaskets from a Boolean, so CBool reads back its
                ' "True" or "False" text.
                Me.tsbOnTop.Checked = CBool(xmlDoc.DocumentElement.GetAttribute("topmost"))

                ' Remove all events
                For Each favourite As ToolStripItem In tsddbFavourites.DropDownItems
                    ' Handlers are detached from the old items before the menu is cleared and
                    ' rebuilt below.
                    RemoveHandler favourite.Click, New EventHandler(AddressOf FavouriteBasketClick)
                Next

                ' Clear all items from favourites menu
                tsddbFavourites.DropDownItems.Clear()

                Dim xNav As XPathNavigator = xmlDoc.DocumentElement.CreateNavigator
                Dim xExpr As XPathExpression = xNav.Compile("basket")

                ' Sorting by the name child as text puts the favourites in alphabetical order.
                xExpr.AddSort("name", XmlSortOrder.Ascending, XmlCaseOrder.None, "", XmlDataType.Text)
                Dim xIterator As XPathNodeIterator = xNav.Select(xExpr)

                Dim favouriteItem As ToolStripItem

                Do While xIterator.MoveNext
                    ' A basket with no starred or open attribute gives CBool an empty string,
                    ' which throws; the catch below swallows it and the rest of the file is not
                    ' read.
                    If CBool(xIterator.Current.GetAttribute("starred", "")) Then
                        favouriteItem = tsddbFavourites.DropDownItems.Add(xIterator.Current.SelectSingleNode("name").Value)
                        ' The item name holds the basket id, which FavouriteBasketClick passes to
                        ' openBasket.
                        favouriteItem.Name = xIterator.Current.GetAttribute("id", "")

                        ' Add event
                        AddHandler favouriteItem.Click, New EventHandler(AddressOf FavouriteBasketClick)
                    End If

                    ' work out if the basket should be open
                    If open Then
                        If CBool(xIterator.Current.GetAttribute("open", "")) Then
                            Me.openBasket(xIterator.Current.GetAttribute("id", ""))
                        End If
                    End If
                Loop
            Catch ex As Exception
                ' ignore
            End Try
        End If

        WriteLog("Exiting Main.loadBaskets..")

    End Sub

    ''' <summary>
    ''' Opens a saved basket in a new tab, or selects its tab when it is already open.
    ''' </summary>
    Private Sub openBasket(ByVal id As String)

        WriteLog("Entering Main.openBasket..")

        ' Tabs are keyed by name, which openBasket sets to the stored id, so an open basket is
        ' found here and not opened twice.
        If Not tabBaskets.TabPages.ContainsKey(id) Then

            Dim sb As New StringBuilder(255)
            SHGetSpecialFolderPath(0, sb, CSIDL_APPDATA, 0)
            Dim basketPath As String = sb.ToString & "\Jaldelin\"
            ' create a new xml doc
            Dim xmlDoc As New XmlDocument

            If File.Exists(basketPath & "Baskets.xml") Then
                xmlDoc.Load(basketPath & "Baskets.xml")

                ' Looks up the saved basket element by its id attribute; if no element matches,
                ' nothing is opened.
                Dim xmlBasket As XmlElement = DirectCast(xmlDoc.DocumentElement.SelectSingleNode("basket[@id='" & id & "']"), XmlElement)
                If xmlBasket IsNot Nothing Then

                    Dim tp As TabPage = Me.addBasket
                    tp.Text = xmlBasket.SelectSingleNode("name").InnerText
                    ' The new GUID name from addBasket is replaced with the stored id, so later
                    ' saves overwrite this basket's existing node.
                    tp.Name = id

                    Dim basket As AttachmentBasket = DirectCast(tp.Controls(0), AttachmentBasket)
                    basket.Name = id
                    basket.OpenBasket(xmlBasket)
                    ' A starred basket reopened from Favourites is open again.
                    basket.IsOpen = True
                End If
            End If
        Else
            ' Selecting the existing tab is the whole effect when the basket is already open.
            tabBaskets.SelectedIndex = tabBaskets.TabPages.IndexOf(tabBaskets.TabPages(id))
        End If

        WriteLog("Exiting Main.openBasket..")

    End Sub

    ' save all open baskets
    Friend Sub saveBaskets()

        ' Merges every open tab into Baskets.xml; nodes for baskets with no open tab, such as
        ' closed starred ones, are left untouched.
        WriteLog("Entering Main.saveBaskets..")
        Dim sb As New StringBuilder(255)
        SHGetSpecialFolderPath(0, sb, CSIDL_APPDATA, 0)
        Dim basketPath As String = sb.ToString & "\Jaldelin\"
        'bugid105
        ' create a new xml doc
        Dim xmlDoc As New XmlDocument

        ' The folder is created first so that Save below has somewhere to write.
        If Not Directory.Exists(basketPath) Then
            Directory.CreateDirectory(basketPath)
        End If

        ' An unreadable file is replaced with an empty baskets root, so those stored baskets are
        ' lost on this save.
        If File.Exists(basketPath & "Baskets.xml") Then
            Try
                xmlDoc.Load(basketPath & "Baskets.xml")
            Catch ex As Exception
                ' just create a new xml structure
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml("<baskets></baskets>")
            End Try
        Else
            xmlDoc.LoadXml("<baskets></baskets>")
        End If

        ' The topmost flag is stored as the root attribute that loadBaskets reads back.
        xmlDoc.DocumentElement.SetAttribute("topmost", Me.tsbOnTop.Checked)

        For Each tp As TabPage In tabBaskets.TabPages
            If tp.Controls(0) Is Nothing Then Return

            Dim basket As AttachmentBasket = DirectCast(tp.Controls(0), AttachmentBasket)

            ' check for duplicate node
            Dim oldBasket As XmlElement = DirectCast(xmlDoc.DocumentElement.SelectSingleNode("basket[@id='" & basket.Name & "']"), XmlElement)
            ' An existing node with the same id is removed, so each basket appears once and its
            ' fresh copy goes last.
            If oldBasket IsNot Nothing Then
                oldBasket.ParentNode.RemoveChild(oldBasket)
            End If

            oldBasket = Nothing

            Dim newBasket As XmlElement = xmlDoc.CreateElement("basket")
            basket.SaveBasket(tp.Text, newBasket)
            ' A node is appended only if SaveBasket gave it attributes; one left without
            ' attributes is dropped, and because its old node was removed above, that basket is no
            ' longer in the file.
            If newBasket.Attributes.Count > 0 Then
                xmlDoc.DocumentElement.AppendChild(newBasket)
            End If

            basket = Nothing
            newBasket = Nothing
        Next

        'bugid105 - Handle this appropriately.
        Try
            xmlDoc.Save(basketPath & "Baskets.xml")
        Catch ex As UnauthorizedAccessException
            ' Access-denied errors are rethrown as ManagedException, the type whose message
            ' Main_Load's handler shows the user directly.
            Throw New ManagedException(ex.Message)
        End Try
        WriteLog("Exiting Main.saveBaskets..")
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        'Debug Code as an end user controlled entity
        saveBaskets()

        ' With either debug flag on, the ErrorAlert form is shown before the program exits.
        If RunSettings.ForceDebug Or RunSettings.ForceDebugConsole Then
            Dim frmErrorAlert As New ErrorAlert
            frmErrorAlert.ShowDialog()
        End If

        Application.Exit()
    End Sub

    Private Sub UpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeToolStripMenuItem.Click
        upgrade()
    End Sub

    Private Sub upgrade()
        ' Both purchase buttons open the purchase page through LaunchProcess.
        LaunchProcess("http://www.vendor.example/buy-now/")
    End Sub

    Private Sub tsbPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPurchase.Click
        upgrade()
    End Sub

    Private Sub FavouriteBasketClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' The sender's Name is the basket id set when loadBaskets built the menu.
        Me.openBasket(menuItem.Name)
    End Sub

    Private Sub tsbRenameBasket_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRenameBasket.Click
        Me.renameBasket()
    End Sub

    Private Sub renameBasket()
        WriteLog("Entering Main.renameBasket..")
        Rename.BasketName = tabBaskets.SelectedTab.Text
        If Rename.ShowDialog(Me) = DialogResult.OK Then
            ' On OK, the new name goes onto the tab, is saved, and the menu is rebuilt without
            ' reopening any baskets, so a starred basket's Favourites entry shows the new name.
            tabBaskets.SelectedTab.Text = Rename.BasketName

            saveBaskets()
            loadBaskets(False)

        End If

        WriteLog("Exiting Main.renameBasket..")
    End Sub

    Private Sub tsmiRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiRename.Click
        renameBasket()
    End Sub

    Private Sub tsmiRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiRemove.Click
        closeBasket()

    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsToolStripMenuItem.Click
        launchOptions()
    End Sub

    Friend Sub launchOptions()
        launchOptions(False)
    End Sub

    ''' <summary>
    ''' optionsOnly = True means the program exits as soon as the dialog closes, as with the
    ''' /OPTIONS switch.
    ''' </summary>
    Friend Sub launchOptions(ByVal optionsOnly As Boolean)
        WriteLog("Entering Main.launchOptions..")

        WriteLog(String.Format("Is invoke required: {0}", Me.InvokeRequired))

        'We need to disable the form level Me.TopMost = true behaviour, or the OptionsForm won't immediately appear
        Me.TopMost = False

        ' As written, initialiseCrypto always returns True, so the dialog is always reached.
        If Me.initialiseCrypto Then
            Try
                Options.ShowDialog(Me)
            Catch ex As InvalidOperationException
                ' An InvalidOperationException from the dialog is taken to mean the program is
                ' ending, so the exit path is forced.
                optionsOnly = True
                WriteLog("Caught System.InvalidOperationException - ignoring as about to exit..")
            End Try


            If optionsOnly Then
                Application.Exit()
            Else
                ' With at least one account, baskets are saved, JaldelinRestart.exe is started and
                ' the program exits so the new settings load; with no accounts, the program keeps
                ' running.
                If RunSettings.GetAccounts.Count > 0 Then
                    saveBaskets()
                    WriteLog("launchOptions() -> About to launch " & My.Application.Info.DirectoryPath & "\JaldelinRestart.exe")

                    'Need to debug within application, cannot use "Ctrl+F5" to debug JaldelinRestart.
                    If ForceDebug Or ForceDebugConsole Then
                        Throw New Exception("Bang!")
                    End If


                    ' 06/01/2011 (v1.0.0.3) - bugzID-0333
                    'restart Jaldelin after closing if the user clicked OK on the Accounts tab so their settings are correctly reloaded
                    Try
                        ' If the restart program cannot be launched, the Win32Exception is only
                        ' logged and the program still exits below.
                        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\JaldelinRestart.exe")
                    Catch ex As Win32Exception
                        'Return code -2147467259 observed when Avast v5.x "standard shields" quarantine an application
                        WriteLog("Exception code: " & ex.NativeErrorCode)
                    End Try

                    WriteLog("About to exit the application..")
                    ' close the application to restart with the new settings
                    Application.Exit()
                End If
            End If
        End If
        WriteLog("Exiting Main.launchOptions..")

    End Sub


    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
        AboutForm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Delegates to RunSettings.InitialiseCrypto and returns True; any exception it raises passes
    ''' through to the caller.
    ''' </summary>
    Private Function initialiseCrypto() As Boolean

        'Dont return False yet, as we don't have a decent way of catching access denied yet..
        Dim Success As Boolean = True
        RunSettings.InitialiseCrypto()
        Return Success

    End Function

End Class
