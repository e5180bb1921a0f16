Imports System.Text.RegularExpressions
Public Class Activate
    'link to Options form
    Private m_opts As Options = Nothing
    Public Property OptionsForm() As Options
        Get
            Return m_opts
        End Get
        Set(ByVal Value As Options)
            m_opts = Value
        End Set
    End Property

    Private Sub txtCode_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCode.Validating
        'Validate textbox to alphanumeric only and 32 characters only
        Dim cleaned As String = Regex.Replace(txtCode.Text, "[^0-9a-z]", "", RegexOptions.IgnoreCase)
        ' Separators are stripped first: 8 groups of 4 joined by 7 dashes is 39 typed characters
        ' and passes as 32.
        If cleaned.Length <> 32 Then
            e.Cancel = True
            Me.errProv.SetError(Me.txtCode, My.Resources.ProvideCode)
            MessageBox.Show(My.Resources.ProvideCode, My.Resources.Oops, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    'Use the client to post the user details to server
    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        ' AutoValidate is disabled, so the check above runs only through ValidateChildren.
        Me.errProv.Clear()
        'does the code validate
        If ValidateChildren() Then
            ' Sends the same cleaned 32 characters that passed the check.
            If RunSettings.Client.ac(Regex.Replace(txtCode.Text, "[^0-9a-z]", "", RegexOptions.IgnoreCase)) Then
                MessageBox.Show(My.Resources.SuccessfulActivation, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                ' OptionsForm must be set before activation succeeds.
                m_opts.Close()
            End If
        End If
    End Sub

    Private Sub Activate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'display the code they entered last time if it is saved in the registry
        Dim regKey As Microsoft.Win32.RegistryKey
        ' A missing key or empty value leaves the box unchanged.
        regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\WelmeLor Ltd")
        If Not regKey Is Nothing Then
            If Not String.IsNullOrEmpty(regKey.GetValue("1S")) Then
                txtCode.Text = regKey.GetValue("1S")
            End If
        End If
    End Sub
End Class
