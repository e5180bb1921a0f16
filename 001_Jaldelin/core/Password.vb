''' <summary>
''' Asks for the security password; on the right one the secrets key becomes available.
''' </summary>
Public Class Password

    Public Enum FormResult
        OK
        Cancel
    End Enum

    ''' <summary>
    ''' Cancel unless the right password was entered.
    ''' </summary>
    Public Property Result() As FormResult = FormResult.Cancel

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        RunSettings.WriteLog("Entering Password.btnOK_Click..")
        If RunSettings.Unlock(txtPassword.Text) Then
            Me.Result = FormResult.OK
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(Me, "The password is not correct. Please try again.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPassword.SelectAll()
            txtPassword.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Result = FormResult.Cancel
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
