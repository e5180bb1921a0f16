' Shows a dialog about the default mail setting, with a checkbox bound to
' RunSettings.PromptWhenNotDefault. On load the checkbox is filled from that setting and the OK
' button gets the Windows shield icon through a user32 SendMessage call. Either button writes the
' checkbox back before closing.
Option Strict On
Option Explicit On


Public Class DefaultMailAlert
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        RunSettings.PromptWhenNotDefault = chkPrompt.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel also saves the checkbox, so the preference is kept whichever button closes the
        ' dialog.
        RunSettings.PromptWhenNotDefault = chkPrompt.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DefaultMailAlert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.chkPrompt.Checked = RunSettings.PromptWhenNotDefault
        DefaultMailAlert.AddShield(Me.OK_Button)
    End Sub

    Public Class Win32
        Friend Const BCM_SETSHIELD As Integer = &H160C

        Friend Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As UInteger, ByVal sparam As UInteger, ByVal lparam As UInteger) As UInteger
    End Class
    Private Shared Sub AddShield(ByVal button As Button)
        ' The shield is only drawn on buttons using the system style, so this is set before the
        ' message is sent.
        button.FlatStyle = System.Windows.Forms.FlatStyle.System
        ' An lparam of 1 shows the shield.
        Win32.SendMessage(button.Handle, Win32.BCM_SETSHIELD, 0, 1)
    End Sub

End Class
