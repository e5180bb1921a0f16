Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization

''' <summary>
''' The licence client behind RunSettings.Client. Only the vendor's licence server grants a
''' licence (through ac), and only for this process; nothing stored on this machine does.
''' </summary>
Public NotInheritable Class LicenceClient

    Private m_days As Integer = 0
    Private m_trial As Boolean = False
    Private m_clockFailed As Boolean = False

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Days left on the licence: 0 when unregistered, or when the clock check failed.
    ''' </summary>
    Public Function dl() As Integer
        If m_clockFailed Then Return 0
        Return m_days
    End Function

    ''' <summary>
    ''' True when the licence held is a trial.
    ''' </summary>
    Public Function iph() As Boolean
        Return dl() > 0 AndAlso m_trial
    End Function

    ''' <summary>
    ''' A stable id for this user, sent with the renewal link (setting "RenewalID").
    ''' </summary>
    Public ReadOnly Property RenewalID() As String
        Get
            Dim id As String = CStr(RunSettings.GetSettingValue("RenewalID", ""))
            If String.IsNullOrEmpty(id) Then
                id = Guid.NewGuid.ToString
                RunSettings.SetSettingValue("RenewalID", id)
            End If
            Return id
        End Get
    End Property

    Friend Sub ClockFailed()
        m_clockFailed = True
    End Sub

    ''' <summary>
    ''' Sends the activation code and this machine's name to the vendor's licence service. A
    ''' refusal (or no answer) is shown to the user and returns False; a grant sets the days left.
    ''' </summary>
    Public Function ac(ByVal code As String) As Boolean
        RunSettings.WriteLog("Entering Client.ac..")
        Dim reply As String = Nothing
        Dim failure As String = Nothing
        Try
            Dim req As HttpWebRequest = RunSettings.CreateRequest("http://www.vendor.example/licence/activate")
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim body() As Byte = Text.Encoding.UTF8.GetBytes("code=" & Uri.EscapeDataString(code) & "&machine=" & Uri.EscapeDataString(Environment.MachineName))
            req.ContentLength = body.Length
            Using s As Stream = req.GetRequestStream
                s.Write(body, 0, body.Length)
            End Using
            Using resp As WebResponse = req.GetResponse
                reply = readAll(resp)
            End Using
        Catch ex As WebException
            failure = ex.Message
            If ex.Response IsNot Nothing Then
                Try
                    reply = readAll(ex.Response)
                Catch
                End Try
            End If
        Catch ex As Exception
            failure = ex.Message
        End Try

        Dim answer As Dictionary(Of String, Object) = Nothing
        Try
            If Not String.IsNullOrEmpty(reply) Then
                answer = TryCast(New JavaScriptSerializer().DeserializeObject(reply), Dictionary(Of String, Object))
            End If
        Catch ex As Exception
            RunSettings.WriteLog("Licence reply not understood: " & ex.Message)
        End Try

        If failure Is Nothing AndAlso answer IsNot Nothing AndAlso answer.ContainsKey("ok") AndAlso True.Equals(answer("ok")) Then
            m_days = 0
            If answer.ContainsKey("days") Then
                Try
                    m_days = Convert.ToInt32(answer("days"))
                Catch
                End Try
            End If
            m_trial = answer.ContainsKey("trial") AndAlso True.Equals(answer("trial"))
            RunSettings.WriteLog("Licence granted: " & m_days & " days.")
            Return True
        End If

        Dim message As String
        If answer IsNot Nothing AndAlso answer.ContainsKey("message") AndAlso answer("message") IsNot Nothing Then
            message = CStr(answer("message"))
        ElseIf failure IsNot Nothing Then
            message = "The licence service could not be reached: " & failure
        Else
            message = "The licence service refused the activation."
        End If
        RunSettings.WriteLog("Activation refused: " & message)
        MessageBox.Show(message, "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    Private Shared Function readAll(ByVal resp As WebResponse) As String
        Using reader As New StreamReader(resp.GetResponseStream)
            Return reader.ReadToEnd
        End Using
    End Function

End Class
