' Declares, inside the partial DocumentStoreServiceClient, private nested classes that each bundle
' the arguments of one document-store operation into a single object. The operations cover
' folders, check-in, file copies, zip archives and PDF/TIFF conversion. None of these classes has
' a constructor or any logic; every member is an auto-implemented public property that stays
' Nothing, False or 0 until it is set. Because the classes are Private, only code within
' DocumentStoreServiceClient, across all its partial files, can create or read them.
Imports System.IO
Imports CommonEnums
Imports GartaNia.Fundamentals.Encryption
Imports GartaNia.Fundamentals.General
Imports GartaNia.Fundamentals.Setup
Imports GartaNia.Fundamentals.ValidationHelper
Imports StringHelperFunctions


Namespace WebServiceClient
    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        ''' <summary>
        ''' This class, GetDocumentAsPdfRequest and GetDocumentContentAsBase64StringRequest share
        ''' the same single documentStorePath property but remain separate types, so each operation
        ''' keeps its own argument object.
        ''' </summary>
        Private Class GetDocumentContentRequest
            Public Property documentStorePath As String
        End Class

        Private Class CreateFolderRequest
            Public Property path As String
        End Class

        Private Class CanDocumentBeUsedAsLetterMergeSourceRequest
            Public Property sourceFileName As String
        End Class

        Private Class CreateMergeSourceFileRequest
            Public Property fileName As String
            Public Property values As String
        End Class

        Private Class ImplementMSOPpropertiesRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
            ''' <summary>
            ''' The property set is carried as one OpenXmlPropertySet object, not flattened into
            ''' strings like most properties in this file.
            ''' </summary>
            Public Property openXmlPropertySet As OpenXmlPropertySet
        End Class

        Private Class SaveFileRequest
            ''' <summary>
            ''' Binary file content travels here as a String, not a Byte array, so any bytes must be
            ''' encoded as text before this property is set.
            ''' </summary>
            Public Property byteData As String
            Public Property pathTosave As String
        End Class

        Private Class ClearHomeDirectoryRequest
            Public Property readOnlyPath As String
            Public Property checkOutPath As String
            Public Property imagePath As String
        End Class

        Private Class AddDocumentsWithPathsToZipArchiveRequest
            ''' <summary>
            ''' Jagged array: each inner array holds one item's strings, and the outer array can
            ''' hold any number of items; this type fixes neither length.
            ''' </summary>
            Public Property items As String()()
            Public Property zipArchivePath As String
            Public Property processDataXml As String
        End Class

        Private Class CheckInFileRequest
            ''' <summary>
            ''' The uploaded file is held as a String, as in SaveFileRequest.byteData, alongside its
            ''' full name.
            ''' </summary>
            Public Property fileUpload As String
            Public Property fileUploadFullName As String
            Public Property isImageFolder As Boolean
            Public Property imageFileName As String
            Public Property imagePreviewFileName As String
        End Class

        Private Class GetLatestVersionRequest
            Public Property documentFileNameWithPath As String
            ''' <summary>
            ''' The casing is mixed here, with CopyToPath beside documentFileNameWithPath. Renaming
            ''' any property changes the member name that every user of this class refers to.
            ''' </summary>
            Public Property CopyToPath As String
            Public Property CopyToFileName As String
        End Class

        Private Class GetDocumentAsPdfRequest
            Public Property documentStorePath As String
        End Class

        Private Class ValidateCopyRequest
            Public Property sourceFilePath As String
            Public Property destFilePath As String
        End Class

        Private Class ValidateRequest
            Public Property documentStorePath As String
            Public Property usersHomeDirectoryPath As String
            ''' <summary>
            ''' One Boolean, named for the direction from store to home directory, separates the two
            ''' copy directions between the same pair of paths; when it is not set it is False.
            ''' </summary>
            Public Property IsFromDocStoreToHomeDir As Boolean
        End Class

        Private Class FolderExistsRequest
            Public Property folderName As String
        End Class

        Private Class GetDocumentContentAsBase64StringRequest
            Public Property documentStorePath As String
        End Class

        Private Class CopyWordInEmailBodyRequest
            Public Property htmlBody As String
            Public Property phrasePath As String
            Public Property phraseCode As String
        End Class


        Private Class GetImageFitInSizeRequest
            Public Property documentStorePath As String
            Public Property documentPath As String
            Public Property imageWidth As Integer
            Public Property imageHeight As Integer
            Public Property desiredImageWidth As Integer
            Public Property desiredImageHeight As Integer
            ''' <summary>
            ''' The resizing mode is stored as a plain Integer, not an enum type, so callers must
            ''' convert an enum value to its number. Any Integer fits, including values that no enum
            ''' member defines.
            ''' </summary>
            Public Property imageResizingEnumValue As Integer
        End Class

        Private Class PerfromanceEvaluation_CheckCopyBetweenHDandDSRequest
            Public Property homeDirectoryPath As String
            Public Property documentStorePath As String
            ''' <summary>
            ''' testType is an unrestricted Integer. The three performance request classes have
            ''' identical properties and differ only in their type names.
            ''' </summary>
            Public Property testType As Integer
        End Class

        Private Class PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryRequest
            Public Property homeDirectoryPath As String
            Public Property documentStorePath As String
            Public Property testType As Integer
        End Class

        Private Class PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesRequest
            Public Property homeDirectoryPath As String
            Public Property documentStorePath As String
            Public Property testType As Integer
        End Class

        Private Class GetListOfFilesRequest
            Public Property path As String
        End Class

        Private Class GetListOfSubFoldersRequest
            Public Property directoryPath As String
        End Class

        Private Class GetListOfSubFoldersNamesWithSizeRequest
            Public Property directoryPath As String
        End Class

        ''' <summary>
        ''' This is the largest request in the file: besides paths and file names it carries a key,
        ''' a content string and flags for copying, preview rendering, resizing, rotation and MD5
        ''' checking. Any Boolean left unset reads as False and any Integer as 0.
        ''' </summary>
        Private Class CheckInRequest
            Public Property documentStorePath As String
            Public Property documentFileName As String
            Public Property checkedOutToPath As String
            Public Property checkedOutFileName As String
            Public Property imageFileName As String
            Public Property imagePreviewFileName As String
            Public Property key As String
            Public Property copy As Boolean
            Public Property typeId As Integer
            Public Property renderMobilePreviewImages As Boolean
            Public Property renderDNWEPreviewImages As Boolean
            Public Property resizeImage As Boolean
            ''' <summary>
            ''' No range is enforced on this Integer, and this type does not tie it to the
            ''' resizeImage flag.
            ''' </summary>
            Public Property resizeResolution As Integer
            Public Property autorotate As Boolean
            Public Property content As String
            Public Property forceMD5Check As Boolean
        End Class

        Private Class AddDocumentsToZipArchiveRequest
            ''' <summary>
            ''' All documents for this request must fit in this one String, unlike the jagged items
            ''' array used by AddDocumentsWithPathsToZipArchiveRequest.
            ''' </summary>
            Public Property documentsFullPath As String
            Public Property zipArchivePath As String
        End Class
        Private Class ConvertToXmlRequest
            Public Property sourcePath As String
        End Class
        Private Class FileIsAccessibleRequest
            Public Property path As String
        End Class
        Private Class ConvertPdfToTiffRequest
            Public Property sourcePath As String
            Public Property outputPath As String
        End Class
        Private Class ConvertTIFFToPDFRequest
            Public Property sourcePath As String
            Public Property outputPath As String
        End Class
        Private Class DeleteImagesRequest
            Public Property documentStorePath As String
            Public Property homeDirectoryPath As String
            ''' <summary>
            ''' Several images are passed as one String rather than as an array.
            ''' </summary>
            Public Property imagesPathString As String
        End Class
        Private Class SetPermissionsOnDocumentInFixedStoreRequest
            Public Property path As String
        End Class

    End Class

End Namespace
