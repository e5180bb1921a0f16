''' <summary>
''' Shows the last error this process logged and the log lines before it, read-only.
''' </summary>
Public Class ErrorAlert

    Private Sub ErrorAlert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sb As New StringBuilder
        If Not String.IsNullOrEmpty(RunSettings.LastError) Then
            sb.AppendLine("Last error:")
            sb.AppendLine(RunSettings.LastError)
            sb.AppendLine()
        End If
        sb.AppendLine("Recent log:")
        sb.Append(RunSettings.RecentLog)
        txtDetails.Text = sb.ToString.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        txtDetails.SelectionStart = 0
        txtDetails.SelectionLength = 0
    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Try
            Clipboard.SetText(txtDetails.Text)
        Catch ex As Exception
            RunSettings.WriteLog("Could not copy the error details: " & ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
