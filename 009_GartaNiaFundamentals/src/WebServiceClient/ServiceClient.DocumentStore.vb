' Wraps document-store service operations as asynchronous JSON POST calls made through the
' inherited ServiceClient. Each method packs its arguments into a matching request object, posts
' it with SendJsonPostRequestAsync to the endpoint named by a local constant, and passes the same
' remaining arguments every time. It then returns the response's Value, or nothing.
' ConfigureAwait(False) lets each continuation resume without the caller's synchronization
' context. Binary data travels as Base64 text: it is encoded on the way out and decoded on the way
' back.
Imports GartaNia.CommonClasses.Documents

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
	Inherits ServiceClient


#Region "Methods"

	Public Async Function RenameFilesAsync(oldFiles As IEnumerable(Of String), newFiles As IEnumerable(Of String)) As Task
		Const requestPath = "RenameFiles"
		' ToArray turns each sequence into an array before it is serialized. The null-conditional
		' operator sends Nothing instead of throwing when a sequence is Nothing.
		Dim request = New RenameFilesRequest With {
			.oldFiles = oldFiles?.ToArray(),
			.newFiles = newFiles?.ToArray()
			}
		' The response body is ignored, so the call only reports failure through whatever
		' SendJsonPostRequestAsync raises.
		Dim result = Await SendJsonPostRequestAsync(Of RenameFilesRequest, Object)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
	End Function

	Public Async Function GetFileSizeAndCheckIfExistsAsync(fullDocumentPath As String) As Task(Of Int64)
		Const requestPath = "GetFileSizeAndCheckIfExists"
		Dim request = New GetFileSizeAndCheckIfExistsRequest With {
			.fullDocumentPath = fullDocumentPath
			}
		' The service answers with a plain Int64 that is returned unchanged.
		Dim result = Await SendJsonPostRequestAsync(Of GetFileSizeAndCheckIfExistsRequest, Int64)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
		Return result.Value
	End Function


	Public Async Function WriteDocumentRangeAsync(documentStorePath As String, position As Int64, bytes As Byte()) As Task(Of Boolean)
		Const requestPath = "WriteDocumentRange"
		' JSON cannot carry raw bytes, so the range is sent as Base64 text. For example, 3 bytes
		' become 4 characters. A Nothing array stays Nothing rather than becoming an empty string.
		Dim request = New WriteDocumentRangeRequest With {
			.documentStorePath = documentStorePath,
			.position = position,
			.bytes = If(bytes IsNot Nothing, System.Convert.ToBase64String(bytes), Nothing)
			}
		Dim result = Await SendJsonPostRequestAsync(Of WriteDocumentRangeRequest, Boolean)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
		Return result.Value
	End Function

	Public Async Function GetImageFitInAnySizeAsync(documentStorePath As String, documentPath As String, desiredImageWidth As Int32, desiredImageHeight As Int32, imageResizingEnumValue As Int32) As Task(Of Byte())
		Const requestPath = "GetImageFitInAnySize"
		Dim request = New GetImageFitInAnySizeRequest With {
			.documentStorePath = documentStorePath,
			.documentPath = documentPath,
			.desiredImageWidth = desiredImageWidth,
			.desiredImageHeight = desiredImageHeight,
			.imageResizingEnumValue = imageResizingEnumValue
			}
		' The image comes back as a Base64 string, not as bytes.
		Dim result = Await SendJsonPostRequestAsync(Of GetImageFitInAnySizeRequest, String)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
		'result.Value/returns base string64
		If result.Value Is Nothing Then Return Nothing
		Return System.Convert.FromBase64String(result.Value)
	End Function

	Public Async Function CreateUploadedFilePreviewAsync(documentStorePath As String, fileName As String, sizesOfPreviewToCreate As Int32(), imageResizingEnumValue As Int32) As Task
		Const requestPath = "CreateUploadedFilePreview"
		' The array of preview sizes is passed through as given, without copying or validation.
		Dim request = New CreateUploadedFilePreviewRequest With {
			.documentStorePath = documentStorePath,
		   .fileName = fileName,
		   .sizesOfPreviewToCreate = sizesOfPreviewToCreate,
			.imageResizingEnumValue = imageResizingEnumValue
			}
		Dim result = Await SendJsonPostRequestAsync(Of CreateUploadedFilePreviewRequest, Object)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
	End Function

	Public Async Function GetZippingProgressAsync(zipProgressFilePath As String) As Task(Of String)
		Const requestPath = "GetZippingProgress"
		Dim request = New GetZippingProgressRequest With {
			.zipProgressFilePath = zipProgressFilePath
			}
		' The progress is returned as the service's raw string. Interpreting it is left to the
		' caller.
		Dim result = Await SendJsonPostRequestAsync(Of GetZippingProgressRequest, String)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
		Return result.Value
	End Function

	Public Async Function ClearOldCheckedOutFilesAsync(documentStorePath As String, directories As String()) As Task
		Const requestPath = "ClearOldCheckedOutFiles"
		Dim request = New ClearOldCheckedOutFilesRequest With {
			.documentStorePath = documentStorePath,
			.directories = directories
			}
		Dim result = Await SendJsonPostRequestAsync(Of ClearOldCheckedOutFilesRequest, Object)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
	End Function

	Public Async Function GetDocumentImageSizeAsync(documentStoreImagePath As String) As Task(Of String)
		Const requestPath = "GetDocumentImageSize"
		Dim request = New GetDocumentImageSizeRequest With {
			.documentStoreImagePath = documentStoreImagePath
			}
		' The image size arrives as a string and is returned without parsing.
		Dim result = Await SendJsonPostRequestAsync(Of GetDocumentImageSizeRequest, String)(requestPath, request, False, "d", Nothing).ConfigureAwait(False)
		Return result.Value
	End Function

#End Region

End Class
End Namespace
