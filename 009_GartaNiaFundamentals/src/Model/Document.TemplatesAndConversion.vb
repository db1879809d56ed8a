' Static helpers and instance methods of the document model that check their arguments and hand
' the work to provider.Document, covering recycle-bin cleanup, moves, deletion checks, template
' loading, PDF and zip conversion, and thumbnail and preview copying. LoadProjectTemplates builds
' its template list in two steps: first the most-recently-used templates, converted through
' ConvertMRUtoDocument and CreateDocumentFromMruDocument, then the templates related to the parent
' node. On the web-service provider with a logged-in user, image bytes are written under the
' current user's HomeImageDirectory and then dropped from memory. The conversion calls share one
' catch block that rewrites server timeouts as a ConversionServerException with a localized
' message before rethrowing. The extension checks lower-case their input and compare it against
' fixed lists, constants or user-level settings read from Settings.AllSettings.
Imports GartaNia.Fundamentals.Model.Basic
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.Search
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports Newtonsoft.Json

Namespace Model
    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData,
            IEditableObject,
            Interfaces.IObjectWithParts,
            Interfaces.IObjectWithPermissions,
            Interfaces.IObjectWithOffline,
            Interfaces.IAddigionalLogArgumentsSupport,
            Interfaces.IObjectWithConversations


        ''' <summary>
        ''' Calls the provider after the null check. pathListForDelete is passed ByRef, so whatever
        ''' list the provider fills or assigns is what the caller sees afterwards. userId and
        ''' documentId are not range-checked here.
        ''' </summary>
        Public Shared Function EmptyRecycleBin(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal userId As Integer, ByVal documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.EmptyRecycleBin(userId, documentId, pathListForDelete)
        End Function
        ''' <summary>
        ''' Takes the same arguments as EmptyRecycleBin but calls the provider's
        ''' GetPathListOnEmptyRecycleBin. The ByRef list carries the provider's result back to the
        ''' caller.
        ''' </summary>
        Public Shared Function GetPathListOnEmptyRecycleBin(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal userId As Integer, ByVal documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.GetPathListOnEmptyRecycleBin(userId, documentId, pathListForDelete)
        End Function
        ''' <summary>
        ''' Both lists are local to this Sub and go only to the provider, so the caller gets nothing
        ''' back from them.
        ''' </summary>
        Public Shared Sub EmptyTemplateRecycleBin(ByVal provider As GartaNia.Fundamentals.Model.Provider)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim docIdList As New GartaNiaObjectList(Of String)
            Dim directoryNamesList As New GartaNiaObjectList(Of String)

            provider.Document.EmptyTemplateRecycleBin(docIdList, directoryNamesList)
        End Sub
        ''' <summary>
        ''' Only the provider is checked; documentId goes to the provider as given.
        ''' </summary>
        Public Shared Function IsNativeDocument(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.IsNativeDocument(documentId)
        End Function
        Public Shared Function IsCreatedInDocumentStore(ByVal provider As Provider, ByVal documentId As Integer) As Boolean

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.IsCreatedInDocumentStore(documentId)
        End Function

        ''' <summary>
        ''' Checks every constrained argument before the single provider call. Both ids must be
        ''' above zero. The destination type must be File, FileFolder or Document. The merge action
        ''' must be UnKnown, NewMajorVersion or NewMinorVersion.
        ''' </summary>
        Public Shared Sub Move(ByVal provider As Provider, ByVal moveDocumentId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType, ByVal documentKey As String, ByVal destinationKey As String, ByVal mergeActionType As Enums.ActionType, ByVal cultureName As String, ByVal offlineState As Enums.OfflineState, ByVal emailGroupType As Enums.EmailGroupType)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If moveDocumentId <= 0 Then
                Throw New ArgumentOutOfRangeException("Movefileid", "Parameter must be greater than zero")
            End If
            If moveToId <= 0 Then
                Throw New ArgumentOutOfRangeException("Movetoid", "Parameter must be greater than zero")
            End If
            ' The non-short-circuit And evaluates all three comparisons, and the condition is true
            ' only when moveToNodeType matches none of the allowed values. For example,
            ' NodeType.Document passes, while any other type throws with its name in the message.
            If moveToNodeType <> Enums.NodeType.File And moveToNodeType <> Enums.NodeType.FileFolder And moveToNodeType <> Enums.NodeType.Document Then
                Throw New ArgumentOutOfRangeException("MoveToNodeType", String.Format("Parameter must be File or FileFolder or Document, it was called with NodeType {0}", moveToNodeType.ToString))
            End If
            ' Same pattern for the merge action. Any other ActionType, with its name in the
            ' message, throws before the provider is reached.
            If mergeActionType <> Enums.ActionType.UnKnown And mergeActionType <> Enums.ActionType.NewMajorVersion And mergeActionType <> Enums.ActionType.NewMinorVersion Then
                Throw New ArgumentOutOfRangeException("mergeActionType", String.Format("Parameter must be Unknown or NewMajorVersion or NewMinorVersion, it was called with ActionType {0}", mergeActionType.ToString))
            End If

            provider.Document.Move(moveDocumentId, moveToId, moveToNodeType, mergeActionType, cultureName, offlineState, emailGroupType)
        End Sub
        ''' <summary>
        ''' Only the template id is range-checked; moveToId and moveToNodeType are passed through
        ''' unchecked.
        ''' </summary>
        Public Shared Sub MoveTemplate(ByVal provider As Provider, ByVal moveTemplateId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If moveTemplateId <= 0 Then
                Throw New ArgumentOutOfRangeException("Movefileid", "Parameter must be greater than zero")
            End If

            provider.Document.MoveTemplate(moveTemplateId, moveToId, moveToNodeType)
        End Sub

        ''' <summary>
        ''' An id of 0 or below throws ArgumentOutOfRangeException carrying that value, so the
        ''' provider only ever receives positive ids from here.
        ''' </summary>
        Public Shared Function GetAttachmentCount(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If documentId <= 0 Then
                Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter haven't a value above 0")
            End If
            Return provider.Document.GetAttachmentCount(documentId)
        End Function
        ''' <summary>
        ''' Same positive-id rule as GetAttachmentCount. The TypeDelete value comes directly from
        ''' the provider.
        ''' </summary>
        Public Shared Function IsDeleted(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Document.TypeDelete
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If documentId <= 0 Then
                Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
            End If
            Return provider.Document.IsDeleted(documentId)
        End Function
        ''' <summary>
        ''' A Nothing or empty id string returns NotDeleted before the provider null check, so in
        ''' that case a Nothing provider does not throw. Any other string is passed unparsed, in
        ''' whatever format the provider's IsDeletedMultiple expects.
        ''' </summary>
        Public Shared Function IsDeletedMultiple(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal idListString As String) As Document.TypeDelete

            If String.IsNullOrEmpty(idListString) Then
                Return TypeDelete.NotDeleted
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.IsDeletedMultiple(idListString)
        End Function
        ''' <summary>
        ''' Writes the backing field _DocumentType directly rather than going through a property
        ''' setter.
        ''' </summary>
        Public Sub SetDocumentType(ByVal documentType As DocumentType)
            _DocumentType = documentType
        End Sub
        ''' <summary>
        ''' Reads the same backing field, so it reports True until SetDocumentType or other code
        ''' assigns _DocumentType.
        ''' </summary>
        Public Function IsDocumentTypeEmpty() As Boolean
            Return _DocumentType Is Nothing
        End Function
        ''' <summary>
        ''' Always passes String.Empty as the provider's second argument, so callers of this method
        ''' cannot supply that value.
        ''' </summary>
        Public Shared Function GetDocumentsByCheckBox(ByVal provider As Provider, ByVal FileNumber As String) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.GetDocumentsByCheckBox(FileNumber, String.Empty)
        End Function
        ''' <summary>
        ''' A Nothing, empty or whitespace-only id string does nothing. Any other string goes to
        ''' UpdateAllMarkedInLIst unparsed.
        ''' </summary>
        Public Shared Sub UpdateAllMarkedByIds(ByVal provider As Provider, ByVal documentIds As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If Not String.IsNullOrWhiteSpace(documentIds) Then
                provider.Document.UpdateAllMarkedInLIst(documentIds)
            End If
        End Sub
        ''' <summary>
        ''' Calls Save with a fixed flag pattern: the first six Booleans False and the next two
        ''' True. What each position means is defined by Save.
        ''' </summary>
        Public Sub CustomDataObjectSave() Implements Interfaces.Designer.ICustomData.CustomDataObjectSave

            Save(False, False, False, False, False, False, True, True)
        End Sub
        Public Sub CustomDataObjectSaveByUserId(ByVal userId As Integer) Implements Interfaces.Designer.ICustomData.CustomDataObjectSaveByUserId

            ' Starts with the same eight flags as CustomDataObjectSave, then adds two False flags,
            ' NoCopy for parts, another False, and finally the given userId.
            Save(False, False, False, False, False, False, True, True, False, False, Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, userId)
        End Sub
        ''' <summary>
        ''' Null check, then a straight delegation with fileTypeId and checkPermission.
        ''' </summary>
        Public Shared Function LoadReportTemplatesByFileTypeId(ByVal provider As Provider, ByVal fileTypeId As Integer, ByVal checkPermission As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadReportTemplatesByFileTypeId(fileTypeId, checkPermission)
        End Function
        ''' <summary>
        ''' Returns a dictionary keyed by Document whose value records where each template came
        ''' from. MRU entries are added first, then templates related to parentId and parentType.
        ''' </summary>
        Public Shared Function LoadProjectTemplates(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal loadOnlyDocx As Boolean) As GartaNiaDictionary(Of Document, TemplateLoadType)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim docList As New GartaNiaDictionary(Of Document, TemplateLoadType)

            ' 52923 Öppna lastanvända mallar
            Dim mruTemplates As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedTemplate) = Model.UsageLists.MostRecentlyUsedBaseItem.LoadMostRecentlyUsedTemplates(provider, 10, loadOnlyDocx)
            ' At most 10 most-recently-used templates are requested, filtered by loadOnlyDocx.
            ' Each one is converted to a Document and tagged TemplateLoadType.MRU.
            For Each template As Model.UsageLists.MostRecentlyUsedTemplate In mruTemplates
                docList.Add(ConvertMRUtoDocument(template), TemplateLoadType.MRU)
            Next

            ' Related templates are loaded with checkPermission False and the same loadOnlyDocx
            ' filter, and tagged RelatedToFileType.
            Dim docs1 As GartaNiaObjectList(Of Document) = LoadRelatedTemplates(provider, parentId, parentType, False, loadOnlyDocx)
            For Each template As Document In docs1
                docList.Add(template, TemplateLoadType.RelatedToFileType)
            Next

            ' This branch runs only for the web-service provider with a logged-in user. It writes
            ' each template's thumbnail and preview bytes to disk, then sets those properties to
            ' Nothing, so the returned dictionary no longer holds the image data.
            If TypeOf provider Is Model.Providers.WebService.Provider Then
                If provider.LoggedUserUsed Then
                    If docList IsNot Nothing AndAlso docList.Count > 0 Then
                        Dim myPath As String
                        For Each doc As Document In docList.Keys
                            ' The target path is plain string concatenation. Either
                            ' HomeImageDirectory must end with a separator or PathToThumbnail must
                            ' begin with one. For example, a directory "C:\img\" plus "t\1.png"
                            ' gives "C:\img\t\1.png".
                            myPath = provider.CurrentUser.HomeImageDirectory + doc.PathToThumbnail
                            Functions.File.SaveFile(doc.ThumbnailFileContent, myPath)
                            myPath = provider.CurrentUser.HomeImageDirectory + doc.PathToPreview
                            Functions.File.SaveFile(doc.PreviewFileContent, myPath)
                            doc.ThumbnailFileContent = Nothing
                            doc.PreviewFileContent = Nothing
                        Next
                        ' Runs once after every file has been written and all byte references
                        ' cleared, so the image buffers can be reclaimed.
                        GC.Collect()
                    End If
                End If
            End If

            Return docList
        End Function
        ''' <summary>
        ''' Copies display, file, lock, audit, link, publishing and signing fields from an MRU entry
        ''' into a new Document on the same provider. No provider call is made, so the result
        ''' reflects only what the MRU entry carried.
        ''' </summary>
        Public Shared Function CreateDocumentFromMruDocument(ByVal mruDocument As Model.UsageLists.MostRecentlyUsedDocument) As Document
            Dim oDoc As New Document(mruDocument.Provider)

            oDoc.DocumentTypeId = mruDocument.TypeId
            oDoc.DocumentTypeName = mruDocument.TypeName
            oDoc.Summary = mruDocument.Summary
            oDoc.Number = mruDocument.Number
            oDoc.CheckOutToId = mruDocument.CheckedOutToUserId
            oDoc.Extension = mruDocument.Extension
            oDoc.FileId = mruDocument.FileId
            oDoc.ReadOnlyExtension = mruDocument.ReadOnlyExtension
            oDoc.FileSize = mruDocument.FileSize
            oDoc.HasAttachment = mruDocument.HasAttachment
            oDoc.AttachmentCount = mruDocument.AttachmentCount

            oDoc.Locked = mruDocument.Locked
            oDoc.ParentFileIsLocked = mruDocument.ParentFileIsLocked

            ' DisplayName becomes Title and RecordId becomes Id, so the new object identifies the
            ' same record the MRU entry points to.
            oDoc.Title = mruDocument.DisplayName
            oDoc.Id = mruDocument.RecordId
            oDoc.ParentId = mruDocument.ParentId
            oDoc.ParentType = mruDocument.ParentType
            oDoc.PathToPreview = mruDocument.PathToPreview
            oDoc.PathToThumbnail = mruDocument.PathToThumbnail

            ' A new DocumentVersion is created only to carry the major and minor numbers, since
            ' the MRU entry has no version object of its own.
            oDoc.ActiveVersion = New DocumentVersion(mruDocument.Provider)
            oDoc.ActiveVersion.MajorVersion = mruDocument.MajorVersion
            oDoc.ActiveVersion.MinorVersion = mruDocument.MinorVersion

            oDoc.Created = mruDocument.Created
            oDoc.CreatedBy = mruDocument.CreatedBy
            oDoc.CreatedBy_DisplayName = mruDocument.CreatedBy_Name
            oDoc.LastEdited = mruDocument.LastEdited
            oDoc.LastEditedBy = mruDocument.LastEditedBy
            oDoc.LastEditedBy_DisplayName = mruDocument.LastEditedBy_Name
            oDoc.LinkType = mruDocument.LinkType
            oDoc.Published = mruDocument.Published
            oDoc.PublishedBy = mruDocument.PublishedBy
            oDoc.PublishedBy_DisplayName = mruDocument.PublishedBy_Name

            oDoc.DefaultNameFormat = mruDocument.DefaultNameFormat
            oDoc.CreationPath = mruDocument.CreationPath
            oDoc.Description = mruDocument.Description
            oDoc.AgendaItemId = mruDocument.AgendaItemId
            oDoc.SigningRoleTypeId = mruDocument.SigningRoleTypeId
            oDoc.SkipRequestSigningForm = mruDocument.SkipRequestSigningForm
            oDoc.SkipSigningMarkerEditor = mruDocument.SkipSigningMarkerEditor
            oDoc.SigningMessageId = mruDocument.SigningMessageId
            Return oDoc
        End Function

        ''' <summary>
        ''' Passes the template item to CreateDocumentFromMruDocument, which accepts it where a
        ''' MostRecentlyUsedDocument is expected. It then adds the template-only fields:
        ''' TemplatePath, the preview and thumbnail bytes, and AutomaticDiscardingCodeId.
        ''' </summary>
        Private Shared Function ConvertMRUtoDocument(ByVal mruItem As Model.UsageLists.MostRecentlyUsedTemplate) As Document
            Dim myTempDoc As New Document(mruItem.Provider)
            ' The bytes copied next are the ones LoadProjectTemplates later writes to disk and
            ' clears on the web-service provider.
            Dim oDoc As Document = CreateDocumentFromMruDocument(mruItem)

            oDoc.TemplatePath = mruItem.TemplatePath
            oDoc.PreviewFileContent = mruItem.PreviewFileContent
            oDoc.ThumbnailFileContent = mruItem.ThumbnailFileContent
            oDoc.AutomaticDiscardingCodeId = mruItem.AutomaticDiscardingCodeId

            Return oDoc
        End Function
        ''' <summary>
        ''' Null check, then delegation with fileTypeId and checkPermission.
        ''' </summary>
        Public Shared Function LoadRelatedTemplatesByFileTypeId(ByVal provider As Provider, ByVal fileTypeId As Integer, ByVal checkPermission As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadRelatedTemplatesByFileTypeId(fileTypeId, checkPermission)
        End Function
        ''' <summary>
        ''' LoadProjectTemplates calls this to fill its RelatedToFileType entries.
        ''' </summary>
        Public Shared Function LoadRelatedTemplates(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal checkPermission As Boolean, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadRelatedTemplates(parentId, parentType, loadOnlyDocx)
        End Function

        ''' <summary>
        ''' Takes no filter and returns the provider's LoadAllRelatedTemplates result unchanged.
        ''' </summary>
        Public Shared Function LoadAllRelatedTemplates(provider As Provider) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadAllRelatedTemplates()
        End Function

        ''' <summary>
        ''' Convenience overload that passes an empty extension filter and zero for both nodeId and
        ''' nodeType.
        ''' </summary>
        Public Shared Function LoadByTitle(ByVal provider As Provider, ByVal searchFor As String, ByVal templateOnly As Boolean, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Document)
            Return LoadByTitle(provider, searchFor, templateOnly, loadOnlyDocx, "", 0, 0)
        End Function
        ''' <summary>
        ''' Searches by title through the provider. Then, like LoadProjectTemplates, on the
        ''' web-service provider with a logged-in user it writes each result's thumbnail and preview
        ''' to the home image directory and clears the bytes.
        ''' </summary>
        Public Shared Function LoadByTitle(ByVal provider As Provider, ByVal searchFor As String, ByVal templateOnly As Boolean, ByVal loadOnlyDocx As Boolean, extensionFilterString As String, ByVal nodeId As Integer, ByVal nodeType As Enums.NodeType) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim docList As GartaNiaObjectList(Of Document) = provider.Document.LoadByTitle(searchFor, templateOnly, loadOnlyDocx, extensionFilterString, nodeId, nodeType)
            ' A Nothing or empty result skips all file writes and is returned as the provider gave
            ' it.
            If TypeOf provider Is Model.Providers.WebService.Provider Then
                If provider.LoggedUserUsed Then
                    If docList IsNot Nothing AndAlso docList.Count > 0 Then
                        Dim myPath As String
                        For Each doc As Document In docList
                            myPath = provider.CurrentUser.HomeImageDirectory + doc.PathToThumbnail
                            Functions.File.SaveFile(doc.ThumbnailFileContent, myPath)
                            myPath = provider.CurrentUser.HomeImageDirectory + doc.PathToPreview
                            Functions.File.SaveFile(doc.PreviewFileContent, myPath)
                            doc.ThumbnailFileContent = Nothing
                            doc.PreviewFileContent = Nothing
                        Next
                        GC.Collect()
                    End If
                End If
            End If
            Return docList
        End Function

        ''' <summary>
        ''' Saves PDF for version
        ''' </summary>
        ''' <param name="HDPath">The path on the client to the source file</param>
        ''' <param name="DSContentPath">The Path on the Document Store</param>
        ''' <returns>An error message, if any</returns>
        ''' <remarks>
        ''' PDF is always created even if settings exist to do otherwise
        ''' </remarks>
        Public Function SavePDFForVersion(ByVal HDPath As String, ByVal DSContentPath As String) As String
            ' Only WebService.ServerException is intercepted here; any other exception propagates
            ' as thrown.
            Try
                Return Provider.Document.SavePDFForVersion(Me.Id, HDPath, DSContentPath)
            Catch ex As WebService.ServerException
                ' AndAlso binds tighter than OrElse, so the test reads as (SoapException with
                ' "System.TimeoutException" in the message) or (WebException with "timed out" in
                ' the message). On a match, the exception's cpn type and message are rewritten in
                ' place and the same object is thrown.
                If ex.cpn.ExceptionType = "SoapException" AndAlso ex.Message.Contains("System.TimeoutException") _
                  OrElse ex.cpn.ExceptionType = "WebException" AndAlso ex.Message.Contains("timed out") Then
                    'Exchange default Soap- or WebException with a more informative text and throw it.
                    Dim newMessage As String = Label.GetLabel("@General_DocumentTooBig")
                    ex.cpn.ExceptionType = "ConversionServerException"
                    ex.cpn.Message = newMessage
                    Throw ex
                Else
                    ' A ServerException that does not match the timeout test is rethrown with its
                    ' original type and message.
                    Throw ex
                End If
            End Try
        End Function
        ''' <summary>
        ''' Gets PDF for version
        ''' </summary>
        ''' <param name="HDPath">The path on the client</param>
        ''' <returns>An error message, if any</returns>
        ''' <remarks>
        ''' Fethes PDF without regard to settings, i.e. PDF is retrieved even if settings tell otherwise.
        ''' </remarks>
        Public Function GetPDFForVersion(ByVal HDPath As String, ByVal showProgress As Action(Of String)) As String

            ' Whatever sits at HDPath is deleted first, so any file found there afterwards comes
            ' from this call.
            Try
                'Delete file firts if it already exists
                Functions.File.DeleteFile(HDPath, "")

                ' With a logged-in user, the PDF's document-store path is resolved and downloaded
                ' through DocumentContent.GetContent with progress reporting, and a False result
                ' returns a fixed error string. On success this branch reaches the end of the
                ' function and returns Nothing, meaning no error. Without a logged-in user, the
                ' provider fetches the PDF itself.
                If Provider.LoggedUserUsed Then
                    Dim DSContentPath As String = Me.GetPDFForVersionDSPath()

                    If DocumentContent.GetContent(Provider, DSContentPath, HDPath, showProgress, Nothing) = False Then
                        Return "Problems getting PDF from Document store"
                    End If
                Else
                    Return Provider.Document.GetPDFForVersion(Me.Id, HDPath)
                End If

            Catch ex As WebService.ServerException
                ' Same timeout rewrite as in SavePDFForVersion.
                If ex.cpn.ExceptionType = "SoapException" AndAlso ex.Message.Contains("System.TimeoutException") _
                  OrElse ex.cpn.ExceptionType = "WebException" AndAlso ex.Message.Contains("timed out") Then
                    'Exchange default Soap- or WebException with a more informative text and throw it.
                    Dim newMessage As String = Label.GetLabel("@General_DocumentTooBig")
                    ex.cpn.ExceptionType = "ConversionServerException"
                    ex.cpn.Message = newMessage
                    Throw ex
                Else
                    Throw ex
                End If
            End Try

        End Function
        ''' <summary>
        ''' GetPDFForVersion uses this for the logged-in-user download path; the provider resolves
        ''' it from this document's Id.
        ''' </summary>
        Public Function GetPDFForVersionDSPath() As String
            Return Provider.Document.GetPDFForVersionDSPath(Me.Id)
        End Function
        ''' <summary>
        ''' Asks the provider about this document's Id; no local state is consulted.
        ''' </summary>
        Public Function IsConvertedToPdf() As Boolean
            Return Provider.Document.IsConvertedToPdf(Me.Id)
        End Function
        ''' <summary>
        ''' Wraps this single document in a one-element DocumentKey list built from Id, the given
        ''' key and Title. It then reuses ArchiveToZipMultiple, so single and multiple archiving
        ''' share the same timeout handling.
        ''' </summary>
        Public Function ArchiveToZip(ByVal destinationFileName As String, ByVal key As String) As String
            Dim idList As New GartaNiaObjectList(Of Model.DocumentKey)

            idList.Add(DocumentKey.Create(Provider, Me.Id, key, Me.Title))
            Return ArchiveToZipMultiple(Provider, idList, destinationFileName)

        End Function

        Public Shared Function ArchiveToZipMultiple(ByVal provider As Provider, ByVal idList As GartaNiaObjectList(Of DocumentKey), ByVal destinationFileName As String) As String
            Try
                Return provider.Document.ArchiveToZip(idList, destinationFileName)

            Catch ex As WebService.ServerException
                If ex.cpn.ExceptionType = "SoapException" AndAlso ex.Message.Contains("System.TimeoutException") _
                  OrElse ex.cpn.ExceptionType = "WebException" AndAlso ex.Message.Contains("timed out") Then
                    'Exchange default Soap- or WebException with a more informative text and throw it.
                    Dim newMessage As String = Label.GetLabel("@General_DocumentTooBig")
                    ex.cpn.ExceptionType = "ConversionServerException"
                    ex.cpn.Message = newMessage
                    Throw ex
                Else
                    Throw ex
                End If
            End Try
        End Function
        ''' <summary>
        ''' Nothing or empty returns False. Otherwise the extension is lower-cased before the
        ''' lookup, so ".PDF" and ".pdf" check the same entry in AllowedToConvertToPdf.
        ''' </summary>
        Public Shared Function ConvertToPdfAllowed(extension As String) As Boolean
            If String.IsNullOrEmpty(extension) Then Return False
            Return AllowedToConvertToPdf.Contains(extension.ToLower())
        End Function
        ''' <summary>
        ''' Same as ConvertToPdfAllowed, but checks the AllowedToConvertToPdfInWeb list.
        ''' </summary>
        Public Shared Function ConvertToPdfAllowedInWeb(extension As String) As Boolean
            If String.IsNullOrEmpty(extension) Then Return False
            Return AllowedToConvertToPdfInWeb.Contains(extension.ToLower())
        End Function
        ''' <summary>
        ''' True only when the lower-cased extension equals LetterMergeDocument_Extension. The
        ''' constant is compared as it stands, so it can only match if it is itself lower case.
        ''' </summary>
        Public Shared Function ConvertToXmlAllowed(extension As String) As Boolean
            Dim rtn As Boolean = False
            If String.IsNullOrEmpty(extension) Then Return False
            extension = extension.ToLower()
            If extension = LetterMergeDocument_Extension Then
                rtn = True
            Else
                rtn = False
            End If
            Return rtn
        End Function
        ''' <summary>
        ''' Only ".pdf" in any casing qualifies. For example, ".PDF" becomes ".pdf" and returns
        ''' True, while ".tif" returns False.
        ''' </summary>
        Public Shared Function ConvertToTifAllowed(ByVal extension As String) As Boolean

            Dim rtn As Boolean = False
            If String.IsNullOrEmpty(extension) Then Return False
            extension = extension.ToLower()
            If extension = ".pdf" Then
                rtn = True
            End If
            Return rtn
        End Function
        ''' <summary>
        ''' Recognizes only .doc, .xls and .ppt. The input is lower-cased without a Nothing check,
        ''' so callers must pass a non-Nothing extension.
        ''' </summary>
        Public Shared Function ConvertToOffice2007Allowed(extension As String) As Boolean

            Dim rtn As Boolean = False

            extension = extension.ToLower()
            If extension = ".doc" Then
                rtn = True
            ElseIf extension = ".xls" Then
                rtn = True
            ElseIf extension = ".ppt" Then
                rtn = True
            End If

            Return rtn
        End Function
        ''' <summary>
        ''' After lower-casing, True for LetterMergeDocument_Extension, ".docm", ".xlsx" and
        ''' ExcelReferencedMacroDocument_Extension. Like ConvertToOffice2007Allowed, it needs a
        ''' non-Nothing extension.
        ''' </summary>
        Public Shared Function ImplementingMSOPpropertiesAllowed(extension As String) As Boolean

            Dim rtn As Boolean = False

            extension = extension.ToLower()
            If extension = LetterMergeDocument_Extension OrElse extension = ".docm" Then
                rtn = True
            ElseIf extension = ".xlsx" OrElse extension = ExcelReferencedMacroDocument_Extension Then
                rtn = True
            End If

            Return rtn
        End Function

        ''' <summary> 
        ''' If basic settings is set to use extensions then show extension. 
        ''' </summary> 
        Public Shared Function NeedShowExtension(ByVal extension As String) As Boolean
            ' Only extensions that DocumentExtension.GetFileType classifies as NodeType.Document
            ' can return True. For those, the user-level UseExtensions setting decides, and only
            ' Yes gives True.
            Dim Result As Boolean = False
            If DocumentExtension.GetFileType(extension) = GartaNia.Fundamentals.Enums.NodeType.Document Then
                ' The setting's Value is cast to DropDownValueNew and indexed by
                ' TypeSetting.UserSetting. If the stored value has another type, CType throws
                ' InvalidCastException.
                Dim settingValue As Setting.SettingDropDownItemNew = CType(Settings.AllSettings(Setting.SettingEnum.UseExtensions).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting)
                If settingValue = Setting.SettingDropDownItemNew.Yes Then
                    Result = True
                End If
            End If
            Return Result
        End Function

        ''' <summary> 
        ''' Makes a copy of the object. 
        ''' </summary> 
        Public Function CustomClone() As Document
            ' Copies a fixed set of identity, type, phrase-merge, link, audit, check-out and
            ' DateTaken fields into a new Document on the same provider. Every member not assigned
            ' here keeps the constructor's value, unlike CloneDocument, which copies every field.
            Dim myNewDoc As New Document(Provider)
            myNewDoc.Id = Id
            myNewDoc.FileId = FileId
            myNewDoc.ParentId = ParentId
            myNewDoc.ParentType = ParentType
            myNewDoc.Number = Number
            myNewDoc.Type = Type
            myNewDoc.DocumentStoreId = DocumentStoreId
            myNewDoc.DocumentTypeId = DocumentTypeId
            myNewDoc.Name = Name
            myNewDoc.Title = Title
            myNewDoc.PhraseMergeType = PhraseMergeType
            myNewDoc.PhraseMergeCustomFieldId = PhraseMergeCustomFieldId
            myNewDoc.PhraseMergeCustomFieldValueString = PhraseMergeCustomFieldValueString
            myNewDoc.Extension = Extension
            myNewDoc.NearestOUName = NearestOUName
            myNewDoc.Link = Link
            myNewDoc.LinkType = LinkType
            myNewDoc.Deleted = Deleted
            myNewDoc.Created = Created
            myNewDoc.CreatedBy = CreatedBy
            myNewDoc.LastEdited = LastEdited
            myNewDoc.LastEditedBy = LastEditedBy
            myNewDoc.Published = Published
            myNewDoc.PublishedBy = PublishedBy
            myNewDoc.CheckOutToId = CheckOutToId
            myNewDoc.CheckOutPath = CheckOutPath
            myNewDoc.DateTaken = DateTaken

            Return myNewDoc
        End Function

        ''' <summary> 
        ''' Clones the document. 
        ''' </summary> 
        Public Function CloneDocument() As Document
            ' MemberwiseClone makes a shallow copy, so reference-type fields, the provider
            ' included, are shared with the original. A caller that needs a separate web-service
            ' provider can follow up with CloneProvider.
            Return DirectCast(Me.MemberwiseClone(), Document)
        End Function

        ''' <summary>
        ''' Replaces _Provider with a clone only when it is the web-service provider; any other
        ''' provider type is left in place and stays shared.
        ''' </summary>
        Public Sub CloneProvider()
            If TypeOf Provider Is Model.Providers.WebService.Provider Then
                _Provider = DirectCast(Provider, Model.Providers.WebService.Provider).Clone()
            End If
        End Sub
        ''' <summary>
        ''' Picks the setting by substring. Any extension containing "doc" (for example ".docx" or
        ''' ".DOCM") uses ConvertDocumentsToPdfA1, and any containing "ppt" (for example ".pptx")
        ''' uses ConvertPresentationsToPdfA1. Anything else returns False without reading settings.
        ''' </summary>
        Public Shared Function UsePdfARatherThanPfd(extension As String) As Boolean
            Dim result As Boolean = False
            Dim settingType As Setting.SettingEnum
            ' Since "doc" is tested first, an extension containing both substrings is treated as a
            ' document.
            If extension.ToLower().Contains("doc") Then
                settingType = Setting.SettingEnum.ConvertDocumentsToPdfA1
            ElseIf extension.ToLower().Contains("ppt") Then
                settingType = Setting.SettingEnum.ConvertPresentationsToPdfA1
            Else
                Return False
            End If

            ' The user-level value of the chosen setting is read, and only Yes gives True.
            Dim settingValue As Setting.SettingDropDownItemNew = CType(Settings.AllSettings(settingType).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting)
            If settingValue = Setting.SettingDropDownItemNew.Yes Then
                result = True
            End If
            Return result
        End Function
        ''' <summary>
        ''' Returns ExportItem.HeadingOnWord as an Integer when the user-level
        ''' IncludeStructureNameAsHeading setting is Yes, and 0 otherwise.
        ''' </summary>
        Public Shared Function GetExportItem() As Integer
            Dim toExport As Integer = 0

            Dim settingWordDDI As Setting.SettingDropDownItemNew = CType(Settings.AllSettings(Setting.SettingEnum.IncludeStructureNameAsHeading).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting)
            If (settingWordDDI = Setting.SettingDropDownItemNew.Yes) Then
                toExport = ExportItem.HeadingOnWord
            Else
                toExport = 0
            End If
            Return toExport
        End Function
        ''' <summary>
        ''' Same pattern for IncludeBookmarkEx: ExportItem.RefreshBEX when the user-level value is
        ''' Yes, and 0 otherwise.
        ''' </summary>
        Public Shared Function ConvertToPdfIncludingBookmarks() As Integer
            Dim refreshBEX As Integer = 0
            Dim refreshBEXDDI As Setting.SettingDropDownItemNew = CType(Settings.AllSettings(Setting.SettingEnum.IncludeBookmarkEx).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting)
            If (refreshBEXDDI = Setting.SettingDropDownItemNew.Yes) Then
                refreshBEX = ExportItem.RefreshBEX
            Else
                refreshBEX = 0
            End If
            Return refreshBEX
        End Function
        Public Sub DeleteAllVersions(ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean, ByVal encryptContractId As Integer, ByVal oldKey As String, ByVal newKey As String)
            ' Passes Provider.CurrentUser.RealHomeDirectory along with the document's Id, so a
            ' current user must be set on the provider when this is called.
            Provider.Document.DeleteAllVersions(Me.Id, actionType, keepDocumentCheckedOut, encryptContractId, oldKey, newKey, Provider.CurrentUser.RealHomeDirectory)
        End Sub

        ''' <summary>
        ''' On the web-service provider with a logged-in user, images arrive as name-to-bytes pairs
        ''' and each is written to HomeImageDirectory plus its name. That branch always returns
        ''' False, however many files were saved. In every other case the provider's own copy method
        ''' runs and its result is returned.
        ''' </summary>
        Public Shared Function CopyThumbnailsAndPreviewsToHomeDirectory(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If TypeOf provider Is Model.Providers.WebService.Provider Then
                If provider.LoggedUserUsed Then
                    Dim dict As GartaNiaDictionary(Of String, Byte())
                    ' A load failure is logged through LogFromClient and not rethrown. dict then
                    ' stays Nothing, so the write loop is skipped and the method still returns
                    ' False.
                    Try
                        dict = provider.Document.LoadThumbnailsAndPreviews(documentId)
                    Catch ex As Exception
                        Model.Log.LogException.LogFromClient(provider, ex.ToString(), True)
                    End Try
                    If dict IsNot Nothing Then
                        For Each imageName As String In dict.Keys
                            ' Entries with an empty name or Nothing bytes are skipped instead of
                            ' written.
                            If Not String.IsNullOrEmpty(imageName) AndAlso dict(imageName) IsNot Nothing Then
                                Dim myPath As String = provider.CurrentUser.HomeImageDirectory + imageName
                                Functions.File.SaveFile(dict(imageName), myPath)
                            End If
                        Next
                        ' The dictionary reference is dropped before GC.Collect so the image
                        ' buffers can be collected.
                        dict = Nothing
                        GC.Collect()
                    End If
                    Return False
                End If
            End If
            Return provider.Document.CopyThumbnailsAndPreviewsToHomeDirectory(documentId)
        End Function
        ''' <summary>
        ''' Same flow as CopyThumbnailsAndPreviewsToHomeDirectory, but it loads and writes only
        ''' thumbnails; outside the logged-in web-service case, the provider's thumbnail copy method
        ''' decides the result.
        ''' </summary>
        Public Shared Function CopyThumbnailsToHomeDirectory(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If TypeOf provider Is Model.Providers.WebService.Provider Then
                If provider.LoggedUserUsed Then
                    Dim dict As GartaNiaDictionary(Of String, Byte())
                    Try
                        ' A failure here is logged and swallowed, just as in the combined method.
                        dict = provider.Document.LoadThumbnails(documentId)
                    Catch ex As Exception
                        Model.Log.LogException.LogFromClient(provider, ex.ToString(), True)
                    End Try
                    If dict IsNot Nothing Then
                        For Each imageName As String In dict.Keys
                            If Not String.IsNullOrEmpty(imageName) AndAlso dict(imageName) IsNot Nothing Then
                                Dim myPath As String = provider.CurrentUser.HomeImageDirectory + imageName
                                Functions.File.SaveFile(dict(imageName), myPath)
                            End If
                        Next
                        dict = Nothing
                        GC.Collect()
                    End If
                    Return False
                End If
            End If
            Return provider.Document.CopyThumbnailsToHomeDirectory(documentId)
        End Function
        ''' <summary>
        ''' Same flow again, limited to previews through LoadPreviews and the provider's
        ''' CopyPreviewsToHomeDirectory.
        ''' </summary>
        Public Shared Function CopyPreviewsToHomeDirectory(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If TypeOf provider Is Model.Providers.WebService.Provider Then
                If provider.LoggedUserUsed Then
                    Dim dict As GartaNiaDictionary(Of String, Byte())
                    Try
                        dict = provider.Document.LoadPreviews(documentId)
                    Catch ex As Exception
                        Model.Log.LogException.LogFromClient(provider, ex.ToString(), True)
                    End Try
                    If dict IsNot Nothing Then
                        For Each imageName As String In dict.Keys
                            If Not String.IsNullOrEmpty(imageName) AndAlso dict(imageName) IsNot Nothing Then
                                Dim myPath As String = provider.CurrentUser.HomeImageDirectory + imageName
                                Functions.File.SaveFile(dict(imageName), myPath)
                            End If
                        Next
                        dict = Nothing
                        GC.Collect()
                    End If
                    Return False
                End If
            End If
            Return provider.Document.CopyPreviewsToHomeDirectory(documentId)
        End Function
        ''' <summary>
        ''' Unlike the copy methods, this has no web-service branch; deletion always goes through
        ''' the provider.
        ''' </summary>
        Public Shared Sub DeleteThumbnailsFromHomeDirectory(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Document.DeleteThumbnailsFromHomeDirectory(documentId)
        End Sub

        ''' <summary>
        ''' documentId and key go to the provider unchecked, and the size it reports is returned as
        ''' a Long.
        ''' </summary>
        Public Shared Function GetDocumentSize(ByVal provider As Provider, documentId As Integer, key As String) As Long
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.GetDocumentSize(documentId, key)
        End Function

    End Class
End Namespace
