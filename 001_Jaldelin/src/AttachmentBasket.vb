' Collects file and folder paths into the lstFiles list view, from drag and drop, the clipboard or
' a saved XML element, and shows each row with a shell icon cached per extension. Sending writes a
' message.xml that lists those paths and the chosen options into a fresh folder under the user's
' application data, then runs a helper executable on that folder and waits for it. The zip, file
' host, resize and account options live only as checked states on buttons and radio-button menu
' items, and their Tag strings are the values that get persisted. SaveBasket and OpenBasket must
' agree on the attribute names and value formats. Each row's Name holds the full path, which
' serves as both the duplicate key and the value written out.
Imports System.Xml
Imports System.Text
Imports System.Runtime.InteropServices
Imports ComponentFactory.Krypton.Toolkit

Public Class AttachmentBasket

    Private Const CSIDL_WINDOWS As Integer = &H24
    ''' <summary>
    ''' Folder identifier passed to SHGetSpecialFolderPath in btnSend_Click to get the per-user
    ''' application data folder.
    ''' </summary>
    Private Const CSIDL_APPDATA As Integer = &H1A

    ''' <summary>
    ''' Fills lpszPath with the folder's path; passing 0 for fCreate means the folder is not created
    ''' when it is missing.
    ''' </summary>
    Public Declare Auto Function SHGetSpecialFolderPath Lib "shell32.dll" ( _
    ByVal hwndOwner As Integer, _
    ByVal lpszPath As Text.StringBuilder, _
    ByVal nFolder As Integer, _
    ByVal fCreate As Integer) As Integer

    ''' <summary>
    ''' Auto charset matches the CharSet.Auto on SHFILEINFO, so the fixed-length string fields
    ''' marshal with the same character width the function uses.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo _
       Lib "shell32" ( _
       ByVal pszPath As String, _
       ByVal dwFileAttributes As Integer, _
       ByRef psfi As SHFILEINFO, _
       ByVal cbFileInfo As Integer, _
       ByVal uFlags As SHGFI _
       ) As Integer

    ''' <summary>
    ''' Frees the icon handle that SHGetFileInfo places in hIcon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Integer

    ''' <summary>
    ''' Saved as the open attribute; SaveBasket writes this basket's settings only when it is open
    ''' or starred.
    ''' </summary>
    Private m_open As Boolean = True
    ''' <summary>
    ''' Set through MainForm; addItems, CutItems and DeleteItems call saveBaskets on it, so it has
    ''' to be assigned before any items are added, OpenBasket included.
    ''' </summary>
    Private m_main As Main = Nothing

    ''' <summary>
    ''' Passed ByRef and filled in place by the shell, so the field order and the 260- and
    ''' 80-character sizes must match the native structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure SHFILEINFO

        Public Sub New(ByVal B As Boolean)
            hIcon = IntPtr.Zero
            iIcon = 0
            dwAttributes = 0
            szDisplayName = Nothing
            szTypeName = Nothing
        End Sub

        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : icoIndex
        Public dwAttributes As Integer ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Values equal SHGFI.SmallIcon and SHGFI.LargeIcon, so GetDefaultIcon can add them straight
    ''' into its flag set.
    ''' </summary>
    Enum IconSize As Integer
        SmallIcon = &H1
        LargeIcon = &H0
    End Enum

    ''' <summary>
    ''' Shell SHGFI_ flag bits combined with Or; GetDefaultIcon uses only Icon, UseFileAttributes
    ''' and a size bit.
    ''' </summary>
    <Flags()> _
    Private Enum SHGFI
        SmallIcon = &H1
        LargeIcon = &H0
        Icon = &H100
        DisplayName = &H200
        Typename = &H400
        SysIconIndex = &H4000
        UseFileAttributes = &H10
    End Enum

    ''' <summary>
    ''' Only file-drop data is taken; DragEnter has already refused any other format.
    ''' </summary>
    Private Sub lstFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim paths As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            addItems(paths)
        End If
    End Sub

    ''' <summary>
    ''' Each existing path becomes one row; a path that is neither a file nor a directory is
    ''' skipped. saveBaskets runs once after the whole batch, even when nothing was added.
    ''' </summary>
    Private Sub addItems(ByVal items As String())

        For i As Integer = 0 To items.Length - 1

            ' Both objects are built because it is not yet known whether the path names a file or
            ' a folder; FileInfo.Exists is false for a directory.
            Dim fi As New IO.FileInfo(items(i))

            Dim lvi As ListViewItem = Nothing

            Dim di As New IO.DirectoryInfo(items(i))

            If fi.Exists Then

                lvi = New ListViewItem
                lvi.Text = fi.Name
                lvi.Name = fi.FullName

                ' Caches one shell icon per extension. For example, dropping a.pdf and then b.pdf
                ' asks the shell once under the key ".pdf", and b.pdf reuses that image.
                If Not iconList.Images.ContainsKey(fi.Extension) Then
                    iconList.Images.Add(fi.Extension, AttachmentBasket.GetDefaultIcon(fi.Extension, AttachmentBasket.IconSize.SmallIcon))
                End If
                lvi.ImageKey = fi.Extension

            ElseIf di.Exists Then

                lvi = New ListViewItem
                ' A FileInfo built on a directory path still gives the folder's name and full
                ' path, so the same fields serve both kinds of row.
                lvi.Text = fi.Name
                lvi.Name = fi.FullName

                If Not iconList.Images.ContainsKey("folder") Then
                    iconList.Images.Add("folder", My.Resources.folder)
                End If
                lvi.ImageKey = "folder"

            End If

            If lvi IsNot Nothing Then
                ' The second column shows the parent directory.
                Dim item As New ListViewItem.ListViewSubItem
                item.Text = fi.DirectoryName
                lvi.SubItems.Add(item)

                ' ContainsKey searches by item Name, which is the full path, so dropping the same
                ' path twice adds only one row.
                If Not lstFiles.Items.ContainsKey(fi.FullName) Then
                    lstFiles.Items.Add(lvi)
                End If
            End If

        Next
        m_main.saveBaskets()
    End Sub

    ''' <summary>
    ''' Without an effect set here, the drop is refused and DragDrop never fires; non-file data
    ''' leaves the effect at None.
    ''' </summary>
    Private Sub lstFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' UseFileAttributes makes the shell judge by the name alone without touching the disk, so an
    ''' extension such as ".txt" is enough. Example flags: Icon &amp;H100 Or UseFileAttributes
    ''' &amp;H10 gives &amp;H110, and adding SmallIcon 1 gives &amp;H111; LargeIcon adds 0.
    ''' </summary>
    Public Shared Function GetDefaultIcon(ByVal Path As String, _
           ByVal IconSize As IconSize) As Icon
        Dim shfi As New SHFILEINFO(True)
        Dim cbFileInfo As Integer = Marshal.SizeOf(shfi)
        Dim uFlags As SHGFI
        uFlags = SHGFI.Icon Or SHGFI.UseFileAttributes
        uFlags = uFlags + IconSize
        SHGetFileInfo(Path, 256, shfi, cbFileInfo, uFlags)
        ' The shell's icon handle is ours to destroy, so a copy of the icon is returned.
        Dim ico As Icon = CType(Icon.FromHandle(shfi.hIcon).Clone, Icon)
        DestroyIcon(shfi.hIcon)
        Return ico
    End Function

    ''' <summary>
    ''' Cancelling the menu on an empty selection keeps its commands from running with nothing
    ''' selected.
    ''' </summary>
    Private Sub cmsFile_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsFile.Opening
        If lstFiles.SelectedItems.Count = 0 Then
            e.Cancel = True
        End If
    End Sub

#Region "ClipboardFunctions"

    ''' <summary>
    ''' Always takes SelectedItems(0) because each removal shrinks the selection; enumerating the
    ''' collection with For Each while removing would fail. The clipboard is left alone when nothing
    ''' was selected, but the save still runs.
    ''' </summary>
    Friend Sub CutItems()

        Dim backup As New Specialized.StringCollection
        While lstFiles.SelectedItems.Count <> 0
            backup.Add(lstFiles.SelectedItems(0).Name)
            lstFiles.Items.Remove(lstFiles.SelectedItems(0))
        End While

        If backup.Count > 0 Then
            My.Computer.Clipboard.SetFileDropList(backup)
        End If
        m_main.saveBaskets()
    End Sub

    ''' <summary>
    ''' Nothing is removed, so no save is needed.
    ''' </summary>
    Friend Sub CopyItems()

        Dim backup As New Specialized.StringCollection
        For Each lvi As ListViewItem In lstFiles.SelectedItems
            backup.Add(lvi.Name)
        Next
        If backup.Count > 0 Then
            My.Computer.Clipboard.SetFileDropList(backup)
        End If
    End Sub

    ''' <summary>
    ''' Pasted paths go through addItems, so the existence and duplicate checks apply and paths that
    ''' no longer exist are dropped without notice.
    ''' </summary>
    Friend Sub PasteItems()

        If My.Computer.Clipboard.ContainsFileDropList Then
            Dim backup As Specialized.StringCollection = My.Computer.Clipboard.GetFileDropList
            ' Mono gives files copied in another program only as text, one file:// address a line.
            If backup Is Nothing Then
                backup = New Specialized.StringCollection
                For Each line As String In My.Computer.Clipboard.GetText.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    If line.StartsWith("file://") Then backup.Add(New Uri(line).LocalPath)
                Next
            End If
            ' The ArrayList turns the StringCollection into the String array that addItems takes.
            Dim ar As New ArrayList
            ar.AddRange(backup)
            addItems(ar.ToArray(GetType(String)))
        End If

    End Sub

    ''' <summary>
    ''' Removes rows from the basket only; the files on disk are untouched. It uses the same
    ''' SelectedItems(0) loop as CutItems.
    ''' </summary>
    Friend Sub DeleteItems()

        While lstFiles.SelectedItems.Count <> 0
            lstFiles.Items.Remove(lstFiles.SelectedItems(0))
        End While
        m_main.saveBaskets()
    End Sub

#End Region

    Private Sub tsmiDeleteFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiDeleteFile.Click
        DeleteItems()
    End Sub

#Region "KeyboardFunctions"

    Private Sub lstFiles_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteItems()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reads back what SaveBasket wrote. Each of these attributes must hold text that CBool
    ''' accepts, such as True or False, because CBool throws on anything else, the empty string
    ''' included.
    ''' </summary>
    Friend Sub OpenBasket(ByVal node As XmlElement)

        m_open = CBool(node.GetAttribute("open"))
        btnFavourite.Checked = CBool(node.GetAttribute("starred"))
        btnZip.Checked = CBool(node.GetAttribute("zip"))
        btnDropIO.Checked = CBool(node.GetAttribute("filehost"))

        ' Matches the stored resize value against each option's Tag; any choice other than
        ' Original also gives the resize button its checked look.
        For Each krm As KryptonContextMenuRadioButton In kcmResize.Items
            If CStr(krm.Tag) = node.GetAttribute("resize") Then
                krm.Checked = True
                If CStr(krm.Tag) <> "Original" Then
                    setDefaultResizeState(True)
                End If
            End If
        Next

        ' Accounts match by ID string; if none matches, the checks set up in the constructor stay
        ' as they were.
        For Each krm As KryptonContextMenuRadioButton In btnAccounts.KryptonContextMenu.Items
            If CStr(krm.Tag) = node.GetAttribute("account") Then
                krm.Checked = True
            End If
        Next

        ' Each item element holds one path; addItems skips paths that no longer exist, so moved or
        ' deleted files disappear on load.
        Dim coll As New ArrayList
        For Each eNode As XmlElement In node.SelectNodes("item")
            coll.Add(eNode.InnerText)
        Next
        addItems(coll.ToArray(GetType(String)))
    End Sub

    ''' <summary>
    ''' Appends child elements to the node the caller supplies and clears nothing first. When the
    ''' basket is neither open nor starred, the node gets nothing. The empty-list hint image is
    ''' refreshed in either case.
    ''' </summary>
    Friend Sub SaveBasket(ByVal basketName As String, ByVal node As XmlElement)

        If m_open Or btnFavourite.Checked Then

            Dim resize As String = "Original"
            For Each krm As KryptonContextMenuRadioButton In kcmResize.Items
                If krm.Checked Then
                    resize = krm.Tag
                End If

            Next

            ' Stays empty when no account item is checked.
            Dim account As String = ""
            For Each krm As KryptonContextMenuRadioButton In btnAccounts.KryptonContextMenu.Items
                If krm.Checked Then
                    account = krm.Tag
                End If
            Next

            node.SetAttribute("id", Me.Name)
            ' Booleans are stored as the text True or False, which is what CBool in OpenBasket
            ' reads back.
            node.SetAttribute("open", m_open)
            node.SetAttribute("starred", btnFavourite.Checked)
            node.SetAttribute("zip", btnZip.Checked)
            node.SetAttribute("filehost", btnDropIO.Checked)
            node.SetAttribute("resize", resize)
            node.SetAttribute("account", account)

            Dim eNode As XmlElement = node.OwnerDocument.CreateElement("name")
            ' CDATA keeps characters such as & and < in names and paths from breaking the XML.
            Dim cdata As XmlCDataSection = node.OwnerDocument.CreateCDataSection(basketName)
            eNode.AppendChild(cdata)
            node.AppendChild(eNode)

            For Each lvi As ListViewItem In lstFiles.Items
                eNode = node.OwnerDocument.CreateElement("item")
                cdata = node.OwnerDocument.CreateCDataSection(lvi.Name)
                eNode.AppendChild(cdata)
                node.AppendChild(eNode)
            Next

        End If

        ' Shows the drag hint image only while the list is empty; because this runs on every save,
        ' the hint follows adds and deletes.
        If lstFiles.Items.Count > 0 Then
            lstFiles.BackgroundImage = Nothing
        Else
            lstFiles.BackgroundImage = getBackgroundImage()
        End If

    End Sub

    ''' <summary>
    ''' A German UI culture gets the dragde image; every other culture gets drag.
    ''' </summary>
    Private Function getBackgroundImage() As System.Drawing.Image
        Dim backgroundImage As System.Drawing.Image
        Dim lang As String = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
        If lang = "de" Then
            backgroundImage = My.Resources.dragde
        Else
            backgroundImage = My.Resources.drag
        End If
        Return backgroundImage
    End Function

    ''' <summary>
    ''' Builds one radio item per account, tagged with the account ID string that SaveBasket and
    ''' btnSend_Click read back. Unless RunSettings.Client.dl is above zero, only the default
    ''' account is listed. Example: two accounts named Mail with IDs 3 and 7 get the keys "Mail" and
    ''' "Mail7".
    ''' </summary>
    Private Function createAccountsList() As KryptonContextMenu
        Dim kContext As New KryptonContextMenu
        Dim ar As ArrayList = RunSettings.GetAccounts
        kContext.Items.Clear()
        Dim s As New SortedList
        For Each acc As IAccount In ar
            If acc.AccountID.Equals(RunSettings.DefaultAccount) Or RunSettings.Client.dl > 0 Then
                Dim krm As New KryptonContextMenuRadioButton
                krm.AutoClose = True
                krm.Text = acc.AccountName
                krm.Image = Image.Resize(acc.Icon, 16, 16)
                krm.Tag = acc.AccountID.ToString
                If acc.AccountID.Equals(RunSettings.DefaultAccount) Then
                    krm.Checked = True
                End If
                ' The SortedList orders the menu by account name; a repeated name gets the
                ' account's ID as a suffix so the key differs.
                If Not s.ContainsKey(acc.AccountName) Then
                    s.Add(acc.AccountName, krm)
                Else
                    s.Add(acc.AccountName & acc.AccountID.ToString, krm)
                End If
            End If
        Next
        For Each de As DictionaryEntry In s
            kContext.Items.Add(de.Value)
        Next
        Return kContext
    End Function

    ''' <summary>
    ''' Handles MouseDown. SetFixedState overrides the button's own state tracking, so every mouse
    ''' transition here sets the look explicitly; the Checked variants show that a resize other than
    ''' Original is chosen.
    ''' </summary>
    Private Sub btnResize_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnResize.MouseDown
        If btnResize.Enabled Then
            If isResizeChecked() Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedPressed)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Pressed)
            End If
            btnResize.Refresh()
        End If
    End Sub

    Private Sub btnResize_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResize.MouseEnter
        If btnResize.Enabled Then
            If isResizeChecked() Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedTracking)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Tracking)
            End If
            btnResize.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Resize counts as on whenever the Original option is not checked.
    ''' </summary>
    Private Function isResizeChecked() As Boolean
        Return Not cmrbOriginal.Checked
    End Function

    Private Sub btnResize_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResize.MouseLeave
        setDefaultResizeState(isResizeChecked())
    End Sub

    ''' <summary>
    ''' DoEvents lets the repaint appear at once, before the handler returns.
    ''' </summary>
    Private Sub setDefaultResizeState(ByVal checked As Boolean)
        If btnResize.Enabled Then
            If checked Then
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.CheckedNormal)
            Else
                btnResize.SetFixedState(ComponentFactory.Krypton.Toolkit.PaletteState.Normal)
            End If
            btnResize.Refresh()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Restores the resting look after the pressed or hover states, and turns dropping on the list
    ''' back on.
    ''' </summary>
    Private Sub AttachmentBasket_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        setDefaultResizeState(isResizeChecked())
        lstFiles.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Applies defaults from RunSettings. Unless RunSettings.Client.dl is above zero, zip and
    ''' resize are disabled and get the SubscribersOnly tooltip. The account selector button is
    ''' shown only when there is more than one account; a single account is checked automatically.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        If RunSettings.Client.dl > 0 Then
            If RunSettings.AlwaysZip Then
                btnZip.Checked = True
            End If

            For Each krm As KryptonContextMenuRadioButton In kcmResize.Items
                If CStr(krm.Tag) = RunSettings.AlwaysResize Then
                    krm.Checked = True
                    If CStr(krm.Tag) <> "Original" Then
                        setDefaultResizeState(True)
                    End If
                End If
            Next

        Else
            btnZip.Enabled = False
            tTip.SetToolTip(btnZip, My.Resources.SubscribersOnly)
            tTip.SetToolTip(btnResize, My.Resources.SubscribersOnly)
            btnResize.Enabled = False
        End If

        If RunSettings.AlwaysUseFH Then
            btnDropIO.Checked = True
        End If

        RunSettings.CheckUIVisibility(btnZip, "UI.Basket.btnZip")
        RunSettings.CheckUIVisibility(btnDropIO, "UI.Basket.btnDropIO")
        RunSettings.CheckUIVisibility(btnResize, "UI.Basket.btnResize")

        ' The Accounts setter attaches the new menu to btnAccounts.
        Accounts = createAccountsList()

        If Accounts.Items.Count > 1 Then
            btnAccounts.Visible = True
        ElseIf Accounts.Items.Count = 1 Then
            CType(Accounts.Items(0), KryptonContextMenuRadioButton).Checked = True
        End If

        lstFiles.BackgroundImage = getBackgroundImage()
    End Sub


    ''' <summary>
    ''' Persists the new starred state before the baskets are reloaded.
    ''' </summary>
    Private Sub btnFavourite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFavourite.Click
        m_main.saveBaskets()
        m_main.loadBaskets(False)
    End Sub

    ''' <summary>
    ''' Checks for an account first and then for items, showing one message for whichever is
    ''' missing. On exit code 0 the basket is closed, unless it is starred; in every other case Send
    ''' is enabled again.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Dim resize As String = "Original"
        For Each krm As KryptonContextMenuRadioButton In kcmResize.Items
            If krm.Checked Then
                resize = krm.Tag
            End If
        Next

        Dim account As String = ""
        For Each krm As KryptonContextMenuRadioButton In btnAccounts.KryptonContextMenu.Items
            If krm.Checked Then
                account = krm.Tag
            End If
        Next

        If String.IsNullOrEmpty(account) Then
            MessageBox.Show(RunSettings.MainWindow, My.Resources.NoAccount, My.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf lstFiles.Items.Count = 0 Then

            MessageBox.Show(RunSettings.MainWindow, My.Resources.NoItems, My.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else
            btnSend.Enabled = False
            m_main.TopMost = False
            Application.DoEvents()

            ' Receives the application data path from the shell.
            Dim sb As New Text.StringBuilder(255)
            SHGetSpecialFolderPath(0, sb, CSIDL_APPDATA, 0)
            Dim baseAppDataPath As String = sb.ToString
            ' A new GUID gives each send its own folder, so repeated sends never overwrite each
            ' other's message.xml.
            Dim RandomFolder As String = baseAppDataPath & "\Mapi2Xml\" & Guid.NewGuid.ToString & "\"
            IO.Directory.CreateDirectory(RandomFolder)

            Dim sbMessage As New StringBuilder

            sbMessage.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            sbMessage.AppendLine("<message>")
            sbMessage.AppendLine("<recipients></recipients>")
            sbMessage.AppendLine("<subject></subject>")
            sbMessage.AppendLine("<text></text>")
            sbMessage.AppendLine("<attachments>")

            For Each lvi As ListViewItem In lstFiles.Items
                sbMessage.AppendLine("<attachment>")
                ' CDATA keeps & and < in file paths from breaking the XML.
                sbMessage.AppendLine("<![CDATA[" & lvi.Name & "]]>")
                sbMessage.AppendLine("</attachment>")
            Next

            sbMessage.AppendLine("</attachments>")
            sbMessage.AppendLine("<config>")
            ' Booleans concatenated into the text come out as True or False.
            sbMessage.AppendLine("<zip>" & btnZip.Checked & "</zip>")
            sbMessage.AppendLine("<fileHost>" & btnDropIO.Checked & "</fileHost>")
            sbMessage.AppendLine("<resize>" & resize & "</resize>")
            sbMessage.AppendLine("<account>" & account & "</account>")
            sbMessage.AppendLine("</config>")
            sbMessage.AppendLine("</message>")

            ' LoadXml throws if the assembled text is not well-formed; otherwise Save writes the
            ' document to disk.
            Dim xmlMessageConfig As New XmlDocument
            xmlMessageConfig.LoadXml(sbMessage.ToString)
            xmlMessageConfig.Save(RandomFolder & "message.xml")

            ' TrimEnd drops the trailing backslash, because a backslash just before the closing
            ' quote would escape that quote under Windows command-line parsing. Example:
            ' "...\Mapi2Xml\<guid>\" is passed as "...\Mapi2Xml\<guid>".
            Dim psi As New Diagnostics.ProcessStartInfo(IO.Path.Combine(My.Application.Info.DirectoryPath, "JalraRex.exe"), String.Format("/MAPI ""{0}""", RandomFolder.TrimEnd("\"c)))
            Dim ps As Diagnostics.Process = Diagnostics.Process.Start(psi)
            ' Blocks the UI thread until the helper exits; the earlier DoEvents lets the disabled
            ' button and the TopMost change paint first.
            ps.WaitForExit()

            If ps.ExitCode = 0 And Not btnFavourite.Checked Then
                m_main.closeBasket(True)
            Else
                btnSend.Enabled = True
            End If
            ps.Dispose()
            ' Restores TopMost from the on-top toolbar button's checked state.
            m_main.TopMost = m_main.tsbOnTop.Checked
            RunSettings.MainWindow = m_main
        End If

    End Sub

    ''' <summary>
    ''' OpenBasket, SaveBasket and btnSend_Click reach the same menu through
    ''' btnAccounts.KryptonContextMenu.
    ''' </summary>
    Friend Property Accounts() As KryptonContextMenu
        Get
            Return btnAccounts.KryptonContextMenu
        End Get
        Set(ByVal value As KryptonContextMenu)
            btnAccounts.KryptonContextMenu = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a Main when there are no accounts immediately calls its launchOptions, so this
    ''' must be set after construction, once the account menu exists.
    ''' </summary>
    Friend Property MainForm() As Main
        Get
            Return m_main
        End Get
        Set(ByVal value As Main)
            m_main = value
            If Accounts.Items.Count = 0 Then
                m_main.launchOptions()
            End If
        End Set
    End Property

    Friend Property IsOpen() As Boolean
        Get
            Return m_open
        End Get
        Set(ByVal value As Boolean)
            m_open = value
        End Set
    End Property

    Friend ReadOnly Property IsStarred() As Boolean
        Get
            Return btnFavourite.Checked
        End Get
    End Property

    ''' <summary>
    ''' Counts every row, whether or not it is selected.
    ''' </summary>
    Friend ReadOnly Property FileCount() As Integer
        Get
            Return Me.lstFiles.Items.Count
        End Get
    End Property

End Class
