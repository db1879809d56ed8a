#Region "Imports"

Imports System.Net.Http
Imports System.ServiceModel
Imports System.Threading.Tasks
Imports CommonClasses
Imports CommonEnums

#End Region

Namespace WebServiceClient

''' <summary>
''' Partial class DocumentStoreServiceClient.
''' </summary>
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

#Region "Methods"

#Region "Service contract"

#Region "CreateThumbnail Service function"

    ''' <summary>
    ''' Creates the thumbnail.
    ''' </summary>
    ''' <param name="filePath">The file path.</param>
    ''' <param name="thumbnailPath">The thumbnail path.</param>
    Public Async Function CreateThumbnailAsync(filePath As String, thumbnailPath As String) As Task(Of Boolean)
        Dim request As New CreateThumbnailRequest With {
            .filePath = filePath,
            .thumbnailPath = thumbnailPath
        }

        ' The Boolean from the reply is handed back as it stands, with no further check in this
        ' method.
        Dim result As HttpResult(Of Boolean) = Await SendJsonPostRequestAsync(Of CreateThumbnailRequest, Boolean)("CreateThumbnail", request, False, "d", Nothing).ConfigureAwait(False)

        Return result.Value
    End Function

#End Region

#Region "CopyDocumentAsPdfWithoutProperties Service function"

    ''' <summary>
    ''' Copies the document as PDF without properties.
    ''' </summary>
    ''' <param name="sourcePath">The source path.</param>
    ''' <param name="destinationPath">The destination path.</param>
    ''' <param name="usePdfUa">if set to <c>true</c> [use PDF UA].</param>
    ''' <param name="title">The title.</param>
    Public Async Function CopyDocumentAsPdfWithoutPropertiesAsync(sourcePath As String, destinationPath As String, usePdfUa As Boolean, title As String) As Task
        Dim request As New CopyDocumentAsPdfWithoutPropertiesRequest With {
            .sourcePath = sourcePath,
            .destinationPath = destinationPath,
            .usePdfUa = usePdfUa,
            .title = title
        }

        ' The Object type argument only fills the generic slot, and the reply value is never read.
        ' Any outcome reaches the caller only through what the awaited call throws.
        Await SendJsonPostRequestAsync(Of CopyDocumentAsPdfWithoutPropertiesRequest, Object)("CopyDocumentAsPdfWithoutProperties", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

#End Region

#Region "Copy_CloudVersion Service function"

    ''' <summary>
    ''' Copies the cloud version.
    ''' </summary>
    ''' <param name="documentStorePath">The document store path.</param>
    ''' <param name="documentFileName">Name of the document file.</param>
    ''' <param name="keepReadOnly">If true the cloud file will be set to read only.</param>
    ''' <param name="enableMSGConversion">if set to <c>true</c> [enable MSG conversion].</param>
    Public Async Function Copy_CloudVersionAsync(documentStorePath As String, documentFileName As String, keepReadOnly As Boolean, enableMSGConversion As Boolean) As Task(Of Byte())
        Dim request As New Copy_CloudVersionRequest With {
            .documentStorePath = documentStorePath,
            .documentFileName = documentFileName,
            .keepReadOnly = keepReadOnly,
            .enableMSGConversion = enableMSGConversion
        }

        ' The same null check and base64 decoding as below apply to the cloud copy.
        Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of Copy_CloudVersionRequest, String)("Copy_CloudVersion", request, False, "d", Nothing).ConfigureAwait(False)

        ' A null value is passed on as Nothing rather than decoded, because
        ' System.Convert.FromBase64String throws ArgumentNullException on null. Callers must therefore
        ' check for Nothing as well as for an empty array.
        If result.Value Is Nothing Then
            Return Nothing
        End If

        ' System.Convert.FromBase64String throws FormatException if the text is not valid base64. An
        ' empty string decodes to a zero-length array. Decoding needs the whole string in memory:
        ' a 3,000-byte file arrives as 4,000 characters.
        Return System.Convert.FromBase64String(result.Value)
    End Function

#End Region

#Region "GetDocumentRange Service function"

    ''' <summary>
    ''' Gets the document range.
    ''' </summary>
    ''' <param name="documentStorePath">The document store path.</param>
    ''' <param name="position">The position.</param>
    ''' <param name="length">The length.</param>
    Public Async Function GetDocumentRangeAsync(documentStorePath As String, position As Long, length As Integer) As Task(Of Byte())
        ' The position is a Long, so offsets past 2 GB can be asked for. The length is an Integer,
        ' so one call can cover at most Integer.MaxValue bytes.
        Dim request As New GetDocumentRangeRequest With {
            .documentStorePath = documentStorePath,
            .position = position,
            .length = length
        }

        ' The byte range comes back as one base64 string, which is about 4/3 of the requested
        ' length. For example, 30,000 bytes arrive as 40,000 characters.
        Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetDocumentRangeRequest, String)("GetDocumentRange", request, False, "d", Nothing).ConfigureAwait(False)

        If result.Value Is Nothing Then
            Return Nothing
        End If

        ' The returned array may be shorter than the requested length. Callers should use its
        ' Length rather than the length they asked for.
        Return System.Convert.FromBase64String(result.Value)
    End Function

#End Region

#Region "ClearOldCheckedOutFromMobileFiles Service function"

    ''' <summary>
    ''' Clears the old checked out from mobile files.
    ''' </summary>
    ''' <param name="documentStorePath">The document store path.</param>
    Public Async Function ClearOldCheckedOutFromMobileFilesAsync(documentStorePath As String) As Task
        Dim request As New ClearOldCheckedOutFromMobileFilesRequest With {
            .documentStorePath = documentStorePath
        }

        ' As above, nothing from the reply is used. The caller only learns that the awaited call
        ' finished without throwing.
        Await SendJsonPostRequestAsync(Of ClearOldCheckedOutFromMobileFilesRequest, Object)("ClearOldCheckedOutFromMobileFiles", request, False, "d", Nothing).ConfigureAwait(False)
    End Function

#End Region

#Region "GetImageFitInAnySizeByImagePath Service function"

    ''' <summary>
    ''' Gets the image fit in any size by the image's path.
    ''' </summary>
    ''' <param name="imagePath">The image path.</param>
    ''' <param name="desiredImageWidth">Width of the desired image.</param>
    ''' <param name="desiredImageHeight">Height of the desired image.</param>
    ''' <param name="imageResizingEnumValue">The image resizing enum value.</param>
    Public Async Function GetImageFitInAnySizeByImagePathAsync(imagePath As String, desiredImageWidth As Integer, desiredImageHeight As Integer, imageResizingEnumValue As Integer) As Task(Of Byte())
        Dim request As New GetImageFitInAnySizeByImagePathRequest With {
            .imagePath = imagePath,
            .desiredImageWidth = desiredImageWidth,
            .desiredImageHeight = desiredImageHeight,
            .imageResizingEnumValue = imageResizingEnumValue
        }

        ' The resize mode is sent as a plain Integer, so the value is not checked against any enum
        ' on this side.
        Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetImageFitInAnySizeByImagePathRequest, String)("GetImageFitInAnySizeByImagePath", request, False, "d", Nothing).ConfigureAwait(False)

        If result.Value Is Nothing Then
            Return Nothing
        End If

        Return System.Convert.FromBase64String(result.Value)
    End Function

#End Region

#Region "GetImage Service function"

    ''' <summary>
    ''' Gets the image.
    ''' </summary>
    ''' <param name="documentStorePath">The document store path.</param>
    ''' <param name="documentPath">The document path.</param>
    ''' <param name="imageWidth">Width of the image.</param>
    ''' <param name="imageHeight">Height of the image.</param>
    Public Async Function GetImageAsync(documentStorePath As String, documentPath As String, imageWidth As Integer, imageHeight As Integer) As Task(Of Byte())
        Dim request As New GetImageRequest With {
            .documentStorePath = documentStorePath,
            .documentPath = documentPath,
            .imageWidth = imageWidth,
            .imageHeight = imageHeight
        }

        ' Width and height are sent as given. Any range check is left to the service.
        Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetImageRequest, String)("GetImage", request, False, "d", Nothing).ConfigureAwait(False)

        If result.Value Is Nothing Then
            Return Nothing
        End If

        Return System.Convert.FromBase64String(result.Value)
    End Function

#End Region

#Region "GetThumbnail Service function"

    ''' <summary>
    ''' Gets the thumbnail.
    ''' </summary>
    ''' <param name="documentStorePath">The document store path.</param>
    ''' <param name="documentPath">The document path.</param>
    ''' <param name="imageWidth">Width of the image.</param>
    ''' <param name="imageHeight">Height of the image.</param>
    Public Async Function GetThumbnailAsync(documentStorePath As String, documentPath As String, imageWidth As Integer, imageHeight As Integer) As Task(Of Byte())
        Dim request As New GetThumbnailRequest With {
            .documentStorePath = documentStorePath,
            .documentPath = documentPath,
            .imageWidth = imageWidth,
            .imageHeight = imageHeight
        }

        ' This has the same request shape as GetImage, but goes to a different operation name.
        Dim result As HttpResult(Of String) = Await SendJsonPostRequestAsync(Of GetThumbnailRequest, String)("GetThumbnail", request, False, "d", Nothing).ConfigureAwait(False)

        If result.Value Is Nothing Then
            Return Nothing
        End If

        Return System.Convert.FromBase64String(result.Value)
    End Function

#End Region

#End Region

#End Region

End Class

End Namespace
