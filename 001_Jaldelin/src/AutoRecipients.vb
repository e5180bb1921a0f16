' Edits the automatic To, CC and BCC recipient lists stored for one account. Setting Account loads
' the three saved values into the text boxes, and Save writes them back after parseAddresses
' reduces each box to its email-like substrings. Account must be set before Save, because both
' read its AccountID.
Imports System.Text.RegularExpressions

Public Class AutoRecipients
    Implements ICustomControl
    Private m_Account As IAccount

    Public Property Account() As IAccount Implements ICustomControl.Account
        Get
            Return m_Account
        End Get
        Set(ByVal value As IAccount)
            m_Account = value
            Me.txtTo.Text = RunSettings.GetAccountSettingValue(m_Account.AccountID, "AutoTo")
            Me.txtCC.Text = RunSettings.GetAccountSettingValue(m_Account.AccountID, "AutoCC")
            Me.txtBCC.Text = RunSettings.GetAccountSettingValue(m_Account.AccountID, "AutoBCC")
        End Set
    End Property

    Public Function Save() As Boolean Implements ICustomControl.Save
        RunSettings.SetAccountSettingValue(m_Account.AccountID, "AutoTo", Me.parseAddresses(Me.txtTo))
        RunSettings.SetAccountSettingValue(m_Account.AccountID, "AutoCC", Me.parseAddresses(Me.txtCC))
        RunSettings.SetAccountSettingValue(m_Account.AccountID, "AutoBCC", Me.parseAddresses(Me.txtBCC))
        Return True
    End Function

    Private Function parseAddresses(ByVal input As TextBox) As String
        Dim mc As MatchCollection = Regex.Matches(input.Text, "[\w-\.]+@([\w-]+\.)+[\w-]{2,}", RegexOptions.IgnoreCase)
        Dim al As New ArrayList
        For Each m As Match In mc
            al.Add(m.Value)
        Next
        Return String.Join(", ", CType(al.ToArray(GetType(String)), String()))
    End Function
End Class
