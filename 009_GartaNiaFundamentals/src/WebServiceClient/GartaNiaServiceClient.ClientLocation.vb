' Called by the workflow studio (007), the client (008) and the Outlook add-in (015) before an update.
Namespace WebServiceClient

    Partial Public Class GartaNiaServiceClient

        ''' <summary>The folder the server offers the client update in (the server's ClientLocation method).</summary>
        Public Function ClientLocation() As String
            Return SendJsonPostRequestAsync(Of DummyType, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, Nothing, False, "d", TimeSpan.FromSeconds(30)).GetAwaiter.GetResult.Value
        End Function

    End Class

End Namespace
