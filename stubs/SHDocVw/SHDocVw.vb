' Stand-in for SHDocVw, the Internet Explorer automation library: only the members that
' Handler.handleIELaunch names. A window is a record of the address it was sent to; ShellWindows
' lists the windows made in this process. Nothing is shown.

Public Class ShellWindowsClass
    Friend Shared ReadOnly Windows As New List(Of InternetExplorer)

    Public ReadOnly Property Count As Integer
        Get
            Return Windows.Count
        End Get
    End Property

    Public Function Item(ByVal index As Object) As Object
        Return Windows(CInt(index))
    End Function
End Class

Public Class InternetExplorer
    Public Property MenuBar As Boolean
    Public Property StatusBar As Boolean
    Public Property ToolBar As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property RegisterAsBrowser As Boolean
    Public Property Visible As Boolean
    Public Property LocationURL As String = ""
    Public ReadOnly Property Document As New HTMLDocument

    Public Sub New()
        ShellWindowsClass.Windows.Add(Me)
    End Sub

    Public Sub Navigate2(ByVal URL As Object)
        LocationURL = CStr(URL)
    End Sub
End Class

Public Class HTMLDocument
    Public ReadOnly Property parentWindow As New HTMLWindow
End Class

Public Class HTMLWindow
    ''' <summary>
    ''' The script is not run: there is no page here.
    ''' </summary>
    Public Function execScript(ByVal code As String, ByVal language As String) As Object
        Return Nothing
    End Function
End Class
