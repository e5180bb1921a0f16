''' <summary>
''' The conditions a message must meet to be sent rather than drafted, in the mode
''' SendWhenCriteriaMet. Kept in the account setting as text naming the ticked ones, e.g.
''' "Recipients,Subject".
''' </summary>
<Serializable()>
Public Class SendCriteria

#Region "Properties"
    Public Property Recipients As Boolean = False
    Public Property Subject As Boolean = False
    Public Property Attachments As Boolean = False
#End Region

#Region "Methods"
    ''' <summary>
    ''' Reads the text ToString writes; unknown names are ignored and empty text ticks nothing.
    ''' </summary>
    Public Shared Function Parse(ByVal text As String) As SendCriteria
        Dim ret As New SendCriteria
        If String.IsNullOrEmpty(text) Then Return ret

        For Each part As String In text.Split(","c)
            Select Case part.Trim().ToLowerInvariant()
                Case "recipients"
                    ret.Recipients = True
                Case "subject"
                    ret.Subject = True
                Case "attachments"
                    ret.Attachments = True
            End Select
        Next
        Return ret
    End Function

    Public Overrides Function ToString() As String
        Dim parts As New List(Of String)
        If Recipients Then parts.Add("Recipients")
        If Subject Then parts.Add("Subject")
        If Attachments Then parts.Add("Attachments")
        Return String.Join(",", parts)
    End Function

    ''' <summary>
    ''' True when every ticked condition holds for the message (nothing ticked: True).
    ''' </summary>
    Public Function IsMet(ByVal content As MessageContent) As Boolean
        If Recipients AndAlso Not Message.HasRecipients(content) Then Return False
        If Subject AndAlso String.IsNullOrEmpty(Trim(content.Subject)) Then Return False
        If Attachments AndAlso (content.Attachments Is Nothing OrElse content.Attachments.Count = 0) Then Return False
        Return True
    End Function
#End Region

End Class
