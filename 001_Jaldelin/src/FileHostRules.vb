' A dialog for editing the attachment rules held in RunSettings.UserPolicy: banned file
' extensions, looking inside archives, allowing encrypted zips, and limits on total size,
' individual size and attachment count. On load and after a reset, refreshForm copies the current
' policy values into the controls. OK validates the form, writes each control back through
' SetSettingValue under a "FileHost." key, then closes. Defaults writes an empty string to every
' key and reloads the form. Cancel closes without writing anything.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Public Class FileHostRules

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        errProv.Clear()
        Close()
    End Sub

    Private Sub FileHostRules_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        refreshForm()
    End Sub

    Private Sub refreshForm()
        chkRFileTypes.Checked = RunSettings.UserPolicy.CheckFileTypes
        ' The list is shown joined with "; ", but btnOK_Click does not split on that separator. It
        ' re-extracts the extensions with a regex, so users can type any separator the regex
        ' excludes.
        txtRFileTypes.Text = String.Join("; ", CType(RunSettings.UserPolicy.BannedFileTypes.ToArray(GetType(String)), String()))

        chkRLookInside.Checked = RunSettings.UserPolicy.LookInsideArchives
        chkREncrypted.Checked = RunSettings.UserPolicy.AllowEncryptedZip
        chkRAllAttachmentsExceed.Checked = RunSettings.UserPolicy.CheckAllSize
        numRAllAttachmentsExceed.Value = RunSettings.UserPolicy.AllSize
        chkRIndividualAttachmentExceeds.Checked = RunSettings.UserPolicy.CheckIndividualSize
        numRIndividualAttachmentExceeds.Value = RunSettings.UserPolicy.IndividualSize
        chkRNumAttachments.Checked = RunSettings.UserPolicy.CheckNumberAttachments
        numRNumAttachments.Value = RunSettings.UserPolicy.MaxAttachments

    End Sub

    Private Sub txtRFileTypes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRFileTypes.Validating
        ' An empty extension list is rejected only when file-type checking is ticked. Setting
        ' Cancel keeps focus in the box and makes ValidateChildren in btnOK_Click return False.
        If chkRFileTypes.Checked And String.IsNullOrEmpty(txtRFileTypes.Text.Trim) Then
            errProv.SetError(sender, My.Resources.FieldMustBeCompleted)
            e.Cancel = True
        End If
    End Sub

    Private Sub numRAllAttachmentsExceed_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRAllAttachmentsExceed.LostFocus
        If IsNumeric(numRAllAttachmentsExceed.Value) = False Then
            ' Falls back to the value stored in the policy, not to a fixed default.
            numRAllAttachmentsExceed.Value = RunSettings.UserPolicy.AllSize
        End If
    End Sub

    Private Sub numRIndividualAttachmentExceeds_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRIndividualAttachmentExceeds.LostFocus
        If IsNumeric(numRIndividualAttachmentExceeds.Value) = False Then
            numRIndividualAttachmentExceeds.Value = RunSettings.UserPolicy.IndividualSize
        End If
    End Sub

    Private Sub numRNumAttachments_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRNumAttachments.LostFocus
        If IsNumeric(numRNumAttachments.Value) = False Then
            numRNumAttachments.Value = RunSettings.UserPolicy.MaxAttachments
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        errProv.Clear()
        ' Of the Validating handlers here, only the one for txtRFileTypes can cancel. So saving is
        ' blocked only by an empty extension list while checking is on.
        If ValidateChildren() Then
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", chkRFileTypes.Checked)
            ' Each match is a dot followed by characters other than path separators, wildcards,
            ' whitespace, semicolons, brackets, =, +, quotes or commas. Dots themselves are
            ' allowed, so "archive.tar.gz" yields ".tar.gz". Text with no dot yields no matches.
            Dim BannedFileTypes As MatchCollection = Regex.Matches(txtRFileTypes.Text, "\.[^\\/\:\*\?\<\>\|\s;\[\]=\+"",]+", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            Dim extensions As String = ""
            For Each bannedType As Match In BannedFileTypes
                ' Every extension gets a trailing ";". For example, ".exe; .bat, foo .scr" is
                ' stored as ".exe;.bat;.scr;", and "foo" is dropped because it has no leading dot.
                extensions += bannedType.Value & ";"
            Next
            RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", extensions)
            RunSettings.UserPolicy.SetSettingValue("FileHost.LookInsideArchives", chkRLookInside.Checked)
            RunSettings.UserPolicy.SetSettingValue("FileHost.AllowEncryptedZip", chkREncrypted.Checked)
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckAllSize", chkRAllAttachmentsExceed.Checked)
            RunSettings.UserPolicy.SetSettingValue("FileHost.AllSize", numRAllAttachmentsExceed.Value.ToString)
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckIndividualSize", chkRIndividualAttachmentExceeds.Checked)
            RunSettings.UserPolicy.SetSettingValue("FileHost.IndividualSize", numRIndividualAttachmentExceeds.Value.ToString)
            RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", chkRNumAttachments.Checked)
            RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", numRNumAttachments.Value.ToString)
            Close()
        End If
    End Sub


    Private Sub btnDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaults.Click
        errProv.Clear()
        ' The reset is written at once, so pressing Cancel afterwards does not restore the earlier
        ' values.
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckFileTypes", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.BannedFileTypes", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.LookInsideArchives", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.AllowEncryptedZip", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckAllSize", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.AllSize", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckIndividualSize", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.IndividualSize", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.CheckNumberAttachments", "")
        RunSettings.UserPolicy.SetSettingValue("FileHost.MaxAttachments", "")
        ' Re-reads the policy so the controls show whatever UserPolicy now reports for the cleared
        ' keys.
        refreshForm()
    End Sub

End Class
