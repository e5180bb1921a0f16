''' <summary>
''' Exception with a fixed message saying connection details could not be discovered.
''' </summary>
Public Class ExchangeDiscoveryException
    Inherits Exception

#Region "Constructors"


    Public Sub New()
        MyBase.New("Jaldelin was unable to discover the necessary connection details for your account.")
    End Sub

#End Region

End Class
