Imports System.Diagnostics
Imports System.IO
Imports System.Threading

''' <summary>
''' Started by the tray program after Options: waits for the running tray program to end, then
''' starts it again from this program's folder so that it reloads its settings.
''' </summary>
Module Main

    Private Const TrayName As String = "JaldelinTray"
    Private Const WaitSeconds As Integer = 30

    Sub Main()
        ' The tray program starts this one by a path with a backslash before the file name, which
        ' Mono keeps as part of the file name: the folder is taken from the path with backslashes
        ' turned into the platform's separator.
        Dim location As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        location = location.Replace("\"c, Path.DirectorySeparatorChar)
        Dim folder As String = Path.GetDirectoryName(location)
        Dim trayPath As String = Path.Combine(folder, TrayName & ".exe")

        ' Gives up waiting after a while and starts the tray program anyway; its single-instance
        ' check then decides.
        Dim deadline As DateTime = Now.AddSeconds(WaitSeconds)
        While isTrayRunning() AndAlso Now < deadline
            Thread.Sleep(250)
        End While

        If File.Exists(trayPath) Then
            Process.Start(trayPath)
        End If
    End Sub

    ''' <summary>
    ''' True while a tray program process exists. Under Mono a managed program's process is named
    ''' after the runtime ("mono", "mono-sgen"), so its command line is read instead.
    ''' </summary>
    Private Function isTrayRunning() As Boolean
        Dim self As Integer = Process.GetCurrentProcess.Id
        For Each p As Process In Process.GetProcesses
            Try
                If p.Id = self Then Continue For
                ' Mono may report the runtime's full path, e.g. "/usr/bin/mono-sgen".
                Dim name As String = p.ProcessName
                name = name.Substring(name.LastIndexOfAny(New Char() {"/"c, "\"c}) + 1)
                If String.Equals(name, TrayName, StringComparison.OrdinalIgnoreCase) _
                        OrElse String.Equals(name, TrayName & ".exe", StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
                If name.StartsWith("mono", StringComparison.OrdinalIgnoreCase) AndAlso runsTray(p.Id) Then
                    Return True
                End If
            Catch ex As Exception
                ' The process ended while being looked at.
            Finally
                p.Dispose()
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads /proc/(id)/cmdline: the arguments are separated by NUL characters.
    ''' </summary>
    Private Function runsTray(ByVal id As Integer) As Boolean
        Dim cmdline As String = "/proc/" & id & "/cmdline"
        If Not File.Exists(cmdline) Then Return False
        For Each arg As String In File.ReadAllText(cmdline).Split(ChrW(0))
            Dim fileName As String = arg.Substring(arg.LastIndexOfAny(New Char() {"/"c, "\"c}) + 1)
            If String.Equals(fileName, TrayName & ".exe", StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Module
