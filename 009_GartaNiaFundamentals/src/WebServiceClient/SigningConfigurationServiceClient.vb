' Calls a web service's validatecustom method with an API key, e-mail, name and language number.
' The async method packs the four values into a ValidateCustomRequest, whose JsonProperty names
' fix the JSON field names, and posts it through the inherited SendJsonPostRequestAsync. The
' synchronous wrapper blocks on that task and splits the HttpResult into its string value and a
' ByRef status code.
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports GartaNia.Fundamentals.WebServiceClient
Imports Newtonsoft.Json

Namespace WebServiceClient
    Public Class SigningConfigurationServiceClient
        Inherits ServiceClient
        ''' <summary>
        ''' No credentials are attached, because the base is built with anonymous authentication.
        ''' </summary>
        Public Sub New(serviceUrl As String)
            MyBase.New(AuthenticationType.Anonymous, serviceUrl)
        End Sub
        Public Function ValidateCustom(apiKey As String, email As String, name As String, language As Integer, Optional ByRef statusCode As HttpStatusCode = HttpStatusCode.Unused) As String
            ' Blocks the calling thread until the request finishes; GetResult rethrows a failure's
            ' own exception rather than an AggregateException.
            Dim result = ValidateCustomAsync(apiKey, email, name, language).GetAwaiter().GetResult()
            statusCode = result.StatusCode
            Return result.Value
        End Function
        Public Class ValidateCustomRequest
            <JsonProperty("ApiKey")> Public Property ApiKey As String
            <JsonProperty("Email")> Public Property Email As String
            <JsonProperty("Name")> Public Property Name As String
            <JsonProperty("Language")> Public Property Language As Integer
        End Class
        Public Async Function ValidateCustomAsync(apiKey As String, email As String, name As String, language As Integer) As Task(Of HttpResult(Of String))
            Dim serviceMethodPath As String = "validatecustom"
            Dim request As New ValidateCustomRequest() With {
                .ApiKey = apiKey,
                .Email = email,
                .Name = name,
                .Language = language
            }
            ' ConfigureAwait(False) lets the rest run off the caller's synchronization context,
            ' which the blocking ValidateCustom relies on so that it does not deadlock a UI
            ' thread.
            Return Await SendJsonPostRequestAsync(Of ValidateCustomRequest, String)(serviceMethodPath, request, False, "token", Nothing).ConfigureAwait(False)
        End Function
    End Class
End Namespace
