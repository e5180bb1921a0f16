''' <summary>
''' Exception with a fixed message reporting an unsupported Exchange version.
''' </summary>
Public Class ExchangeVersionException
    Inherits Exception

#Region "Constructors"
    Public Sub New()
        MyBase.New("Unsupported version of Exchange")
    End Sub
#End Region

End Class
