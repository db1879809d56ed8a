' Declares the private request types that the partial DocumentStoreServiceClient serializes as
' JSON bodies, and three async wrappers that each fill a request, post it under a named action
' through the inherited SendJsonPostRequestAsync, and unwrap the result's Value. All three
' wrappers pass the same trailing arguments (False, "d", Nothing) and await with
' ConfigureAwait(False). No state is shared between calls, so they need no particular order.
' SaveFileContentAsync is the only wrapper that transforms an argument before sending it.
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing
Imports System.IO
Imports System.Net.Mail
Imports CommonClasses.Enums.DocumentStoreEnums
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.EntityClasses
Imports GartaNia.Fundamentals.WebServiceClient.DocumentStoreServiceClient

Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        Private Partial Class SetPermissionsOnDocumentInFixedStoreRequest
#Region "Public Properties"
            Public Property accountsToGrant As String
            Public Property gartaniaDS As String
#End Region
        End Class


        Private Class CreateThumbnailRequest
            Public Property filePath As String
            Public Property thumbnailPath As String
        End Class

        ''' <summary>
        ''' usePdfUa and title travel with the two paths in one body, so a single call carries both
        ''' the copy target and the output options.
        ''' </summary>
        Private Class CopyDocumentAsPdfWithoutPropertiesRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
            Public Property usePdfUa As Boolean
            Public Property title As String
        End Class

        Private Class Copy_CloudVersionRequest
            Public Property documentStorePath As String
            Public Property documentFileName As String
            Public Property keepReadOnly As Boolean
            ''' <summary>
            ''' By default use msg?
            ''' </summary>
            ''' <remarks></remarks>
            Public Property enableMSGConversion As Boolean
        End Class

        ''' <summary>
        ''' position is a Long and length an Integer, so an offset can lie beyond 2,147,483,647
        ''' bytes while one requested range is still capped at Int32.MaxValue bytes.
        ''' </summary>
        Private Class GetDocumentRangeRequest
            Public Property documentStorePath As String
            Public Property position As Long
            Public Property length As Integer
        End Class

        Private Class ClearOldCheckedOutFromMobileFilesRequest
            Public Property documentStorePath As String
        End Class

        ''' <summary>
        ''' This variant addresses the image by a single imagePath, whereas
        ''' GetImageFitInAnySizeRequest below names it by store path plus document path; both send
        ''' the resize mode as a raw Integer.
        ''' </summary>
        Private Class GetImageFitInAnySizeByImagePathRequest

            Public Property imagePath As String
            Public Property desiredImageWidth As Integer
            Public Property desiredImageHeight As Integer
            Public Property imageResizingEnumValue As Integer
        End Class

        Private Class GetImageRequest
            Public Property documentStorePath As String
            Public Property documentPath As String
            Public Property imageWidth As Integer
            Public Property imageHeight As Integer
        End Class

        Private Class GetThumbnailRequest
            Public Property documentStorePath As String
            Public Property documentPath As String
            Public Property imageWidth As Integer
            Public Property imageHeight As Integer
        End Class

        Private Class RenameFilesRequest
            Public Property oldFiles As String()
            Public Property newFiles As String()
        End Class

        Private Class GetFileSizeAndCheckIfExistsRequest
            Public Property fullDocumentPath As String
        End Class

        ''' <summary>
        ''' bytes is typed String, not Byte(), so the chunk goes as text in the JSON body; the
        ''' position is a Long, matching the range read above.
        ''' </summary>
        Private Class WriteDocumentRangeRequest
            Public Property documentStorePath As String
            Public Property position As Long
            Public Property bytes As String
        End Class

        ''' <summary>
        ''' imageResizingEnumValue holds an enum's numeric value, so reordering that enum would
        ''' change what the service receives without any compile error here.
        ''' </summary>
        Private Class GetImageFitInAnySizeRequest
            Public Property documentStorePath As String
            Public Property documentPath As String
            Public Property desiredImageWidth As Integer
            Public Property desiredImageHeight As Integer
            Public Property imageResizingEnumValue As Integer
        End Class
        Private Class GetZippingProgressRequest
            Public Property zipProgressFilePath As String
        End Class

        Private Class CreateUploadedFilePreviewRequest
            Public Property documentStorePath As String
            Public Property fileName As String
            ''' <summary>
            ''' array of width sizes, it will calculate the height dynamically
            ''' </summary>
            Public Property sizesOfPreviewToCreate As Integer()
            ''' <summary>
            ''' Integer containing the value of the GartaniaImageUtility.ResizeImageMode
            ''' </summary>
            Public Property imageResizingEnumValue As Integer
        End Class

        Private Class ClearOldCheckedOutFilesRequest
            Public Property documentStorePath As String
            ''' <summary>
            ''' directories is an array, so one request can cover several folders under the same
            ''' documentStorePath.
            ''' </summary>
            Public Property directories As String()
        End Class

        Private Class GetDocumentImageSizeRequest
            Public Property documentStoreImagePath As String
        End Class

        Private Class ClearOldZipArchivesRequest
            Public Property documentStorePath As String
        End Class


#Region "Public Methods"


        ''' <summary>
        ''' Calculates md5.
        ''' </summary>
        Public Async Function CalculateMD5Async(path As String) As Task(Of String)
            ' Only the path is sent; the digest is computed by the service and comes back as the
            ' String result.
            Dim requestObject As New CalculateMD5Request With {.path = path}

            ' ConfigureAwait(False) lets the continuation run off the caller's synchronization
            ' context, so the unwrap of Value does not wait for a UI thread that may be blocked on
            ' this task.
            Return (Await SendJsonPostRequestAsync(Of CalculateMD5Request, String)("CalculateMD5", requestObject, False, "d", Nothing).ConfigureAwait(False)).Value


        End Function


        ''' <summary>
        ''' Recreates the folder structure in the external documents folder.
        ''' </summary>
        Public Async Function RecreateExternalFoldersStructureAsync(externalPublishingPath As String, committeeId As String, meetingIds As List(Of Integer), year As Integer) As Task(Of AgendaExternalPublishResult)

            ' meetingIds is passed as the caller's List, not a copy, so changes to that list
            ' before serialization would show up in the request.
            Dim requestObject As New RecreateExternalFoldersStructureRequest With {.externalPublishingPath = externalPublishingPath,
                                                                                   .committeeId = committeeId,
                                                                                   .meetingIds = meetingIds,
                                                                                   .year = year}

            ' The response type is AgendaExternalPublishResult rather than String, so the caller
            ' gets the structured publish outcome from Value.
            Return (Await SendJsonPostRequestAsync(Of RecreateExternalFoldersStructureRequest,
                                                          AgendaExternalPublishResult)(
                                                                "RecreateExternalFoldersStructure",
                                                                requestObject, False, "d", Nothing).ConfigureAwait(False)).Value


        End Function

        Public Async Function SaveFileContentAsync(content As String, pathTosave As String) As Task(Of String)
            ' content goes through EncryptToBase64 before it is put in the request, while
            ' pathTosave is sent exactly as given; a caller must pass the raw text, not text
            ' already transformed.
            Dim requestObject As New SaveFileContentRequest With {
                    .content = content.EncryptToBase64(),
                    .pathTosave = pathTosave
                }

            ' Value is read straight off the awaited response, with no check on the response
            ' between the await and the return.
            Return (Await SendJsonPostRequestAsync(Of SaveFileContentRequest, String)("SaveFileContent", requestObject, False, "d", Nothing).ConfigureAwait(False)).
                Value


        End Function


#End Region
    End Class
End Namespace
