''' <summary>
''' The user's own file-host rules (FileHostRules edits them), kept in Settings.xml under the keys
''' "FileHost.*". An empty or missing value means the default. Sizes in whole megabytes.
''' </summary>
Public Class UserPolicy
    Implements IFilePolicy

#Region " Settings "
    ''' <summary>
    ''' Stores one rule; "" puts it back to its default.
    ''' </summary>
    Public Sub SetSettingValue(ByVal key As String, ByVal value As Object)
        RunSettings.SetSettingValue(key, value)
    End Sub

    Private Function getBoolean(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim b As Boolean
        If Boolean.TryParse(CStr(RunSettings.GetSettingValue(key, "")).Trim, b) Then Return b
        Return defaultValue
    End Function
#End Region

#Region " Properties "
    Public ReadOnly Property CheckFileTypes() As Boolean Implements IFilePolicy.CheckFileTypes
        Get
            Return getBoolean("FileHost.CheckFileTypes", False)
        End Get
    End Property

    ''' <summary>
    ''' The extensions stored as ".a;.b;", lower case with their dots; a new list on each call.
    ''' </summary>
    Public ReadOnly Property BannedFileTypes() As ArrayList Implements IFilePolicy.BannedFileTypes
        Get
            Dim ret As New ArrayList
            For Each ext As String In CStr(RunSettings.GetSettingValue("FileHost.BannedFileTypes", "")).Split(";"c)
                ext = ext.Trim.ToLowerInvariant
                If ext.Length > 0 AndAlso Not ret.Contains(ext) Then ret.Add(ext)
            Next
            Return ret
        End Get
    End Property

    ''' <summary>Look inside archives for banned file types.</summary>
    Public ReadOnly Property LookInsideArchives() As Boolean
        Get
            Return getBoolean("FileHost.LookInsideArchives", False)
        End Get
    End Property

    ''' <summary>
    ''' The archive types looked inside: ".zip" when LookInsideArchives is on.
    ''' </summary>
    Public ReadOnly Property ExplorableArchiveTypes() As ArrayList Implements IFilePolicy.ExplorableArchiveTypes
        Get
            Dim ret As New ArrayList
            If LookInsideArchives Then ret.Add(".zip")
            Return ret
        End Get
    End Property

    Public ReadOnly Property AllowEncryptedZip() As Boolean Implements IFilePolicy.AllowEncryptedZip
        Get
            Return getBoolean("FileHost.AllowEncryptedZip", True)
        End Get
    End Property

    Public ReadOnly Property CheckAllSize() As Boolean Implements IFilePolicy.CheckAllSize
        Get
            Return getBoolean("FileHost.CheckAllSize", False)
        End Get
    End Property

    Public ReadOnly Property AllSize() As Integer Implements IFilePolicy.AllSize
        Get
            Return RunSettings.getInteger("FileHost.AllSize", 10)
        End Get
    End Property

    Public ReadOnly Property CheckIndividualSize() As Boolean Implements IFilePolicy.CheckIndividualSize
        Get
            Return getBoolean("FileHost.CheckIndividualSize", False)
        End Get
    End Property

    Public ReadOnly Property IndividualSize() As Integer Implements IFilePolicy.IndividualSize
        Get
            Return RunSettings.getInteger("FileHost.IndividualSize", 10)
        End Get
    End Property

    Public ReadOnly Property CheckNumberAttachments() As Boolean Implements IFilePolicy.CheckNumberAttachments
        Get
            Return getBoolean("FileHost.CheckNumberAttachments", False)
        End Get
    End Property

    Public ReadOnly Property MaxAttachments() As Integer Implements IFilePolicy.MaxAttachments
        Get
            Return RunSettings.getInteger("FileHost.MaxAttachments", 20)
        End Get
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Sizes are given in bytes, as to the account types' policies, and kept in whole megabytes,
    ''' rounded down.
    ''' </summary>
    Public Sub SetAllSize(ByVal size As Integer) Implements IFilePolicy.SetAllSize
        SetSettingValue("FileHost.AllSize", size \ 1024 \ 1024)
    End Sub

    Public Sub SetIndividualSize(ByVal size As Integer) Implements IFilePolicy.SetIndividualSize
        SetSettingValue("FileHost.IndividualSize", size \ 1024 \ 1024)
    End Sub

    Public Sub SetNumberOfAttachments(ByVal num As Integer) Implements IFilePolicy.SetNumberOfAttachments
        SetSettingValue("FileHost.MaxAttachments", num)
    End Sub
#End Region

End Class
