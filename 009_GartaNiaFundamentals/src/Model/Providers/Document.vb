' Declares the abstract document provider: loading, saving, check-out and check-in, version
' display, creation, copying, moving, deletion, recycle bin, locking, thumbnails and counts are
' all MustOverride, so a concrete subclass supplies every storage behaviour. The only members with
' bodies hand the constructor's Provider to ProviderBase and reuse it when building a
' Model.Document from XML through the shared factories on Model.Document. Several operations come
' as a one-document form and a multi-document form. In the multi-document forms the ids travel as
' one String, and results come back as a GartaNiaDictionary keyed by Integer, a list or a single
' aggregate value.
Imports CommonEnums
Imports SigningEnums

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Document
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Part.Part
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.DocumentImport
Imports GartaNia.Fundamentals.Model.DocumentProcess
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Log.LogEntry.ActionType
Imports GartaNia.Fundamentals.Model.Log.LogEntry.TheObject
Imports GartaNia.Fundamentals.Enums.NodeType
Imports GartaNia.Fundamentals.Enums.TableId
Imports GartaNia.Fundamentals.Enums.ActionType
Imports GartaNia.Fundamentals.Enums.DocumentVersionLogAction
Imports GartaNia.Fundamentals.Enums.OfflineState
Imports GartaNia.Fundamentals.Enums.EmailGroupType
Imports GartaNia.Fundamentals.Enums.CreateDocumentPrerequisites
Imports GartaNia.Fundamentals.Enums.CreateDocumentType
Imports ApplicationContext
Namespace Model.Providers


    ''' <summary>
    ''' MustInherit, so the class is never instantiated directly, and a non-abstract subclass has to
    ''' override every MustOverride member before it compiles. Binding ProviderBase to
    ''' Model.Document fixes the item type that ToXml, FromXml and FromUserFriendlyXml work with.
    ''' </summary>
    Public MustInherit Class Document
        Inherits ProviderBase(Of Model.Document)
        ''' <summary>
        ''' Despite the plural name this returns one Model.Document, not a list. Compared with
        ''' LoadDocumentByNumber below, loadAlways is optional here with a default of False, and no
        ''' userId is taken; that method requires both.
        ''' </summary>
        Public MustOverride Function LoadDocumentsByNumber(ByVal number As String, Optional ByVal loadAlways As Boolean = False) As Model.Document
        Public MustOverride Function LoadDocumentByNumber(ByVal number As String, ByVal loadAlways As Boolean, ByVal userId As Integer) As Model.Document
        ''' <summary>
        ''' This method and GetSearchDataCompleteById both return a String for a document id, but
        ''' only this one takes a logAction flag, so the choice is made per call.
        ''' </summary>
        Public MustOverride Function GetSearchDataById(ByVal documentId As Integer, ByVal logAction As Boolean) As String
        Public MustOverride Function GetDocumentImageDataPath(ByVal documentId As Integer, ByVal pathesDelimiter As String) As String
        Public MustOverride Function GetSearchDataCompleteById(ByVal documentId As Integer) As String
        ''' <summary>
        ''' Only documentId and isLoadParts are required, and all six optional flags default to
        ''' False, so LoadById(id, False) requests none of the extras. All six are Boolean and
        ''' positional, so a slip in order still compiles; named arguments avoid setting the wrong
        ''' one.
        ''' </summary>
        Public MustOverride Overloads Function LoadById(ByVal documentId As Integer, ByVal isLoadParts As Boolean,
                                                        Optional ByVal logViewProperties As Boolean = False,
                                                        Optional ByVal logViewContent As Boolean = False,
                                                        Optional ByVal loadAllProperties As Boolean = False,
                                                        Optional ByVal loadMailList As Boolean = False,
                                                        Optional ByVal loadKeyWords As Boolean = False,
                                                        Optional ByVal loadConversations As Boolean = False) As Model.Document
        Public MustOverride Function LoadByIdWithSearchData(ByVal documentId As Integer) As Model.Document
        ''' <summary>
        ''' Selects by documentStoreId rather than by a document id, and returns a
        ''' GartaNiaObjectList rather than a single document.
        ''' </summary>
        Public MustOverride Function LoadWordDocuments(ByVal documentStoreId As Integer) As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' SavedHtml and SavedPdf are keyed by documentVersionId, not documentId, so the caller
        ''' passes the id of one specific version, together with an errorMessage String.
        ''' </summary>
        Public MustOverride Sub SavedHtml(ByVal documentVersionId As Integer, ByVal errorMessage As String)
        Public MustOverride Sub SavedPdf(ByVal documentVersionId As Integer, ByVal errorMessage As String)
        ''' <summary>
        ''' Content comes back as a raw Byte array looked up by document id, whereas
        ''' GetDocumentImage below looks its bytes up by an image name String.
        ''' </summary>
        Public MustOverride Function GetDocumentContent(ByVal documentId As Integer) As Byte()
        Public MustOverride Function GetDocumentImage(ByVal ImageName As String) As Byte()
        Public MustOverride Sub UpdateMRU(ByVal userId As Integer, ByVal recordId As Integer)
        ''' <summary>
        ''' Takes only the document id, while MarkDocumentAsViewedByUser below also takes an
        ''' explicit userId; the two differ in signature only by that argument.
        ''' </summary>
        Public MustOverride Sub MarkDocumentAsViewed(ByVal documentId As Integer)
        Public MustOverride Sub MarkDocumentAsViewedByUser(ByVal documentId As Integer, ByVal userId As Integer)
        ''' <summary>
        ''' document is passed ByRef, so an implementation may replace the caller's variable as well
        ''' as return an Integer. Four Boolean flags are required. Of the nine optional parameters,
        ''' logAction and runOnDocumentUpdatedWorkflow default to True and the other Booleans to
        ''' False, copyPartsToParentFile defaults to NoCopy and callerSource to General. userId
        ''' defaults to -2147483648, which is Integer.MinValue, so a passed id matches the default
        ''' only if it is that exact value. With this many adjacent Booleans, named arguments keep a
        ''' call from silently setting the wrong flag.
        ''' </summary>
        Public MustOverride Function Save(ByRef document As Model.Document,
                                          ByVal isPartSave As Boolean,
                                          ByVal isTaxonomySave As Boolean,
                                          ByVal isKeywordSave As Boolean,
                                          ByVal discardAnotherUserChanges As Boolean,
                                          Optional ByVal docsOpen As Boolean = False,
                                          Optional ByVal skipCheckOut As Boolean = False,
                                          Optional ByVal logAction As Boolean = True,
                                          Optional ByVal userId As Integer = -2147483648,
                                          Optional ByVal runOnDocumentUpdatedWorkflow As Boolean = True,
                                          Optional ByVal logActionDocumentWasCreatedFromTemplate As Boolean = False,
                                          Optional ByVal isDailyMailSave As Boolean = False,
                                          Optional ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile =
                                                                                  CopyPartsFromDocumentToParentFile.NoCopy,
                                          Optional ByVal callerSource As CallerSource = callerSource.General) _
                                                As Integer

        ''' <summary>
        ''' Returns a Model.Document rather than a status. Six arguments are required: the ids, two
        ''' path Strings (checkOutPath and homeDirectoryPath) and the cultureName and entryData
        ''' Strings.
        ''' </summary>
        Public MustOverride Function CheckOut(ByVal documentId As Integer, ByVal userId As Integer, ByVal checkOutPath As String, ByVal cultureName As String,
                                              ByVal entryData As String,
                                              ByVal homeDirectoryPath As String) As Model.Document
        ''' <summary>
        ''' Takes the same documentId and checkOutPath as SaveCheckOutPath below, plus a userId.
        ''' Only this form carries the user.
        ''' </summary>
        Public MustOverride Sub SaveCheckOutInfo(ByVal documentId As Integer, ByVal userId As Integer, ByVal checkOutPath As String)
        Public MustOverride Sub SaveCheckOutPath(ByVal documentId As Integer, ByVal checkOutPath As String)

        ''' <summary>
        ''' The id and a Model.Document instance are passed as separate arguments.
        ''' isSilentUndoCheckOut is optional and False by default.
        ''' </summary>
        Public MustOverride Sub UndoCheckOut(ByVal documentId As Integer, ByVal document As Model.Document, Optional ByVal isSilentUndoCheckOut As Boolean = False)
        ''' <summary>
        ''' First of three CheckIn overloads. It bundles its inputs in one CheckInParameters object
        ''' instead of the long positional lists of the two below, and all three return an Integer.
        ''' </summary>
        Public MustOverride Function CheckIn(ByVal checkInParameters As Model.DocumentProcess.CheckInParameters) As Integer

        Public MustOverride Sub UndoCheckOutOfAnotherUser(ByVal documentId As Integer)
        ''' <summary>
        ''' The two long CheckIn overloads share their first five parameter types. Their sixth is a
        ''' String in both, cultureName here and checkOutPath below, and their seventh is a
        ''' DocumentVersionLogAction here and a String below, which is what separates them at a call
        ''' site. feedBackMessages is ByRef so text can come back. prev_pathToThumbnail is an
        ''' optional ByRef, so a caller that omits it receives nothing. lastEditedDate and
        ''' publishedDate are required Dates next to the setlastEditedDate, setCurrentPublished and
        ''' skipChangingLastEditedPublished flags.
        ''' </summary>
        Public MustOverride Function CheckIn(ByVal documentVersion As Model.DocumentVersion, ByVal documentId As Integer,
                                             ByVal comment As String, ByVal actionType As ActionType,
                                             ByVal keepDocumentCheckedOut As Boolean, ByVal cultureName As String,
                                             ByVal logAction As DocumentVersionLogAction,
                                             ByVal docsOpen As Boolean, ByVal userId As Integer, ByVal logActionType As Model.Log.LogEntry.ActionType,
                                             ByVal setlastEditedDate As Boolean, ByVal pathToThumbnail As String,
                                             ByVal setCurrentPublished As Boolean, ByVal lastEditedDate As Date, ByVal publishedDate As Date,
                                             ByVal skipChangingLastEditedPublished As Boolean, ByVal newStatusId As Integer,
                                             ByVal homeDirectoryPath As String,
                                             ByRef feedBackMessages As String,
                                             Optional contentPath As String = "",
                                             Optional ByVal isSilentCheckin As Boolean = False,
                                             Optional ByRef prev_pathToThumbnail As String = "") _
            As Integer

        ''' <summary>
        ''' Compared with the overload above, this one takes updateMRU, skipMerge and resizeImage.
        ''' It has no userId, homeDirectoryPath or ByRef feedback output, and
        ''' implementMSOPproperties is optional with a default of False.
        ''' </summary>
        Public MustOverride Function CheckIn(ByVal documentVersion As Model.DocumentVersion, ByVal documentId As Integer, ByVal comment As String, ByVal actionType As ActionType,
                                             ByVal keepDocumentCheckedOut As Boolean, ByVal checkOutPath As String, ByVal cultureName As String,
                                             ByVal logAction As DocumentVersionLogAction, ByVal updateMRU As Boolean, ByVal skipMerge As Boolean, ByVal resizeImage As Boolean,
                                             Optional ByVal contentPath As String = "",
                                             Optional ByVal implementMSOPproperties As Boolean = False) As Integer
        ''' <summary>
        ''' Returns an Integer and takes a DocumentVersionLogAction, the same log enum used by the
        ''' CheckIn overloads.
        ''' </summary>
        Public MustOverride Function PublishByUser(ByVal documentId As Integer, ByVal userId As Integer, ByVal logActionId As DocumentVersionLogAction) As Integer
        ''' <summary>
        ''' Delete returns a Boolean, and logAction defaults to True. Delete_Permanently adds
        ''' pathListForMove ByRef, so the implementation can hand a list, even a new instance, back
        ''' through the caller's variable.
        ''' </summary>
        Public MustOverride Function Delete(ByVal documentId As Integer, Optional ByVal logAction As Boolean = True) As Boolean
        Public MustOverride Function Delete_Permanently(ByVal documentId As Integer, ByRef pathListForMove As GartaNiaObjectList(Of String),
                                                        Optional ByVal logAction As Boolean = True) As Boolean
        ''' <summary>
        ''' From here to ShowSpecificVersion each Show method returns a Model.Document. Only
        ''' ShowActiveVersion takes a PathType, and only ShowSpecificVersion has no
        ''' updateRecentlyUsed flag.
        ''' </summary>
        Public MustOverride Function ShowActiveVersion(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean, ByVal pathType As PathType) As Model.Document
        ''' <summary>
        ''' CopyActiveVersion and CopyLatestVersion are Subs that write toward destinationPath. No
        ''' result value comes back, so failures can only surface as exceptions or side effects.
        ''' </summary>
        Public MustOverride Sub CopyActiveVersion(ByVal documentId As Integer, ByVal destinationPath As String)
        Public MustOverride Sub CopyLatestVersion(ByVal documentId As Integer, destinationPath As String)
        Public MustOverride Function ShowPdfPreview(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean, Optional ByVal showPublishVersion As Boolean = False) As Model.Document
        ''' <summary>
        ''' SavePdfPreview is a Sub that takes explicit previewPath and contentPath values, whereas
        ''' SaveDocumentPdfPreview below takes only the id and returns a String.
        ''' </summary>
        Public MustOverride Sub SavePdfPreview(ByVal documentId As Integer, ByVal previewPath As String, ByVal contentPath As String)
        Public MustOverride Function SaveDocumentPdfPreview(ByVal documentId As Integer) As String
        Public MustOverride Function CopyActiveVersionToReadOnly(ByVal documentId As Integer) As Model.Document
        Public MustOverride Function ShowActiveVersionAsPdf(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Model.Document
        Public MustOverride Function ShowActiveVersionAsTif(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Model.Document
        Public MustOverride Function ShowDraftVersion(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Model.Document
        ''' <summary>
        ''' Both optional flags, logAction and ignoreNamingTags, default to False. versionId selects
        ''' the version, so it must belong to the given document id.
        ''' </summary>
        Public MustOverride Function ShowSpecificVersion(ByVal documentId As Integer, ByVal versionId As Integer, Optional ByVal logAction As Boolean = False, Optional ByVal ignoreNamingTags As Boolean = False) As Model.Document
        ''' <summary>
        ''' Fourteen required parameters and no optionals. document is ByRef and a Model.Document is
        ''' also returned, so the caller may see a replaced variable as well as the result.
        ''' customVersionMinor comes before customVersionMajor and both are Integers, so swapping
        ''' them compiles without warning. feedBackMessages is ByRef for text returned to the
        ''' caller.
        ''' </summary>
        Public MustOverride Function CreateDocumentFromUploadedFile(ByRef document As Model.Document, ByVal uploadFileName As String,
                                                                    ByVal createDocumentPrerequisites As CreateDocumentPrerequisites, ByVal cultureName As String,
                                                                    ByVal createType As CreateDocumentType, ByVal importToMailList As Boolean,
                                                                    ByVal ownCreatedDate As Boolean, ByVal customVersionMinor As Integer,
                                                                    ByVal customVersionMajor As Integer, ByVal resizeImage As Boolean, ByRef feedBackMessages As String,
                                                                    ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile,
                                                                    ByVal notUpdateMRU As Boolean, ByVal notDeleteSourceFile As Boolean) As Model.Document
        ''' <summary>
        ''' Here, and in CreateDocumentFromUploadedOfficeFile below, document is ByVal, so the
        ''' caller's variable is never reassigned; any new instance reaches the caller only through
        ''' the return value.
        ''' </summary>
        Public MustOverride Function CreateDocumentFromUploadedInOutlookFile(ByVal document As Model.Document, ByVal uploadFileName As String, ByVal key As String,
                                                                             ByVal cultureName As String, ByVal starttWF As Boolean, ByVal resizeImage As Boolean,
                                                                             ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile) As Model.Document
        ''' <summary>
        ''' Adds keepCheckedOut, a CreateDocumentType and a description to the Outlook variant's
        ''' arguments but drops resizeImage.
        ''' </summary>
        Public MustOverride Function CreateDocumentFromUploadedOfficeFile(ByVal document As Model.Document, ByVal uploadFileName As String, ByVal key As String,
                                                                          ByVal cultureName As String, starttWF As Boolean,
                                                                          ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile,
                                                                          ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, description As String) As Model.Document
        ''' <summary>
        ''' Takes Address, EmailAddress and Phone objects together with a recordId and TableId pair,
        ''' a userTemplate String and the parts-copy choice; all nine arguments are required.
        ''' </summary>
        Public MustOverride Function CreateDocumentFromTemplate(ByVal document As Model.Document, ByVal address As Model.Users.Address, ByVal emailAddress As Model.Users.EmailAddress, ByVal phone As Model.Users.Phone,
                                                                ByVal recordId As Integer, tableId As TableId, ByVal cultureName As String,
                                                                ByVal userTemplate As String,
                                                                ByVal copyPartsToParentFile As CopyPartsFromDocumentToParentFile) As Model.Document
        ''' <summary>
        ''' Both decision variants take an agendaItemId. The FromFile form below also takes a
        ''' homeDirectoryPathToDocument String as its first argument.
        ''' </summary>
        Public MustOverride Function CreateDecisionDocumentFromTemplate(ByVal document As Model.Document, ByVal agendaItemId As Integer) As Model.Document
        Public MustOverride Function CreateDecisionDocumentFromFile(ByVal homeDirectoryPathToDocument As String, ByVal document As Model.Document, ByVal agendaItemId As Integer) As Model.Document
        Public MustOverride Function CreateDocumentRegistration(document As Model.Document, cultureName As String, notUpdateMRU As Boolean) As Model.Document
        Public MustOverride Function CreateDocumentFromTemplateReference(document As Model.Document, cultureName As String) As Model.Document
        ''' <summary>
        ''' The first two arguments are adjacent Integer ids, letterMailingListId then
        ''' gartaNiaDocumentId, so swapping them still compiles. A key String is passed as well.
        ''' </summary>
        Public MustOverride Function CreateLetterMergeDocumentFromTemplate(ByVal letterMailingListId As Integer, ByVal gartaNiaDocumentId As Integer,
                                                                           uploadDocumentPath As String, ByVal document As Model.Document,
                                                                           ByVal actionType As ActionType, cultureName As String, ByVal comment As String,
                                                                           ByVal key As String) As Model.Document
        Public MustOverride Function CreateDocumentCreatedInOffline(ByVal document As Model.Document, ByVal uploadFileName As String,
                                                                    ByVal cultureName As String, ByVal createType As CreateDocumentType, ByVal comment As String) As Model.Document
        ''' <summary>
        ''' CreateExternalDocumentLink and CreateTemplate take document ByRef and also return a
        ''' Model.Document, so both the variable and the result can carry the outcome.
        ''' </summary>
        Public MustOverride Function CreateExternalDocumentLink(ByRef document As Model.Document, ByVal cultureName As String) As Model.Document
        Public MustOverride Function CreateTemplate(ByRef document As Model.Document, ByVal destinationFileName As String, ByVal createType As CreateDocumentType) _
            As Model.Document

        ''' <summary>
        ''' InUse and the two IsTemplateUsed checks return only a Boolean, so a caller learns
        ''' whether the document is used, not where.
        ''' </summary>
        Public MustOverride Function InUse(ByVal documentId As Integer) As Boolean
        Public MustOverride Function IsTemplateUsedInFileTypes(ByVal documentId As Integer) As Boolean
        Public MustOverride Function IsTemplateUsedInAgendaCommittee(ByVal documentId As Integer) As Boolean
        ''' <summary>
        ''' The ids arrive as one String rather than a list. logViewContent is optional and False by
        ''' default.
        ''' </summary>
        Public MustOverride Overloads Function LoadListFromIdList(ByVal idList As String, Optional ByVal logViewContent As Boolean = False) As GartaNiaObjectList(Of Model.Document)

        ''' <summary>
        ''' Both ExistsInDocumentStore overloads start with an Integer, and only the extra url
        ''' String selects the second. There the Integer is a documentStoreId rather than a
        ''' documentId, so the same number means different things in the two calls.
        ''' </summary>
        Public MustOverride Function ExistsInDocumentStore(ByVal documentId As Integer) As Boolean

        Public MustOverride Function ExistsInDocumentStore(ByVal documentStoreId As Integer, ByVal url As String) As Boolean

        ''' <summary>
        ''' parentId 0 and parentType NodeType.Undefined are the defaults.
        ''' RestoreFromAutomaticDiscardingRecycleBin further down has the same defaults.
        ''' </summary>
        Public MustOverride Function RestoreDocument(ByVal documentId As Integer, Optional ByVal parentId As Integer = 0,
                                                     Optional ByVal parentType As NodeType = NodeType.Undefined) As Boolean
        ''' <summary>
        ''' The first EmptyRecycleBin overload takes only two ByRef path lists. The second takes
        ''' userId and documentId with a single ByRef pathListForDelete.
        ''' GetPathListOnEmptyRecycleBin has exactly that second signature under another name.
        ''' </summary>
        Public MustOverride Function EmptyRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) _
            As Boolean
        Public MustOverride Function EmptyRecycleBin(ByVal userId As Integer, ByVal documentId As Integer,
                                                     ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean
        Public MustOverride Function GetPathListOnEmptyRecycleBin(ByVal userId As Integer, ByVal documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean


        ''' <summary>
        ''' Same shape as the first EmptyRecycleBin overload: two ByRef path lists and a Boolean
        ''' result.
        ''' </summary>
        Public MustOverride Overloads Function EmptyTemplateRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) _
            As Boolean

        Public MustOverride Function IsNativeDocument(ByVal documentId As Integer) As Boolean
        Public MustOverride Function LoadUserEntryIds() As String()

        ''' <summary>
        ''' Returns an Integer, and withMerge is required. Of the optional parameters, setOffline
        ''' defaults to True, convertToPdf to False and emailGroupType to EmailGroupType.Undefined.
        ''' CopyTemplate below has none of these options.
        ''' </summary>
        Public MustOverride Function Copy(ByVal documentId As Integer, ByVal destinationId As Integer, ByVal destinationNodeType As NodeType, ByVal cultureName As String,
                                          ByVal withMerge As Boolean, Optional ByVal sourcePath As String = "", Optional ByVal newName As String = "",
                                          optional setOffline As Boolean = true,
                                          Optional ByVal convertToPdf As Boolean = False,
                                          Optional ByVal emailGroupType As EmailGroupType = emailGroupType.Undefined) As Integer

        Public MustOverride Function CopyTemplate(ByVal documentId As Integer, ByVal destinationId As Integer, ByVal destinationNodeType As NodeType,
                                          ByVal newName As String) As Integer

        ''' <summary>
        ''' Returns an Integer rather than a Boolean, as IsDeleted and IsDeletedMultiple also do, so
        ''' the result is not a plain yes or no.
        ''' </summary>
        Public MustOverride Function ExistDocumentByEntryId(ByVal entryId As String) As Integer
        Public MustOverride Function IsCreatedInDocumentStore(ByVal documentId As Integer) As Boolean
        ''' <summary>
        ''' Seven required arguments and no result. MoveTemplate below takes only the id, the target
        ''' id and the target NodeType.
        ''' </summary>
        Public MustOverride Sub Move(ByVal moveDocumentId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType, ByVal mergeActionType As ActionType, ByVal cultureName As String, ByVal offlineState As OfflineState, ByVal emailGroupType As EmailGroupType)
        Public MustOverride Sub MoveTemplate(ByVal moveTemplateId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType)
        ''' <summary>
        ''' numberOfEntries and startRowDocumentId are inputs, and documentCountFromStartRow is
        ''' ByRef, so one call yields both the list and a count. publishedDocumentsOnly and
        ''' includeFileSubNodesDocuments are adjacent required Booleans.
        ''' </summary>
        Public MustOverride Function LoadDocumentListWebPartDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal loadDocumentContent As Boolean, ByVal numberOfEntries As Integer, ByVal startRowDocumentId As Integer, ByVal orderBy As DocumentListWebPartOrderBy, ByRef documentCountFromStartRow As Integer,
        ByVal publishedDocumentsOnly As Boolean, ByVal includeFileSubNodesDocuments As Boolean, ByVal sortOrder As DocumentListWebPartSortOrder) As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' TotalCheckedOutDocumentsCount is ByRef and returns a count beside the list.
        ''' </summary>
        Public MustOverride Function LoadCheckedOutFromWebClient(ByVal userId As Integer, ByRef TotalCheckedOutDocumentsCount As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadDocumentListByDocumentIds(ByVal documentIds As String, ByVal loadDocumentContent As Boolean) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadAllOnlineDocumentsInFile(ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadAllMarkedOfflineInFile(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadDocumentListByParentId(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function GetAttachmentCount(ByVal documentId As Integer) As Integer
        ''' <summary>
        ''' IsDeleted returns an Integer for one id. IsDeletedMultiple takes several ids as one
        ''' String and reduces them to a single Integer.
        ''' </summary>
        Public MustOverride Function IsDeleted(ByVal documentId As Integer) As Integer
        Public MustOverride Function IsDeletedMultiple(ByVal idListString As String) As Integer
        Public MustOverride Function GetDocumentsByCheckBox(ByVal FileNumber As String, ByVal CheckBoxName As String) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadReportTemplatesByFileTypeId(ByVal fileTypeId As Integer, ByVal checkPermission As Boolean) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadRelatedTemplatesByFileTypeId(ByVal fileTypeId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadRelatedTemplates(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadAllRelatedTemplates() As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' Pairs each template with a TemplateLoadType in a GartaNiaDictionary keyed by
        ''' Model.Document, so lookups go by document instance rather than by id.
        ''' </summary>
        Public MustOverride Function LoadFavouriteTemplates(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaDictionary(Of Model.Document, TemplateLoadType)
        Public MustOverride Function LoadByTitle(ByVal searchFor As String, ByVal templateOnly As Boolean, ByVal loadOnlyDocx As Boolean, ByVal extensionFilterString As String, ByVal nodeId As Integer, ByVal nodeType As NodeType) As _
                                              GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function CheckNumberOfReportTemplateAvailableForUser(ByVal fileTypeId As Integer) As Integer
        Public MustOverride Sub UpdateAllMarkedInLIst(ByVal documentsIds As String)
        Public MustOverride Function LoadTemplatesByParentId(ByVal templateFolderId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' SavePDFForVersion takes both HDPath and DSContentPath, GetPDFForVersion takes only
        ''' HDPath, and GetPDFForVersionDSPath takes only the id; all three return a String.
        ''' </summary>
        Public MustOverride Function SavePDFForVersion(ByVal documentId As Integer, ByVal HDPath As String, ByVal DSContentPath As String) As String
        Public MustOverride Function GetPDFForVersion(ByVal documentId As Integer, ByVal HDPath As String) As String
        Public MustOverride Function GetPDFForVersionDSPath(ByVal documentId As Integer) As String
        Public MustOverride Function IsConvertedToPdf(ByVal documentId As Integer) As Boolean
        Public MustOverride Function ConvertToOffice2007(ByVal document As Model.Document, ByVal pathToConvertedDocument As String) As String
        Public MustOverride Function LoadDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType,
                                                           ByVal selectOnlyConvertibleToOffice2007 As Boolean, ByVal startLastEditedDate As Date) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadNativeDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal documentCount As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadDeletedNativeDocuments() As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadDeletedAgendaItems() As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' Same input and output shape as LoadDocumentListWebPartDocumentsByParent: a count and a
        ''' starting document id go in, and documentCountFromStartRow comes back ByRef. fileFolderId
        ''' is optional with a default of 0.
        ''' </summary>
        Public MustOverride Function LoadStreamDocumentsByParent(ByVal parentId As Integer, ByVal parentType As NodeType,
                                                                 ByVal numberOfEntries As Integer, ByVal startRowDocumntId As Integer,
                                                                 ByRef documentCountFromStartRow As Integer, Optional ByVal fileFolderId As Integer = 0) _
            As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function ArchiveToZip(ByVal idList As GartaNiaObjectList(Of Model.DocumentKey), ByVal destinationFileName As String) As String
        Public MustOverride Function SaveExtension(ByVal documentId As Integer, ByVal newExtension As String, ByVal logAction As Boolean) As Boolean
        ''' <summary>
        ''' Returns Boolean for one document. ChangeStatus takes documentIds as one String and
        ''' returns a GartaNiaDictionary keyed by Integer. Both default callerSource to
        ''' CallerSource.General.
        ''' </summary>
        Public MustOverride Function SaveStatus(ByVal documentId As Integer, ByVal newStatus As Integer, ByVal changedOnDocumentFlow As Boolean, Optional ByVal callerSource As CallerSource = callerSource.General) As Boolean
        Public MustOverride Function VerifyPhraseMergeOptions(ByVal documentId As Integer, ByVal phraseMergeOptions As PhraseMergeOptions) As Model.Document
        Public MustOverride Function LoadDocumentsForConvertToPdf(ByVal loadWord As Boolean, ByVal loadExcel As Boolean, ByVal loadPowerPoint As Boolean, ByVal skipIds As String) _
            As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' The Copy methods return a Boolean, DeleteThumbnailsFromHomeDirectory is a Sub, and the
        ''' three Load methods return a GartaNiaDictionary mapping String keys to Byte arrays.
        ''' </summary>
        Public MustOverride Function CopyThumbnailsAndPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
        Public MustOverride Function CopyThumbnailsToHomeDirectory(ByVal documentId As Integer) As Boolean
        Public MustOverride Function CopyPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
        Public MustOverride Sub DeleteThumbnailsFromHomeDirectory(ByVal documentId As Integer)
        Public MustOverride Function LoadThumbnailsAndPreviews(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
        Public MustOverride Function LoadThumbnails(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
        Public MustOverride Function LoadPreviews(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
        ''' <summary>
        ''' The size is a Long looked up by the document id together with a key String.
        ''' </summary>
        Public MustOverride Function GetDocumentSize(ByVal documentId As Integer, ByVal key As String) As Long
        Public MustOverride Function GetThumbnailPathList(ByVal documentId As Integer) As String
        Public MustOverride Function GetPreviewPathList(ByVal documentId As Integer) As String
        Public MustOverride Sub DeleteAllVersions(ByVal documentId As Integer, ByVal actionType As ActionType, ByVal keepDocumentCheckedOut As Boolean, ByVal encryptContractId As Integer, ByVal oldKey As String, ByVal newKey As String, ByVal homeDirectoryPath As String)
        Public MustOverride Function ChangeStatus(ByVal documentIds As String, ByVal newStatusId As Integer, ByVal changedOnDocumentFlow As Boolean, Optional ByVal callerSource As CallerSource = callerSource.General) As GartaNiaDictionary(Of Integer, String)
        Public MustOverride Function LoadLetterMergeSource(ByVal documentId As Integer) As Model.Document
        ''' <summary>
        ''' Unlike the other Show methods, this takes several ids as one String and returns, for
        ''' each Integer key, a list of Strings.
        ''' </summary>
        Public MustOverride Function ShowActiveVersionForPictures(ByVal documentIds As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of String))
        Public MustOverride Function UpdateLetterMergeSource(ByVal documentId As Integer) As String
        ''' <summary>
        ''' The single-document forms return a String. The Multiple forms take ids as one String and
        ''' return a GartaNiaDictionary(Of Integer, String), and the FromFile pair also take
        ''' projectProfleId.
        ''' </summary>
        Public MustOverride Function ImplementMSOPproperties(ByVal documentId As Integer, ByVal actionType As ActionType, ByVal comment As String) As String
        Public MustOverride Function ImplementMSOPpropertiesMultiple(ByVal documentIds As String, ByVal actionType As ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
        Public MustOverride Function ImplementMSOPpropertiesFromFile(ByVal documentId As Integer, ByVal projectProfleId As Integer, ByVal actionType As ActionType, ByVal comment As String) As String
        Public MustOverride Function ImplementMSOPpropertiesFromFileMultiple(ByVal documentIds As String, ByVal projectProfleId As Integer, ByVal actionType As ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
        Public MustOverride Function CreateLinkToDocument(ByVal documentId As Integer) As String
        Public MustOverride Function GetDocumentServiceUrl() As String
        ''' <summary>
        ''' Both overloads start with an Integer documentId. A TypeDNOShortcutAction second argument
        ''' selects this one, with shortcutId optional at 0, while an Integer second argument
        ''' selects the documentVersionId form below.
        ''' </summary>
        Public MustOverride Function CreateLinkToDNO(ByVal documentId As Integer, ByVal action As TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String
        Public MustOverride Function CreateLinkToDNO(ByVal documentId As Integer, ByVal documentVersionId As Integer) As String

        ''' <summary>
        ''' extension is typed as an Integer here, not a String, and is paired with a dateFrom Date;
        ''' ReExtractById below takes only a document id.
        ''' </summary>
        Public MustOverride Sub ReExtract(ByVal extension As Integer, ByVal dateFrom As Date)
        Public MustOverride Sub ReExtractById(ByVal documentId As Integer)
        Public MustOverride Function CheckNameUsingCreationPath(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal candidateName As String, ByVal extension As String, ByVal creationPath As String) As Boolean
        Public MustOverride Function CheckPictureFoldersInCreationPath(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal creationPath As String) As Boolean
        Public MustOverride Sub UpdateExcelReferences(ByVal documentId As Integer, ByVal referencedIds As GartaNiaObjectList(Of Integer))
        Public MustOverride Function LoadExcelReferences(ByVal documentId As Integer) As GartaNiaObjectList(Of Model.Document)
        ''' <summary>
        ''' GetDocumentCountOfParent and GetDocumentCountByParent have identical signatures, so the
        ''' name alone selects between them. GetDocumentCountByParentIds takes several parent ids as
        ''' one String.
        ''' </summary>
        Public MustOverride Function GetDocumentCountOfParent(ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
        Public MustOverride Function GetDocumentCountByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
        Public MustOverride Function GetDocumentCountByParentIds(ByVal parentIds As String, ByVal parentType As NodeType) As Integer
        ''' <summary>
        ''' Declared Overloads. This form handles one document and returns nothing. The Function
        ''' below takes documentIds as one String and returns a GartaNiaDictionary keyed by Integer.
        ''' Both default callerSource to CallerSource.General.
        ''' </summary>
        Public MustOverride Overloads Sub ChangeDocumentType(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal documentId As Integer, Optional ByVal callerSource As CallerSource = callerSource.General)
        Public MustOverride Overloads Function ChangeDocumentType(ByVal documentIds As String, ByVal newDocumentTypeId As Integer, Optional ByVal callerSource As CallerSource = callerSource.General) As GartaNiaDictionary(Of Integer, String)
        ''' <summary>
        ''' Returns Integer ids, not Model.Document objects.
        ''' </summary>
        Public MustOverride Function LoadIdByFileId(ByVal fileId As Integer) As GartaNiaObjectList(Of Integer)
        Public MustOverride Function LoadByWebCommentAttachmentId(ByVal webCommentAttachmentId As Integer) As Model.Document
        Public MustOverride Function LoadByOneDriveIds(ByVal oneDriveIds As String) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Sub AddToNeededToConvertVideo(ByVal documentId As Integer)
        Public MustOverride Sub CreateThumbnailFromUploadedFile(ByVal documentId As Integer, ByVal uploadFileName As String, ByVal pageNumber As Integer)
        Public MustOverride Sub SaveUploadedByUserPreviewThumbnail(ByVal documentId As Integer, ByVal pathToPreview As String, ByVal pathToThumbnail As String, ByVal pageNumber As Integer)
        Public MustOverride Function GetUploadedByUserThumbnailPath(ByVal documentId As Integer) As String
        Public MustOverride Sub MakeThumbnailDefault(ByVal documentId As Integer, ByVal pageNumber As Integer)
        Public MustOverride Sub RemoveFromDailyMail(ByVal documentId As Integer)
        Public MustOverride Function GetDailyMailDocumentsCount() As Integer
        Public MustOverride Function CanViewDailyMailDocument(ByVal documentId As Integer, ByVal userId As Integer) As Boolean
        Public MustOverride Sub EditConfidential(ByVal documentId As Integer, ByVal newValue As Boolean)
        ''' <summary>
        ''' entryDataId and logEntryId are optional, both 0 by default.
        ''' </summary>
        Public MustOverride Sub SaveDailyMailParts(ByVal document As Model.Document, Optional ByVal entryDataId As Integer = 0, Optional ByVal logEntryId As Integer = 0)
        Public MustOverride Function LoadByIdentity(ByVal identity As String) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadAllFromFile(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Sub Change_UseAsSource(ByVal documentId As Integer, ByVal useAsSource As Boolean)
        ''' <summary>
        ''' The sent date is passed twice, once as the String sentDate and once as the Date
        ''' sentDateD. isShortcut here must match the value later given to DeleteEmailInfo for the
        ''' same pair of ids.
        ''' </summary>
        Public MustOverride Sub SaveEmailInfo(ByVal parentFolderId As Integer, ByVal documentId As Integer, ByVal subject As String, ByVal sender As String, ByVal recipient As String, ByVal sentDate As String, ByVal sentDateD As Date, ByVal isShortcut As Boolean)
        Public MustOverride Sub DeleteEmailInfo(ByVal parentFolderId As Integer, ByVal documentId As Integer, ByVal isShortcut As Boolean)
        Public MustOverride Function GetSentDateFromEmailInfo(ByVal documentId As Integer) As Date
        Public MustOverride Function LoadAllFromFileWithoutPermissions(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Sub SavePreviewThumbnailPathes(ByVal documentId As Integer, ByVal pathToThumbnail As String, ByVal pathToPreview As String, pageNumber As Integer, ByVal errorMessage As String)
        ''' <summary>
        ''' Lock takes changedOnDocumentFlow and a userId, while Unlock takes only the userId. The
        ''' Multiple forms take ids as one String, take no userId and return a GartaNiaDictionary(Of
        ''' Integer, String).
        ''' </summary>
        Public MustOverride Sub Lock(ByVal documentId As Integer, ByVal changedOnDocumentFlow As Boolean, ByVal userId As Integer)
        Public MustOverride Sub Unlock(ByVal documentId As Integer, ByVal userId As Integer)
        Public MustOverride Function LockMultiple(ByVal documentIds As String, ByVal changedOnDocumentFlow As Boolean) As GartaNiaDictionary(Of Integer, String)
        Public MustOverride Function UnlockMultiple(ByVal documentIds As String) As GartaNiaDictionary(Of Integer, String)
        Public MustOverride Function LoadPhrasesByMergeType(ByVal mergeType As PhraseMergeTypeEnum) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadPhrasesByCustomFieldNameList(ByVal customFieldNameList As String) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function LoadPhrasesByIdList(ByVal idList As String) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function CreateDistributionDocument(ByVal documentId As Integer, ByVal contactId As Integer, ByVal documentRegistrationId As Integer, useRecipientsFile As Boolean, distributionFileId As Integer, distributionFolderName As String, ByVal cultureName As String) As Model.Document
        Public MustOverride Function PreviewDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, ByVal tableId As TableId, ByVal cultureName As String, ByVal homeDirectory As String, options As Model.DigitalPost.Shipment.OptionsEnum, pages As GartaNiaObjectList(Of Integer)) As String
        Public MustOverride Overloads Function GetDocumentsInformationByName(ByVal documentName As String, ByVal extension As String, ByVal fileId As Integer, ByVal parentNodeId As Integer, ByVal parentType As NodeType, ByVal relativePath As String) As DocumentVersionUpdateInfo
        ''' <summary>
        ''' UserId is optional with a default of 0.
        ''' </summary>
        Public MustOverride Sub SaveSigningRoleTypeId(ByVal documentId As Integer, ByVal newSigningRoleTypeId As Integer, Optional ByVal UserId As Integer = 0)
        ''' <summary>
        ''' IsUsedInActiveEnvelope answers for one id. AreUsedInActiveEnvelope takes several ids as
        ''' one String and still returns one Boolean for the whole set.
        ''' </summary>
        Public MustOverride Function IsUsedInActiveEnvelope(ByVal documentId As Integer) As Boolean
        Public MustOverride Function AreUsedInActiveEnvelope(ByVal documentIds As String) As Boolean
        Public MustOverride Sub GenerateThumbnail(ByVal documentId As Integer)
        ''' <summary>
        ''' CheckInLock and GetCheckInLock share the same signature, an id returning a Boolean,
        ''' while CheckInUnLock is a Sub.
        ''' </summary>
        Public MustOverride Function CheckInLock(ByVal documentId As Integer) As Boolean
        Public MustOverride Sub CheckInUnLock(ByVal documentId As Integer)
        Public MustOverride Function GetCheckInLock(ByVal documentId As Integer) As Boolean
        Public MustOverride Function RestoreFromAutomaticDiscardingRecycleBin(ByVal documentId As Integer, Optional ByVal parentId As Integer = 0, Optional ByVal parentType As NodeType = NodeType.Undefined) As Boolean
        Public MustOverride Function LoadTitlesByParent(ByVal parentNodeType As NodeType, ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Function CreateSigningDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, TableId As TableId, ByVal distributionParentId As Integer, ByVal distributionParentType As NodeType, ByVal distributionFolderName As String, ByVal cultureName As String) As Model.Document
        ''' <summary>
        ''' nodeTypeId is a plain Integer here, not the NodeType enum used elsewhere in this class.
        ''' </summary>
        Public MustOverride Function LoadByNodeId(ByVal fileId As Integer, ByVal nodeTypeId As Integer, ByVal userId As Integer, ByVal statusId As Integer, ByVal loadCustomData As Boolean) As GartaNiaObjectList(Of Model.Document)
        Public MustOverride Sub ClearPublished(ByVal documentId As Integer)

        ''' <summary>
        ''' The Provider goes straight to ProviderBase. FromXml and FromUserFriendlyXml later read
        ''' it back through the Provider property.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Every call throws after MyBase.ToXml has run, so no element reaches the caller. Anything
        ''' the base call does to parentElement is not undone.
        ''' </summary>
        Public Overrides Function ToXml(ByVal item As Model.Document, ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(item, parentElement)
            Throw New Exception("We should never be here anymore")
        End Function

        ''' <summary>
        ''' Parsing is delegated to the shared Model.Document.FromXml, which receives the base
        ''' class's Provider.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Document
            Return Model.Document.FromXml(Provider, currentElement)
        End Function

        ''' <summary>
        ''' Same delegation as FromXml, with the caller's version String passed through unchanged.
        ''' </summary>
        Public Overrides Function FromUserFriendlyXml(ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As Model.Document
            Return Model.Document.FromUserFriendlyXml(Provider, currentElement, version)
        End Function


    End Class
End Namespace
