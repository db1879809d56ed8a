' Wraps remote document-store operations. Each method copies its arguments into a matching request
' object and posts it as JSON through the inherited SendJsonPostRequestAsync. The operation name
' it posts to is the method name without the Async suffix, and the method awaits the reply.
' Methods that return a value hand back the result's Value; document and image data first go
' through DecryptFromBase64. None of these methods touches fields, so they need no call order, and
' every await uses ConfigureAwait(False) so continuations do not resume on the caller's
' synchronization context.
Imports GartaNia.Fundamentals.WebServiceClient.Dto

Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        Public Async Function GetEmailPropertiesAsync(documentPath As String) As Task(Of EmailProperties)
            Dim request As New DocumentStoreServiceClient.GetEmailPropertiesRequest With {
                .documentPath = documentPath
            }
            ' The flag and the two trailing arguments are the same in every call in this file;
            ' only the operation name, request type and response type change.
            Dim result As HttpResult(Of Dto.EmailProperties) = Await SendJsonPostRequestAsync(Of GetEmailPropertiesRequest, Dto.EmailProperties)("GetEmailProperties", request, False, "d", Nothing).ConfigureAwait(False)
            Return result.Value
        End Function

        ''' <summary>
        ''' The cleanOldFiles flag is passed through unchanged, and the returned path string comes
        ''' straight from the reply without any local processing.
        ''' </summary>
        Public Async Function GetTempConversionFolderPathAsync(ByVal documentStorePath As String, ByVal cleanOldFiles As Boolean) As Task(Of String)
            Dim request As New DocumentStoreServiceClient.GetTempConversionFolderPathRequest With {
                .documentStorePath = documentStorePath,
                .cleanOldFiles = cleanOldFiles
            }
            Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetTempConversionFolderPathRequest, String)("GetTempConversionFolderPath", request, False, "d", Nothing).ConfigureAwait(False)
            Return result.Value
        End Function

        Public Async Function DeleteDocumentWithExceptionAsync(path As String) As Task
            Dim request As New DocumentStoreServiceClient.DeleteDocumentWithExceptionRequest With {
                .path = path
            }
            ' Object is the response type because the reply body is never read; awaiting the call
            ' still passes any exception from the send up to the caller.
            Await SendJsonPostRequestAsync(Of DeleteDocumentWithExceptionRequest, Object)("DeleteDocumentWithException", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        Public Async Function CleanDocumentStoreTempFolderAsync(ByVal documentStorePath As String) As Task
            Dim request As New CleanDocumentStoreTempFolderRequest With {
                .documentStorePath = documentStorePath
            }
            ' This is a fire-and-await call like the delete above, so the caller learns only
            ' whether the request completed.
            Await SendJsonPostRequestAsync(Of CleanDocumentStoreTempFolderRequest, Object)("CleanDocumentStoreTempFolder", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        Public Async Function CopyTemplateOfficeDocumentAsync(ByVal templateFile As String, ByVal destinationFileName As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal useNewMerge As Boolean, ByVal documentProtectionState As Enums.DocumentProtectionState, ByVal phrasePropertySet As PropertySet, ByVal phraseOpenXmlPropertySet As OpenXmlPropertySet) As Task
            ' All eight arguments are copied one to one into the request; the phrase property sets
            ' travel beside the main sets and are never merged or checked here.
            Dim request As New DocumentStoreServiceClient.CopyTemplateOfficeDocumentRequest With {
                .templateFile = templateFile,
                .destinationFileName = destinationFileName,
                .propertySet = propertySet,
                .openXmlPropertySet = openXmlPropertySet,
                .useNewMerge = useNewMerge,
                .documentProtectionState = documentProtectionState,
                .phrasePropertySet = phrasePropertySet,
                .phraseOpenXmlPropertySet = phraseOpenXmlPropertySet
            }
            Await SendJsonPostRequestAsync(Of CopyTemplateOfficeDocumentRequest, Object)("CopyTemplateOfficeDocument", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        Public Async Function MoveDocumentAndRelatedDocumentToDSRecycleBinAsync(ByVal DSPathAndAliasAndDocumentPath As String) As Task
            ' The combined path string is sent as a single field and is never split or validated
            ' on the client.
            Dim request As New DocumentStoreServiceClient.MoveDocumentAndRelatedDocumentToDSRecycleBinRequest With {
                .DSPathAndAliasAndDocumentPath = DSPathAndAliasAndDocumentPath
            }
            Await SendJsonPostRequestAsync(Of MoveDocumentAndRelatedDocumentToDSRecycleBinRequest, Object)("MoveDocumentAndRelatedDocumentToDSRecycleBin", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        Public Async Function GetDocumentDataAsync(ByVal documentDataPath As String) As Task(Of String)
            Dim request As New DocumentStoreServiceClient.GetDocumentDataRequest With {
                .documentDataPath = documentDataPath
            }
            Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetDocumentDataRequest, String)("GetDocumentData", request, False, "d", Nothing).ConfigureAwait(False)
            ' The reply arrives as a string and is passed through DecryptFromBase64 before it is
            ' returned, so callers receive the decoded text rather than the wire value.
            Return Gartania.StringHelperFunctions.String.DecryptFromBase64(result.Value)
        End Function

        Public Async Function GetImageDataAsync(ByVal imageDataPath As String) As Task(Of String)
            Dim request As New DocumentStoreServiceClient.GetImageDataRequest With {
                .imageDataPath = imageDataPath
            }
            Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetImageDataRequest, String)("GetImageData", request, False, "d", Nothing).ConfigureAwait(False)
            ' This follows the same decode step as GetDocumentDataAsync, so image data also comes
            ' back as a decoded string rather than as bytes.
            Return Gartania.StringHelperFunctions.String.DecryptFromBase64(result.Value)
        End Function

    End Class
End Namespace
