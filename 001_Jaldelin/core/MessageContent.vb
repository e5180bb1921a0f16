''' <summary>
''' A message as it is created: recipients, subject, plain-text body and the files to attach.
''' </summary>
Public Class MessageContent

    ''' <summary>To: addresses, separated by commas or semicolons.</summary>
    Public Property Recipients() As String = ""
    Public Property CC() As String = ""
    Public Property BCC() As String = ""
    Public Property Subject() As String = ""
    ''' <summary>The plain-text body.</summary>
    Public Property Text() As String = ""
    ''' <summary>Full paths of the files to attach.</summary>
    Public Property Attachments() As ArrayList = New ArrayList

End Class
