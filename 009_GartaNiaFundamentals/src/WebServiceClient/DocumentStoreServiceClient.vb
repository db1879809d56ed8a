' Gives the document-store service client a blocking API. Every public method other than the
' constructor passes its arguments unchanged, in the same order, to the method of the same name
' ending in Async. It then waits on the returned task with GetAwaiter().GetResult(). Functions
' return the task's result exactly as produced, and Subs wait only for completion. Because
' GetResult is used rather than Result or Wait, a faulted task rethrows its own exception instead
' of an AggregateException. The class is Partial and inherits ServiceClient, and its private
' nested request classes at the end mirror the parameter lists of six operations.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.WebServiceClient.Dto
Imports System.ServiceModel
Imports System.IO
Imports GartaNia.Fundamentals.WebServices.Interfaces
Imports GartaNia.Fundamentals.WebServices.ServiceModels
Imports GartaNia.Fundamentals.WebServiceClient.Dto.CheckInDto
Imports GartaNia.Fundamentals.WebServiceClient.Dto.CheckInFileResultDto
Imports GartaNia.Fundamentals.WebServiceClient.Dto.CopyTemplateOfficeDocumentDto

Namespace WebServiceClient

    Partial Public Class DocumentStoreServiceClient
        Inherits ServiceClient

        ''' <summary>
        ''' Service client constructor
        ''' </summary>
        ''' <param name="documentStore">DocumentStore</param>
        Public Sub New(ByVal documentStore As DocumentStore)
            ' MyBase.New has to be the first statement of a VB constructor, so the base client is
            ' initialised before any wrapper below can run. The authentication mode is fixed here
            ' for every instance, and only the DocumentStore passed in varies between clients.
            MyBase.New(AuthenticationType.WindowsSpecificUser, documentStore)
        End Sub

        'Writes given content to a file path 
        Public Function SaveFileContent(ByVal content As String, ByVal pathTosave As String) As String
            ' Blocks the calling thread until SaveFileContentAsync finishes and hands back its
            ' String untouched. If the task faults, that exception surfaces directly at this call.
            Return SaveFileContentAsync(content, pathTosave).GetAwaiter().GetResult()
        End Function

        ''' <summary>
        ''' Retrieves the status of the decryption key.
        ''' </summary>
        ''' <param name="fullDocumentPath">The URI of the document.</param>
        Public Function GetDocumentProtectionState(ByVal fullDocumentPath As String, ByVal key As String) As DocumentProtectionState
            ' The key travels with the path to the async call without any check here, so Nothing
            ' or an empty key reaches GetDocumentProtectionStateAsync as given. The enum value it
            ' yields is returned unchanged.
            Return GetDocumentProtectionStateAsync(fullDocumentPath, key).GetAwaiter().GetResult()
        End Function

        '''' <summary>
        '''' Calculates the MD5 checksum of a specific document
        '''' </summary>
        '''' <param name="path">The path to the document used to calculate the checksum</param>
        '''' <returns>The MD5 checksum of the document</returns>
        Public Function CalculateMD5(ByVal path As String) As String
            ' Each call starts a new async call; nothing is cached in this wrapper, so asking
            ' twice for the same path waits twice.
            Return CalculateMD5Async(path).GetAwaiter().GetResult()
        End Function

        Public Function RecreateExternalFoldersStructure(ByVal externalPublishingPath As String, ByVal committeeId As String, ByVal meetingIds As List(Of Integer), ByVal year As Integer) As AgendaExternalPublishResult
            ' The same List(Of Integer) instance is handed on, because a List is a reference type.
            ' An empty or Nothing list is not rejected at this level.
            Return RecreateExternalFoldersStructureAsync(externalPublishingPath, committeeId, meetingIds, year).GetAwaiter().GetResult()
        End Function

        '''' <summary>
        '''' Retrieves bytes of a document.
        '''' </summary>
        '''' <param name="path">Path of the document in store.</param>
        '''' <returns>The bytes of the document.</returns>
        Public Function GetBytes(ByVal path As String) As Byte()
            ' The Byte array produced by GetBytesAsync is returned directly, so the caller gets
            ' exactly the array instance the task completed with.
            Return GetBytesAsync(path).GetAwaiter().GetResult()
        End Function

        Public Sub CopyDocument(ByVal sourcePath As String, ByVal destinationPath As String, ByVal overwrite As Boolean)
            ' Sub wrappers still call GetResult. On a non-generic Task it returns nothing but
            ' rethrows a fault or cancellation, so without it an error from CopyDocumentAsync
            ' would never reach the caller.
            CopyDocumentAsync(sourcePath, destinationPath, overwrite).GetAwaiter().GetResult()
        End Sub

        'Creates ALL kinds of files also .txt, .xlsx, .xls
        Public Sub CopyDocumentAsPdf(ByVal sourcePath As String, ByVal destinationPath As String)
            ' Returns only after the async task has finished, so the caller's next statement runs
            ' with the step either complete or already reported as an exception.
            CopyDocumentAsPdfAsync(sourcePath, destinationPath).GetAwaiter().GetResult()
        End Sub

        Public Sub CopyDocumentAsPdfWithoutProperties(ByVal sourcePath As String, ByVal destinationPath As String, ByVal usePdfUa As Boolean, ByVal title As String)
            ' usePdfUa and title have no defaults at this level; every caller must supply both,
            ' and they are forwarded in this exact order.
            CopyDocumentAsPdfWithoutPropertiesAsync(sourcePath, destinationPath, usePdfUa, title).GetAwaiter().GetResult()
        End Sub


        Public Function ExistsInDocumentStore(ByVal documentFullPath As String) As Boolean
            ' The Boolean comes straight from ExistsInDocumentStoreAsync, with no fallback value
            ' if the task fails; a failure is thrown, not turned into False.
            Return ExistsInDocumentStoreAsync(documentFullPath).GetAwaiter().GetResult()
        End Function

        Public Function ConvertWordToPdfUsingAspose(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
            Return ConvertWordToPdfUsingAsposeAsync(sourcePath, destinationPath).GetAwaiter().GetResult()
        End Function

        Public Function Copy(ByVal documentStorePath As String, ByVal documentFileName As String, ByVal checkedOutToPath As String, ByVal checkedOutFileName As String, ByVal keepReadOnly As Boolean, ByVal enableMSGConversion As Boolean) As Long
            ' All four path and file-name arguments are Strings and are passed positionally.
            ' Swapping the store pair with the checked-out pair would still compile, so the order
            ' must match CopyAsync exactly.
            Return CopyAsync(documentStorePath, documentFileName, checkedOutToPath, checkedOutFileName, keepReadOnly, enableMSGConversion).GetAwaiter().GetResult()
        End Function

        Public Function CheckInAgendaDecision(ByVal documentStorePath As String, ByVal documentFileName As String, ByVal checkedOutToPath As String, ByVal checkedOutFileName As String, ByVal forceMD5Check As Boolean) As Long
            ' GetAwaiter.GetResult without parentheses is the same call as the other wrappers
            ' make. VB allows an empty argument list to be omitted.
            Return CheckInAgendaDecisionAsync(documentStorePath, documentFileName, checkedOutToPath, checkedOutFileName, forceMD5Check).GetAwaiter.GetResult
        End Function

        Public Function CreateDocumentFromBytes(ByVal destinationPath As String, ByVal documentBytes As Byte()) As Boolean
            ' The documentBytes array is passed as a reference, so this wrapper makes no copy of
            ' it. The caller should not change the array while the call is blocked on another
            ' thread's behalf.
            Return CreateDocumentFromBytesAsync(destinationPath, documentBytes).GetAwaiter().GetResult()
        End Function

        Public Function AppendDocumentFromBytes(destinationPath As String, documentBytes As Byte()) As Boolean
            ' The parameters here carry no ByVal keyword, which VB treats as ByVal by default, so
            ' this behaves like the other wrappers.
            Return AppendDocumentFromBytesAsync(destinationPath, documentBytes).GetAwaiter.GetResult
        End Function

        'Creates PDF file from templateDocument and store the added propertySet info to the PDF file
        Public Sub PerformAgendaMerge(ByVal destinationPath As String, ByVal templateAgendaTotalPath As String, ByVal templateAgendaItemPath As String, ByVal templateAgendaItemDecisionPath As String, ByVal agendaMergePropertyListString As String)
            ' Four String paths followed by the property list string are forwarded positionally.
            ' Because all five share the type String, a misordered argument is not caught at
            ' compile time.
            PerformAgendaMergeAsync(destinationPath, templateAgendaTotalPath, templateAgendaItemPath, templateAgendaItemDecisionPath, agendaMergePropertyListString).GetAwaiter().GetResult()
        End Sub

        Public Sub CreateAllDecisionsPdf(ByVal destinationPath As String, ByVal agendaItemForMergeListString As String)
            CreateAllDecisionsPdfAsync(destinationPath, agendaItemForMergeListString).GetAwaiter().GetResult()
        End Sub

        ''' <summary>
        ''' PerformLetterMerge does not call CanDocumentBeUsedAsLetterMergeSource or
        ''' CreateMergeSourceFile itself. Any such preparation is up to the caller before this
        ''' wrapper runs.
        ''' </summary>
        Public Sub PerformLetterMerge(ByVal mainFileName As String, ByVal sourceFileName As String)
            PerformLetterMergeAsync(mainFileName, sourceFileName).GetAwaiter().GetResult()
        End Sub

        Public Sub SaveHtmlToPath(fullPath As String, html As String)
            ' The html text is forwarded as one String with no encoding or length handling here.
            SaveHtmlToPathAsync(fullPath, html).GetAwaiter.GetResult()
        End Sub

        'Creates PDF file from templateDocument and store the added propertySet info to the PDF file
        Public Sub PerformAgendaOutboxMerge(ByVal destinationPath As String, ByVal agendaItemPath As String, ByVal templateAgendaItemOutboxPath As String, ByVal agendaMergePropertyListString As String)
            ' Shares its argument shape with PerformAgendaMerge but takes a single agenda item
            ' path instead of separate total, item and decision templates.
            PerformAgendaOutboxMergeAsync(destinationPath, agendaItemPath, templateAgendaItemOutboxPath, agendaMergePropertyListString).GetAwaiter().GetResult()
        End Sub

        Public Function CopyFile(ByVal sourceFileName As String, ByVal destFileName As String) As Boolean
            ' The Boolean is whatever CopyFileAsync completes with; exceptions from the task
            ' propagate instead of becoming False.
            Return CopyFileAsync(sourceFileName, destFileName).GetAwaiter().GetResult()
        End Function

        Public Function CopyFiles(ByVal sourceFileNames As List(Of String), ByVal destFileNames As List(Of String)) As List(Of Boolean)
            ' The two lists are passed on as they are. This wrapper checks neither their lengths
            ' nor Nothing, and the List(Of Boolean) comes back exactly as the task produced it.
            Return CopyFilesAsync(sourceFileNames, destFileNames).GetAwaiter().GetResult()
        End Function

        Public Function CheckCreateExternalFoldersStructure(ByVal externalPublishingPath As String, ByVal committeeId As String, ByVal meetingId As String, ByVal year As Integer, ByVal meetingIsPublished As Boolean) As AgendaExternalPublishResult
            ' Takes a single meetingId as a String, whereas RecreateExternalFoldersStructure takes
            ' a List(Of Integer) of ids; both return an AgendaExternalPublishResult.
            Return CheckCreateExternalFoldersStructureAsync(externalPublishingPath, committeeId, meetingId, year, meetingIsPublished).GetAwaiter().GetResult()
        End Function

        Public Function CheckCreateFirstAgendaFoldersStructure(ByVal publishingPath As String, ByVal committeeId As String, ByVal meetingId As String, ByVal year As Integer, ByVal meetingIsPublished As Boolean) As AgendaExternalPublishResult
            ' Same argument shape as CheckCreateExternalFoldersStructure, with publishingPath in
            ' first position, and the same result type.
            Return CheckCreateFirstAgendaFoldersStructureAsync(publishingPath, committeeId, meetingId, year, meetingIsPublished).GetAwaiter().GetResult()
        End Function

        Public Function DeleteDocumentFolderAndRelatedDocumentFolder(ByVal DSPathAndAliasAndDocumentPath As String, ByVal errorMsg As String) As String
            ' errorMsg is ByVal, so nothing written to it inside can reach the caller. Any message
            ' comes back only through the returned String.
            Return DeleteDocumentFolderAndRelatedDocumentFolderAsync(DSPathAndAliasAndDocumentPath, errorMsg).GetAwaiter().GetResult()
        End Function

        Public Function DeleteFromFixedStore(ByVal fixedStorePath As String, ByVal destinationFileName As String) As Boolean
            Return DeleteFromFixedStoreAsync(fixedStorePath, destinationFileName).GetAwaiter().GetResult()
        End Function

        Public Function GetDocument(ByVal documentStorePath As String) As Byte()
            ' GetDocument, GetDocumentContent and GetDocumentAsPdf all take a store path and
            ' return Byte(), each through its own async method.
            Return GetDocumentAsync(documentStorePath).GetAwaiter().GetResult()
        End Function

        Public Function GetFileSize(fullDocumentPath As String) As Long
            ' The Long result passes through unchanged; there is no conversion here between Long
            ' and the Integer sizes used elsewhere.
            Return GetFileSizeAsync(fullDocumentPath).GetAwaiter().GetResult()
        End Function

        Public Function StreamFile(ByVal filename As String, ByVal startIndex As Long, ByVal size As Integer) As Byte()
            ' startIndex is a Long, so offsets past Integer.MaxValue (2,147,483,647) can be
            ' expressed, while size is an Integer and so one chunk is capped at that many bytes.
            ' No range check is made before forwarding.
            Return StreamFileAsync(filename, startIndex, size).GetAwaiter().GetResult()
        End Function

        Public Function GetDocumentImageDateTaken(ByVal documentStorePath As String, ByVal extension As String) As DateTime?
            ' The result is a Nullable DateTime, so a task that completes with no value comes back
            ' as Nothing rather than a default date.
            Return GetDocumentImageDateTakenAsync(documentStorePath, extension).GetAwaiter().GetResult()
        End Function

        ''' <summary>
        ''' Clears the old uploaded (upload folder) files from document store.
        ''' </summary>
        ''' <param name="documentStorePath">The DocumentStore connection.(?)</param>
        ''' <param name="attachmentIds">The id attachments.</param>
        Public Sub ClearOldUploadedFiles(ByVal documentStorePath As String, ByVal attachmentIds As Integer())
            ' The attachmentIds array is forwarded as it is; an empty array or Nothing is not
            ' filtered here.
            ClearOldUploadedFilesAsync(documentStorePath, attachmentIds).GetAwaiter().GetResult()
        End Sub

        Public Sub Document_RotateInvoice(ByVal invoicePath As String, ByVal rotateRight As Boolean)
            ' rotateRight is the only direction input; the wrapper adds no angle or count of its
            ' own.
            Document_RotateInvoiceAsync(invoicePath, rotateRight).GetAwaiter().GetResult()
        End Sub

        Public Function StreamImage(ByVal documentStorePath As String, ByVal imagePathString As String) As Byte()
            Return StreamImageAsync(documentStorePath, imagePathString).GetAwaiter().GetResult()
        End Function

        Public Sub CopyImages(ByVal documentStorePath As String, ByVal homeDirectoryPath As String, ByVal imagesPathString As String)
            CopyImagesAsync(documentStorePath, homeDirectoryPath, imagesPathString).GetAwaiter().GetResult()
        End Sub

        Public Function ProccessImage(ByVal documentStorePathAndAlias As String, ByVal documentStorePath As String, ByVal key As String) As ProccessImageResult
            ' ProccessImage keeps its spelling across the wrapper, the async method and the
            ' ProccessImageResult type, so renaming any one of them means renaming the matching
            ' call too.
            Return ProccessImageAsync(documentStorePathAndAlias, documentStorePath, key).GetAwaiter().GetResult()
        End Function


        Public Function GetEmailProperties(ByVal documentPath As String) As EmailProperties
            Return GetEmailPropertiesAsync(documentPath).GetAwaiter().GetResult()
        End Function

        Public Function GetTempConversionFolderPath(ByVal documentStorePath As String, ByVal cleanOldFiles As Boolean) As String
            ' cleanOldFiles is forwarded as given; this wrapper deletes nothing itself and only
            ' returns the folder path String from the task.
            Return GetTempConversionFolderPathAsync(documentStorePath, cleanOldFiles).GetAwaiter().GetResult()
        End Function

        ''' <summary>
        ''' Deletes the document.
        ''' </summary>
        ''' <param name="path">The path.</param>
        Public Sub DeleteDocumentWithException(ByVal path As String)
            ' DeleteDocumentWithException and DeleteDocument are separate wrappers over separate
            ' async methods. Any difference between them lies in those async methods, not here.
            DeleteDocumentWithExceptionAsync(path).GetAwaiter().GetResult()
        End Sub

        ''' <summary>
        ''' Deletes all the files and folders in the temp folder.
        ''' </summary>
        ''' <param name="documentStorePath">The DocumentStore connection.(?)</param>
        Public Sub CleanDocumentStoreTempFolder(ByVal documentStorePath As String)
            CleanDocumentStoreTempFolderAsync(documentStorePath).GetAwaiter().GetResult()
        End Sub

        Public Sub CopyTemplateOfficeDocument(ByVal templateFile As String, ByVal destinationFileName As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState, ByVal phrasePropertySet As PropertySet, ByVal phraseOpenXmlPropertySet As OpenXmlPropertySet)
            ' Takes two PropertySet/OpenXmlPropertySet pairs, the main pair and the phrase pair.
            ' Since each pair has the same types, swapping them compiles, so keep the order of
            ' CopyTemplateOfficeDocumentAsync.
            CopyTemplateOfficeDocumentAsync(templateFile, destinationFileName, propertySet, openXmlPropertySet, useNewMerge, documentProtectionState, phrasePropertySet, phraseOpenXmlPropertySet).GetAwaiter().GetResult()
        End Sub

        Public Sub MoveDocumentAndRelatedDocumentToDSRecycleBin(ByVal DSPathAndAliasAndDocumentPath As String)
            ' Takes the combined store path, alias and document path as one String, the same
            ' single-argument form as DeleteDocumentFolderAndRelatedDocumentFolder.
            MoveDocumentAndRelatedDocumentToDSRecycleBinAsync(DSPathAndAliasAndDocumentPath).GetAwaiter.GetResult
        End Sub

        Public Function GetDocumentData(ByVal documentDataPath As String) As String
            Return GetDocumentDataAsync(documentDataPath).GetAwaiter().GetResult()
        End Function

        Public Function GetImageData(ByVal imageDataPath As String) As String
            Return GetImageDataAsync(imageDataPath).GetAwaiter().GetResult()
        End Function

        Public Function ConvertExcelToPdfUsingAspose(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
            ' ConvertWordToPdfUsingAspose, ConvertExcelToPdfUsingAspose,
            ' ConvertPowerPointToPdfUsingAspose and ConvertMsgToPdf share this (source,
            ' destination) As Boolean shape, each with its own async method.
            Return ConvertExcelToPdfUsingAsposeAsync(sourcePath, destinationPath).GetAwaiter().GetResult()
        End Function

        Public Function ConvertPowerPointToPdfUsingAspose(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
            Return ConvertPowerPointToPdfUsingAsposeAsync(sourcePath, destinationPath).GetAwaiter().GetResult()
        End Function

        Public Function ConvertMsgToPdf(ByVal sourcePath As String, ByVal destinationPath As String) As Boolean
            Return ConvertMsgToPdfAsync(sourcePath, destinationPath).GetAwaiter().GetResult()
        End Function

        Public Sub DeleteDocument(path As String)
            DeleteDocumentAsync(path).GetAwaiter.GetResult
        End Sub

        Public Function ExtractSigningProperties(ByVal fullPath As String) As SigningProperties
            ' The SigningProperties object is returned exactly as the task produced it, Nothing
            ' included.
            Return ExtractSigningPropertiesAsync(fullPath).GetAwaiter().GetResult()
        End Function

        Public Function CheckOutOfficeDocument_CloudVersion(ByVal documentFileNameWithPath As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal key As String, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState) As String
            ' Unlike CheckOutOfficeDocument, there are no check-out path or file-name arguments,
            ' and useAsSource and userAccount are not passed; the String result comes from the
            ' task.
            Return CheckOutOfficeDocument_CloudVersionAsync(documentFileNameWithPath, propertySet, openXmlPropertySet, key, useNewMerge, documentProtectionState).GetAwaiter().GetResult()
        End Function

        Public Function CopyToFixedStore(ByVal fixedStorePath As String, ByVal sourceFilePath As String, ByVal destinationFileName As String) As Boolean
            Return CopyToFixedStoreAsync(fixedStorePath, sourceFilePath, destinationFileName).GetAwaiter().GetResult()
        End Function

        Public Function GetOfficeDocumentMergeFields(ByVal templateFile As String, ByVal key As String, ByVal documentProtectionState As DocumentProtectionState) As List(Of String)
            ' The key and protection state go with the template path, so reading merge fields
            ' needs the same protection inputs as check-out and check-in.
            Return GetOfficeDocumentMergeFieldsAsync(templateFile, key, documentProtectionState).GetAwaiter().GetResult()
        End Function

        Public Sub CreateReport(ByVal documentFileNameWithPath As String, ByVal checkOutToPath As String, ByVal checkOutFileName As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState, ByVal reportDocumentFolders As List(Of String), ByVal documentInformationList As List(Of String))
            ' Nine arguments are forwarded positionally; the two trailing List(Of String) values
            ' are handed on as references without checks for Nothing or emptiness.
            CreateReportAsync(documentFileNameWithPath, checkOutToPath, checkOutFileName, propertySet, openXmlPropertySet, useNewMerge, documentProtectionState, reportDocumentFolders, documentInformationList).GetAwaiter().GetResult()
        End Sub

        Public Function IsPDFEncrypted(ByVal documentPath As String) As Boolean
            Return IsPDFEncryptedAsync(documentPath).GetAwaiter().GetResult()
        End Function

        Public Sub CleanupFolder(ByVal folder As String, ByVal extension As String)
            CleanupFolderAsync(folder, extension).GetAwaiter().GetResult()
        End Sub

        Public Function CheckInOfficeDocument(ByVal documentStorePath As String, ByVal documentFileName As String, ByVal checkedOutToPath As String, ByVal checkedOutFileName As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal key As String, ByVal copy As Boolean, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState, ByVal forceMD5Check As Boolean, ByVal useAsSource As Boolean, ByVal userAccount As String) As Long
            ' Thirteen arguments go through in declaration order, with three String pairs and
            ' several Booleans side by side. A misplaced Boolean such as copy, forceMD5Check or
            ' useAsSource compiles silently, so match CheckInOfficeDocumentAsync's order when
            ' editing.
            Return CheckInOfficeDocumentAsync(documentStorePath, documentFileName, checkedOutToPath, checkedOutFileName, propertySet, openXmlPropertySet, key, copy, useNewMerge, documentProtectionState, forceMD5Check, useAsSource, userAccount).GetAwaiter().GetResult()
        End Function

        Public Function ProcessExcelReferences(ByVal fileName As String) As String
            Return ProcessExcelReferencesAsync(fileName).GetAwaiter().GetResult()
        End Function

        Public Sub CheckOut(ByVal documentFileNameWithPath As String, ByVal checkOutToPath As String, ByVal checkOutFileName As String, ByVal forceMD5Check As Boolean)
            ' A Sub, unlike CheckOutOfficeDocument, which returns a String; forceMD5Check is
            ' forwarded as given.
            CheckOutAsync(documentFileNameWithPath, checkOutToPath, checkOutFileName, forceMD5Check).GetAwaiter().GetResult()
        End Sub

        Public Function CheckOutOfficeDocument(ByVal documentFileNameWithPath As String, ByVal checkOutToPath As String, ByVal checkOutFileName As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal key As String, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState, ByVal useAsSource As Boolean, ByVal userAccount As String) As String
            ' Ten arguments mirror CheckInOfficeDocument minus the checked-in names, copy and
            ' forceMD5Check. The String returned is whatever CheckOutOfficeDocumentAsync yields.
            Return CheckOutOfficeDocumentAsync(documentFileNameWithPath, checkOutToPath, checkOutFileName, propertySet, openXmlPropertySet, key, useNewMerge, documentProtectionState, useAsSource, userAccount).GetAwaiter().GetResult()
        End Function

        Public Sub CopyTemplate(ByVal templateFile As String, ByVal destinationFileName As String)
            CopyTemplateAsync(templateFile, destinationFileName).GetAwaiter().GetResult()
        End Sub

        Public Function GetMergeFieldNames(ByVal sourcePath As String) As String
            Return GetMergeFieldNamesAsync(sourcePath).GetAwaiter().GetResult()
        End Function

        Public Function ValidateCreate(ByVal directoryPath As String) As String
            Return ValidateCreateAsync(directoryPath).GetAwaiter().GetResult()
        End Function

        Public Function CopyTemplateOfficeDocument_CloudVersion(ByVal templateFile As String, ByVal propertySet As PropertySet, ByVal openXmlPropertySet As OpenXmlPropertySet, ByVal useNewMerge As Boolean, ByVal documentProtectionState As DocumentProtectionState, ByVal phrasePropertySet As PropertySet, ByVal phraseOpenXmlPropertySet As OpenXmlPropertySet) As Byte()
            ' The counterpart of CopyTemplateOfficeDocument without a destination file name;
            ' instead of writing to a path it returns the Byte array produced by the task.
            Return CopyTemplateOfficeDocument_CloudVersionAsync(templateFile, propertySet, openXmlPropertySet, useNewMerge, documentProtectionState, phrasePropertySet, phraseOpenXmlPropertySet).GetAwaiter().GetResult()
        End Function

        Public Sub SaveByteArrayToPath(ByVal fullPath As String, array As Byte())
            ' fullPath is ByVal and array has no keyword, which also means ByVal; only the
            ' reference to the array is passed on.
            SaveByteArrayToPathAsync(fullPath, array).GetAwaiter().GetResult()
        End Sub

        Public Function GetDocumentContent(ByVal documentStorePath As String) As Byte()
            Return GetDocumentContentAsync(documentStorePath).GetAwaiter().GetResult()
        End Function

        Public Sub CreateFolder(path As String)
            CreateFolderAsync(path).GetAwaiter().GetResult()
        End Sub

        Public Function CanDocumentBeUsedAsLetterMergeSource(ByVal sourceFileName As String) As Boolean
            Return CanDocumentBeUsedAsLetterMergeSourceAsync(sourceFileName).GetAwaiter().GetResult()
        End Function

        Public Function CreateMergeSourceFile(ByVal fileName As String, ByVal values As String) As Boolean
            ' values is a single String; any splitting or formatting of it happens outside this
            ' wrapper.
            Return CreateMergeSourceFileAsync(fileName, values).GetAwaiter().GetResult()
        End Function

        Public Sub ImplementMSOPproperties(ByVal sourcePath As String, ByVal destinationPath As String, ByVal openXmlPropertySet As OpenXmlPropertySet)
            ' The OpenXmlPropertySet is handed on by reference together with both paths, and the
            ' method returns only after the async step completes.
            ImplementMSOPpropertiesAsync(sourcePath, destinationPath, openXmlPropertySet).GetAwaiter().GetResult()
        End Sub

        Public Function SaveFile(ByVal byteData As Byte(), ByVal pathTosave As String) As String
            Return SaveFileAsync(byteData, pathTosave).GetAwaiter().GetResult()
        End Function

        Public Sub ClearHomeDirectory(ByVal readOnlyPath As String, ByVal checkOutPath As String, ByVal imagePath As String)
            ClearHomeDirectoryAsync(readOnlyPath, checkOutPath, imagePath).GetAwaiter().GetResult()
        End Sub

        Public Function DocumentStoreVersion() As String
            ' Takes no arguments and simply waits on DocumentStoreVersionAsync for its String.
            Return DocumentStoreVersionAsync().GetAwaiter().GetResult()
        End Function

        Public Function AddDocumentsWithPathsToZipArchive(ByVal items As String()(), ByVal zipArchivePath As String, ByVal processDataXml As String) As Integer
            ' items is a jagged array (String()()), passed on without inspecting its rows. The
            ' Integer result is returned unchanged.
            Return AddDocumentsWithPathsToZipArchiveAsync(items, zipArchivePath, processDataXml).GetAwaiter().GetResult()
        End Function

        Public Function CheckInFile(ByVal fileUpload As String, ByVal fileUploadFullName As String, ByVal isImageFolder As Boolean, ByVal imageFileName As String, ByVal imagePreviewFileName As String) As CheckInFileResult
            ' Five arguments, of which isImageFolder is the only non-String; the CheckInFileResult
            ' comes back exactly as the task produced it.
            Return CheckInFileAsync(fileUpload, fileUploadFullName, isImageFolder, imageFileName, imagePreviewFileName).GetAwaiter.GetResult
        End Function

        Public Sub GetLatestVersion(ByVal documentFileNameWithPath As String, ByVal CopyToPath As String, ByVal CopyToFileName As String)
            ' The target path and file name are separate arguments, in the same style as CheckOut.
            GetLatestVersionAsync(documentFileNameWithPath, CopyToPath, CopyToFileName).GetAwaiter.GetResult
        End Sub

        Public Function GetDocumentAsPdf(ByVal documentStorePath As String) As Byte()
            Return GetDocumentAsPdfAsync(documentStorePath).GetAwaiter().GetResult()
        End Function

        Public Function ValidateCopy(ByVal sourceFilePath As String, ByVal destFilePath As String) As String
            Return ValidateCopyAsync(sourceFilePath, destFilePath).GetAwaiter().GetResult()
        End Function

        Public Function Validate(ByVal documentStorePath As String, ByVal usersHomeDirectoryPath As String, ByVal IsFromDocStoreToHomeDir As Boolean) As Boolean
            ' IsFromDocStoreToHomeDir selects the direction as a Boolean, and the two paths are
            ' always passed in store, home order regardless of its value.
            Return ValidateAsync(documentStorePath, usersHomeDirectoryPath, IsFromDocStoreToHomeDir).GetAwaiter().GetResult()
        End Function

        Public Function FolderExists(ByVal folderName As String) As Boolean
            Return FolderExistsAsync(folderName).GetAwaiter().GetResult()
        End Function

        Public Function GetDocumentContentAsBase64String(ByVal documentStorePath As String) As String
            ' Returns the String from the async call, not a Byte array; any Base64 decoding is the
            ' caller's task.
            Return GetDocumentContentAsBase64StringAsync(documentStorePath).GetAwaiter().GetResult()
        End Function

        Public Function CopyWordInEmailBody(ByVal htmlBody As String, ByVal phrasePath As String, ByVal phraseCode As String) As String
            Return CopyWordInEmailBodyAsync(htmlBody, phrasePath, phraseCode).GetAwaiter().GetResult()
        End Function

        Public Function GetImageFitInSize(ByVal documentStorePath As String, ByVal documentPath As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal desiredImageWidth As Integer, ByVal desiredImageHeight As Integer, ByVal imageResizingEnumValue As Integer) As Byte()
            ' Seven arguments, including the current and desired width and height and an Integer
            ' resizing value, are forwarded positionally. Swapping a width and a height compiles,
            ' so order matters.
            Return GetImageFitInSizeAsync(documentStorePath, documentPath, imageWidth, imageHeight, desiredImageWidth, desiredImageHeight, imageResizingEnumValue).GetAwaiter().GetResult()
        End Function

        Public Function PerfromanceEvaluation_CheckCopyBetweenHDandDS(ByVal homeDirectoryPath As String, ByVal documentStorePath As String, ByVal testType As Integer) As String
            Return PerfromanceEvaluation_CheckCopyBetweenHDandDSAsync(homeDirectoryPath, documentStorePath, testType).GetAwaiter().GetResult()
        End Function

        Public Function PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectory(ByVal homeDirectoryPath As String, ByVal documentStorePath As String, ByVal testType As Integer) As PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryResult
            ' Same three inputs as the other performance-evaluation wrappers, but the result is
            ' the structured PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryResult
            ' rather than a String.
            Return PerfromanceEvaluation_CopyBetweenDocumentStoreHomeDirectoryAsync(homeDirectoryPath, documentStorePath, testType).GetAwaiter().GetResult()
        End Function

        Public Function PerfomanceTest_Copy_ClearTempDirectoryFromGuidFiles(ByVal homeDirectoryPath As String, ByVal documentStorePath As String, ByVal testType As Integer) As String
            Return PerfomanceTest_Copy_ClearTempDirectoryFromGuidFilesAsync(homeDirectoryPath, documentStorePath, testType).GetAwaiter().GetResult()
        End Function

        Public Function GetListOfFiles(ByVal path As String) As String()
            ' GetListOfFiles, GetListOfSubFolders and GetListOfSubFoldersNamesWithSize each return
            ' the String array from their own async call without sorting or filtering.
            Return GetListOfFilesAsync(path).GetAwaiter().GetResult()
        End Function

        Public Function GetListOfSubFolders(ByVal directoryPath As String) As String()
            Return GetListOfSubFoldersAsync(directoryPath).GetAwaiter().GetResult()
        End Function

        Public Function GetListOfSubFoldersNamesWithSize(ByVal directoryPath As String) As String()
            Return GetListOfSubFoldersNamesWithSizeAsync(directoryPath).GetAwaiter().GetResult()
        End Function

        Public Function GetComputerInfoOfDocumentStorePC() As String
            Return GetComputerInfoOfDocumentStorePCAsync().GetAwaiter().GetResult()
        End Function

        Public Function CheckIn(ByVal documentStorePath As String, ByVal documentFileName As String, ByVal checkedOutToPath As String, ByVal checkedOutFileName As String, ByVal imageFileName As String, ByVal imagePreviewFileName As String, ByVal key As String, ByVal copy As Boolean, ByVal typeId As Integer, ByVal renderMobilePreviewImages As Boolean, ByVal renderDNWEPreviewImages As Boolean, ByVal resizeImage As Boolean, ByVal resizeResolution As Integer, ByVal autorotate As Boolean, ByVal content As Byte(), forceMD5Check As Boolean) As CheckInResult
            ' Sixteen arguments are forwarded in declaration order, mixing Strings, Booleans,
            ' Integers and a content Byte array. forceMD5Check has no ByVal keyword but is still
            ' ByVal by default.
            Return CheckInAsync(documentStorePath, documentFileName, checkedOutToPath, checkedOutFileName, imageFileName, imagePreviewFileName, key, copy, typeId, renderMobilePreviewImages, renderDNWEPreviewImages, resizeImage, resizeResolution, autorotate, content, forceMD5Check).GetAwaiter().GetResult()
        End Function

        Public Sub AddDocumentsToZipArchive(ByVal documentsFullPath As String, ByVal zipArchivePath As String)
            AddDocumentsToZipArchiveAsync(documentsFullPath, zipArchivePath).GetAwaiter().GetResult()
        End Sub

        Public Function ConvertToXml(ByVal sourcePath As String) As Byte()
            Return ConvertToXmlAsync(sourcePath).GetAwaiter().GetResult()
        End Function

        Public Function FileIsAccessible(ByVal path As String) As Boolean
            Return FileIsAccessibleAsync(path).GetAwaiter().GetResult()
        End Function

        Public Function FileExists(filePath As String) As Boolean
            ' Uses the parenthesis-free GetAwaiter.GetResult form and so returns the same Boolean
            ' the task completes with.
            Return FileExistsAsync(filePath).GetAwaiter.GetResult
        End Function

        Public Sub ConvertPdfToTiff(sourcePath As String, outputPath As String)
            ' ConvertPdfToTiff and ConvertTIFFToPDF are separate wrappers over separate async
            ' methods; each waits for completion and returns nothing.
            ConvertPdfToTiffAsync(sourcePath, outputPath).GetAwaiter().GetResult()
        End Sub

        Public Sub ConvertTIFFToPDF(ByVal sourcePath As String, ByVal outputPath As String)
            ConvertTIFFToPDFAsync(sourcePath, outputPath).GetAwaiter.GetResult
        End Sub

        Public Sub DeleteImages(ByVal documentStorePath As String, ByVal homeDirectoryPath As String, ByVal imagesPathString As String)
            DeleteImagesAsync(documentStorePath, homeDirectoryPath, imagesPathString).GetAwaiter().GetResult()
        End Sub

        Public Sub SetPermissionsOnDocumentInFixedStore(ByVal path As String, ByVal accountsToGrant As String, ByVal gartaniaDS As String)
            ' All three inputs, including accountsToGrant, are single Strings handed on unchanged.
            SetPermissionsOnDocumentInFixedStoreAsync(path, accountsToGrant, gartaniaDS).GetAwaiter.GetResult
        End Sub

        Public Function CreateThumbnail(ByVal filePath As String, ByVal thumbnailPath As String) As Boolean
            Return CreateThumbnailAsync(filePath, thumbnailPath).GetAwaiter.GetResult
        End Function

        Public Function Copy_CloudVersion(ByVal documentStorePath As String, ByVal documentFileName As String, ByVal keepReadOnly As Boolean, ByVal enableMSGConversion As Boolean) As Byte()
            ' The counterpart of Copy without a checked-out target; it returns the document as a
            ' Byte array instead of a Long.
            Return Copy_CloudVersionAsync(documentStorePath, documentFileName, keepReadOnly, enableMSGConversion).GetAwaiter().GetResult()
        End Function

        Public Function GetDocumentRange(ByVal documentStorePath As String, ByVal position As Long, ByVal length As Integer) As Byte()
            ' position is a Long and length an Integer, as in StreamFile, so one range read is
            ' capped at Integer.MaxValue bytes; WriteDocumentRange takes the same Long position
            ' with a Byte array.
            Return GetDocumentRangeAsync(documentStorePath, position, length).GetAwaiter().GetResult()
        End Function

        ''' <summary>
        ''' Clears the old checked out from mobile files.
        ''' </summary>
        ''' <param name="documentStorePath">The DocumentStore connection.</param>
        Public Sub ClearOldCheckedOutFromMobileFiles(ByVal documentStorePath As String)
            ClearOldCheckedOutFromMobileFilesAsync(documentStorePath).GetAwaiter().GetResult()
        End Sub

        Public Function GetImageFitInAnySizeByImagePath(ByVal imagePath As String, ByVal desiredImageWidth As Integer, ByVal desiredImageHeight As Integer, ByVal imageResizingEnumValue As Integer) As Byte()
            Return GetImageFitInAnySizeByImagePathAsync(imagePath, desiredImageWidth, desiredImageHeight, imageResizingEnumValue).GetAwaiter().GetResult()
        End Function

        Public Function GetImage(ByVal documentStorePath As String, ByVal documentPath As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer) As Byte()
            Return GetImageAsync(documentStorePath, documentPath, imageWidth, imageHeight).GetAwaiter().GetResult()
        End Function

        Public Function GetThumbnail(ByVal documentStorePath As String, ByVal documentPath As String, ByVal imageWidth As Integer, ByVal imageHeight As Integer) As Byte()
            Return GetThumbnailAsync(documentStorePath, documentPath, imageWidth, imageHeight).GetAwaiter().GetResult()
        End Function

        Public Sub RenameFiles(oldFiles As IEnumerable(Of String), newFiles As IEnumerable(Of String))
            ' Both sequences are passed as IEnumerable without being enumerated here, so any lazy
            ' query runs only when the async method reads it. Their lengths are not compared at
            ' this level.
            RenameFilesAsync(oldFiles, newFiles).GetAwaiter().GetResult()
        End Sub

        Public Function GetFileSizeAndCheckIfExists(ByVal fullDocumentPath As String) As Long
            ' Separate from GetFileSize and backed by its own async method; both return a Long
            ' unchanged.
            Return GetFileSizeAndCheckIfExistsAsync(fullDocumentPath).GetAwaiter().GetResult()
        End Function

        Public Function WriteDocumentRange(ByVal documentStorePath As String, ByVal position As Long, ByVal bytes As Byte()) As Boolean
            Return WriteDocumentRangeAsync(documentStorePath, position, bytes).GetAwaiter().GetResult()
        End Function

        Public Function GetImageFitInAnySize(ByVal documentStorePath As String, ByVal documentPath As String, ByVal desiredImageWidth As Integer, ByVal desiredImageHeight As Integer, ByVal imageResizingEnumValue As Integer) As Byte()
            Return GetImageFitInAnySizeAsync(documentStorePath, documentPath, desiredImageWidth, desiredImageHeight, imageResizingEnumValue).GetAwaiter().GetResult()
        End Function

        Public Function GetZippingProgress(ByVal zipProgressFilePath As String) As String
            Return GetZippingProgressAsync(zipProgressFilePath).GetAwaiter().GetResult()
        End Function

        Public Sub CreateUploadedFilePreview(ByVal documentStorePath As String, ByVal fileName As String, ByVal sizesOfPreviewToCreate As Integer(), ByVal imageResizingEnumValue As Integer)
            ' sizesOfPreviewToCreate is an Integer array handed on as given; an empty array is not
            ' rejected here.
            CreateUploadedFilePreviewAsync(documentStorePath, fileName, sizesOfPreviewToCreate, imageResizingEnumValue).GetAwaiter().GetResult()
        End Sub

        ''' <summary>
        ''' Clears the old checked out files.
        ''' </summary>
        ''' <param name="documentStorePath">The DocumentStore connection.(?)</param>
        Public Sub ClearOldCheckedOutFiles(ByVal documentStorePath As String, ByVal directories As String())
            ' directories is a String array forwarded alongside the store path without filtering.
            ClearOldCheckedOutFilesAsync(documentStorePath, directories).GetAwaiter().GetResult()
        End Sub

        Public Function GetDocumentImageSize(ByVal documentStoreImagePath As String) As String
            Return GetDocumentImageSizeAsync(documentStoreImagePath).GetAwaiter().GetResult()
        End Function

        Public Sub ClearOldZipArchives(ByVal documentStorePath As String)
            ' Takes only the store path and, like the other clear wrappers, returns once the async
            ' task completes.
            ClearOldZipArchivesAsync(documentStorePath).GetAwaiter().GetResult()
        End Sub

#Region "Request classes"
        ''' <summary>
        ''' The request classes are Private and nested, so only code inside
        ''' DocumentStoreServiceClient, in any of its partial parts, can refer to them. Each
        ''' property name matches the corresponding wrapper's parameter name in lower camel case,
        ''' here path for CalculateMD5.
        ''' </summary>
        Private Class CalculateMD5Request
            Public Property path As String
        End Class

        ''' <summary>
        ''' Holds the same four values as RecreateExternalFoldersStructure, with meetingIds as a
        ''' List(Of Integer) and year as an Integer.
        ''' </summary>
        Private Class RecreateExternalFoldersStructureRequest
            Public Property externalPublishingPath As String
            Public Property committeeId As String
            Public Property meetingIds As List(Of Integer)
            Public Property year As Integer
        End Class

        ''' <summary>
        ''' Matches SaveFileContent's parameters, including the pathTosave spelling, so a rename on
        ''' one side leaves the names out of step.
        ''' </summary>
        Private Class SaveFileContentRequest
            Public Property content As String
            Public Property pathTosave As String
        End Class


        ''' <summary>
        ''' Holds CopyDocument's three inputs, with overwrite defaulting to False when it is not
        ''' set.
        ''' </summary>
        Private Class CopyDocumentRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
            Public Property overwrite As Boolean
        End Class

        ''' <summary>
        ''' A single-property holder mirroring ExistsInDocumentStore's documentFullPath parameter.
        ''' </summary>
        Private Class ExistsInDocumentStoreRequest
            Public Property documentFullPath As String
        End Class

        ''' <summary>
        ''' Carries only the two paths of CopyDocumentAsPdf; the usePdfUa and title values of
        ''' CopyDocumentAsPdfWithoutProperties have no request class here.
        ''' </summary>
        Private Class CopyDocumentAsPdfRequest
            Public Property sourcePath As String
            Public Property destinationPath As String
        End Class
#End Region

    End Class

End Namespace
