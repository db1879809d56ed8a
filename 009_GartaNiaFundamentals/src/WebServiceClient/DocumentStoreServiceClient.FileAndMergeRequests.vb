' Declares the request shapes for document store operations. Each private nested class holds only
' auto-implemented properties, one per argument of an operation, with no logic or validation of
' its own. Because they are private, only code inside this client can build them. Unset properties
' keep language defaults: Nothing for strings, lists and arrays, 0 for numbers, and False for
' flags.
Imports System.IO
Imports System.ServiceModel
Imports CommonClasses
Imports GartaNia.Fundamentals.Enums
Imports Newtonsoft.Json

Namespace WebServiceClient
Partial Public Class DocumentStoreServiceClient
    Inherits ServiceClient

#Region "Document Store Methods"

    ''' <summary>
    ''' Combines a destination with three separate template paths, one for the whole agenda, one per
    ''' item and one per item decision.
    ''' </summary>
    Private Class PerformAgendaMergeRequest
        Property destinationPath As String
        Property templateAgendaTotalPath As String
        Property templateAgendaItemPath As String
        Property templateAgendaItemDecisionPath As String
        ''' <summary>
        ''' The merge properties travel as one pre-flattened String rather than a typed list, so the
        ''' caller must serialize them before assigning.
        ''' </summary>
        Property agendaMergePropertyListString As String
    End Class

    Private Class ConvertWordToPdfUsingAsposeRequest
        Property sourcePath As String
        Property destinationPath As String
    End Class

#End Region

#Region "Common File Methods"

    Private Class CopyRequest
        Property documentStorePath As String
        Property documentFileName As String
        Property checkedOutToPath As String
        Property checkedOutFileName As String
        Property keepReadOnly As Boolean
        ''' <summary>
        ''' Both flags default to False when the caller does not set them.
        ''' </summary>
        Property enableMSGConversion As Boolean
    End Class

    Private Class DeleteDocumentRequest
        Property path As String
    End Class

    Private Class CreateAllDecisionsPdfRequest
        Property destinationPath As String
        ''' <summary>
        ''' Agenda items are passed as a single string, following the same flattened-list pattern as
        ''' the merge requests.
        ''' </summary>
        Property agendaItemForMergeListString As String
    End Class

    Private Class PerformAgendaOutboxMergeRequest
        Property destinationPath As String
        Property agendaItemPath As String
        Property templateAgendaItemOutboxPath As String
        Property agendaMergePropertyListString As String
    End Class

    Private Class CopyFileRequest
        Property sourceFileName As String
        Property destFileName As String
    End Class

    ''' <summary>
    ''' The source and destination lists are independent properties, and nothing here ties their
    ''' lengths together or checks either for Nothing.
    ''' </summary>
    Private Class CopyFilesRequest
        Property sourceFileNames As List(Of String)
        Property destFileNames As List(Of String)
    End Class

    Private Class CheckCreateExternalFoldersStructureRequest
        Property externalPublishingPath As String
        Property committeeId As String
        Property meetingId As String
        ''' <summary>
        ''' An unset year stays 0 rather than failing.
        ''' </summary>
        Property year As Integer
        Property meetingIsPublished As Boolean
    End Class

    ''' <summary>
    ''' Has the same shape as the external-folder request above; only the first path property
    ''' differs.
    ''' </summary>
    Private Class CheckCreateFirstAgendaFoldersStructureRequest
        Property publishingPath As String
        Property committeeId As String
        Property meetingId As String
        Property year As Integer
        Property meetingIsPublished As Boolean
    End Class

    Private Class FileExistsRequest
        Property filePath As String
    End Class

    Private Class GetDocumentProtectionStateRequest
        Property fullDocumentPath As String
        Property key As String
    End Class

    Private Class GetFileSizeRequest
        Property fullDocumentPath As String
    End Class

    Private Class StreamFileRequest
        Property filename As String
        ''' <summary>
        ''' The start offset is a Long, so it can point past 2 GB, while the chunk size is an
        ''' Integer and is limited to Integer range.
        ''' </summary>
        Property startIndex As Long
        Property size As Integer
    End Class

    Private Class CreateDocumentFromBytesRequest
        Property destinationPath As String
        ''' <summary>
        ''' Despite its name, the document content is typed as String, so binary data must already
        ''' be converted to text before assignment.
        ''' </summary>
        Property documentBytes As String
    End Class

    Private Class AppendDocumentFromBytesRequest
        Property destinationPath As String
        Property documentBytes As String
    End Class

    Private Class PerformLetterMergeRequest
        Property mainFileName As String
        Property sourceFileName As String
    End Class

    Private Class SaveHtmlToPathRequest
        Property fullPath As String
        Property html As String
    End Class

    Private Class DeleteDocumentFolderAndRelatedDocumentFolderRequest
        ''' <summary>
        ''' Several values are packed into this one string, and errorMsg is sent alongside it as a
        ''' plain input field.
        ''' </summary>
        Property DSPathAndAliasAndDocumentPath As String
        Property errorMsg As String
    End Class

    Private Class DeleteFromFixedStoreRequest
        Property fixedStorePath As String
        Property destinationFileName As String
    End Class

    Private Class GetDocumentRequest
        Property documentStorePath As String
    End Class

#End Region

    Private Class GetDocumentImageDateTakenRequest
        Property documentStorePath As String
        Property extension As String
    End Class

    Private Class ClearOldUploadedFilesRequest
        Property documentStorePath As String
        ''' <summary>
        ''' Left as Nothing when not assigned; an empty array and Nothing are different values here.
        ''' </summary>
        Property attachmentIds As Integer()
    End Class

    Private Class Document_RotateInvoiceRequest
        Property invoicePath As String
        ''' <summary>
        ''' Defaults to False when not set.
        ''' </summary>
        Property rotateRight As Boolean
    End Class

    Private Class GetBytesRequest
        Property path As String
    End Class

    Private Class StreamImageRequest
        Property documentStorePath As String
        Property imagePathString As String
    End Class

    Private Class CopyImagesRequest
        Property documentStorePath As String
        Property homeDirectoryPath As String
        Property imagesPathString As String
    End Class

    Private Class ProccessImageRequest
        Property documentStorePathAndAlias As String
        Property documentStorePath As String
        Property key As String
    End Class

    Private Class GetEmailPropertiesRequest
        Property documentPath As String
    End Class

    Private Class GetTempConversionFolderPathRequest
        Property documentStorePath As String
        Property cleanOldFiles As Boolean
    End Class

    Private Class DeleteDocumentWithExceptionRequest
        Property path As String
    End Class

    Private Class CleanDocumentStoreTempFolderRequest
        Property documentStorePath As String
    End Class

    Partial Private Class CopyTemplateOfficeDocumentRequest
        Property templateFile As String
        Property destinationFileName As String
        ''' <summary>
        ''' Holds two property set types side by side, while useNewMerge selects between merge paths
        ''' by a plain flag.
        ''' </summary>
        Property propertySet As PropertySet
        Property openXmlPropertySet As OpenXmlPropertySet
        Property useNewMerge As Boolean
        ''' <summary>
        ''' If not assigned, this takes the enum's zero-valued member.
        ''' </summary>
        Property documentProtectionState As Enums.DocumentProtectionState
        ''' <summary>
        ''' A second PropertySet kept separate from propertySet, so the two can be filled
        ''' independently.
        ''' </summary>
        Property phrasePropertySet As PropertySet
    End Class

End Class
End Namespace
