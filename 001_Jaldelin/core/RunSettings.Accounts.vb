Imports System.IO
Imports System.Reflection
Imports System.Xml

Partial Public NotInheritable Class RunSettings

#Region " Account types "
    Private Shared ReadOnly m_factoryLock As New Object
    Private Shared m_factories As ArrayList = Nothing

    ''' <summary>
    ''' The account types (IFactory) offered by the assemblies in the folder of Jaldelin.dll.
    ''' Assemblies that fail to load are skipped. Found once per process.
    ''' </summary>
    Public Shared Function GetFactories() As ArrayList
        SyncLock m_factoryLock
            If m_factories Is Nothing Then
                WriteLog("Entering RunSettings.GetFactories..")
                m_factories = New ArrayList
                Dim self As Assembly = GetType(RunSettings).Assembly
                Dim folder As String = Path.GetDirectoryName(self.Location)
                Dim files As New ArrayList
                files.AddRange(Directory.GetFiles(folder, "*.dll"))
                files.AddRange(Directory.GetFiles(folder, "*.exe"))
                For Each fileName As String In files
                    Try
                        Dim asm As Assembly = Assembly.LoadFrom(fileName)
                        If asm Is self OrElse Not referencesJaldelin(asm) Then Continue For
                        Dim types() As Type
                        Try
                            types = asm.GetTypes()
                        Catch ex As ReflectionTypeLoadException
                            types = ex.Types
                        End Try
                        For Each t As Type In types
                            If t IsNot Nothing AndAlso t.IsPublic AndAlso t.IsClass AndAlso Not t.IsAbstract AndAlso
                               GetType(IFactory).IsAssignableFrom(t) AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                                m_factories.Add(Activator.CreateInstance(t))
                                WriteLog("Account type found: " & t.FullName)
                            End If
                        Next
                    Catch ex As Exception
                        WriteLog(LogLevels.DEBUG, "Skipping " & Path.GetFileName(fileName) & ": " & ex.Message)
                    End Try
                Next
            End If
            Return New ArrayList(m_factories)
        End SyncLock
    End Function

    Private Shared Function referencesJaldelin(ByVal asm As Assembly) As Boolean
        Dim mine As String = GetType(RunSettings).Assembly.GetName.Name
        For Each n As AssemblyName In asm.GetReferencedAssemblies
            If String.Equals(n.Name, mine, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Shared Function factoryFor(ByVal internalName As String) As IFactory
        For Each f As IFactory In GetFactories()
            If f.InternalName = internalName Then Return f
        Next
        Return Nothing
    End Function

    Private Shared Function newAccount(ByVal f As IFactory, ByVal id As Guid) As IAccount
        Dim acc As IAccount = f.GetAccountClass()
        acc.AccountID = id
        acc.Factory = f
        Return acc
    End Function
#End Region

#Region " Stored accounts "
    ''' <summary>
    ''' Accounts made by CreateAccount and not yet saved: Guid -> their &lt;account&gt; element.
    ''' </summary>
    Private Shared ReadOnly m_pending As New Hashtable

    ''' <summary>
    ''' The id of an &lt;account&gt; element, or Guid.Empty when it has none or a bad one.
    ''' </summary>
    Private Shared Function accountID(ByVal el As XmlElement) As Guid
        Try
            Return New Guid(el.GetAttribute("id"))
        Catch ex As Exception
            Return Guid.Empty
        End Try
    End Function

    Private Shared Function storedAccounts() As ArrayList
        Dim ret As New ArrayList
        For Each n As XmlNode In settingsDocument.DocumentElement.ChildNodes
            Dim el As XmlElement = TryCast(n, XmlElement)
            If el IsNot Nothing AndAlso el.Name = "account" AndAlso accountID(el) <> Guid.Empty Then ret.Add(el)
        Next
        Return ret
    End Function

    Private Shared Function findAccount(ByVal id As Guid) As XmlElement
        If id = Guid.Empty Then Return Nothing
        For Each el As XmlElement In storedAccounts()
            If accountID(el) = id Then Return el
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Every stored account, each created through the factory of its type; accounts of a type
    ''' that no plug-in offers are left out.
    ''' </summary>
    Public Shared Function GetAccounts() As ArrayList
        WriteLog("Entering RunSettings.GetAccounts..")
        Dim found As New ArrayList
        SyncLock m_lock
            For Each el As XmlElement In storedAccounts()
                found.Add(New DictionaryEntry(accountID(el), el.GetAttribute("type")))
            Next
        End SyncLock

        Dim ret As New ArrayList
        For Each de As DictionaryEntry In found
            Dim f As IFactory = factoryFor(CStr(de.Value))
            If f Is Nothing Then
                WriteLog("No account type '" & CStr(de.Value) & "' for account " & de.Key.ToString)
            Else
                ret.Add(newAccount(f, CType(de.Key, Guid)))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' The stored account with that id, or Nothing.
    ''' </summary>
    Public Shared Function GetAccount(ByVal id As Guid) As IAccount
        WriteLog("Entering RunSettings.GetAccount..")
        Dim typeName As String
        SyncLock m_lock
            Dim el As XmlElement = findAccount(id)
            If el Is Nothing Then Return Nothing
            typeName = el.GetAttribute("type")
        End SyncLock
        Dim f As IFactory = factoryFor(typeName)
        If f Is Nothing Then
            WriteLog("No account type '" & typeName & "' for account " & id.ToString)
            Return Nothing
        End If
        Return newAccount(f, id)
    End Function

    ''' <summary>
    ''' A new account of the factory's type; it is kept only after SaveAccount.
    ''' </summary>
    Public Shared Function CreateAccount(ByVal factory As IFactory) As IAccount
        WriteLog("Entering RunSettings.CreateAccount..")
        Dim id As Guid = Guid.NewGuid
        SyncLock m_lock
            Dim el As XmlElement = settingsDocument.CreateElement("account")
            el.SetAttribute("id", id.ToString)
            el.SetAttribute("type", factory.InternalName)
            m_pending(id) = el
        End SyncLock
        Return newAccount(factory, id)
    End Function

    ''' <summary>
    ''' Stores the account (and the settings given to it so far); the first account becomes the
    ''' default.
    ''' </summary>
    Public Shared Sub SaveAccount(ByVal acc As IAccount)
        WriteLog("Entering RunSettings.SaveAccount..")
        SyncLock m_lock
            Dim doc As XmlDocument = settingsDocument()
            Dim el As XmlElement = findAccount(acc.AccountID)
            If el Is Nothing Then
                el = CType(m_pending(acc.AccountID), XmlElement)
                If el Is Nothing Then
                    el = doc.CreateElement("account")
                    el.SetAttribute("id", acc.AccountID.ToString)
                ElseIf el.OwnerDocument IsNot doc Then
                    el = CType(doc.ImportNode(el, True), XmlElement)
                End If
                doc.DocumentElement.AppendChild(el)
                m_pending.Remove(acc.AccountID)
            End If
            If acc.Factory IsNot Nothing Then el.SetAttribute("type", acc.Factory.InternalName)

            If findAccount(storedDefault()) Is Nothing Then
                writeValue(doc.DocumentElement, "DefaultAccount", acc.AccountID.ToString)
            End If
            saveSettings()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removes the account and its settings; when it was the default, the first one left
    ''' becomes the default.
    ''' </summary>
    Public Shared Sub RemoveAccount(ByVal id As Guid)
        WriteLog("Entering RunSettings.RemoveAccount..")
        SyncLock m_lock
            m_pending.Remove(id)
            Dim el As XmlElement = findAccount(id)
            If el Is Nothing Then Return
            el.ParentNode.RemoveChild(el)
            If storedDefault() = id Then
                Dim others As ArrayList = storedAccounts()
                If others.Count > 0 Then
                    writeValue(settingsDocument.DocumentElement, "DefaultAccount", accountID(CType(others(0), XmlElement)).ToString)
                Else
                    writeValue(settingsDocument.DocumentElement, "DefaultAccount", "")
                End If
            End If
            saveSettings()
        End SyncLock
    End Sub

    Private Shared Function storedDefault() As Guid
        Try
            Return New Guid(readValue(settingsDocument.DocumentElement, "DefaultAccount"))
        Catch ex As Exception
            Return Guid.Empty
        End Try
    End Function

    ''' <summary>
    ''' The default account's id: the setting "DefaultAccount" when it names a stored account,
    ''' else the first stored account, else Guid.Empty.
    ''' </summary>
    Public Shared Function DefaultAccount() As Guid
        SyncLock m_lock
            Dim id As Guid = storedDefault()
            If findAccount(id) IsNot Nothing Then Return id
            Dim all As ArrayList = storedAccounts()
            If all.Count > 0 Then Return accountID(CType(all(0), XmlElement))
            Return Guid.Empty
        End SyncLock
    End Function

    Public Shared Sub SetDefaultAccount(ByVal id As Guid)
        WriteLog("Entering RunSettings.SetDefaultAccount..")
        SetSettingValue("DefaultAccount", id.ToString)
    End Sub

    ''' <summary>
    ''' True for the placeholder id (Guid.Empty) and for any id with no stored account.
    ''' </summary>
    Public Shared Function IsTemplateAccount(ByVal id As Guid) As Boolean
        SyncLock m_lock
            Return findAccount(id) Is Nothing
        End SyncLock
    End Function

    Private Shared Function accountElement(ByVal id As Guid) As XmlElement
        Dim el As XmlElement = findAccount(id)
        If el Is Nothing Then el = CType(m_pending(id), XmlElement)
        Return el
    End Function

    ''' <summary>
    ''' An account's setting; "" when unset.
    ''' </summary>
    Public Shared Function GetAccountSettingValue(ByVal id As Guid, ByVal key As String) As String
        SyncLock m_lock
            Dim el As XmlElement = accountElement(id)
            If el Is Nothing Then Return ""
            Dim v As String = readValue(el, key)
            If v Is Nothing Then Return ""
            Return v
        End SyncLock
    End Function

    ''' <summary>
    ''' Stores an account's setting. For an account not saved yet it is kept until SaveAccount.
    ''' </summary>
    Public Shared Sub SetAccountSettingValue(ByVal id As Guid, ByVal key As String, ByVal value As String)
        SyncLock m_lock
            Dim el As XmlElement = findAccount(id)
            If el IsNot Nothing Then
                writeValue(el, key, valueText(value))
                saveSettings()
                Return
            End If
            el = CType(m_pending(id), XmlElement)
            If el Is Nothing Then
                el = settingsDocument.CreateElement("account")
                el.SetAttribute("id", id.ToString)
                m_pending(id) = el
            End If
            writeValue(el, key, valueText(value))
        End SyncLock
    End Sub
#End Region

#Region " Account settings pages "
    ''' <summary>
    ''' Adds a tab (an ICustomControl) to an account's settings page: kept in CustomControls, and
    ''' shown as a TabPage when the page has a TabControl.
    ''' </summary>
    Public Shared Sub AddCustomControlToSettings(ByVal form As ISettingsForm, ByVal acc As IAccount, ByVal tabKey As String, ByVal tabName As String, ByVal content As ICustomControl)
        WriteLog("Entering RunSettings.AddCustomControlToSettings..")
        content.Account = acc
        form.CustomControls.Add(content)

        Dim tabs As TabControl = findTabControl(TryCast(form, Control))
        Dim ctl As Control = TryCast(content, Control)
        If tabs IsNot Nothing AndAlso ctl IsNot Nothing Then
            Dim page As New TabPage(tabName)
            page.Name = tabKey
            page.UseVisualStyleBackColor = True
            ctl.Dock = DockStyle.Fill
            page.Controls.Add(ctl)
            tabs.TabPages.Add(page)
        End If
    End Sub

    Private Shared Function findTabControl(ByVal parent As Control) As TabControl
        If parent Is Nothing Then Return Nothing
        For Each c As Control In parent.Controls
            If TypeOf c Is TabControl Then Return CType(c, TabControl)
            Dim inner As TabControl = findTabControl(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves every custom tab of the page; True when all of them saved.
    ''' </summary>
    Public Shared Function SaveCustomControlsOnSettings(ByVal form As ISettingsForm) As Boolean
        WriteLog("Entering RunSettings.SaveCustomControlsOnSettings..")
        Dim ok As Boolean = True
        For Each c As ICustomControl In form.CustomControls
            If Not c.Save() Then ok = False
        Next
        Return ok
    End Function
#End Region

End Class
