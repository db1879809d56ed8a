' Client-side wrappers for document store service operations: check-in, zip archiving, XML and
' PDF/TIFF conversion, file accessibility checks, image deletion and permission setting. Each
' method copies its arguments into a request DTO and posts it as JSON through the inherited
' SendJsonPostRequestAsync. The operation name is passed as a string, and every call uses the same
' trailing arguments False, "d" and Nothing. Methods that expect an answer return the result's
' Value; the others await the call and discard its result. No state is shared between calls, so
' the methods can be called in any order.
Imports System.Net.Http
Imports GartaNia.Fundamentals.WebServiceClient.Dto
Imports Newtonsoft.Json

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

#Region "Methods"

    ''' <summary>
    ''' The content bytes are Base64-encoded so they can travel inside the JSON body. A Nothing
    ''' array stays Nothing instead of being encoded, because Convert.ToBase64String throws on a
    ''' null argument. All other arguments are copied into the request unchanged.
    ''' </summary>
    Public Async Function CheckInAsync(documentStorePath As String, documentFileName As String, checkedOutToPath As String, checkedOutFileName As String, imageFileName As String, imagePreviewFileName As String, key As String, copy As Boolean, typeId As Integer, renderMobilePreviewImages As Boolean, renderDNWEPreviewImages As Boolean, resizeImage As Boolean, resizeResolution As Integer, autorotate As Boolean, content As Byte(), forceMD5Check As Boolean) As Task(Of CheckInResult)
        Dim request As New CheckInRequest With {
            .documentStorePath = documentStorePath,
            .documentFileName = documentFileName,
            .checkedOutToPath = checkedOutToPath,
            .checkedOutFileName = checkedOutFileName,
            .imageFileName = imageFileName,
            .imagePreviewFileName = imagePreviewFileName,
            .key = key,
            .copy = copy,
            .typeId = typeId,
            .renderMobilePreviewImages = renderMobilePreviewImages,
            .renderDNWEPreviewImages = renderDNWEPreviewImages,
            .resizeImage = resizeImage,
            .resizeResolution = resizeResolution,
            .autorotate = autorotate,
            .content = If(content IsNot Nothing, System.Convert.ToBase64String(content), Nothing),
            .forceMD5Check = forceMD5Check
        }

        ' ConfigureAwait(False) lets the continuation run without the caller's synchronization
        ' context. Only result.Value is handed back to the caller.
        Dim result = Await SendJsonPostRequestAsync(Of CheckInRequest, CheckInResult)("CheckIn", request, False, "d", Nothing).ConfigureAwait(False)

        Return result.Value
    End Function

    ''' <summary>
    ''' The service returns no meaningful value here, so the response type is Object and the awaited
    ''' result is dropped.
    ''' </summary>
    Public Async Function AddDocumentsToZipArchiveAsync(documentsFullPath As String, zipArchivePath As String) As Task
        Dim request As New AddDocumentsToZipArchiveRequest With {
            .documentsFullPath = documentsFullPath,
            .zipArchivePath = zipArchivePath
        }

        Await SendJsonPostRequestAsync(Of AddDocumentsToZipArchiveRequest, Object)("AddDocumentsToZipArchive", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    Public Async Function ConvertToXmlAsync(sourcePath As String) As Task(Of Byte())
        Dim request As New ConvertToXmlRequest With {
            .sourcePath = sourcePath
        }

        Dim result = Await SendJsonPostRequestAsync(Of ConvertToXmlRequest, String)("ConvertToXml", request, False, "d", Nothing).ConfigureAwait(False)

        ' The service returns the XML as a Base64 string. A Nothing value is passed back as
        ' Nothing and not decoded, because System.Convert.FromBase64String throws on a null argument.
        If result.Value Is Nothing Then
            Return Nothing
        End If

        ' The decoded bytes are the raw XML the service produced for sourcePath.
        Return If(result.Value IsNot Nothing, System.Convert.FromBase64String(result.Value), Nothing)
    End Function

    ''' <summary>
    ''' The answer comes entirely from the service's Boolean response. No file check is made on the
    ''' local machine.
    ''' </summary>
    Public Async Function FileIsAccessibleAsync(path As String) As Task(Of Boolean)
        Dim request As New FileIsAccessibleRequest With {
            .path = path
        }

        Dim result = Await SendJsonPostRequestAsync(Of FileIsAccessibleRequest, Boolean)("FileIsAccessible", request, False, "d", Nothing).ConfigureAwait(False)

        Return result.Value
    End Function

    ''' <summary>
    ''' Only the two path strings are sent and no file bytes travel in the request, so both paths
    ''' must be resolvable by the service.
    ''' </summary>
    Public Async Function ConvertPdfToTiffAsync(sourcePath As String, outputPath As String) As Task
        Dim request As New ConvertPdfToTiffRequest With {
            .sourcePath = sourcePath,
            .outputPath = outputPath
        }

        Await SendJsonPostRequestAsync(Of ConvertPdfToTiffRequest, Object)("ConvertPdfToTiff", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Mirrors ConvertPdfToTiffAsync in the opposite direction, with the same path-only request
    ''' shape.
    ''' </summary>
    Public Async Function ConvertTIFFToPDFAsync(sourcePath As String, outputPath As String) As Task
        Dim request As New ConvertTIFFToPDFRequest With {
            .sourcePath = sourcePath,
            .outputPath = outputPath
        }

        Await SendJsonPostRequestAsync(Of ConvertTIFFToPDFRequest, Object)("ConvertTIFFToPDF", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' imagesPathString is forwarded as a single string. It is not split or checked on this side.
    ''' </summary>
    Public Async Function DeleteImagesAsync(documentStorePath As String, homeDirectoryPath As String, imagesPathString As String) As Task
        Dim request As New DeleteImagesRequest With {
            .documentStorePath = documentStorePath,
            .homeDirectoryPath = homeDirectoryPath,
            .imagesPathString = imagesPathString
        }

        Await SendJsonPostRequestAsync(Of DeleteImagesRequest, Object)("DeleteImages", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' accountsToGrant and gartaniaDS are forwarded as single strings without any parsing on this
    ''' side.
    ''' </summary>
    Public Async Function SetPermissionsOnDocumentInFixedStoreAsync(path As String, accountsToGrant As String, gartaniaDS As String) As Task
        Dim request As New SetPermissionsOnDocumentInFixedStoreRequest With {
            .path = path,
            .accountsToGrant = accountsToGrant,
            .gartaniaDS = gartaniaDS
        }

        Await SendJsonPostRequestAsync(Of SetPermissionsOnDocumentInFixedStoreRequest, Object)("SetPermissionsOnDocumentInFixedStore", request, False, "d", Nothing).ConfigureAwait(False)
    End Function


#End Region

End Class
End Namespace
