Imports Newtonsoft.Json

Namespace WebServiceClient
    ''' <summary>
    ''' Provides access to the GartaNia Search Service.
    ''' </summary>
    ''' <remarks>
    ''' This client SearchServiceClient is used to communicate with the external GartaNia search service engine, via REST API.
    ''' </remarks>

    Public Class SearchServiceClient
        Inherits WebServiceClient.ServiceClient


#Disable Warning IDE1006 ' Benennungsstile

        Public Function SayHello() As String

            ' Blocks the caller until the call completes. The awaited chain uses
            ' ConfigureAwait(False), so it does not need the caller's context to resume.
            Return SayHelloAsync("Hello").GetAwaiter.GetResult

        End Function

        Public Async Function SayHelloAsync(webMethodName As String) As Task(Of String)

            ' The greeting has no body, so DummyType with Nothing makes the base class post "{}".
            Return (Await SendJsonPostRequestAsync(Of DummyType, String)(webMethodName, Nothing).ConfigureAwait(False)).Value

        End Function

        Public Function Search(request As GartaNiaSearchRequest, ByRef response As GartaNiaSearchResponse) As String

            Dim result As Dictionary(Of String, Object) = SearchAsync("Search", request).GetAwaiter.GetResult
            ' The reply must hold both "response" and "result" keys, or the lookup throws
            ' KeyNotFoundException. "response" is turned back into JSON text and parsed a second
            ' time into the typed response.
            response = JsonConvert.DeserializeObject(Of GartaNiaSearchResponse)(result("response").ToString)
            Return result("result").ToString

        End Function

        Public Async Function SearchAsync(webMethodName As String, request As GartaNiaSearchRequest) As Task(Of Dictionary(Of String, Object))

            Return (Await SendJsonPostRequestAsync(Of GartaNiaSearchRequest, Dictionary(Of String, Object))(webMethodName, request).ConfigureAwait(False)).Value

        End Function

#Enable Warning IDE1006 ' Benennungsstile

        ''' <summary>
        ''' Initializes a new instance of the SearchServiceClient with Anonymous authentication.
        ''' </summary>
        ''' <param name="serviceUrl">The base URL of the search service (e.g., http://localhost:49634).</param>
        Public Sub New(serviceUrl As String)
            ' Only the host and port of the given URL become the base address. Anonymous clients
            ' with the same base share one pooled HttpClient.
            MyBase.New(ServiceClient.AuthenticationType.Anonymous, GartaNia.Helper.Url.GetHostAndPort(serviceUrl))

        End Sub

    End Class
End Namespace
