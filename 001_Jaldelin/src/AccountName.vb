''' <summary>
''' Edits a per-account custom name: assigning the account loads the stored "AccountName" setting
''' into the text box, and Save writes the box's text back under the same key.
''' </summary>
Public Class AccountName

    Implements ICustomControl

    Private m_Account As IAccount

    Public Property Account() As IAccount Implements ICustomControl.Account
        Get
            Return Me.m_Account
        End Get
        Set(ByVal value As IAccount)
            Me.m_Account = value
            Me.txtCustomName.Text = RunSettings.GetAccountSettingValue(Me.m_Account.AccountID, "AccountName")
        End Set
    End Property

    Public Function Save() As Boolean Implements ICustomControl.Save
        ' Needs Account set first, since it reads m_Account.AccountID; it returns True in every
        ' case.
        RunSettings.SetAccountSettingValue(Me.m_Account.AccountID, "AccountName", Me.txtCustomName.Text)
        Return True
    End Function
End Class
