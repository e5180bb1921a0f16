''' <summary>
''' An account of one type, created through its IFactory; it keeps its settings by AccountID.
''' </summary>
Public Interface IAccount
    Property AccountID As Guid
    Property Factory As IFactory
    ''' <summary>The custom name (account setting "AccountName") or, without one, the type's own name.</summary>
    ReadOnly Property AccountName As String
    ReadOnly Property Icon As System.Drawing.Image
    ReadOnly Property FilePolicy As IFilePolicy
    ReadOnly Property Credentials As IUserCredentials
    Property SuppressWindowsContent As Boolean
    ''' <summary>Signs in with the credentials and returns the account's configuration page for ParseConfig.</summary>
    Function Login(ByVal credentials As IUserCredentials) As String
    Sub ParseConfig(ByVal html As String)
    Sub DoReadMail()
End Interface

''' <summary>
''' An account type: a plug-in assembly in the program folder holds one.
''' </summary>
Public Interface IFactory
    ReadOnly Property AccountTypeName As String
    ReadOnly Property InternalName As String
    ReadOnly Property DefaultIcon As System.Drawing.Bitmap
    Function GetAccountClass() As IAccount
    Function GetMessageClass() As IMessage
    Function GetUserCredentialsClass() As IUserCredentials
    Function GetSettingsFormClass() As ISettingsForm
End Interface

Public Delegate Sub ProgressCallback(ByVal percentage As Integer)

''' <summary>
''' A message created through an account: Send creates it (as a draft or sent, as the account
''' decides), reporting progress, and returns True on success.
''' </summary>
Public Interface IMessage
    Property Account As IAccount
    Property Content As MessageContent
    Property Progress As ProgressCallback
    Function Send() As Boolean
End Interface

Public Interface IUserCredentials
    Property Username As String
    Property Password As String
End Interface

''' <summary>
''' The settings page of an account type, shown in Options.
''' </summary>
Public Interface ISettingsForm
    Event OnAllowSaveChange(ByVal allow As Boolean)
    Property Account As IAccount
    ReadOnly Property CustomControls As ArrayList
    Sub Initialise()
    Function Save() As Boolean
    Sub AddCustomControl(ByVal tabKey As String, ByVal tabName As String, ByVal content As ICustomControl)
    Function SaveCustomControls() As Boolean
End Interface

''' <summary>
''' A tab that the program adds to every account's settings page.
''' </summary>
Public Interface ICustomControl
    Property Account As IAccount
    Function Save() As Boolean
End Interface

''' <summary>
''' Attachment rules; sizes in whole megabytes.
''' </summary>
Public Interface IFilePolicy
    ReadOnly Property AllowEncryptedZip As Boolean
    ReadOnly Property AllSize As Integer
    ReadOnly Property CheckFileTypes As Boolean
    ReadOnly Property BannedFileTypes As ArrayList
    ReadOnly Property CheckAllSize As Boolean
    ReadOnly Property CheckIndividualSize As Boolean
    ReadOnly Property CheckNumberAttachments As Boolean
    ReadOnly Property ExplorableArchiveTypes As ArrayList
    ReadOnly Property IndividualSize As Integer
    ReadOnly Property MaxAttachments As Integer
    Sub SetAllSize(ByVal size As Integer)
    Sub SetIndividualSize(ByVal size As Integer)
    Sub SetNumberOfAttachments(ByVal num As Integer)
End Interface

Public Interface IAuthenticationManagerParams
End Interface

Public Interface IAuthenticatorManager
    Sub Process(ByVal params As IAuthenticationManagerParams)
    Sub HandleCompleteTransaction(ByVal waitKey As String)
    Sub SetAuthenticator(ByRef auth As Authenticator)
End Interface
