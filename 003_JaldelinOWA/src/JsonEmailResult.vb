''' <summary>
''' Holds the id of an email result parsed from JSON. Each constructor turns its input into a
''' JObject (an existing object, UTF-8 bytes or a string) and copies its "id" value; the attribute
''' maps Id to "id" for Newtonsoft serialization.
''' </summary>
Public Class JsonEmailResult

#Region "Properties"
    Private m_Id As String
    Private m_ThreadId As String

    <Newtonsoft.Json.JsonProperty("id")>
    Public Property Id As String
        Get
            Return m_Id
        End Get
        Set(value As String)
            m_Id = value
        End Set
    End Property

#End Region

    Public Sub New(ByVal result As Newtonsoft.Json.Linq.JObject)
        Id = result("id")
    End Sub

    Public Sub New(ByVal data As Byte())
        Dim result As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(System.Text.Encoding.UTF8.GetString(data))
        Id = result("id")
    End Sub

    Public Sub New(ByVal data As String)
        Dim result As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(data)
        Id = result("id")
    End Sub
End Class
