Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' A message created in the account's mailbox through Microsoft Graph: a draft with its
''' attachments, sent afterwards when the account's ProcessingMode says so.
''' </summary>
Public Class Message
    Implements IMessage

    ''' <summary>
    ''' Graph's messages collection for the signed-in user. A POST here creates the draft, and the
    ''' attachment and send calls use sub-addresses of the new message's id.
    ''' </summary>
    Private Const GraphMessages As String = "https://graph.microsoft.com/v1.0/me/messages"

    ''' <summary>
    ''' Lets showMessage call itself again on the main window's thread through Control.Invoke.
    ''' </summary>
    Private Delegate Sub ShowMessageDelegate(ByVal text As String)

#Region "Properties"
    Public Property Account As IAccount Implements IMessage.Account
    Public Property Content As MessageContent Implements IMessage.Content
    Public Property Progress As ProgressCallback Implements IMessage.Progress
#End Region

#Region "Methods"
    ''' <summary>
    ''' Creates the draft, adds every attachment, sends it if the account says so, then does the
    ''' account's launch choice. Service errors are thrown.
    ''' </summary>
    Public Function Send() As Boolean Implements IMessage.Send
        RunSettings.WriteLog("Entering Message.Send..")

        ' The cast needs the concrete Account to reach its token and settings. Reading AccessToken
        ' may call Login when the token is missing or expired, so a failed sign-in throws here,
        ' before any draft exists.
        Dim acc As Account = CType(Account, Account)
        Dim token As String = acc.AccessToken

        ' An empty list stands in when there are no attachments, so the loop and the step count
        ' below still work.
        Dim attachments As New ArrayList
        If Content.Attachments IsNot Nothing Then attachments = Content.Attachments

        ' DraftAll, and any mode not named below, leaves sendIt False.
        Dim sendIt As Boolean = False
        Select Case acc.ProcessingMode
            Case RunSettings.SendProcessingMode.AllSendToMulti
                sendIt = True
            Case RunSettings.SendProcessingMode.SendWhenCriteriaMet
                sendIt = acc.SendCriteria.IsMet(Content)
        End Select
        ' A message without recipients cannot be sent; it stays a draft.
        If Not HasRecipients(Content) Then sendIt = False

        ' Steps: the draft, each attachment, and the send.
        Dim steps As Integer = 1 + attachments.Count + If(sendIt, 1, 0)
        Dim done As Integer = 0

        ' The draft has a subject, a plain-text body and three recipient arrays. A Nothing subject
        ' or text is sent as an empty string.
        Dim draft As New JObject
        draft("subject") = If(Content.Subject, "")
        Dim body As New JObject
        body("contentType") = "Text"
        body("content") = If(Content.Text, "")
        draft("body") = body
        draft("toRecipients") = recipientList(Content.Recipients)
        draft("ccRecipients") = recipientList(Content.CC)
        draft("bccRecipients") = recipientList(Content.BCC)

        ' The reply is the created message as JSON. JsonEmailResult reads its Id, and webLink is
        ' read separately for the launch choice at the end.
        Dim reply As String = post(GraphMessages, draft.ToString(), token)
        Dim result As New JsonEmailResult(reply)
        Dim webLink As String = CStr(JObject.Parse(reply)("webLink"))
        RunSettings.WriteLog("Draft created: " & result.Id)
        done += 1
        reportProgress(done, steps)

        ' The id is escaped so it stays a single path segment of the address.
        Dim messageUrl As String = GraphMessages & "/" & Uri.EscapeDataString(result.Id)
        For Each path As String In attachments
            Dim attachment As New JObject
            attachment("@odata.type") = "#microsoft.graph.fileAttachment"
            ' The paths may use backslashes (MONO_IOMAP), so they are normalised for GetFileName.
            attachment("name") = IO.Path.GetFileName(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
            attachment("contentType") = "application/octet-stream"
            ' The whole file is read into memory and sent inline as base64. A file that cannot be
            ' read throws, and the draft keeps the attachments already added.
            attachment("contentBytes") = Convert.ToBase64String(IO.File.ReadAllBytes(path))
            post(messageUrl & "/attachments", attachment.ToString(), token)
            RunSettings.WriteLog("Attachment added: " & path)
            done += 1
            reportProgress(done, steps)
        Next

        If sendIt Then
            ' An empty POST to the message's send address sends the draft that was built above.
            post(messageUrl & "/send", "", token)
            RunSettings.WriteLog("Message sent.")
            done += 1
            reportProgress(done, steps)
        End If

        ' LaunchMail takes precedence. It opens the message's webLink, or the mailbox address when
        ' the reply had none. The confirmation box is only considered when LaunchMail is off.
        If acc.LaunchMail Then
            RunSettings.LaunchProcess(If(String.IsNullOrEmpty(webLink), acc.OWAurl, webLink))
        ElseIf acc.ShowDraftCreatedMessage Then
            showMessage(If(sendIt, My.Resources.MessageSent, My.Resources.DraftCreated))
        End If

        ' Failures surface as exceptions, so reaching this line means every step succeeded.
        Return True
    End Function

    ''' <summary>
    ''' True when any of To, CC and BCC names someone.
    ''' </summary>
    Friend Shared Function HasRecipients(ByVal content As MessageContent) As Boolean
        ' splitAddresses treats Nothing or empty text as no addresses, so missing fields count as
        ' nobody.
        Return splitAddresses(content.Recipients).Count > 0 OrElse splitAddresses(content.CC).Count > 0 OrElse splitAddresses(content.BCC).Count > 0
    End Function

    Private Shared Function splitAddresses(ByVal addresses As String) As List(Of String)
        Dim ret As New List(Of String)
        If String.IsNullOrEmpty(addresses) Then Return ret
        ' Commas and semicolons both separate addresses, and blank parts are dropped. For example,
        ' "a@x; ,b@x" yields two addresses.
        For Each part As String In addresses.Split(New Char() {","c, ";"c})
            If part.Trim().Length > 0 Then ret.Add(part.Trim())
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Each address becomes {"emailAddress":{"address":...}}, the recipient shape Graph expects. No
    ''' addresses yield an empty array.
    ''' </summary>
    Private Shared Function recipientList(ByVal addresses As String) As JArray
        Dim ret As New JArray
        For Each address As String In splitAddresses(addresses)
            Dim email As New JObject
            email("address") = address
            Dim recipient As New JObject
            recipient("emailAddress") = email
            ret.Add(recipient)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Every call carries the bearer token and a JSON body. WebClient throws a WebException on an
    ''' error status, which ends Send.
    ''' </summary>
    Private Shared Function post(ByVal url As String, ByVal json As String, ByVal token As String) As String
        Using wc As New WebClient
            wc.Encoding = Encoding.UTF8
            wc.Headers(HttpRequestHeader.Authorization) = "Bearer " & token
            wc.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return wc.UploadString(RunSettings.ResolveAddress(url), "POST", json)
        End Using
    End Function

    Private Sub reportProgress(ByVal done As Integer, ByVal steps As Integer)
        ' The division is done in floating point, then CInt rounds it. For example, 1 of 3 gives
        ' 33.33, reported as 33, and 2 of 3 gives 66.67, reported as 67. steps is at least 1.
        If Progress IsNot Nothing Then Progress.Invoke(CInt(done * 100 / steps))
    End Sub

    ''' <summary>
    ''' Shows the confirmation over the main window, on its thread.
    ''' </summary>
    Private Sub showMessage(ByVal text As String)
        ' There are three cases. With no usable window, an unowned box is shown. When called from
        ' another thread, the call is marshalled through Invoke, which waits until the box is
        ' closed. Otherwise the box is owned by the main window.
        Dim owner As Form = RunSettings.MainWindow
        If owner Is Nothing OrElse owner.IsDisposed Then
            MessageBox.Show(text, My.Resources.OWAMail, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf owner.InvokeRequired Then
            owner.Invoke(New ShowMessageDelegate(AddressOf showMessage), text)
        Else
            MessageBox.Show(owner, text, My.Resources.OWAMail, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
#End Region

End Class
