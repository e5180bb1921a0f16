''' <summary>
''' Sets the security password, starting again with a new key: secrets stored before are lost.
''' </summary>
Public Class SetPassword

    Public Enum SetPasswordMode
        Initialise
    End Enum

    Public Enum FormResult
        OK
        Cancel
    End Enum

    Public Property Mode() As SetPasswordMode = SetPasswordMode.Initialise
    ''' <summary>The security level to set: 0 no password, 1 password protected.</summary>
    Public Property TargetLevel() As Integer = 1
    ''' <summary>Cancel unless a password was set.</summary>
    Public Property Result() As FormResult = FormResult.Cancel

    ''' <summary>
    ''' Runs before the user types. At TargetLevel 0 the password boxes are disabled, because
    ''' btnOK_Click then passes an empty password and never reads them.
    ''' </summary>
    Private Sub SetPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim info As String = "Your security settings could not be found, so a new security password must be set. " &
                             "Account details stored before can no longer be opened: you will need to sign in to your accounts again."
        If TargetLevel = 0 Then
            info &= vbCrLf & vbCrLf & "No password is needed at this security level: click OK to continue."
            txtNew.Enabled = False
            txtConfirm.Enabled = False
        End If
        lblInfo.Text = info
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        RunSettings.WriteLog("Entering SetPassword.btnOK_Click..")
        Dim pwd As String = ""
        ' The checks run only at a password level. At level 0, pwd stays "" and the key is derived
        ' from the empty password, as InitialiseCrypto does.
        If TargetLevel <> 0 Then
            If txtNew.Text.Length = 0 Then
                MessageBox.Show(Me, "Please enter a password.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtNew.Focus()
                Return
            End If
            If txtNew.Text <> txtConfirm.Text Then
                MessageBox.Show(Me, "The two passwords do not match. Please enter them again.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Clearing the confirmation and selecting the first box makes the user type both
                ' passwords again.
                txtConfirm.Clear()
                txtNew.SelectAll()
                txtNew.Focus()
                Return
            End If
            pwd = txtNew.Text
        End If

        Try
            ' Makes a new random nonce, stores it with the verifier and level, saves the file and
            ' keeps the new key. Secrets encrypted before now fail their HMAC check, so Decrypt
            ' throws.
            RunSettings.ResetSecurity(pwd, TargetLevel)
        Catch ex As ManagedException
            ' Save failures arrive wrapped as ManagedException. The dialog stays open with Result
            ' still Cancel, so the user can retry or cancel.
            RunSettings.WriteLog(RunSettings.LogLevels.Error, ex.ToString)
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' Result becomes OK only after ResetSecurity has succeeded.
        Me.Result = FormResult.OK
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This matches the default, so closing the window any other way also leaves Result as
        ' Cancel.
        Me.Result = FormResult.Cancel
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
