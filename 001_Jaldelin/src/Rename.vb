''' <summary>
''' Asks for a new basket name; Main.renameBasket sets BasketName, shows it and reads it back on OK.
''' </summary>
Public Class Rename

    ''' <summary>
    ''' The name in the text box.
    ''' </summary>
    Public Property BasketName() As String
        Get
            Return Me.txtName.Text.Trim
        End Get
        Set(ByVal value As String)
            Me.txtName.Text = value
        End Set
    End Property

    Private Sub Rename_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.txtName.Focus()
        Me.txtName.SelectAll()
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' A basket always keeps a visible name.
        Me.btnOK.Enabled = Me.txtName.Text.Trim.Length > 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
