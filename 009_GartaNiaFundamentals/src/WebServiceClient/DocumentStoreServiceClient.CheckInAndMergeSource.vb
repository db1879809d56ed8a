' Wraps document store operations for merge sources, file check-in, saving, zip archiving and
' home-directory cleanup as async calls to a remote service. Each method copies its arguments into
' a request object and posts it through the inherited SendJsonPostRequestAsync, naming the
' operation and always passing False, "d" and Nothing. Where a result is expected, the method
' returns the Value of the response wrapper. The methods share no state and need no call order.
Imports System.Net.Http
Imports CommonClasses
Imports CommonEnums
Imports GartaNia.Fundamentals.WebServiceClient.Dto
Imports Newtonsoft.Json

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient
    Public Async Function CanDocumentBeUsedAsLetterMergeSourceAsync(ByVal sourceFileName As String) As Task(Of Boolean)
        Dim request = New CanDocumentBeUsedAsLetterMergeSourceRequest With {
            .sourceFileName = sourceFileName
        }
        ' ConfigureAwait(False) lets the continuation run without returning to the caller's
        ' synchronization context, so callers that block on the task do not deadlock on a UI
        ' thread. Only the Value field of the response is handed back.
        Return (Await Me.SendJsonPostRequestAsync(Of CanDocumentBeUsedAsLetterMergeSourceRequest, Boolean)("CanDocumentBeUsedAsLetterMergeSource", request, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
    Public Async Function CreateMergeSourceFileAsync(ByVal fileName As String, ByVal values As String) As Task(Of Boolean)
        Dim request = New CreateMergeSourceFileRequest With {
            .fileName = fileName,
            .values = values
        }
        ' The values argument is forwarded as one string, unchanged and unparsed.
        Return (Await Me.SendJsonPostRequestAsync(Of CreateMergeSourceFileRequest, Boolean)("CreateMergeSourceFile", request, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
    Public Async Function ImplementMSOPpropertiesAsync(ByVal sourcePath As String, ByVal destinationPath As String, ByVal openXmlPropertySet As OpenXmlPropertySet) As Task
        Dim request = New ImplementMSOPpropertiesRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath,
            .openXmlPropertySet = openXmlPropertySet
        }
        ' The response type is Object and the awaited result is discarded, so the method only
        ' finishes when the post completes.
        Await Me.SendJsonPostRequestAsync(Of ImplementMSOPpropertiesRequest, Object)("ImplementMSOPproperties", request, False, "d", Nothing).ConfigureAwait(False)
    End Function
    Public Async Function SaveFileAsync(ByVal byteData As Byte(), ByVal pathTosave As String) As Task(Of String)
        ' System.Convert.ToBase64String throws on Nothing, so a missing buffer is sent as Nothing
        ' instead. Three bytes {1, 2, 3} become the four characters "AQID".
        Dim request = New SaveFileRequest With {
            .byteData = If(byteData Is Nothing, Nothing, System.Convert.ToBase64String(byteData)),
            .pathTosave = pathTosave
        }
        ' The returned string comes straight from the response's Value.
        Return (Await Me.SendJsonPostRequestAsync(Of SaveFileRequest, String)("SaveFile", request, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
    Public Async Function ClearHomeDirectoryAsync(ByVal readOnlyPath As String, ByVal checkOutPath As String, ByVal imagePath As String) As Task
        Dim Request = New ClearHomeDirectoryRequest With {
            .readOnlyPath = readOnlyPath,
            .checkOutPath = checkOutPath,
            .imagePath = imagePath
        }
        ' All three paths go in a single request, so the service receives them together.
        Await Me.SendJsonPostRequestAsync(Of ClearHomeDirectoryRequest, Object)("ClearHomeDirectory", Request, False, "d", Nothing).ConfigureAwait(False)
    End Function
    Public Async Function DocumentStoreVersionAsync() As Task(Of String)
        ' There is no argument to send, so the request body is Nothing typed as Object.
        Return (Await Me.SendJsonPostRequestAsync(Of Object, String)("DocumentStoreVersion", Nothing, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
    ''' <summary>
    ''' Each entry of items is itself a string array, sent as-is without checks on its length.
    ''' </summary>
    Public Async Function AddDocumentsWithPathsToZipArchiveAsync(ByVal items As String()(), ByVal zipArchivePath As String, ByVal processDataXml As String) As Task(Of Integer)
        Dim request = New AddDocumentsWithPathsToZipArchiveRequest With {
            .items = items,
            .zipArchivePath = zipArchivePath,
            .processDataXml = processDataXml
        }
        ' The Integer count is whatever the service reports.
        Return (Await Me.SendJsonPostRequestAsync(Of AddDocumentsWithPathsToZipArchiveRequest, Integer)("AddDocumentsWithPathsToZipArchive", request, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
    Public Async Function CheckInFileAsync(ByVal fileUpload As String, ByVal fileUploadFullName As String, ByVal isImageFolder As Boolean, ByVal imageFileName As String, ByVal imagePreviewFileName As String) As Task(Of CheckInFileResult)
        Dim request = New CheckInFileRequest With {
            .fileUpload = fileUpload,
            .fileUploadFullName = fileUploadFullName,
            .isImageFolder = isImageFolder,
            .imageFileName = imageFileName,
            .imagePreviewFileName = imagePreviewFileName
        }
        ' The service's reply is deserialized straight into CheckInFileResult, whose fields are
        ' not read here.
        Return (Await Me.SendJsonPostRequestAsync(Of CheckInFileRequest, CheckInFileResult)("CheckInFile", request, False, "d", Nothing).ConfigureAwait(False)).Value
    End Function
End Class
End Namespace
