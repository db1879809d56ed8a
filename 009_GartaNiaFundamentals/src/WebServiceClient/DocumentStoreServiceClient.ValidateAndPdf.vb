' Wraps remote document-store operations as async calls. Each method packs its arguments into a
' matching request object and posts it as JSON through the inherited SendJsonPostRequestAsync,
' which names the server operation by string. Every call passes the same fixed options (False,
' "d", Nothing) and uses ConfigureAwait(False), so continuations need not resume on the caller's
' synchronization context. The response Value is returned as is, except that the PDF and image
' methods decode a Base64 string into bytes and GetLatestVersionAsync returns nothing. These
' methods keep no state of their own.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Threading.Tasks

Imports GartaNia.Fundamentals.CommonEnums

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient : Inherits ServiceClient

	Public Async Function GetLatestVersionAsync(ByVal documentFileNameWithPath As String, CopyToPath As String, ByVal CopyToFileName As String) As Task
		Dim req As New GetLatestVersionRequest With {.documentFileNameWithPath = documentFileNameWithPath, .CopyToPath = CopyToPath, .CopyToFileName = CopyToFileName}
		' The response type is Object and the result is discarded, so callers learn only whether
		' the request completed or threw.
		Await SendJsonPostRequestAsync(Of GetLatestVersionRequest, Object)("GetLatestVersion", req, False, "d", Nothing).ConfigureAwait(False)
	End Function

	Public Async Function GetDocumentAsPdfAsync(ByVal documentStorePath As String) As Task(Of Byte())
		Dim req As New GetDocumentAsPdfRequest With {.documentStorePath = documentStorePath}
		Dim res As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetDocumentAsPdfRequest, String)("GetDocumentAsPdf", req, False, "d", Nothing).ConfigureAwait(False)
		' A missing Value yields Nothing rather than an empty array, so callers must check for
		' Nothing.
		If res.Value Is Nothing Then Return Nothing
		' An empty string decodes to a zero-length array, and text that is not valid Base64 makes
		' FromBase64String throw a FormatException.
		Return System.Convert.FromBase64String(res.Value)
	End Function

	Public Async Function ValidateCopyAsync(sourceFilePath As String, destFilePath As String) As Task(Of String)
		Dim req As New ValidateCopyRequest With {.sourceFilePath = sourceFilePath, .destFilePath = destFilePath}

		Dim res As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of ValidateCopyRequest, String)("ValidateCopy", req, False, "d", Nothing).ConfigureAwait(False)
		' Returns the server's string unchanged, which may be Nothing.
		Return res.Value
	End Function


	Public Async Function ValidateAsync(ByVal documentStorePath As String, ByVal usersHomeDirectoryPath As String, IsFromDocStoreToHomeDir As Boolean) As Task(Of Boolean)
		Dim req As New ValidateRequest With {.documentStorePath = documentStorePath, .usersHomeDirectoryPath = usersHomeDirectoryPath, .IsFromDocStoreToHomeDir = IsFromDocStoreToHomeDir}
		' Only Value is read, so any other status carried by the HttpResult is ignored here.
		Dim res As HttpResult(Of Boolean) = Await SendJsonPostRequestAsync(Of ValidateRequest, Boolean)("Validate", req, False, "d", Nothing).ConfigureAwait(False)
		Return res.Value
	End Function

	Public Async Function FolderExistsAsync(ByVal folderName As String) As Task(Of Boolean)
		Dim req As New FolderExistsRequest With {.folderName = folderName}
		Dim res As HttpResult(Of Boolean) = Await SendJsonPostRequestAsync(Of FolderExistsRequest, Boolean)("FolderExists", req, False, "d", Nothing).ConfigureAwait(False)
		Return res.Value
	End Function

	Public Async Function GetDocumentContentAsBase64StringAsync(ByVal documentStorePath As String) As Task(Of String)
		Dim req As New GetDocumentContentAsBase64StringRequest With {.documentStorePath = documentStorePath}
		Dim res As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetDocumentContentAsBase64StringRequest, String)("GetDocumentContentAsBase64String", req, False, "d", Nothing).ConfigureAwait(False)
		' Unlike GetDocumentAsPdfAsync, the Base64 text is returned undecoded for the caller to
		' convert.
		Return res.Value
	End Function

	Public Async Function CopyWordInEmailBodyAsync(htmlBody As String, phrasePath As String, phraseCode As String) As Task(Of String)
		Dim req As New CopyWordInEmailBodyRequest With {.htmlBody = htmlBody, .phrasePath = phrasePath, .phraseCode = phraseCode}
		Dim res As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of CopyWordInEmailBodyRequest, String)("CopyWordInEmailBody", req, False, "d", Nothing).ConfigureAwait(False)
		Return res.Value
	End Function


	Public Async Function GetImageFitInSizeAsync(ByVal documentStorePath As String, ByVal documentPath As String, ByVal imageWidth As Integer,
	  ByVal imageHeight As Integer, ByVal desiredImageWidth As Integer, ByVal desiredImageHeight As Integer, imageResizingEnumValue As Integer) As Task(Of Byte())
		' The enum choice travels as a plain Integer, so the number must match what the server
		' expects.
		Dim req As New GetImageFitInSizeRequest With {.documentStorePath = documentStorePath, .documentPath = documentPath, .imageWidth = imageWidth,
		  .imageHeight = imageHeight, .desiredImageWidth = desiredImageWidth, .desiredImageHeight = desiredImageHeight, .imageResizingEnumValue = imageResizingEnumValue}
		Dim res As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetImageFitInSizeRequest, String)("GetImageFitInSize", req, False, "d", Nothing).ConfigureAwait(False)
		' Same decoding as the PDF method: Nothing is passed through, and any other value must be
		' valid Base64.
		If res.Value Is Nothing Then Return Nothing
		Return System.Convert.FromBase64String(res.Value)
	End Function
End Class
End Namespace
