
Namespace WebServiceClient

    ''' <summary>
    ''' Client of the GartaNia application server: every job of the web-service provider goes out
    ''' through Execute (one job) or ExecuteBatch (several jobs), with the SOAP-style header as JSON,
    ''' the job number and the request XML. The address comes from the application context
    ''' (ApplicationContext.CurrentWebServer / CurrentCustomWebServer), never from this class.
    ''' Like the other ServiceClient subclasses, each call posts JSON to base/MethodName and reads
    ''' the reply from "d". Written from its callers in the web-service provider.
    ''' </summary>
    Partial Public Class GartaNiaServiceClient
        Inherits ServiceClient

        Public Class ExecuteRequest
            <Newtonsoft.Json.JsonProperty("header")>
            Public Property Header As String
            <Newtonsoft.Json.JsonProperty("job")>
            Public Property Job As Integer
            <Newtonsoft.Json.JsonProperty("request")>
            Public Property Request As String
        End Class

        Public Class ExecuteBatchRequest
            <Newtonsoft.Json.JsonProperty("header")>
            Public Property Header As String
            <Newtonsoft.Json.JsonProperty("jobs")>
            Public Property Jobs As String
            <Newtonsoft.Json.JsonProperty("request")>
            Public Property Request As String
        End Class

        ''' <summary>
        ''' The server is reached with the Windows identity of the current user, so the server can
        ''' tell who calls; the plain Execute calls send the user in the header as well.
        ''' </summary>
        Public Sub New(serviceUrl As String)
            MyBase.New(AuthenticationType.WindowsCurrentUser, serviceUrl, Nothing)
        End Sub

        ''' <summary>
        ''' Asks the server whether it can serve this user; the reply is an AvailabilityResult number.
        ''' </summary>
        Public Function IsAvailable(timeout As TimeSpan) As Integer
            Return SendJsonPostRequestAsync(Of DummyType, Integer)(System.Reflection.MethodBase.GetCurrentMethod().Name, Nothing, False, "d", timeout).GetAwaiter.GetResult.Value
        End Function

        Public Function Execute(header As String, job As Enums.Job, request As String, timeout As TimeSpan) As String
            Dim body As New ExecuteRequest With {.Header = header, .Job = CInt(job), .Request = request}
            Return SendJsonPostRequestAsync(Of ExecuteRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, body, False, "d", timeout).GetAwaiter.GetResult.Value
        End Function

        Public Function ExecuteBatch(header As String, jobs As String, request As String, timeout As TimeSpan) As String
            Dim body As New ExecuteBatchRequest With {.Header = header, .Jobs = jobs, .Request = request}
            Return SendJsonPostRequestAsync(Of ExecuteBatchRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, body, False, "d", timeout).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' As Execute, for the custom web server, whose methods check the caller's credentials.
        ''' </summary>
        Public Function ExecuteWithAuthentication(header As String, job As Enums.Job, request As String, timeout As TimeSpan) As String
            Dim body As New ExecuteRequest With {.Header = header, .Job = CInt(job), .Request = request}
            Return SendJsonPostRequestAsync(Of ExecuteRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, body, False, "d", timeout).GetAwaiter.GetResult.Value
        End Function

        Public Function ExecuteBatchWithAuthentication(header As String, jobs As String, request As String, timeout As TimeSpan) As String
            Dim body As New ExecuteBatchRequest With {.Header = header, .Jobs = jobs, .Request = request}
            Return SendJsonPostRequestAsync(Of ExecuteBatchRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, body, False, "d", timeout).GetAwaiter.GetResult.Value
        End Function

    End Class

End Namespace
