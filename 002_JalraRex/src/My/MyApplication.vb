' Logs any unhandled exception, then picks how to report it from the exception's text or type, and
' in every case exits the application context's message loop afterwards. Branches are checked in
' order, so the font-text match wins over any type match.
Imports Jaldelin
Imports Jaldelin.RunSettings

Namespace My
    Partial Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim fullMessage As String = e.Exception.ToString

            Try
                WriteLog(LogLevels.DEBUG, e.Exception.ToString)

                ' The match is against the full ToString output, which includes inner exceptions
                ' and stack text.
                If fullMessage.Contains("Segoe UI") Then
                    MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.UnsupportedFont, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf TypeOf (e.Exception) Is ObjectDisposedException Then
                    'do nothing
                ElseIf TypeOf (e.Exception) Is InvalidOperationException Then
                    'do nothing
                ElseIf Not e.Exception.InnerException Is Nothing AndAlso TypeOf (e.Exception.InnerException) Is ObjectDisposedException Then
                    'do nothing
                ElseIf TypeOf (e.Exception) Is Security.SecurityException Then
                    MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.SecurityException, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' Either flag alone brings up the detailed dialog.
                    If ErrorAlertEnabled Or ForceDebug Then
                        Dim newForm As New ErrorAlert
                        newForm.ShowDialog()
                    Else
                        MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Catch ex As Exception
                ' fullMessage was captured before the Try, so the original exception text is still
                ' shown if logging or a dialog throws.
                MessageBox.Show(fullMessage, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Runs after every branch, including the silent ones.
            My.Application.ApplicationContext.ExitThread()
        End Sub

    End Class
End Namespace
