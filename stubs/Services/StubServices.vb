' Stand-in for the outside services the programs talk to, which can't be had here: the Microsoft
' sign-in service (login.microsoftonline.com), the mail service (Microsoft Graph and the Outlook web
' mailbox), the vendor's services (licence, update, download, renew/subscribe/buy-now pages, sign-in
' result pages, site and support pages) and the vendor's file host. One HttpListener on 127.0.0.1; routes by
' path, so every host maps here through its "Address.<host>" setting (see --configure).
'   StubServices [port] [--newest <version>]       serve (port defaults to 8480)
'   StubServices --configure <Settings.xml> [port]  write the Address.<host> settings and exit
' GET /stub/log lists the requests; GET /stub/signin?answer=deny|allow stands in for the user's
' answer at the sign-in page (deny: authorize redirects back with error=access_denied).
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Xml
Imports Newtonsoft.Json.Linq

Module StubServices
    ReadOnly Hosts As String() = {"login.microsoftonline.com", "graph.microsoft.com", "outlook.office.com",
        "download.vendor.example", "assets.vendor.example", "www.vendor.example", "www.tray-tool.example",
        "support.vendor.example", "files.vendor.example"}

    ''' <summary>What a code, access token or refresh token was issued for.</summary>
    Class Grant
        Public User, Scope, RedirectUri As String
        Public Expires As DateTime
    End Class

    Class Mail
        Public Id, Owner As String
        Public Data As JObject
        Public Attachments As New List(Of JObject)
        Public Files As New List(Of Byte())
    End Class

    ReadOnly Lock As New Object
    ReadOnly Codes As New Dictionary(Of String, Grant)
    ReadOnly AccessTokens As New Dictionary(Of String, Grant)
    ReadOnly RefreshTokens As New Dictionary(Of String, Grant)
    ReadOnly Messages As New List(Of Mail)
    ReadOnly Uploads As New Dictionary(Of String, Byte())
    ReadOnly Log As New StringBuilder
    Dim Newest As String = "2.0.0.0"
    Dim DenySignIn As Boolean = False

    Function Main(args As String()) As Integer
        Dim port As Integer = 8480
        Dim i As Integer = 0
        While i < args.Length
            Select Case args(i)
                Case "--configure"
                    Configure(args(i + 1), If(args.Length > i + 2, Integer.Parse(args(i + 2)), port))
                    Return 0
                Case "--newest"
                    Newest = args(i + 1) : i += 1
                Case Else
                    port = Integer.Parse(args(i))
            End Select
            i += 1
        End While

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("StubServices listening on http://127.0.0.1:" & port & "/ (newest version " & Newest & ")")
        While True
            Dim ctx = listener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
        End While
        Return 0
    End Function

    ''' <summary>Points every host at this stand-in in the given settings file, keeping the rest.</summary>
    Sub Configure(path As String, port As Integer)
        Dim doc As New XmlDocument()
        If File.Exists(path) Then doc.Load(path) Else doc.AppendChild(doc.CreateElement("settings"))
        For Each host In Hosts
            Dim key = "Address." & host
            Dim node = CType(doc.DocumentElement.SelectSingleNode("setting[@key='" & key & "']"), XmlElement)
            If node Is Nothing Then
                node = doc.CreateElement("setting")
                node.SetAttribute("key", key)
                doc.DocumentElement.InsertBefore(node, doc.DocumentElement.SelectSingleNode("account"))
            End If
            node.InnerText = "http://127.0.0.1:" & port
        Next
        Dim dir = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path))
        Directory.CreateDirectory(dir)
        doc.Save(path)
        Console.WriteLine("Wrote " & Hosts.Length & " Address settings to " & path)
    End Sub

    Sub Note(text As String)
        SyncLock Log
            Log.AppendLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text)
        End SyncLock
        Console.WriteLine(text)
    End Sub

    Function NewId() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request, res = ctx.Response
        Dim status As Integer = 200
        ' A POST or PUT with neither Content-Length nor chunking has been answered 411 by the
        ' listener already (as HTTP.sys does); it must do nothing more.
        If (req.HttpMethod = "POST" OrElse req.HttpMethod = "PUT") AndAlso req.Headers("Content-Length") Is Nothing AndAlso
            req.Headers("Transfer-Encoding") Is Nothing Then
            Note(req.HttpMethod & " " & req.Url.PathAndQuery & " -> 411 (no Content-Length)")
            Return
        End If
        Try
            Dim body As Byte()
            Using ms As New MemoryStream()
                req.InputStream.CopyTo(ms)
                body = ms.ToArray()
            End Using
            status = Route(req, res, body)
        Catch ex As Exception When TypeOf ex Is Newtonsoft.Json.JsonException OrElse TypeOf ex Is FormatException
            ' Malformed JSON or base64 in a request
            status = GraphError(res, 400, "BadRequest", ex.Message)
        Catch ex As Exception
            status = 500
            Note("  error: " & ex.ToString())
            Try
                Reply(res, 500, "text/plain", ex.Message)
            Catch
            End Try
        End Try
        Note(req.HttpMethod & " " & req.Url.PathAndQuery & " -> " & status)
        Try
            res.Close()
        Catch
        End Try
    End Sub

    Function Reply(res As HttpListenerResponse, status As Integer, type As String, content As Object) As Integer
        Dim bytes = If(TypeOf content Is Byte(), CType(content, Byte()), Encoding.UTF8.GetBytes(CStr(content)))
        res.StatusCode = status
        res.ContentType = If(type.StartsWith("text/") OrElse type.EndsWith("json"), type & "; charset=utf-8", type)
        res.ContentLength64 = bytes.Length
        res.OutputStream.Write(bytes, 0, bytes.Length)
        Return status
    End Function

    Function Json(res As HttpListenerResponse, status As Integer, o As JToken) As Integer
        Return Reply(res, status, "application/json", o.ToString(Newtonsoft.Json.Formatting.None))
    End Function

    Function Page(res As HttpListenerResponse, title As String, html As String, Optional status As Integer = 200) As Integer
        Return Reply(res, status, "text/html", "<!DOCTYPE html><html><head><title>" & HttpUtility.HtmlEncode(title) &
                     "</title></head><body><h1>" & HttpUtility.HtmlEncode(title) & "</h1>" & html & "</body></html>")
    End Function

    Function Route(req As HttpListenerRequest, res As HttpListenerResponse, body As Byte()) As Integer
        Dim path = req.Url.AbsolutePath, get_ = req.HttpMethod = "GET", post = req.HttpMethod = "POST"
        Dim q = req.QueryString

        ' Sign-in service
        If path = "/organizations/oauth2/v2.0/authorize" AndAlso get_ Then Return Authorize(q, res)
        If path = "/organizations/oauth2/v2.0/token" AndAlso post Then Return Token(HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body)), res)

        ' Mail service
        If path.StartsWith("/v1.0/") Then Return Graph(req, res, body, path.Substring(5))
        If path.StartsWith("/mail/") OrElse path.StartsWith("/owa/") Then Return Mailbox(res, path)

        ' Vendor
        Select Case path
            Case "/success.html"
                Return Page(res, "Signed in", "<p>You are signed in. You can close this window and go back to the program.</p>")
            Case "/failure.html"
                Return Page(res, "Sign-in failed", "<p>The sign-in did not complete. Close this window and try again.</p>")
            Case "/mini/Renew.aspx", "/mini/Subscribe.aspx"
                Dim renew = path.Contains("Renew")
                Return Page(res, If(renew, "Renew your subscription", "Subscribe"),
                    "<p>" & If(renew, "Your subscription is ending. Renew it to keep zipping, resizing and the file host.",
                                      "Subscribers can zip and resize attachments, use the file host and every account.") & "</p>" &
                    "<p><a href=""http://www.vendor.example/buy-now/"">Buy now</a></p>" &
                    "<p>Questions? <a href=""mailto:sales@vendor.example"">sales@vendor.example</a></p>")
            Case "/buy-now/"
                Dim id = q("RenewalID")
                Return Page(res, "Buy now", "<p>Choose a subscription.</p>" &
                    If(String.IsNullOrEmpty(id), "", "<p>Renewing subscription " & HttpUtility.HtmlEncode(id) & ".</p>"))
            Case "/licence/activate"
                If Not post Then Exit Select
                Dim form = HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body))
                Note("  licence activation refused: code=" & form("code") & " machine=" & form("machine"))
                Return Json(res, 200, New JObject From {{"ok", False}, {"message", "This activation code is not valid."}})
            Case "/update/version"
                Return Reply(res, 200, "text/plain", Newest)
            Case "/download/"
                Return Page(res, "Download", "<p>The newest version is " & Newest & ".</p>")
            Case "/"
                Return Page(res, "Tray tool", "<p>The attachment basket for your mail. <a href=""http://www.vendor.example/buy-now/"">Buy now</a></p>")
            Case "/kb/242"
                Return Page(res, "KB 242: .NET Framework missing", "<p>Install the .NET Framework, then start the program again.</p>")
            Case "/upload"
                If Not post Then Exit Select
                Dim name = q("name")
                If String.IsNullOrEmpty(name) Then Return Reply(res, 400, "text/plain", "name missing")
                Dim fid = NewId()
                SyncLock Lock
                    Uploads(fid & "/" & name) = body
                End SyncLock
                Note("  stored " & name & " (" & body.Length & " bytes) as " & fid)
                Return Reply(res, 200, "text/plain", "http://files.vendor.example/f/" & fid & "/" & Uri.EscapeDataString(name))
            Case "/stub/log"
                SyncLock Log
                    Return Reply(res, 200, "text/plain", Log.ToString())
                End SyncLock
            Case "/stub/signin"
                ' Stands in for the user's answer at the sign-in page: answer=deny or allow.
                DenySignIn = q("answer") = "deny"
                Return Reply(res, 200, "text/plain", "sign-in answer: " & If(DenySignIn, "deny", "allow"))
        End Select

        If path.StartsWith("/f/") AndAlso get_ Then
            Dim key = Uri.UnescapeDataString(path.Substring(3))
            Dim data As Byte() = Nothing
            SyncLock Lock
                Uploads.TryGetValue(key, data)
            End SyncLock
            If data IsNot Nothing Then
                res.AddHeader("Content-Disposition", "attachment; filename=""" & key.Substring(key.IndexOf("/"c) + 1) & """")
                Return Reply(res, 200, "application/octet-stream", data)
            End If
        End If
        Return Reply(res, 404, "text/plain", "Not found: " & req.HttpMethod & " " & path)
    End Function

#Region " Sign-in "
    Function Authorize(q As Specialized.NameValueCollection, res As HttpListenerResponse) As Integer
        Dim redirect = q("redirect_uri")
        ' Only the form of redirect_uri is checked here. The Microsoft sign-in service also
        ' rejects an address that is not registered for the client_id.
        If String.IsNullOrEmpty(redirect) OrElse Not Uri.IsWellFormedUriString(redirect, UriKind.Absolute) Then
            Return Page(res, "Sign-in error", "<p>redirect_uri is missing or not an address.</p>", 400)
        End If
        Dim answer As String
        If String.IsNullOrEmpty(q("client_id")) Then
            answer = "error=invalid_request&error_description=" & Uri.EscapeDataString("client_id is missing")
        ElseIf q("response_type") <> "code" Then
            answer = "error=unsupported_response_type"
        ElseIf DenySignIn Then
            answer = "error=access_denied&error_description=" & Uri.EscapeDataString("The user declined the sign-in.")
        Else
            ' A code is issued at once, with no sign-in page or password, for login_hint or a
            ' fixed user. The Microsoft service asks the user to sign in first.
            Dim code = NewId() & NewId()
            Dim user = If(String.IsNullOrEmpty(q("login_hint")), "user@example.com", q("login_hint"))
            SyncLock Lock
                Codes(code) = New Grant With {.User = user, .Scope = If(q("scope"), ""), .RedirectUri = redirect, .Expires = DateTime.UtcNow.AddMinutes(10)}
            End SyncLock
            Note("  signed in " & user & ", code issued")
            answer = "code=" & code
        End If
        If Not String.IsNullOrEmpty(q("state")) Then answer &= "&state=" & Uri.EscapeDataString(q("state"))
        res.Redirect(redirect & If(redirect.Contains("?"), "&", "?") & answer)
        Return 302
    End Function

    Function Token(form As Specialized.NameValueCollection, res As HttpListenerResponse) As Integer
        Dim g As Grant = Nothing
        SyncLock Lock
            ' client_id, client secret and code_verifier are never checked here. The Microsoft
            ' token endpoint rejects a request that has no client_id.
            Select Case form("grant_type")
                Case "authorization_code"
                    ' A code is good once, for the redirect address it was issued to.
                    If Codes.TryGetValue(If(form("code"), ""), g) Then Codes.Remove(form("code"))
                    If g IsNot Nothing AndAlso (g.Expires < DateTime.UtcNow OrElse
                        (form("redirect_uri") IsNot Nothing AndAlso form("redirect_uri") <> g.RedirectUri)) Then g = Nothing
                Case "refresh_token"
                    ' Refresh tokens here never expire. The Microsoft service ends them after
                    ' their lifetime or a time without use.
                    RefreshTokens.TryGetValue(If(form("refresh_token"), ""), g)
                Case Else
                    Return Json(res, 400, New JObject From {{"error", "unsupported_grant_type"}})
            End Select
            If g Is Nothing Then
                Return Json(res, 400, New JObject From {{"error", "invalid_grant"},
                    {"error_description", "The code or refresh token was not issued here, was used already or has expired."}})
            End If
            Dim scope = If(String.IsNullOrEmpty(form("scope")), g.Scope, form("scope"))
            Dim access = NewId() & NewId()
            AccessTokens(access) = New Grant With {.User = g.User, .Scope = scope, .Expires = DateTime.UtcNow.AddSeconds(3600)}
            Dim answer As New JObject From {{"token_type", "Bearer"}, {"access_token", access}, {"expires_in", 3600}, {"scope", scope}}
            ' As the real service: a refresh token only for offline_access.
            If form("grant_type") = "refresh_token" OrElse (" " & g.Scope & " ").Contains(" offline_access ") Then
                Dim refresh = NewId() & NewId() & NewId()
                RefreshTokens(refresh) = New Grant With {.User = g.User, .Scope = g.Scope}
                answer("refresh_token") = refresh
            End If
            Note("  tokens issued for " & g.User & " (" & form("grant_type") & ")")
            Return Json(res, 200, answer)
        End SyncLock
    End Function
#End Region

#Region " Mail "
    Function GraphError(res As HttpListenerResponse, status As Integer, code As String, message As String) As Integer
        Return Json(res, status, New JObject From {{"error", New JObject From {{"code", code}, {"message", message}}}})
    End Function

    Function MessageJson(m As Mail, withFiles As Boolean) As JObject
        Dim o = CType(m.Data.DeepClone(), JObject)
        o("hasAttachments") = m.Attachments.Count > 0
        If withFiles Then o("attachments") = AttachmentsJson(m)
        Return o
    End Function

    Function AttachmentsJson(m As Mail) As JArray
        Dim list As New JArray
        For i = 0 To m.Attachments.Count - 1
            Dim a = CType(m.Attachments(i).DeepClone(), JObject)
            a("contentBytes") = Convert.ToBase64String(m.Files(i))
            list.Add(a)
        Next
        Return list
    End Function

    Sub AddAttachment(m As Mail, a As JObject)
        Dim bytes = Convert.FromBase64String(CStr(a("contentBytes")))
        a.Remove("contentBytes")
        a("id") = NewId()
        a("size") = bytes.Length
        If a("@odata.type") Is Nothing Then a("@odata.type") = "#microsoft.graph.fileAttachment"
        If a("contentType") Is Nothing Then a("contentType") = "application/octet-stream"
        m.Attachments.Add(a)
        m.Files.Add(bytes)
    End Sub

    Function Graph(req As HttpListenerRequest, res As HttpListenerResponse, body As Byte(), path As String) As Integer
        Dim auth = If(req.Headers("Authorization"), "")
        Dim g As Grant = Nothing
        SyncLock Lock
            If auth.StartsWith("Bearer ") Then AccessTokens.TryGetValue(auth.Substring(7).Trim(), g)
        End SyncLock
        If g Is Nothing OrElse g.Expires < DateTime.UtcNow Then
            Return GraphError(res, 401, "InvalidAuthenticationToken", "Access token is missing, not issued here or expired.")
        End If
        ' The token's scope is not checked, so any token issued here can read and send mail.
        ' Microsoft Graph answers 403 when the token lacks the needed mail permission.
        Dim user = g.User
        Dim parts = path.Trim("/"c).Split("/"c)   ' me, messages, {id}, attachments|send
        Dim post = req.HttpMethod = "POST", get_ = req.HttpMethod = "GET"
        If parts(0) <> "me" Then Return GraphError(res, 404, "ResourceNotFound", "Only /me is served.")

        If parts.Length = 1 AndAlso get_ Then
            Dim name = user.Split("@"c)(0)
            Return Json(res, 200, New JObject From {{"mail", user}, {"userPrincipalName", user}, {"displayName", name}})
        End If
        If parts(1) <> "messages" Then Return GraphError(res, 404, "ResourceNotFound", "Not served: " & path)

        SyncLock Lock
            ' Every message of the user comes back in one answer, drafts and sent alike, with no
            ' paging or query options. Graph pages /me/messages and gives @odata.nextLink for the
            ' rest.
            If parts.Length = 2 AndAlso get_ Then
                Dim list As New JArray
                For Each m In Messages
                    If m.Owner = user Then list.Add(MessageJson(m, False))
                Next
                Return Json(res, 200, New JObject From {{"value", list}})
            End If
            If parts.Length = 2 AndAlso post Then
                Dim data = JObject.Parse(Encoding.UTF8.GetString(body))
                Dim m As New Mail With {.Id = NewId(), .Owner = user, .Data = data}
                Dim inline = TryCast(data("attachments"), JArray)
                data.Remove("attachments")
                If inline IsNot Nothing Then
                    For Each a As JObject In inline
                        AddAttachment(m, a)
                    Next
                End If
                For Each k In {"toRecipients", "ccRecipients", "bccRecipients"}
                    If data(k) Is Nothing Then data(k) = New JArray
                Next
                data("id") = m.Id
                data("createdDateTime") = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
                data("isDraft") = True
                data("from") = New JObject From {{"emailAddress", New JObject From {{"address", user}}}}
                data("webLink") = "https://outlook.office.com/mail/deeplink/compose/" & m.Id
                Messages.Add(m)
                Note("  draft " & m.Id & " for " & user & ": " & CStr(data("subject")) & " (" & m.Attachments.Count & " attachments)")
                Return Json(res, 201, MessageJson(m, False))
            End If

            Dim msg = Messages.Find(Function(x) x.Id = parts(2) AndAlso x.Owner = user)
            If msg Is Nothing Then Return GraphError(res, 404, "ErrorItemNotFound", "The message is not in this mailbox.")
            Dim action = If(parts.Length > 3, parts(3), "")
            If action = "" AndAlso get_ Then Return Json(res, 200, MessageJson(msg, False))
            If action = "attachments" AndAlso get_ Then Return Json(res, 200, New JObject From {{"value", AttachmentsJson(msg)}})
            ' No size limit is kept here. Graph takes a file attachment of at most 3 MB this way
            ' and needs an upload session for larger ones.
            If action = "attachments" AndAlso post Then
                If Not CBool(msg.Data("isDraft")) Then Return GraphError(res, 400, "ErrorInvalidOperation", "The message was sent already.")
                AddAttachment(msg, JObject.Parse(Encoding.UTF8.GetString(body)))
                Dim a = msg.Attachments(msg.Attachments.Count - 1)
                Note("  attachment " & CStr(a("name")) & " (" & msg.Files(msg.Files.Count - 1).Length & " bytes) on " & msg.Id)
                Return Json(res, 201, a)
            End If
            If action = "send" AndAlso post Then
                If Not CBool(msg.Data("isDraft")) Then Return GraphError(res, 400, "ErrorInvalidOperation", "The message was sent already.")
                If CType(msg.Data("toRecipients"), JArray).Count + CType(msg.Data("ccRecipients"), JArray).Count + CType(msg.Data("bccRecipients"), JArray).Count = 0 Then
                    Return GraphError(res, 400, "ErrorInvalidRecipients", "At least one recipient is required.")
                End If
                ' A sent message keeps its id and stays in the list, marked as no longer a draft.
                ' Graph saves a sent message in Sent Items instead.
                msg.Data("isDraft") = False
                msg.Data("sentDateTime") = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
                Note("  sent " & msg.Id)
                res.StatusCode = 202
                Return 202
            End If
        End SyncLock
        Return GraphError(res, 405, "ErrorInvalidRequest", "Not served: " & req.HttpMethod & " " & path)
    End Function

    ''' <summary>The web mailbox: what every mailbox holds, drafts and sent.</summary>
    Function Mailbox(res As HttpListenerResponse, path As String) As Integer
        Dim html As New StringBuilder("<table border=""1""><tr><th>mailbox</th><th>state</th><th>to</th><th>subject</th><th>attachments</th></tr>")
        SyncLock Lock
            For Each m In Messages
                Dim rcpt As New List(Of String)
                For Each r In CType(m.Data("toRecipients"), JArray)
                    rcpt.Add(CStr(r.SelectToken("emailAddress.address")))
                Next
                Dim files As New List(Of String)
                For Each a In m.Attachments
                    files.Add(CStr(a("name")))
                Next
                html.Append("<tr" & If(path.EndsWith("/" & m.Id), " style=""background:#ffc""", "") & "><td>" & HttpUtility.HtmlEncode(m.Owner) & "</td><td>" &
                            If(CBool(m.Data("isDraft")), "draft", "sent") & "</td><td>" & HttpUtility.HtmlEncode(String.Join("; ", rcpt)) & "</td><td>" &
                            HttpUtility.HtmlEncode(CStr(m.Data("subject"))) & "</td><td>" & HttpUtility.HtmlEncode(String.Join(", ", files)) & "</td></tr>")
            Next
        End SyncLock
        Return Page(res, "Outlook (stand-in mailbox)", html.Append("</table>").ToString())
    End Function
#End Region
End Module
