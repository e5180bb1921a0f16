' Email field for AccountSetup, checked through WinForms validation. It takes the parent form's
' error provider when it loads, so it must be hosted in an AccountSetup and loaded before
' ValidateData runs.
Imports System.Text.RegularExpressions

Public Class UCEmailAddress

#Region "Properties"
    Private m_autoDetect As Boolean = True
    Public ReadOnly Property AutoDetect As Boolean
        Get
            Return m_autoDetect
        End Get
    End Property
#End Region

#Region "Methods"
    Private m_errProv As ErrorProvider

    Private Sub txtEmailAddress_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEmailAddress.Validating
        ' Clears any earlier error, so a corrected entry shows none.
        m_errProv.SetError(sender, String.Empty)
        If String.IsNullOrEmpty(txtEmailAddress.Text) Then
            m_errProv.SetError(sender, My.Resources.FieldMustBeCompleted)
            e.Cancel = True
            Return
        End If

        If (Not Regex.IsMatch(txtEmailAddress.Text, "^[\w-\.]+@([\w-]+\.)+[\w-]{2,}$", RegexOptions.IgnoreCase)) Then
            m_errProv.SetError(sender, My.Resources.FieldMustBeCompleted)
            e.Cancel = True
        End If
    End Sub

    Public Function ValidateData() As Boolean
        m_errProv.Clear()
        ' ValidateChildren returns False if any Validating handler set Cancel.
        Return ValidateChildren()
    End Function

    Private Sub UCEmailAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_errProv = CType(Me.ParentForm, AccountSetup).ErrorProvider
    End Sub
#End Region

End Class
