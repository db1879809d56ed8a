' Wraps the remote document store's check-out, template, merge-field, content and folder
' operations as async calls. Each method copies its arguments into a request object, posts it as
' JSON through the inherited SendJsonPostRequestAsync under an operation name, and unwraps the
' reply. Every call passes the same trailing False, "d" and Nothing arguments. Every call resumes
' with ConfigureAwait(False), so code after the Await does not return to the caller's
' synchronization context. Document bytes travel as Base64 text in both directions, encoded before
' sending and decoded after receiving. None of these methods reads or writes fields, so they need
' no particular call order.
Imports System.ServiceModel
Imports System.Threading.Tasks
Imports GartaNia.Fundamentals.Enums
Imports Newtonsoft.Json

Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        ''' <summary>
        ''' Every argument goes into the request unchanged, with no validation or defaulting. The
        ''' caller gets back the reply's string value.
        ''' </summary>
        Public Async Function CheckOutOfficeDocumentAsync(documentFileNameWithPath As String, checkOutToPath As String, checkOutFileName As String, propertySet As PropertySet, openXmlPropertySet As OpenXmlPropertySet, key As String, useNewMerge As Boolean, documentProtectionState As DocumentProtectionState, useAsSource As Boolean, userAccount As String) As Task(Of String)
            Dim request = New CheckOutOfficeDocumentRequest() With
                {
                    .documentFileNameWithPath = documentFileNameWithPath,
                    .checkOutToPath = checkOutToPath,
                    .checkOutFileName = checkOutFileName,
                    .propertySet = propertySet,
                    .openXmlPropertySet = openXmlPropertySet,
                    .key = key,
                    .useNewMerge = useNewMerge,
                    .documentProtectionState = documentProtectionState,
                    .useAsSource = useAsSource,
                    .userAccount = userAccount
                }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of CheckOutOfficeDocumentRequest, String)("CheckOutOfficeDocument", request, False, "d", Nothing).ConfigureAwait(False)

            ' The value is returned unchecked, so if the service sends Nothing, the caller
            ' receives Nothing.
            Return result.Value
        End Function

        ''' <summary>
        ''' The reply is typed as Object and never read, so the task only signals that the post
        ''' finished. Any exception raised by the send surfaces through the Await.
        ''' </summary>
        Public Async Function CopyTemplateAsync(templateFile As String, destinationFileName As String) As Task
            ' Build the request
            Dim request = New CopyTemplateRequest() With
            {
                .templateFile = templateFile,
                .destinationFileName = destinationFileName
            }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of CopyTemplateRequest, Object)("CopyTemplate", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        ''' <summary>
        ''' The merge field names come back as one string exactly as the service sent it. Any
        ''' splitting into separate names is left to the caller.
        ''' </summary>
        Public Async Function GetMergeFieldNamesAsync(sourcePath As String) As Task(Of String)
            ' Build the request
            Dim request = New GetMergeFieldNamesRequest() With
            {
                .sourcePath = sourcePath
            }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of GetMergeFieldNamesRequest, String)("GetMergeFieldNames", request, False, "d", Nothing).ConfigureAwait(False)

            Return result.Value
        End Function

        ''' <summary>
        ''' Only the directory path is sent. The service's string reply is handed back without
        ''' interpretation.
        ''' </summary>
        Public Async Function ValidateCreateAsync(directoryPath As String) As Task(Of String)
            Dim request = New ValidateCreateRequest() With
                {
                    .directoryPath = directoryPath
                }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of ValidateCreateRequest, String)("ValidateCreate", request, False, "d", Nothing).ConfigureAwait(False)

            Return result.Value
        End Function

        ''' <summary>
        ''' Builds a template copy from one pair of property sets for the document and a second pair
        ''' for phrases. The result is returned as raw bytes rather than a path, decoded from the
        ''' Base64 string in the reply.
        ''' </summary>
        Public Async Function CopyTemplateOfficeDocument_CloudVersionAsync(templateFile As String, propertySet As PropertySet, openXmlPropertySet As OpenXmlPropertySet, useNewMerge As Boolean, documentProtectionState As DocumentProtectionState, phrasePropertySet As PropertySet, phraseOpenXmlPropertySet As OpenXmlPropertySet) As Task(Of Byte())
            Dim request = New CopyTemplateOfficeDocument_CloudVersionRequest() With
                {
                    .templateFile = templateFile,
                    .propertySet = propertySet,
                    .openXmlPropertySet = openXmlPropertySet,
                    .useNewMerge = useNewMerge,
                    .documentProtectionState = documentProtectionState,
                    .phrasePropertySet = phrasePropertySet,
                    .phraseOpenXmlPropertySet = phraseOpenXmlPropertySet
                }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of CopyTemplateOfficeDocument_CloudVersionRequest, String)("CopyTemplateOfficeDocument_CloudVersion", request, False, "d", Nothing).ConfigureAwait(False)

            ' System.Convert.FromBase64String throws on Nothing, so a missing value from the service is
            ' handed back as Nothing instead of an empty array.
            If result.Value Is Nothing Then
                Return Nothing
            End If

            ' A reply of "AQID" decodes to the three bytes 1, 2, 3. An empty string yields a
            ' zero-length array. Text that is not valid Base64 makes FromBase64String throw a
            ' FormatException.
            Return System.Convert.FromBase64String(result.Value)
        End Function

        ''' <summary>
        ''' Encodes the bytes into the request so they can travel inside the JSON body. For example,
        ''' the bytes 1, 2, 3 are sent as "AQID". Nothing is returned because the Object reply is
        ''' discarded.
        ''' </summary>
        Public Async Function SaveByteArrayToPathAsync(fullPath As String, array As Byte()) As Task
            ' A Nothing array is sent as Nothing because System.Convert.ToBase64String throws on it; an
            ' empty array is sent as an empty string.
            Dim request = New SaveByteArrayToPathRequest() With
                {
                    .fullPath = fullPath,
                    .array = If(array IsNot Nothing, System.Convert.ToBase64String(array), Nothing)
                }

            ' Send the request
            Await SendJsonPostRequestAsync(Of SaveByteArrayToPathRequest, Object)("SaveByteArrayToPath", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

        ''' <summary>
        ''' Fetches stored content by path and decodes the Base64 reply into bytes. This mirrors how
        ''' SaveByteArrayToPathAsync encodes them.
        ''' </summary>
        Public Async Function GetDocumentContentAsync(documentStorePath As String) As Task(Of Byte())
            Dim request = New GetDocumentContentRequest() With
                {
                    .documentStorePath = documentStorePath
                }

            ' Send the request
            Dim result = Await SendJsonPostRequestAsync(Of GetDocumentContentRequest, String)("GetDocumentContent", request, False, "d", Nothing).ConfigureAwait(False)

            ' As with the cloud template copy, Nothing passes through rather than reaching
            ' System.Convert.FromBase64String.
            If result.Value Is Nothing Then
                Return Nothing
            End If

            ' As with the cloud template copy, text that is not valid Base64 throws here.
            Return System.Convert.FromBase64String(result.Value)
        End Function

        ''' <summary>
        ''' Only the path is sent. Completion of the awaited post is the only signal the caller
        ''' receives.
        ''' </summary>
        Public Async Function CreateFolderAsync(path As String) As Task
            Dim request = New CreateFolderRequest() With
                {
                    .path = path
                }

            ' Send the request
            Await SendJsonPostRequestAsync(Of CreateFolderRequest, Object)("CreateFolder", request, False, "d", Nothing).ConfigureAwait(False)
        End Function

    End Class
End Namespace
