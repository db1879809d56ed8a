' Holds the shared entry points and stored properties of the Document model. The static Load
' methods check their arguments, pass the work to provider.Document, and usually replace a Nothing
' result with an empty list so callers can iterate at once. When the provider is the web-service
' kind, LoadById and LoadByOneDriveIds run the query on a clone and dispose the clone afterwards,
' so the caller's provider is left as it was. The property region keeps each value in a private
' field. Several getters fill or refresh that field when read: FileSize from LatestVersion,
' SearchData through the provider, and FileStatusModel whenever the FileStatus number changes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Functions.String
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Web.Ajax
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports SigningEnums

Namespace Model

    <Analized>
    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData, IEditableObject, IObjectWithParts, IObjectWithPermissions, IObjectWithOffline, Interfaces.IAddigionalLogArgumentsSupport, IObjectWithConversations

#Region " Properties "
        ''' <summary>
        ''' Named result codes declared next to FindExecutable. They are Int64 so they compare
        ''' directly with that function's Long return value without conversion.
        ''' </summary>
        Private Const ERROR_FILE_NO_ASSOCIATION As Int64 = 31
        Private Const ERROR_FILE_NOT_FOUND As Int64 = 2
        Private Const ERROR_PATH_NOT_FOUND As Int64 = 3
        Private Const ERROR_FILE_SUCCESS As Int64 = 32
        Private Const ERROR_BAD_FORMAT As Int64 = 11

        ''' <summary>
        ''' Negative sentinel id. LoadById rejects every id below zero, so this value can never
        ''' collide with the id of a stored document.
        ''' </summary>
        Public Const ID_CAN_NOT_CREATE_ANY_VERSION As Int32 = -2

        ''' <summary>
        ''' Letter merge sources and Excel-referenced documents share the same workbook extension,
        ''' so a comparison against either constant matches the same files.
        ''' </summary>
        Public Const LetterMergeSourceDocument_Extension = ".xlsx"
        Public Const ExcelReferencedDocument_Extension = ".xlsx"
        Public Const GARTANIA_DOCUMENT_EXTENSION As String = ".dno"

        ''' <summary>
        ''' Nothing for a DateTime is its default value, DateTime.MinValue, so this constant equals
        ''' the value of an unset date field rather than a null reference.
        ''' </summary>
        Public Const NULL_DATETIME As DateTime = Nothing

        ''' <summary>
        ''' Ansi marshalling sends the strings as single-byte text to the A entry point. The
        ''' function writes the found executable path into sResult, so the caller must pass a string
        ''' already sized to hold it. The return is declared Long, which is 64-bit in VB.NET.
        ''' </summary>
        Private Declare Ansi Function FindExecutable Lib "shell32" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal sResult As String) As Long

        ''' <summary>
        ''' Binds a new instance to the given provider; all loading and saving of that instance
        ''' later goes through this provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As Document
            Return New Document(provider)
        End Function

        ''' <summary>
        ''' The optional flags pass through unchanged to the provider's LoadById and decide what is
        ''' fetched and logged along with the document. A Nothing return means id 0 was asked for,
        ''' or the provider found nothing.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer, _
                                        Optional ByVal isLoadParts As Boolean = False, _
                                        Optional logViewProperties As Boolean = False, Optional logViewContent As Boolean = False, _
                                        Optional loadAllProperties As Boolean = False, _
                                        Optional loadMailList As Boolean = False, Optional loadKeyWords As Boolean = False, _
                                        Optional loadConversations As Boolean = False) As Document

            ' This check runs before the provider null check, so LoadById(Nothing, 0) quietly
            ' returns Nothing instead of throwing ArgumentNullException.
            If id = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' At this point id is never 0, so only negative ids reach this throw. For example, -5
            ' raises ArgumentOutOfRangeException under the name documentId.
            If id <= 0 Then
                Throw New ArgumentOutOfRangeException("documentId", id, "The parameter has the value of 0 or below")
            End If

            Dim document As Document

            Dim storeSpecificProvider As Provider = Nothing
            ' A web-service provider is cloned so this load runs on its own instance. Any other
            ' provider type is used as it is, and the Finally block below then has nothing to
            ' dispose.
            If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                storeSpecificProvider = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
            Else
                storeSpecificProvider = provider
            End If
            Try
                ' The else branch only runs if Clone gave back Nothing; it then falls back to the
                ' caller's provider.
                If storeSpecificProvider IsNot Nothing Then
                    document = storeSpecificProvider.Document.LoadById(id, isLoadParts, logViewProperties, logViewContent, loadAllProperties, loadMailList, loadKeyWords, loadConversations)
                Else
                    document = provider.Document.LoadById(id, isLoadParts, logViewProperties, logViewContent, loadAllProperties, loadMailList, loadKeyWords, loadConversations)
                End If
            Finally
                ' Only the clone is disposed. The reference comparison makes sure the caller's own
                ' provider is never disposed here, even when the load throws.
                If storeSpecificProvider IsNot Nothing AndAlso storeSpecificProvider IsNot provider Then
                    storeSpecificProvider.Dispose()
                End If
            End Try
            storeSpecificProvider = Nothing


            ' Collections are created empty so callers can enumerate them without null checks.
            ' Parts and journal items are ensured only when isLoadParts was requested, but
            ' conversation items are ensured for every loaded document.
            If document IsNot Nothing Then
                If isLoadParts Then
                    If document._Parts Is Nothing Then
                        document._Parts = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
                    End If
                    If document._JournalItems Is Nothing Then
                        document._JournalItems = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
                    End If
                End If
                If document._ConversationItems Is Nothing Then
                    document._ConversationItems = New GartaNiaObjectList(Of Conversation)
                End If
            End If
            Return document
        End Function

        ''' <summary>
        ''' Validates and forwards a paged list query. documentCountFromStartRow is ByRef, so the
        ''' count the provider writes reaches the caller through the same variable.
        ''' </summary>
        Public Shared Function LoadDocumentListWebPartDocumentsByParent(ByVal provider As Provider, _
                                                                        ByVal parentId As Integer, ByVal parentType As NodeType, _
                                                                        ByVal loadDocumentContent As Boolean, _
                                                                        ByVal numberOfEntries As Integer, _
                                                                        ByVal startRowDocumentId As Integer, _
                                                                        ByVal orderBy As DocumentListWebPartOrderBy, _
                                                                        ByRef documentCountFromStartRow As Integer, _
                                                                        ByVal publishedDocumentsOnly As Boolean, _
                                                                        ByVal includeFileSubNodesDocuments As Boolean, _
                                                                        ByVal sortOrder As DocumentListWebPartSortOrder) _
          As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Zero and negative parent ids are rejected before any provider call, for example
            ' parentId 0 throws with the name ParentId.
            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("ParentId", parentId, "The parameter has the value of 0 or below")
            End If

            Return provider.Document.LoadDocumentListWebPartDocumentsByParent(parentId, parentType, _
                                                            loadDocumentContent, numberOfEntries, startRowDocumentId, _
                                                            orderBy, documentCountFromStartRow, publishedDocumentsOnly, _
                                                            includeFileSubNodesDocuments, sortOrder)
        End Function
        ''' <summary>
        ''' Loads the Documents checked out from the WebClient
        ''' </summary>
        Public Shared Function LoadCheckedOutFromWebClient(ByVal provider As Provider, ByVal userId As Integer, ByRef TotalCheckedOutDocumentsCount As Integer) As GartaNiaObjectList(Of Document)
            ' No check is made on userId; any value goes straight to the provider, which also
            ' fills TotalCheckedOutDocumentsCount through ByRef.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return provider.Document.LoadCheckedOutFromWebClient(userId, TotalCheckedOutDocumentsCount)
        End Function

        ''' <summary>
        ''' Sends the ids to the provider as one comma-joined string. documentIdList must not be
        ''' Nothing, because For Each over Nothing throws.
        ''' </summary>
        Public Shared Function LoadDocumentListByDocumentIds(ByVal provider As Provider, ByVal documentIdList As GartaNiaObjectList(Of Integer), ByVal loadDocumentContent As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Dim idList As New GartaNiaObjectList(Of String)

            ' Each id is turned into text with ToString. For example, the ids 5, 12 and 40 become
            ' "5", "12" and "40".
            For Each id As Integer In documentIdList
                idList.Add(id.ToString)
            Next

            ' The join gives "5,12,40" for the example above. An empty list gives an empty string,
            ' which is still passed to the provider.
            Dim idStringList As String = String.Join(",", idList.ToArray)

            Return provider.Document.LoadDocumentListByDocumentIds(idStringList, loadDocumentContent)
        End Function

        Public Shared Function LoadDocumentListByParentId(ByVal provider As Provider, ByVal parentId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter haven't a value above 0")
            End If
            Return provider.Document.LoadDocumentListByParentId(parentId)
        End Function

        ''' <summary>
        ''' The fileId check throws with the name parentId, not fileId, so handlers that match on
        ''' ParamName must expect parentId.
        ''' </summary>
        Public Shared Function LoadAllOnlineDocumentsInFile(ByVal provider As Provider, ByVal fileId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            If fileId <= 0 Then
                Throw New ArgumentOutOfRangeException("parentId", fileId, "The parameter haven't a value above 0")
            End If
            Return provider.Document.LoadAllOnlineDocumentsInFile(fileId)
        End Function

        ''' <summary>
        ''' Unlike its siblings, this method does not range-check fileId, and the provider decides
        ''' what a zero or negative id returns.
        ''' </summary>
        Public Shared Function LoadAllMarkedOfflineInFile(ByVal provider As Provider, ByVal fileId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            ' A first failure of any kind is swallowed, and the same call is made once more. If
            ' the second attempt also throws, that exception reaches the caller.
            Try
                Return provider.Document.LoadAllMarkedOfflineInFile(fileId)
            Catch
                Return provider.Document.LoadAllMarkedOfflineInFile(fileId)
            End Try
        End Function

        ''' <summary>
        ''' No range check on templateFolderId. checkPermissions is passed through so the provider
        ''' decides whether permission filtering applies.
        ''' </summary>
        Public Shared Function LoadTemplatesByParentId(ByVal provider As Provider, ByVal templateFolderId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadTemplatesByParentId(templateFolderId, checkPermissions)
        End Function

        ''' <summary>
        ''' selectOnlyConvertibleToOffice2007 and startLastEditedDate are filters applied by the
        ''' provider. This method only validates the parent and normalises the result.
        ''' </summary>
        Public Shared Function LoadDocumentsByParent(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal selectOnlyConvertibleToOffice2007 As Boolean, ByVal startLastEditedDate As Date) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter haven't a value above 0")
            End If
            Dim documents As GartaNiaObjectList(Of Document) = provider.Document.LoadDocumentsByParent(parentId, parentType, selectOnlyConvertibleToOffice2007, startLastEditedDate)
            ' A Nothing result from the provider becomes an empty list, so callers never need a
            ' null check on this return.
            If documents Is Nothing Then
                documents = New GartaNiaObjectList(Of Document)
            End If
            Return documents
        End Function

        ''' <summary>
        ''' documentCount goes to the provider unchecked; the same empty-list normalisation as the
        ''' other list loaders applies.
        ''' </summary>
        Public Shared Function LoadNativeDocumentsByParent(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal documentCount As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter haven't a value above 0")
            End If
            Dim documents As GartaNiaObjectList(Of Document) = provider.Document.LoadNativeDocumentsByParent(parentId, parentType, documentCount)
            If documents Is Nothing Then
                documents = New GartaNiaObjectList(Of Document)
            End If
            Return documents
        End Function

        ''' <summary>
        ''' Takes no filter arguments; the provider decides which deleted native documents are
        ''' returned, and Nothing becomes an empty list.
        ''' </summary>
        Public Shared Function LoadDeletedNativeDocuments(ByVal provider As Provider) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim documents As GartaNiaObjectList(Of Document) = provider.Document.LoadDeletedNativeDocuments()
            If documents Is Nothing Then
                documents = New GartaNiaObjectList(Of Document)
            End If
            Return documents

        End Function

        ''' <summary>
        ''' Loads deleted agenda items as Document objects, with Nothing from the provider turned
        ''' into an empty list.
        ''' </summary>
        Public Shared Function LoadDeletedAgendaItems(ByVal provider As Provider) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim documents As GartaNiaObjectList(Of Document) = provider.Document.LoadDeletedAgendaItems()
            If documents Is Nothing Then
                documents = New GartaNiaObjectList(Of Document)
            End If
            Return documents
        End Function

        ''' <summary>
        ''' Paging works like the web part loader: numberOfEntries and startRowDocumntId pick the
        ''' page, and documentCountFromStartRow comes back ByRef. The default fileFolderId of 0 is
        ''' passed on unchanged.
        ''' </summary>
        Public Shared Function LoadStreamDocumentsByParent(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType, ByVal numberOfEntries As Integer, ByVal startRowDocumntId As Integer, ByRef documentCountFromStartRow As Integer, Optional fileFolderId As Integer = 0) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter haven't a value above 0")
            End If
            Dim documents As GartaNiaObjectList(Of Document) = provider.Document.LoadStreamDocumentsByParent(parentId, parentType, numberOfEntries, startRowDocumntId, documentCountFromStartRow, fileFolderId)

            If documents Is Nothing Then
                documents = New GartaNiaObjectList(Of Document)
            End If
            Return documents
        End Function

        ''' <summary>
        ''' The static form takes any documentId without a range check. The instance form below uses
        ''' this document's own Id and Provider.
        ''' </summary>
        Public Shared Function LoadLetterMergeSource(ByVal provider As Provider, ByVal documentId As Integer) As Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadLetterMergeSource(documentId)
        End Function

        ''' <summary>
        ''' Relies on the instance's Provider being set, because there is no null check on this
        ''' path.
        ''' </summary>
        Public Function LoadLetterMergeSource() As Document
            Return Provider.Document.LoadLetterMergeSource(Me.Id)
        End Function

        ''' <summary>
        ''' Resolves the document attached to a web comment; the attachment id is passed unchecked
        ''' to the provider.
        ''' </summary>
        Public Shared Function LoadByWebCommentAttachmentId(ByVal provider As Provider, ByVal webCommentAttachmentId As Integer) As Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Document.LoadByWebCommentAttachmentId(webCommentAttachmentId)
        End Function

        ''' <summary>
        ''' oneDriveIds is one string given to the provider as it is. A Nothing or empty string
        ''' skips the provider entirely and returns an empty list.
        ''' </summary>
        Public Shared Function LoadByOneDriveIds(provider As Provider, oneDriveIds As String) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Declared without a value, so it stays Nothing when oneDriveIds is empty, and the
            ' check further down then replaces it with an empty list.
            Dim list As GartaNiaObjectList(Of Document)
            If Not String.IsNullOrEmpty(oneDriveIds) Then
                Dim storeSpecificProvider As Provider = Nothing
                ' Same clone-per-call handling as LoadById: a web-service provider is cloned for
                ' this query and the clone is disposed afterwards.
                If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                    storeSpecificProvider = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
                Else
                    storeSpecificProvider = provider
                End If
                If storeSpecificProvider IsNot Nothing Then
                    list = storeSpecificProvider.Document.LoadByOneDriveIds(oneDriveIds)
                Else
                    list = provider.Document.LoadByOneDriveIds(oneDriveIds)
                End If
                ' The reference check keeps the caller's provider from being disposed when no
                ' clone was made.
                If storeSpecificProvider IsNot Nothing AndAlso storeSpecificProvider IsNot provider Then
                    storeSpecificProvider.Dispose()
                End If
                storeSpecificProvider = Nothing
            End If
            ' Covers both an empty oneDriveIds and a Nothing result from the provider, so the
            ' method never returns Nothing.
            If list Is Nothing Then
                list = New GartaNiaObjectList(Of Document)
            End If
            Return list
        End Function


        ''' <summary>
        ''' Fit sizes are listed in ascending order; CONST_PREVIEW800_SIZE below matches the 800
        ''' entry.
        ''' </summary>
        Private Shared ReadOnly SupportedImageSizeFit() As Integer = New Integer() {100, 200, 480, 800, 1280, 1680, 2048}
        ''' <summary>
        ''' Crop sizes are also ascending, and the smallest, 75, is the value of
        ''' MobilePreviewImageSize.
        ''' </summary>
        Public Shared ReadOnly SupportedImageSizeCrop() As Integer = New Integer() {75, 100, 200}
        Public Const MobilePreviewImageSize As Integer = 75


        ''' <summary>
        ''' Entries are lowercase and include the leading dot, so a lookup must lowercase the
        ''' extension first; for example ".DOCX" must become ".docx" to match.
        ''' </summary>
        Public Shared ReadOnly AllowedToConvertToPdf() As String = New String() {".msg", ".eml", _
                                                                                 ".pptx", ".ppt", ".pptm", _
                                                                                 ".doc", ".docx", ".docm", _
                                                                                 ".xls", ".xlsx", ".xlsm", _
                                                                                 ".vsd", ".vsx", ".mpp", _
                                                                                 ".bmp", ".jpg", ".jpeg", ".gif", ".png", ".tif", ".tiff", _
                                                                                 ".dwg", ".odt", ".rtf", ".vsdx", ".vdx", ".vss"}

        ''' <summary>
        ''' Every entry here also appears in AllowedToConvertToPdf, so the web list is a strict
        ''' subset of the general one (11 of its 27 extensions).
        ''' </summary>
        Private Shared ReadOnly AllowedToConvertToPdfInWeb() As String = New String() {".doc", ".docx", ".docm", _
                                                                                  ".ppt", ".pptx", ".pptm", _
                                                                                  ".xls", ".xlsx", ".xlsm", _
                                                                                  ".msg", ".eml"}

        ''' <summary>
        ''' Lowercase with a leading dot, in the same form as the conversion lists above.
        ''' </summary>
        Public Shared ReadOnly WordExtensions() As String = New String() {".doc", ".docx", ".docm"}

        ''' <summary>
        ''' Maximum text lengths published as constants so callers can trim or validate values
        ''' before they are stored.
        ''' </summary>
        Public Const IdentityValueMaxLength As Integer = 50
        Public Const PostAliasMaxLength As Integer = 100
        Public Const customFieldValueStringMaxLength As Integer = 2000

        ''' <summary>
        ''' The three extensions used for OneNote content: the table-of-contents file, a section
        ''' file, and the zip form used for storing them.
        ''' </summary>
        Public Const ONENOTE_INDEXFILE_EXTENSION As String = ".onetoc2"
        Public Const ONENOTE_SECTIONFILE_EXTENSION As String = ".one"
        Public Const ONENOTE_DOCUMENTSTOREFILE_EXTENSION As String = ".zip"

        ''' <summary>
        ''' Byte limit used by MaxSizeForPreview for the three PowerPoint extensions; it is exactly
        ''' twice GeneralMaxSizePreview.
        ''' </summary>
        Public Const PowerPointMaxSizePreview As Integer = 10485760 'power point presentations
        Public Const GeneralMaxSizePreview As Integer = 5242880
        ''' <summary>
        ''' Equals Int32.MaxValue, the largest value the Integer return of MaxSizeForPreview can
        ''' hold, so image files are not held back by size.
        ''' </summary>
        Public Const ImagesMaxSizePreview As Integer = 2147483647
        Public Const CONST_RELATED_DOCUMENTS As String = "Related documents"
        Public Const CONST_DOCUMENT_DATA As String = "DocumentData"
        Public Const CONST_TEMP As String = "Temp"
        Public Const CONST_PREVIEW800_SIZE As Integer = 800
        Public Const CONST_PREVIEW96_SIZE As Integer = 96
#End Region

#Region "Persistence Properties"
        Private _HasAttachment As Boolean
        Public Property HasAttachment As Boolean
            Get
                Return _HasAttachment
            End Get
            Set(value As Boolean)
                _HasAttachment = value
            End Set
        End Property

        Private _FileId As Integer
        ''' <summary>
        ''' Changing the id clears the cached _File, so a File object loaded for the old id is never
        ''' returned for the new one.
        ''' </summary>
        Public Property FileId() As Integer
            Get
                Return _FileId
            End Get
            Set(ByVal value As Integer)
                ' Compared before assigning; for example, setting 12 when the value is 10 clears
                ' _File, while setting 12 again keeps it.
                Dim isContentPathChanged As Boolean = (_FileId <> value)
                _FileId = value
                If isContentPathChanged Then
                    _File = Nothing
                End If
            End Set
        End Property

        ''' <summary>
        ''' Default indexed property, so doc(pathType) gives the generated name. The naming equation
        ''' comes from the path type, and a missing equation is treated as an empty string.
        ''' </summary>
        Default Public ReadOnly Property FileName(ByVal pathType As PathType, Optional ByVal version As String = Nothing, Optional ByVal license As License.License = Nothing, _
                                                  Optional ByVal userTemplatePath As String = "", Optional ByVal documentExtension As String = "", _
                                                  Optional ByVal isLetterMergeSource As Boolean = False, Optional ByVal ignoreNamingTags As Boolean = False, _
                                                  Optional ByVal cutLength As Integer = 50) As String
            Get
                Dim equation As String = GetEquationForFileName(pathType)
                If equation Is Nothing Then
                    equation = String.Empty
                End If
                ' Both digital-mail path types set the flag that GetFileName receives; every other
                ' path type passes False.
                Dim isDigitalMail As Boolean = pathType = Document.PathType.DigitalMail Or pathType = Document.PathType.DigitalMailAttachment
                Return GetFileName(equation, version, userTemplatePath, documentExtension, isLetterMergeSource, license, isDigitalMail, ignoreNamingTags, cutLength)
            End Get
        End Property

        ''' <summary>
        ''' Overload for callers that already hold an equation. It always sends ignoreNamingTags
        ''' False and a cut length of 50, the same as the first overload's defaults.
        ''' </summary>
        Default Public ReadOnly Property FileName(ByVal equation As String, ByVal pathType As PathType, ByVal version As String, ByVal license As License.License, _
                                                  Optional ByVal userTemplatePath As String = "", Optional ByVal documentExtension As String = "", _
                                                  Optional ByVal isLetterMergeSource As Boolean = False) As String
            Get
                Dim isDigitalMail As Boolean = pathType = Document.PathType.DigitalMail Or pathType = Document.PathType.DigitalMailAttachment
                Return GetFileName(equation, version, userTemplatePath, documentExtension, isLetterMergeSource, license, isDigitalMail, False, 50)
            End Get
        End Property

        Private _FileSizeString As String
        ''' <summary>
        ''' The getter always formats FileSize and never reads _FileSizeString, so the shown text
        ''' follows the size, including a size taken from LatestVersion.
        ''' </summary>
        Public Property FileSizeString As String
            Get
                Return FileSizeToString(FileSize)
            End Get
            Set(ByVal value As String)
                _FileSizeString = value
            End Set
        End Property

        Private _FileSize As Long
        ''' <summary>
        ''' A zero size is filled from LatestVersion on first read and cached. If the true size is
        ''' 0, LatestVersion is asked again on every read.
        ''' </summary>
        Public Property FileSize As Long
            Get
                If _FileSize = 0 AndAlso LatestVersion IsNot Nothing Then
                    _FileSize = LatestVersion.FileSize
                End If
                Return _FileSize
            End Get
            Set(ByVal value As Long)
                _FileSize = value
            End Set
        End Property

        ''' <summary>
        ''' Byte limit for building a preview, chosen by extension. The checks run in order and the
        ''' first match wins.
        ''' </summary>
        Public ReadOnly Property MaxSizeForPreview As Integer
            Get
                Dim maxSize As Integer
                ' Lowercased before comparing, so ".PPTX" matches and gives
                ' PowerPointMaxSizePreview, 10485760.
                If Extension.ToLower() = ".pptx" Or Extension.ToLower() = ".ppt" Or Extension.ToLower() = ".pptm" Then
                    maxSize = PowerPointMaxSizePreview
                ElseIf Gartania.StringHelperFunctions.ExtensionHelper.IsExtensionImage(Extension) Then
                    maxSize = ImagesMaxSizePreview
                ElseIf Extension.ToLower() = ".pdf" Then
                    ' PDF and email files both get 20971520, four times GeneralMaxSizePreview; any
                    ' extension that matches no branch gets the general limit of 5242880.
                    maxSize = 20971520
                ElseIf Gartania.StringHelperFunctions.ExtensionHelper.IsExtensionEmail(Extension) Then
                    maxSize = 20971520
                Else
                    maxSize = GeneralMaxSizePreview
                End If
                Return maxSize
            End Get
        End Property

        Private _LatestActiveVersion_Description As String
        ''' <summary>
        ''' While LatestVersion exists, each read overwrites the backing field from it: the
        ''' description if that version is active, otherwise an empty string. A value set directly
        ''' is only returned when LatestVersion is Nothing.
        ''' </summary>
        Public Property LatestActiveVersion_Description As String
            Get
                If LatestVersion IsNot Nothing Then
                    If LatestVersion.Active Then
                        _LatestActiveVersion_Description = LatestVersion.Description
                    Else
                        _LatestActiveVersion_Description = String.Empty
                    End If
                End If
                Return _LatestActiveVersion_Description
            End Get
            Set(ByVal value As String)
                _LatestActiveVersion_Description = value
            End Set
        End Property

        ''' <summary>
        ''' Works like LatestActiveVersion_Description: an inactive latest version gives False, and
        ''' a set value only survives while LatestVersion is Nothing.
        ''' </summary>
        Public Property LatestActiveVersion_Approved As Boolean
            Get
                If LatestVersion IsNot Nothing Then
                    If LatestVersion.Active Then
                        _LatestActiveVersion_Approved = LatestVersion.Approved
                    Else
                        _LatestActiveVersion_Approved = False
                    End If
                End If
                Return _LatestActiveVersion_Approved
            End Get
            Set(ByVal value As Boolean)
                _LatestActiveVersion_Approved = value
            End Set
        End Property

        Private _FileStatusModel As FileStatus
        ''' <summary>
        ''' Cached status object kept in step with the FileStatus number, loaded through
        ''' FileStatus.LoadById with this document's provider.
        ''' </summary>
        Public ReadOnly Property FileStatusModel As FileStatus
            Get
                ' AndAlso binds tighter than OrElse. So a reload happens when nothing is cached
                ' and FileStatus is above 0, or when the cached object's id differs. For example,
                ' cached id 3 with FileStatus 4 reloads; nothing cached with FileStatus 0 returns
                ' Nothing.
                If Me._FileStatusModel Is Nothing AndAlso Me.FileStatus > 0 OrElse Me._FileStatusModel IsNot Nothing AndAlso Me._FileStatusModel.FileStatusId <> Me.FileStatus Then
                    Me._FileStatusModel = GartaNia.Fundamentals.Model.FileStatus.LoadById(Me.Provider, Me.FileStatus)
                End If
                Return Me._FileStatusModel
            End Get
        End Property

        Private _FileStatus As Integer
        Public Property FileStatus As Integer
            Get
                Return _FileStatus
            End Get
            Set(ByVal value As Integer)
                _FileStatus = value
            End Set
        End Property

        Private _ContentPath As String
        Public Property ContentPath() As String
            Get
                Return _ContentPath
            End Get
            Set(ByVal value As String)
                _ContentPath = value
            End Set
        End Property


        Private _SearchData As String
        ''' <summary>
        ''' The logAction argument only matters on the read that actually loads. Once _SearchData is
        ''' non-empty, later reads return the cache whatever logAction is.
        ''' </summary>
        Public Property SearchData(logAction As Boolean) As String
            Get
                ' IsNullOrEmpty already covers Nothing, so an empty result from the provider is
                ' fetched again on every read.
                If _SearchData Is Nothing OrElse String.IsNullOrEmpty(_SearchData) Then
                    _SearchData = Provider.Document.GetSearchDataById(_Id, logAction)
                End If
                Return _SearchData
            End Get
            Set(value As String)
                _SearchData = value
            End Set
        End Property

        Private _Type As Enums.DocumentType
        Public Property Type() As Enums.DocumentType
            Get
                Return _Type
            End Get
            Set(ByVal value As Enums.DocumentType)
                _Type = value
            End Set
        End Property

        Private _TemplateId As Integer
        Public Property TemplateId() As Integer
            Get
                Return _TemplateId
            End Get
            Set(ByVal value As Integer)
                _TemplateId = value
            End Set
        End Property

        Private _Rank As Integer
        Public Property Rank() As Integer
            Get
                Return _Rank
            End Get
            Set(ByVal value As Integer)
                _Rank = value
            End Set
        End Property

        Private _LastUsed As DateTime
        Public Property LastUsed() As DateTime
            Get
                Return _LastUsed
            End Get
            Set(ByVal value As DateTime)
                _LastUsed = value
            End Set
        End Property
        Private _LastUsed_LocalTime As DateTime
        ''' <summary>
        ''' Stores nothing of its own: reads convert LastUsed to local time and writes convert back
        ''' to UTC into LastUsed. A DateTime of Unspecified kind is treated as UTC by ToLocalTime
        ''' and as local by ToUniversalTime.
        ''' </summary>
        Public Property LastUsed_LocalTime() As DateTime
            Get
                Return LastUsed.ToLocalTime()
            End Get
            Set(ByVal value As DateTime)
                Me.LastUsed = value.ToUniversalTime
            End Set
        End Property

        Private _Created As DateTime
        Public Property Created() As DateTime
            Get
                Return _Created
            End Get
            Set(ByVal value As DateTime)
                _Created = value
            End Set
        End Property
        ''' <summary>
        ''' Same pattern as LastUsed_LocalTime, with Created holding the UTC value behind it.
        ''' </summary>
        Public Property Created_LocalTime() As DateTime
            Get
                Return Created.ToLocalTime()
            End Get
            Set(ByVal value As DateTime)
                Me.Created = value.ToUniversalTime
            End Set
        End Property

        Private _CreatedBy As Integer
        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property

        Private _CreatedByUser As Users.UserInformation
        ''' <summary>
        ''' Length limits are declared among the fields they constrain, for example this one next to
        ''' the creator name field.
        ''' </summary>
        Public Const CreatedBy_NameMaxLength As Integer = 50
        Private _CreatedBy_Name As String
        Private _CreatedBy_DisplayName As String
        Private _LastEdited As DateTime
        Private _LastEditedBy As Integer
        Private _LastEditedByUser As Users.UserInformation
        Private _LastEditedBy_Name As String
        Private _LastEditedBy_DisplayName As String
        Private _Published As DateTime
        Private _PublishedBy As Integer
        Private _PublishedByUser As Users.UserInformation
        Private _PublishedBy_Name As String
        Public Const PublishedBy_NameMaxLength As Integer = 50
        Private _PublishedBy_DisplayName As String
        Private _Id As Integer
        Private _ParentId As Integer
        Private _File As File
        Private _FileFolder As FileFolder
        Private _ParentType As NodeType
        Public Const TitleMaxLength As Integer = 255
        Private _Title As String
        Public Const EmailSubjectMaxLength As Integer = 255
        Private _EmailSubject As String
        Private _TitleSetInTemplateExplorer As Boolean
        Private _PhraseTempPath As String
        Private _PhrasePath As String
        Private _PhraseMergeType As PhraseMergeTypeEnum
        Private _PhraseMergeCustomField As MetaForms.Field
        Private _PhraseMergeCustomFieldId As Integer
        Private _PhraseMergePostAlias As String
        Private _PhraseMergeCustomFieldValueString As String
        Private _DocumentTypeId As Integer
        Private _DocumentTypeName As String
        Private _DocumentType As DocumentType
        Private _Guid As String
        Public Const CheckOutPathMaxLength As Integer = 255
        Private _CheckOutPath As String
        Public Const ReportPathMaxLength As Integer = 255
        Private _ReportPath As String
        Private _CheckOutToId As Integer
        Private _DocumentStoreId As Integer
        Private _DocumentStoreName As String
        Private _Deleted As Boolean
        Public Const NameMaxLength As Integer = 255
        Private _Name As String
        Public Const ExtensionMaxLength As Integer = 50
        Private _Extension As String
        Private _NearestOUName As String
        Private _DocumentExtension As DocumentExtension
        Private _DocumentUsageType As HierachyItems.Organization.Document.DocumentUsageTypes
        Private _HasNotes As Boolean
        Private _HasTasks As Boolean
        Private _CheckOutInWeb As Boolean
        Private _CheckOutInMobile As Boolean
        Private _DocumentIsBeingEditedNow As Boolean
        Private _IsOptimized As Boolean
        Private _CustomData As String
        Public Const SummaryMaxLength As Integer = 300
        Private _Summary As String
        Private _ActiveVersion As DocumentVersion
        Private _DraftVersion As DocumentVersion
        Private _ActiveVersionWebCommentText As String
        Private _ActiveVersionTeaserImageDocumentId As Integer
        Private _ActiveVersionTeaserImageSize As String
        Private _ImageSize As String
        Private _WebCommentCountWithoutDeleted As Integer
        Private _WebCommentCountWithDeleted As Integer
        Public Const WebEditedDocumentTokenMaxLength As Integer = 40
        Private _WebEditedDocumentToken As String
        Private _SqlServerUtcDate As DateTime
        Private _Version_UseCachedValue As Boolean
        Private _LatestPublishVersionFromLog As DocumentVersion
        Private _LatestVersion As DocumentVersion
        Public Const PathMaxLength As Integer = 255
        Private _Path As GartaNiaObjectList(Of PathElement)
        Private _ParentPath As GartaNiaObjectList(Of PathElement)
        Private _PathToPreview As String
        Private _PreviewFileContent As Byte()
        Private _PathToThumbnail As String
        Private _ThumbnailFileContent As Byte()
        Private _TreePath As String
        Private _TemplatePath As String
        Private _DocumentStore As DocumentStore
        Private _Template As Document
        Private _TemplateVersion As String
        Private _JournalItems As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
        Private _Parts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
        Public Const NumberMaxLength As Integer = 30
        Private _Number As String
        Private _NumberSeriesDisplayName As String
        Private Const RESPONSIBLE_FIELDNAME As String = "Responsible"
        Private _DocumentStatus As DocumentStatus
        ''' <summary>
        ''' Nullable Boolean, so Nothing is a third state separate from False.
        ''' </summary>
        Private _ShowIconInGreyTone As Boolean?
        Private _ShowDocumentAsConfidential As Boolean?
        Private _CertifiedBySigning As SigningType
        Private _EntryId As String
        Private _DocumentVersions As GartaNiaObjectList(Of DocumentVersion)
        Public Const Properties_LastEditedBy_NameMaxLength As Integer = 50
        Private _AttachmentCount As Integer
        Public Const LinkMaxLength As Integer = 255
        Public Const DescriptionMaxLength As Integer = 300
        Private _Description As String
        Private _FirstInstance As Boolean
        Private _DocumentMailList As MailList.DocumentMailList
        ''' <summary>
        ''' Nullable like the flags above, so an unset value can be told apart from an explicit
        ''' False.
        ''' </summary>
        Private _DisabledMergeExtension As Boolean?
        Private _ExternalPublishList As GartaNiaObjectList(Of ExternalPublish.ExternalPublishedElement)
        Public Const ExternalPublishSitePathMaxLength As Integer = 500
        Private _ExternalPublishSitePath As String
        Public Const CreationPathMaxPathLength As Integer = 1000
        Private _ReferencedExcelDocuments As GartaNiaObjectList(Of Document)
        Private _TableIdForLogging As Enums.TableId
        Private _SuppressSettingDefaultValues As Boolean
        Private _Notes As GartaNiaObjectList(Of Note)
        Private _ArchivingAction As Integer
        Private _DeliveryType As Integer
        Private _IdentityType As Integer
        Private _IdentityValue As String
        Private _IdentityContactId As Integer
        Private _Subjects As GartaNiaObjectList(Of Subject)
        Private _Activities As GartaNiaObjectList(Of Activity)
        Private _Discussed As Boolean
        Private _UserSubscribed As Boolean
        Private _NotAskUserToSubscribeWhenContribute As Boolean
        Private _VisitStatus As VisitStatus
        Private _CommentsVisitStatus As VisitStatus
        Private _DocumentDirection As Enums.DocumentDirection
        Private _PublicAccess As Enums.PublicAccess
        Private _UseAsSource As Boolean
        Private _PACReferenceId As Integer
        Private _AutomaticDiscardingCodeId As Integer
        Private _AutomaticDiscardingState As Enums.DiscardingState
        Private _AutomaticDiscardedDate As DateTime
        Private _PermissionRootRecordId As Integer
        Private _PermissionRootTableId As Enums.TableId
        Private _PermissionsDisconnected As Boolean
        Private _PermissionRoot As Permission.PermissionRoot
        Private _IsDailyMail As Boolean
        Private _Confidential As Boolean
        Private _DailyMailParts As GartaNiaObjectList(Of MailList.DocumentMailListPart)
        Private _IsAttachmentToNotJournalizedDailyMail As Boolean
        Private _Tag As Object
        Private _PublicAccessStatus As Enums.PublicAccessStatus
        Private _LinkedPicture As LinkedPicture
        Private _AgendaItemId As Integer
        Private _AgendaItem As Agenda.AgendaItem
        Private _IsWriteProtected As Boolean
        Private _CurrencyId As Integer
        Private _Locked As Boolean
        Private _ParentFileIsLocked As Boolean
        Private _SigningRoleTypeId As Integer
        Private _SkipSigningMarkerEditor As Boolean
        Private _SkipRequestSigningForm As Boolean
        Private _SigningMessageId As Integer
        Private _IsInProcessSigning As Boolean
        Private _IsTitleChangedByUser As Boolean
        Private _IsPDFProtected As Boolean
        Private _ApplicationName As String
        Private _SourceId As Integer
        Private _DateTaken As DateTime?
        Private _OneDriveItem As OneDrive.PublishedToOneDriveItem
        Private _SigningContent As Byte()
        ''' <summary>
        ''' The same comma that LoadDocumentListByDocumentIds uses when it joins ids, so lists built
        ''' either way split the same way.
        ''' </summary>
        Public Const IdListSeparator As Char = ","c
        ''' <summary>
        ''' Plain Integer values named after Word export enumeration members, so code that passes
        ''' them needs no reference to Word's own enumeration types.
        ''' </summary>
        Public Const Word_WdExportItem_wdExportDocumentContent As Integer = 0
        Public Const Word_WdExportItem_wdExportDocumentWithMarkup As Integer = 7
        Public Const Word_WdExportCreateBookmarks_wdExportCreateNoBookmarks As Integer = 0
        Public Const Word_WdExportCreateBookmarks_wdExportCreateWordBookmarks As Integer = 2
        Public Const Word_WdExportCreateBookmarks_wdExportCreateHeadingBookmarks As Integer = 1
        Private _ScriptBlockRegEx As System.Text.RegularExpressions.Regex
        Private _HtmlTagRegEx As System.Text.RegularExpressions.Regex
        Private _MultiplySpaceRegEx As System.Text.RegularExpressions.Regex
        Private _StartEndSpaceRegEx As System.Text.RegularExpressions.Regex
#End Region
    End Class
End Namespace
