Imports Newtonsoft.Json.Linq

''' <summary>
''' The mail handler run as Windows and the tray program run it: the message lands in the mail
''' service through the account.
''' </summary>
Public Class JalraRexTests

    Private Shared Function draftTo(ByVal email As String, ByVal address As String) As JObject
        Return Stand.Mailbox(email).Cast(Of JObject).LastOrDefault(Function(m) m.ToString.Contains(address))
    End Function

    <Fact>
    Public Sub MailtoAddressBecomesADraft()
        Dim acc = Stand.AddAccount("mailto@example.com")
        Assert.Equal(0, Stand.Run("JalraRex", "mailto:someone@example.com?subject=Hello", 60000))
        Dim draft = draftTo("mailto@example.com", "someone@example.com")
        Assert.NotNull(draft)
        Assert.Equal("Hello", CStr(draft("subject")))
        Assert.True(CBool(draft("isDraft")))
    End Sub

End Class
