' Wraps document-store web service operations for fetching documents, image bytes and image dates,
' and for rotating, copying and clearing files. Each method fills a request DTO from its arguments
' and posts it as JSON through the inherited SendJsonPostRequestAsync, naming the remote operation
' and passing the same remaining arguments in every call. Methods that return file content receive
' a Base64 string and decode it into bytes. Methods typed As Task discard the response. The
' methods share no state, so they can be called in any order.
Option Strict Off

Imports CommonClasses
Imports GartaNia.Fundamentals.WebServiceClient.Dto

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

    ''' <summary>
    ''' Returns the decoded document content, or Nothing when the service returns no value.
    ''' </summary>
    Public Async Function GetDocumentAsync(documentStorePath As String) As Task(Of Byte())
        Dim request = New GetDocumentRequest() With {.documentStorePath = documentStorePath}
        Dim httpResult = Await SendJsonPostRequestAsync(Of GetDocumentRequest, String)("GetDocument", request, False, "d", Nothing).ConfigureAwait(False)
        ' Checked first because Convert.FromBase64String throws on Nothing; a malformed string
        ' still throws FormatException to the caller.
        If httpResult.Value Is Nothing Then Return Nothing
        ' For example, the string "AQID" decodes to the three bytes 1, 2 and 3.
        Return System.Convert.FromBase64String(httpResult.Value)
    End Function

    ''' <summary>
    ''' The Date? result passes through unchanged, so a null value from the service reaches the
    ''' caller as Nothing.
    ''' </summary>
    Public Async Function GetDocumentImageDateTakenAsync(documentStorePath As String, extension As String) As Task(Of Date?)
        Dim request = New GetDocumentImageDateTakenRequest() With {.documentStorePath = documentStorePath, .extension = extension}
        Dim httpResult = Await SendJsonPostRequestAsync(Of GetDocumentImageDateTakenRequest, Date?)("GetDocumentImageDateTaken", request, False, "d", Nothing).ConfigureAwait(False)
        Return httpResult.Value
    End Function

    Public Async Function ClearOldUploadedFilesAsync(documentStorePath As String, attachmentIds As Integer()) As Task
        Dim request = New ClearOldUploadedFilesRequest() With {.documentStorePath = documentStorePath, .attachmentIds = attachmentIds}
        ' The response is typed as Object and ignored; awaiting it only keeps the caller from
        ' continuing before the post completes.
        Await SendJsonPostRequestAsync(Of ClearOldUploadedFilesRequest, Object)("ClearOldUploadedFiles", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' rotateRight is sent as given; the direction is applied by the service, not here.
    ''' </summary>
    Public Async Function Document_RotateInvoiceAsync(invoicePath As String, rotateRight As Boolean) As Task
        Dim request = New Document_RotateInvoiceRequest() With {.invoicePath = invoicePath, .rotateRight = rotateRight}
        Await SendJsonPostRequestAsync(Of Document_RotateInvoiceRequest, Object)("Document_RotateInvoice", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Reads the same way as GetDocumentAsync, but addresses the content by a single path.
    ''' </summary>
    Public Async Function GetBytesAsync(path As String) As Task(Of Byte())
        Dim request = New GetBytesRequest() With {.path = path}
        Dim httpResult = Await SendJsonPostRequestAsync(Of GetBytesRequest, String)("GetBytes", request, False, "d", Nothing).ConfigureAwait(False)
        If httpResult.Value Is Nothing Then Return Nothing
        Return System.Convert.FromBase64String(httpResult.Value)
    End Function

    ''' <summary>
    ''' Returns the decoded image bytes, or Nothing when the service returns no value.
    ''' </summary>
    Public Async Function StreamImageAsync(documentStorePath As String, imagePathString As String) As Task(Of Byte())
        Dim request = New StreamImageRequest() With {.documentStorePath = documentStorePath, .imagePathString = imagePathString}
        Dim httpResult = Await SendJsonPostRequestAsync(Of StreamImageRequest, String)("StreamImage", request, False, "d", Nothing).ConfigureAwait(False)
        If httpResult.Value Is Nothing Then Return Nothing
        Return System.Convert.FromBase64String(httpResult.Value)
    End Function

    Public Async Function CopyImagesAsync(documentStorePath As String, homeDirectoryPath As String, imagesPathString As String) As Task
        Dim request = New CopyImagesRequest() With {.documentStorePath = documentStorePath, .homeDirectoryPath = homeDirectoryPath, .imagesPathString = imagesPathString}
        Await SendJsonPostRequestAsync(Of CopyImagesRequest, Object)("CopyImages", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' The deserialized ProccessImageResult is returned as is, so it can be Nothing if the service
    ''' returns no value.
    ''' </summary>
    Public Async Function ProccessImageAsync(documentStorePathAndAlias As String, documentStorePath As String, key As String) As Task(Of ProccessImageResult)
        Dim request = New ProccessImageRequest() With {.documentStorePathAndAlias = documentStorePathAndAlias, .documentStorePath = documentStorePath, .key = key}
        Dim httpResult = Await SendJsonPostRequestAsync(Of ProccessImageRequest, ProccessImageResult)("ProccessImage", request, False, "d", Nothing).ConfigureAwait(False)
        Return httpResult.Value
    End Function

End Class
End Namespace
