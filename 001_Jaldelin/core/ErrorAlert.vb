''' <summary>
''' Shows the last error this process logged, read-only.
''' </summary>
Public Class ErrorAlert

    Private Sub ErrorAlert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDetails.Text = RunSettings.LastError.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        txtDetails.SelectionStart = 0
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
