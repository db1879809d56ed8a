' Sends the given document store path to the service's "ClearOldZipArchives" operation as a JSON
' POST and completes when the call returns.
Namespace WebServiceClient

    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        Public Async Function ClearOldZipArchivesAsync(documentStorePath As String) As Task

            Dim request = New ClearOldZipArchivesRequest With {.documentStorePath = documentStorePath}

            ' The response is typed as Object and discarded; ConfigureAwait(False) avoids resuming
            ' on the caller's context.
            Await SendJsonPostRequestAsync(Of ClearOldZipArchivesRequest, Object)("ClearOldZipArchives", request, False, "d", Nothing).ConfigureAwait(False)

        End Function


    End Class

End Namespace
