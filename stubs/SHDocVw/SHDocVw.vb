' Stand-in for SHDocVw, the Internet Explorer automation library (ShellWindows, InternetExplorer).
' Only what Handler.handleIELaunch uses. A window here is an address opened in the machine's
' browser through Process.Start (xdg-open under Mono); ShellWindows lists the windows this process
' opened through the stand-in.

''' <summary>
''' The open browser windows: those created through this stand-in in this process.
''' </summary>
Public Class ShellWindowsClass
    Friend Shared ReadOnly Windows As New List(Of InternetExplorer)

    Public ReadOnly Property Count As Integer
        Get
            SyncLock Windows
                Return Windows.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The window at the index, or Nothing when there is none.
    ''' </summary>
    Public Function Item(Optional ByVal index As Object = 0) As Object
        SyncLock Windows
            Dim i As Integer = CInt(index)
            If i < 0 OrElse i >= Windows.Count Then Return Nothing
            Return Windows(i)
        End SyncLock
    End Function
End Class

''' <summary>
''' One browser window. Navigate2 opens the address in the browser and keeps it as LocationURL.
''' </summary>
Public Class InternetExplorer
    Private m_location As String = ""
    Private m_visible As Boolean = False

    Public Property MenuBar As Boolean = True
    Public Property StatusBar As Boolean = True
    Public Property ToolBar As Integer = 1
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property RegisterAsBrowser As Boolean

    Public Sub New()
        SyncLock ShellWindowsClass.Windows
            ShellWindowsClass.Windows.Add(Me)
        End SyncLock
    End Sub

    Public ReadOnly Property LocationURL As String
        Get
            Return m_location
        End Get
    End Property

    ''' <summary>
    ''' Showing a window that already has an address opens that address.
    ''' </summary>
    Public Property Visible As Boolean
        Get
            Return m_visible
        End Get
        Set(value As Boolean)
            Dim show As Boolean = value AndAlso Not m_visible AndAlso m_location <> ""
            m_visible = value
            If show Then Browser.Open(m_location)
        End Set
    End Property

    Public Sub Navigate2(ByVal URL As Object, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
        m_location = CStr(URL)
        If m_visible Then Browser.Open(m_location)
    End Sub

    Public ReadOnly Property Document As HTMLDocument
        Get
            Return New HTMLDocument()
        End Get
    End Property
End Class

Friend Module Browser
    ''' <summary>
    ''' Opens the address in the machine's browser. Mono 6.8 fails Process.Start(url) before it
    ''' reaches xdg-open (Mono bug, fixed in 6.12), so on Unix xdg-open is then started directly.
    ''' </summary>
    Sub Open(ByVal url As String)
        Try
            Process.Start(url)
        Catch ex As ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
            Process.Start(New ProcessStartInfo("xdg-open", """" & url.Replace("""", "%22") & """") With {.UseShellExecute = False})
        End Try
    End Sub
End Module

Public Class HTMLDocument
    Public ReadOnly Property parentWindow As HTMLWindow
        Get
            Return New HTMLWindow()
        End Get
    End Property
End Class

Public Class HTMLWindow
    ''' <summary>
    ''' Runs only window.open('address', ...): the address opens in a new browser window.
    ''' </summary>
    Public Function execScript(ByVal code As String, Optional ByVal language As String = "JScript") As Object
        Dim m = System.Text.RegularExpressions.Regex.Match(code, "window\.open\s*\(\s*(['""])(.*?)\1")
        If Not m.Success Then Throw New NotSupportedException("The stand-in runs only window.open('address', ...).")
        Dim win As New InternetExplorer()
        win.Visible = True
        win.Navigate2(m.Groups(2).Value)
        Return Nothing
    End Function
End Class
