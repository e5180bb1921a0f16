' Attachment policy for OWA accounts. Every check is switched on, a fixed list of executable and
' script extensions is banned, and encrypted zips are allowed. Both size limits start at 112 and
' the attachment count is unlimited until the Set methods are called; the size setters turn bytes
' into whole megabytes. ExplorableArchiveTypes is empty, so no archive type is listed for
' inspection.
Imports Jaldelin

Public Class FilePolicy
    Implements IFilePolicy

#Region "Internal Variables"
    ''' <summary>
    ''' Both size fields are in whole megabytes, the unit the setters produce.
    ''' </summary>
    Private m_allSize As Integer = 112
    Private m_individualSize As Integer = 112
    ''' <summary>
    ''' Integer.MaxValue leaves the count with no practical limit until SetNumberOfAttachments is
    ''' called.
    ''' </summary>
    Private m_maxAttachments As Integer = Integer.MaxValue
#End Region

#Region "Properties"
    Public ReadOnly Property AllowEncryptedZip() As Boolean Implements IFilePolicy.AllowEncryptedZip
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllSize() As Integer Implements Jaldelin.IFilePolicy.AllSize
        Get
            Return m_allSize
        End Get
    End Property

    Public ReadOnly Property CheckFileTypes() As Boolean Implements IFilePolicy.CheckFileTypes
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property BannedFileTypes() As System.Collections.ArrayList Implements Jaldelin.IFilePolicy.BannedFileTypes
        Get
            ' A new list is built on each read, so a caller that edits the returned list does not
            ' change the policy.
            Dim ret As New ArrayList
            ret.Add(".ade")
            ret.Add(".adp")
            ret.Add(".app")
            ret.Add(".asx")
            ret.Add(".bas")
            ret.Add(".bat")
            ret.Add(".chm")
            ret.Add(".cmd")
            ret.Add(".com")
            ret.Add(".cpl")
            ret.Add(".crt")
            ret.Add(".csh")
            ret.Add(".exe")
            ret.Add(".fxp")
            ret.Add(".hlp")
            ret.Add(".hta")
            ret.Add(".inf")
            ret.Add(".ins")
            ret.Add(".isp")
            ret.Add(".js")
            ret.Add(".jse")
            ret.Add(".ksh")
            ret.Add(".lnk")
            ret.Add(".mda")
            ret.Add(".mdb")
            ret.Add(".mde")
            ret.Add(".mdt")
            ret.Add(".mdw")
            ret.Add(".mdz")
            ret.Add(".msc")
            ret.Add(".msi")
            ret.Add(".msp")
            ret.Add(".mst")
            ret.Add(".ops")
            ret.Add(".pcd")
            ret.Add(".pif")
            ret.Add(".prf")
            ret.Add(".prg")
            ret.Add(".reg")
            ret.Add(".scf")
            ret.Add(".scr")
            ret.Add(".sct")
            ret.Add(".shb")
            ret.Add(".shs")
            ret.Add(".url")
            ret.Add(".vb")
            ret.Add(".vbe")
            ret.Add(".vbs")
            ret.Add(".wsc")
            ret.Add(".wsf")
            ret.Add(".wsh")
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The size and count checks all report True, so the limits below are always enabled.
    ''' </summary>
    Public ReadOnly Property CheckAllSize() As Boolean Implements Jaldelin.IFilePolicy.CheckAllSize
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CheckIndividualSize() As Boolean Implements Jaldelin.IFilePolicy.CheckIndividualSize
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CheckNumberAttachments() As Boolean Implements Jaldelin.IFilePolicy.CheckNumberAttachments
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ExplorableArchiveTypes() As System.Collections.ArrayList Implements Jaldelin.IFilePolicy.ExplorableArchiveTypes
        Get
            ' This also returns a new empty list on each read.
            Return New ArrayList
        End Get
    End Property

    Public ReadOnly Property IndividualSize() As Integer Implements Jaldelin.IFilePolicy.IndividualSize
        Get
            Return m_individualSize
        End Get
    End Property

    Public ReadOnly Property MaxAttachments() As Integer Implements Jaldelin.IFilePolicy.MaxAttachments
        Get
            Return m_maxAttachments
        End Get
    End Property

#End Region

#Region "Methods"
    Public Sub SetAllSize(ByVal size As Integer) Implements IFilePolicy.SetAllSize
        ' Bytes are converted to whole megabytes, rounded down so that no larger file passes: 1,572,864
        ' gives 1, 2,621,440 gives 2, and less than 1,048,576 gives 0.
        m_allSize = (size \ 1024 \ 1024)
    End Sub

    Public Sub SetIndividualSize(ByVal size As Integer) Implements Jaldelin.IFilePolicy.SetIndividualSize
        ' Uses the same floor as SetAllSize: 5,000,000 bytes gives 4, since 5,000,000 \ 1024 is
        ' 4,882 and 4,882 \ 1024 is 4.
        m_individualSize = (size \ 1024 \ 1024)
    End Sub

    Public Sub SetNumberOfAttachments(ByVal num As Integer) Implements Jaldelin.IFilePolicy.SetNumberOfAttachments
        ' The value is stored as given, with no range check, so zero or a negative value is kept.
        m_maxAttachments = num
    End Sub

#End Region

End Class
