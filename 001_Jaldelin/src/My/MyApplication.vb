' Handles the single-instance application events. A second launch with /OPTIONS opens the options
' window in the running main form. Any unhandled exception is logged, reported in a way chosen by
' its kind, and then ends the message loop.
Namespace My
    Partial Class MyApplication
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' The running window stays where it is; only the /OPTIONS switch triggers anything.
            e.BringToForeground = False
            If e.CommandLine.Contains("/OPTIONS") Then
                Try
                    ' The main form must be a Main. An InvalidOperationException raised while
                    ' opening options is swallowed, so the second launch is ignored.
                    CType(Me.MainForm, Main).launchOptions()
                Catch ex As InvalidOperationException

                End Try
            End If
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim fullMessage As String = e.Exception.ToString

            Try
                ' Logging comes first, so the error is recorded even if showing a dialog fails.
                WriteLog(LogLevels.Critical, e.Exception.ToString) 'Adds error to logfile

                ' Checked in this order: a font failure, then a security error, then an
                ' Jaldelin.ManagedException, whose own message is shown.
                If e.Exception.ToString.Contains("Segoe UI") Then
                    MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.UnsupportedFont, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf e.Exception.GetType().ToString.Contains("System.Security.SecurityException") Then
                    MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.RegistryAccess, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf e.Exception.GetType().ToString.Contains("Jaldelin.ManagedException") Then
                    MessageBox.Show(My.Resources.ErrorOccurred, e.Exception.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf ErrorAlertEnabled Or ForceDebug Then
                    Dim AlertForm As New ErrorAlert
                    AlertForm.ShowDialog()
                Else
                    MessageBox.Show(My.Resources.ErrorOccurred, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                ' If logging or any dialog above throws, the raw exception text captured before
                ' the Try is shown instead.
                MessageBox.Show(fullMessage, My.Resources.ErrorString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' Reached on every path, so the application always exits after an unhandled exception.
            My.Application.ApplicationContext.ExitThread()
        End Sub
    End Class

End Namespace
