' Partial definition of the `Document` model. It holds plain data fields, resolves related objects
' lazily and maps document attributes to an icon. Related objects (users, file, folder, document
' type, versions, paths, store, template) load on first read through `Me.Provider` and are cached
' in backing fields. Later reads reuse the cache until a setter replaces it. Because of this,
' optional loading arguments and the provider only affect the first load. The shared `GetImage`
' overloads normalise several document representations into one prioritised decision chain, which
' ends in `DocumentExtension.GetImage`.
Imports GartaNia.Fundamentals.Classes.Basic
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Log.LogEntry
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users
Imports SigningEnums

Namespace Model
Partial Public Class Document
    Inherits GartaNiaObject
    Implements ICustomData
    Implements IEditableObject
    Implements IObjectWithParts
    Implements IObjectWithPermissions
    Implements IObjectWithOffline
    Implements IAddigionalLogArgumentsSupport
    Implements IObjectWithConversations


#Region " Properties "

    ''' <summary>
    ''' Lazily resolves the creator from the `CreatedBy` id and `CreatedBy_DisplayName`. The result
    ''' is cached, so later changes to those fields are not reflected until the setter assigns
    ''' `Nothing` or a new user.
    ''' </summary>
    Public property CreatedByUser As UserInformation
        Get
            if _CreatedByUser is nothing then _CreatedByUser = UserInformation.LoadById(Me.Provider,Me.CreatedBy, Me.CreatedBy_DisplayName)
            Return _CreatedByUser
        End Get
        set(value as UserInformation)
            _CreatedByUser = value
        end set
    End Property
    Public Property CreatedBy_Name As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(value As String)
            _CreatedBy_Name = value
        End Set
    End Property

    Public Property CreatedBy_DisplayName As String
        Get
            Return _CreatedBy_DisplayName
        End Get
        Set(value As String)
            _CreatedBy_DisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' Compares `_Extension` with the constant exactly as stored, so a differently cased extension
    ''' does not match.
    ''' </summary>
    Public ReadOnly Property IsOneNoteDocument As Boolean
        Get
            Return _Extension = ONENOTE_INDEXFILE_EXTENSION
        End Get
    End Property

    Public Property LastEdited As Date
        Get
            Return _LastEdited
        End Get
        Set(value As Date)
            _LastEdited = value
        End Set
    End Property
    ''' <summary>
    ''' `LastEdited` is kept in universal time and this property converts on the way in and out. For
    ''' example, in a UTC+2 zone, setting 14:00 local stores 12:00, and reading returns 14:00 again.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
        Get
            Return LastEdited.ToLocalTime
        End Get
        Set(value As Date)
            LastEdited = value.ToUniversalTime
        End Set
    End Property
    Public property LastEditedBy As Integer
        Get
            Return _LastEditedBy
        End Get
        set(value As Integer)
            _LastEditedBy = value
        End set
    End property
    ''' <summary>
    ''' Loaded on first read from `LastEditedBy` and `LastEditedBy_Name`, then cached. Assigning the
    ''' setter overrides the lookup entirely.
    ''' </summary>
    Public Property LastEditedByUser As UserInformation
        Get
            If _LastEditedByUser Is Nothing Then _LastEditedByUser = UserInformation.LoadById(Me.Provider,LastEditedBy, LastEditedBy_Name)
            Return _LastEditedByUser
        End Get
        Set(value As UserInformation)
            _LastEditedByUser = value
        End Set
    End Property
    Public Property LastEditedBy_Name As String
        Get
            Return _LastEditedBy_Name
        End Get
        Set(value As String)
            _LastEditedBy_Name = value
        End Set
    End Property
    Public Property LastEditedBy_DisplayName As String
        Get
            Return _LastEditedBy_DisplayName
        End Get
        Set(value As String)
            _LastEditedBy_DisplayName = value
        End Set
    End Property
    Public property Published As Date
        Get
            Return _Published
        End Get
        set(value As Date)
            _Published = value
        End set
    End property
    Public Property PublishedBy As Integer
        Get
            Return _PublishedBy
        End Get
        Set(value As Integer)
            _PublishedBy = value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy pattern as the other user properties, using `PublishedBy` and `PublishedBy_Name`.
    ''' Nothing is reloaded when `PublishedBy` changes afterwards.
    ''' </summary>
    Public Property PublishedByUser As UserInformation
        Get
            If _PublishedByUser Is Nothing Then _PublishedByUser = UserInformation.LoadById(Me.Provider,PublishedBy, PublishedBy_Name)
            Return _PublishedByUser
        End Get
        Set(value As UserInformation)
            _PublishedByUser = value
        End Set
    End Property
    Public Property PublishedBy_Name As String
        Get
            Return _PublishedBy_Name
        End Get
        Set(value As String)
            _PublishedBy_Name = value
        End Set
    End Property

    Public Property PublishedBy_DisplayName As String
        Get
            Return _PublishedBy_DisplayName
        End Get
        Set(value As String)
            _PublishedBy_DisplayName = value
        End Set
    End Property
    ''' <summary>
    ''' Local-time view of `Published`, converted exactly like `LastEdited_LocalTime`.
    ''' </summary>
    Public Property Published_LocalTime As Date
        Get
            Return Published.ToLocalTime
        End Get
        Set(value As Date)
            Published = value.ToUniversalTime
        End Set
    End Property
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property ParentId As Integer
        Get
            Return _ParentId
        End Get
        Set(value As Integer)
            _ParentId = value
        End Set
    End Property
    ''' <summary>
    ''' The optional flags are used only when `_File` is still empty and `FileId` is positive. Once
    ''' cached, later calls with different flags return the same instance. `loadSubjectsAndAccounts`
    ''' is forwarded to two positions of `File.LoadById`.
    ''' </summary>
    Public Property File(Optional loadSubjectsAndAccounts As Boolean = True, Optional loadParts As Boolean = False, Optional loadPartsContactData As Boolean = False, Optional loadConversations As Boolean = False) As File
        Get
            If _File Is Nothing AndAlso FileId > 0 Then
                _File = Model.File.LoadById(Me.Provider,FileId, loadParts, False, loadSubjectsAndAccounts, loadSubjectsAndAccounts, loadPartsContactData, loadConversations)
            End If
            Return _File
        End Get
        Set(value As File)
            _File = value
        End Set
    End Property

    ''' <summary>
    ''' Loads only when the parent is a file folder with a positive `ParentId`. For any other parent
    ''' type the result stays `Nothing` unless set explicitly.
    ''' </summary>
    Public Property FileFolder As FileFolder
        Get
            If _FileFolder Is Nothing AndAlso ParentType = NodeType.FileFolder AndAlso ParentId > 0 Then
                _FileFolder = Model.FileFolder.LoadById(Me.Provider,ParentId, False)
            End If
            Return _FileFolder
        End Get
        Set(value As FileFolder)
            _FileFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached file without triggering a load, so callers can check whether the file was
    ''' already fetched.
    ''' </summary>
    Public ReadOnly Property FileGetWithotLoad As File
        Get
            Return _File
        End Get
    End Property

    Public Property ParentType As NodeType
        Get
            Return _ParentType
        End Get
        Set(value As NodeType)
            _ParentType = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Public Property EmailSubject As String
        Get
            Return _EmailSubject
        End Get
        Set(value As String)
            _EmailSubject = value
        End Set
    End Property

    Public Property TitleSetInTemplateExplorer As Boolean
        Get
            Return _TitleSetInTemplateExplorer
        End Get
        Set(value As Boolean)
            _TitleSetInTemplateExplorer = value
        End Set
    End Property

    ''' <summary>
    ''' Used to „parking“ the Phrase path while Pb models are loaded.
    ''' </summary>
    Public Property PhraseTempPath As String
        Get
            Return _PhraseTempPath
        End Get
        Set(value As String)
            _PhraseTempPath = value
        End Set
    End Property

    Public Property PhrasePath As String
        Get
            Return _PhrasePath
        End Get
        Set(value As String)
            _PhrasePath = value
        End Set
    End Property

    ''' <summary>
    ''' Phrase code. Not stored in exactly this format in db. Always use this code in read and write access.
    ''' </summary>
    Public ReadOnly Property PhraseCode As String
        Get
            ' Yields an empty string for new objects, and for any merge type or missing custom
            ' field not handled below. Examples: merge-by-code with `Id` 42 gives "phrase_42".
            ' Merge by custom field "Amount" without an alias gives "phrase_Amount", and with
            ' alias "net" gives "phrase_Amount#net".
            If Not IsNewObject Then
                If PhraseMergeType = PhraseMergeTypeEnum.MergeByMergeCode Then
                    Return "phrase_" & Me.Id.ToString
                ElseIf PhraseMergeType = PhraseMergeTypeEnum.MergeByCustomFieldValue AndAlso PhraseMergeCustomField IsNot Nothing Then
                    If String.IsNullOrEmpty(PhraseMergePostAlias) Then
                        Return "phrase_" & PhraseMergeCustomField.Name
                    Else
                        Return "phrase_" & PhraseMergeCustomField.Name & "#" & PhraseMergePostAlias
                    End If
                End If
            End If
            Return ""
        End Get
    End Property
    Public Property PhraseMergeType As PhraseMergeTypeEnum
        Get
            Return _PhraseMergeType
        End Get
        Set(value As PhraseMergeTypeEnum)
            _PhraseMergeType = value
        End Set
    End Property

    Public Property PhraseMergeCustomField As Fundamentals.Model.MetaForms.Field
        Get
            ' Loads by `PhraseMergeCustomFieldId` only while no field is cached and the id is
            ' positive. Changing the id afterwards does not refresh the cached field.
            If Me._PhraseMergeCustomField Is Nothing AndAlso PhraseMergeCustomFieldId > 0 Then
                Me._PhraseMergeCustomField = Fundamentals.Model.MetaForms.Field.LoadByFieldId(Me.Provider,Me.PhraseMergeCustomFieldId)
            End If
            Return Me._PhraseMergeCustomField
        End Get
        Set(value As Fundamentals.Model.MetaForms.Field)
            Me._PhraseMergeCustomField = value
        End Set
    End Property

    Public Property PhraseMergeCustomFieldId As Integer
        Get
            Return Me._PhraseMergeCustomFieldId
        End Get
        Set(value As Integer)
            Me._PhraseMergeCustomFieldId = value
        End Set
    End Property

    Public Property PhraseMergePostAlias As String
        Get
            Return Me._PhraseMergePostAlias
        End Get
        Set(value As String)
            Me._PhraseMergePostAlias = value
        End Set
    End Property

    Public Property PhraseMergeCustomFieldValueString As String
        Get
            Return Me._PhraseMergeCustomFieldValueString
        End Get
        Set(value As String)
            Me._PhraseMergeCustomFieldValueString = value
        End Set
    End Property

    Public Property DocumentTypeId As Integer
        Get
            Return _DocumentTypeId
        End Get
        Set(value As Integer)
            ' Changing the id must drop the cached type, otherwise the `DocumentType` getter would
            ' keep returning the old one. The `DocumentType` setter zeroes the id, so the new
            ' value is written afterwards. For example, going from 5 to 7 clears the type, then
            ' stores 7, and the next read loads type 7.
            If value <> _DocumentTypeId Then
                Me.DocumentType = Nothing
            End If
            _DocumentTypeId = value
        End Set
    End Property
    Public Property DocumentTypeName As String
        Get
            Return _DocumentTypeName
        End Get
        Set(value As String)
            _DocumentTypeName = value
        End Set
    End Property
    Public Property DocumentType(Optional loadRelatedStatuses As Boolean = True) As DocumentType
        Get
            ' `loadRelatedStatuses` only matters for the first load while the id is positive. An
            ' id of 0 always returns `Nothing`.
            If _DocumentType Is Nothing AndAlso _DocumentTypeId > 0 Then
                _DocumentType = Me.Provider.DocumentType.LoadByDocumentTypeId(_DocumentTypeId, loadRelatedStatuses)
            End If
            Return _DocumentType
        End Get
        Set(value As DocumentType)
            ' Keeps `_DocumentTypeId` consistent with the assigned object. `Nothing` resets the id
            ' to 0.
            If value Is Nothing Then
                _DocumentTypeId = 0
            Else
                _DocumentTypeId = value.DocumentTypeId
            End If
            _DocumentType = value
        End Set
    End Property
    Public Property Guid As String
        Get
            Return _Guid
        End Get
        Set(value As String)
            _Guid = value
        End Set
    End Property
    Public Property CheckOutPath As String
        Get
            Return _CheckOutPath
        End Get
        Set(value As String)
            _CheckOutPath = value
        End Set
    End Property
    Public Property ReportPath As String
        Get
            Return _ReportPath
        End Get
        Set(value As String)
            _ReportPath = value
        End Set
    End Property
    Public Property CheckOutToId As Integer
        Get
            Return _CheckOutToId
        End Get
        Set(value As Integer)
            _CheckOutToId = value
        End Set
    End Property
    Public Overridable Property DocumentStoreId As Integer
        Get
            Return _DocumentStoreId
        End Get
        Set(value As Integer)
            _DocumentStoreId = value
        End Set
    End Property
    Public Property DocumentStoreName As String
        Get
            Return _DocumentStoreName
        End Get
        Set(value As String)
            _DocumentStoreName = value
        End Set
    End Property
    Public Property Deleted As Boolean
        Get
            Return _Deleted
        End Get
        Set(value As Boolean)
            _Deleted = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property Extension As String
        Get
            Return _Extension
        End Get
        Set(value As String)
            _Extension = value
        End Set
    End Property

    Public Property NearestOUName As String
        Get
            Return _NearestOUName
        End Get
        Set(value As String)
            _NearestOUName = value
        End Set
    End Property

    Public Property DocumentExtension As DocumentExtension
        Get
            ' Looked up by the current `Extension` on first read and cached. Changing `Extension`
            ' later keeps the old extension object until this property is set again.
            If _DocumentExtension Is Nothing Then
                _DocumentExtension = Model.DocumentExtension.LoadByExtension(Me.Provider, Me.Extension)
            End If
            Return _DocumentExtension
        End Get
        Set(value As DocumentExtension)
            _DocumentExtension = value
        End Set
    End Property

    Public ReadOnly Property Image() As Images
        Get
            ' Passes `CType(-1, SigningType)`, so the signing branch in `GetImage` is always
            ' skipped for this property. `Extension` must not be `Nothing`, because `ToLower` is
            ' called on it.
            Return GetImage(Me.Extension.ToLower, Me.Type, Me.IsLinkedDocument, Me.LinkType, Me.IsShortcut, Me.IsLetterMergeDocument, Me.IsLetterMergeSource, Me.IsLetterMergeSourceShortcut, Me.OutlookItemKind, Me.UseAsSource, IsWriteProtected, False, Me.HasAttachment, CType(-1, SigningType))
        End Get
    End Property

    Public Property DocumentUsageType As Model.HierachyItems.Organization.Document.DocumentUsageTypes
        Get
            Return _DocumentUsageType
        End Get
        Set(value As Model.HierachyItems.Organization.Document.DocumentUsageTypes)
            _DocumentUsageType = value
        End Set
    End Property


    Public Property HasNotes As Boolean
        Get
            Return _HasNotes
        End Get
        Set(value As Boolean)
            _HasNotes = value
        End Set
    End Property
    Public Property HasTasks As Boolean
        Get
            Return _HasTasks
        End Get
        Set(value As Boolean)
            _HasTasks = value
        End Set
    End Property

    Public Property CheckOutInWeb As Boolean
        Get
            Return _CheckOutInWeb
        End Get
        Set(value As Boolean)
            _CheckOutInWeb = value
        End Set
    End Property

    Public Property CheckOutInMobile() As Boolean
        Get
            ' The getter derives the value from `CheckOutPath` containing the given folder text
            ' rather than from the backing field. It throws when `CheckOutPath` is `Nothing`.
            Return Me.CheckOutPath.Contains("Documents checked out on the Mobile")
        End Get
        Set(value As Boolean)
            _CheckOutInMobile = value
        End Set
    End Property

    Public Property DocumentIsBeingEditedNow As Boolean
        Get
            Return _DocumentIsBeingEditedNow
        End Get
        Set(value As Boolean)
            _DocumentIsBeingEditedNow = value
        End Set
    End Property

#End Region

#Region " Read only Poperties "

    Public ReadOnly property DeleteLogEntryData As String
        Get
            ' Builds the data string from the innermost call outwards, adding "Document Id",
            ' "Number", "Title" and "Document version" in that order. Reading `LatestVersion` may
            ' trigger a provider load.
            Return LogEntry.GetLogEntryDataString(LogEntry.GetLogEntryDataString(LogEntry.GetLogEntryDataString(LogEntry.GetLogEntryDataString("Document Id", "", Me.Id.ToString), "Number", "", Me.Number), "Title", "", Me.Title), "Document version", "", Me.LatestVersion.ToString)
        end Get
    End Property

    Public ReadOnly Property IsTemporaryDocumentOnClient() As Boolean
        Get
            ' True only for the temporary client-side document type value of `Type`.
            Return Me.Type = Enums.DocumentType.TemporaryDocumentOnClient
        End Get
    End Property

    Public Property IsOptimized As Boolean
        Get
            Return _IsOptimized
        End Get
        Set(value As Boolean)
            _IsOptimized = value
        End Set
    End Property


#End Region

#Region " Shared methods "

    ''' <summary>
    ''' Adapts a hierarchy item to the full `GetImage` overload. Unlike `GetImage(documentNode)`,
    ''' exceptions here are not caught, so a `Nothing` extension propagates.
    ''' </summary>
    Public Shared Function GetImageByHierachyItemsDocument(hierachyItemsDocument As HierachyItems.Organization.Document) As Images
        If hierachyItemsDocument Is Nothing Then
            Return Images.Nothing
        Else
            Return GetImage(hierachyItemsDocument.Extension.ToLower,
                            hierachyItemsDocument.DocumentType,
                            hierachyItemsDocument.IsLinkedDocument,
                            hierachyItemsDocument.LinkType,
                            hierachyItemsDocument.IsShortCut,
                            hierachyItemsDocument.IsLetterMergeDocument,
                            hierachyItemsDocument.IsLetterMergeSource,
                            hierachyItemsDocument.IsLetterMergeSourceShortcut,
                            hierachyItemsDocument.OutlookItemKind,
                            hierachyItemsDocument.UseAsSource,
                            hierachyItemsDocument.IsWriteProtected,
                            False,
                            hierachyItemsDocument.HasAttachment,
                            hierachyItemsDocument.CertifiedBySigning)
        End If
    End Function

    ''' <summary>
    ''' Node variant that always passes `False` for write protection and the mobile lock flag. Any
    ''' exception while reading the node or resolving the icon is swallowed and yields
    ''' `Images.Nothing`.
    ''' </summary>
    Public Shared Function GetImage(documentNode As Model.Nodes.Document) As Images
        If documentNode Is Nothing Then
            Return Images.Nothing
        Else
            Try
                Return GetImage(documentNode.Extension.ToLower, documentNode.Type, documentNode.IsLinkedDocument, documentNode.LinkType, documentNode.IsShortCut, documentNode.IsLetterMergeDocument, documentNode.IsLetterMergeSource, documentNode.IsLetterMergeSourceShortcut, documentNode.OutlookItemKind, documentNode.UseAsSource, False, False, documentNode.HasAttachment, documentNode.CertifiedBySigning)
            Catch ex As Exception
                Return Images.Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same as `GetImage(documentNode)`, but `isShortcut` is forced to `False` as well, so shortcut
    ''' overlays are suppressed along with the lock.
    ''' </summary>
    Public Shared Function GetImageWithIgnoreShortcutAndLock(documentNode As Model.Nodes.Document) As Images
        If documentNode Is Nothing Then
            Return Images.Nothing
        Else
            Try
                Return GetImage(documentNode.Extension.ToLower, documentNode.Type, documentNode.IsLinkedDocument, documentNode.LinkType, False, documentNode.IsLetterMergeDocument, documentNode.IsLetterMergeSource, documentNode.IsLetterMergeSourceShortcut, documentNode.OutlookItemKind, documentNode.UseAsSource, False, False, documentNode.HasAttachment, documentNode.CertifiedBySigning)
            Catch ex As Exception
                Return Images.Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Minimal overload used when only extension and type are known. Every flag is off and the
    ''' signing value is the -1 sentinel, so the result is decided by registration type or by
    ''' `DocumentExtension.GetImage`.
    ''' </summary>
    Public Shared Function GetImage(extension As String, type As Enums.DocumentType) As Images
        Return GetImage(extension.ToLower, type, False, LinkType.DocumentPath, False, False, False, False, Nothing, False, False, False, False, CType(-1, SigningType))
    End Function

    ''' <summary>
    ''' The checks run in a fixed priority order and the first match wins. For example, a
    ''' write-protected letter-merge document gets `WriteProtected`, and an Excel-referenced source
    ''' gets `ExcelTemplate` even when write-protected. Callers in this file lowercase the extension
    ''' before calling.
    ''' </summary>
    Public Shared Function GetImage(extension As String, type As Enums.DocumentType, Optional isLinkedDocument As Boolean = False, Optional linkType As LinkType = LinkType.DocumentPath, Optional isShortcut As Boolean = False, Optional isLetterMergeDocument As Boolean = False, Optional isLetterMergeSource As Boolean = False, Optional isLetterMergeSourceShortcut As Boolean = False, Optional outlookItemKind As OutlookItemKind = Nothing, Optional useAsSource As Boolean = False, Optional isWriteProtected As Boolean = False, Optional lockedAndForMobileApi As Boolean = False, Optional hasAttachment As Boolean = False, Optional certifiedBySigning As SigningType = CType(-1, SigningType)) As Images
        If useAsSource AndAlso IsExcelReferencedDocumentExtension(extension) Then
            Return Images.ExcelTemplate
        ElseIf isWriteProtected Then
            Return Images.WriteProtected
        ElseIf isLinkedDocument Then
            Select Case linkType
                Case LinkType.DocumentPath
                    Return Images.LinkedDocument
                Case LinkType.FolderPath
                    Return Images.LinkedDocumentFolder
                Case LinkType.Email
                    Return Images.LinkedEmail
                Case LinkType.URL
                    Return Images.LinkedUrl
            End Select
        ElseIf isLetterMergeDocument Then
            If isShortcut Then
                Return Images.LetterMergeDocumentShortcut
            Else
                Return Images.LetterMergeDocument
            End If
        ElseIf isLetterMergeSource Then
            If type = Enums.DocumentType.Excelworksheet Then
                Return Images.LetterMergeSourceWithContacts 'Mailmerge (as Letters)
            Else
                Return Images.LetterMergeSource 'Mailmerge (as Letters)
            End If
        ElseIf isLetterMergeSourceShortcut Then
            Return Images.LetterMergeSourceShortcut
        ElseIf IsDocumentRegistration(type) Then
            Return Images.DocumentRegistration
        ElseIf certifiedBySigning <> -1 AndAlso certifiedBySigning <> SigningType.Unknown Then
            If isShortcut Then
                Return Images.DocumentSignCertifiedShortcut
            Else
                Return Images.DocumentSignCertified
            End If
        Else
            ' Outlook kinds without a case, including the default value, fall through to the
            ' extension-based icon below. Keep this list in step with
            ' `ExistsSpescalIconForOutlookItemKind`.
            Select Case outlookItemKind
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Inbox,
                     Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Outbox
                    Return Images.Mail_Day
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Calendar
                    Return Images.Calendar_Day
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Appointment
                    Return Images.Calendar_Appointment
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Contacts
                    Return Images.Contacts
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Contact
                    Return Images.Contact
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Deletedobject
                    Return Images.Mail_Delete
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.EmailResponseButton
                    Return Images.Mail_EmailResponseButton
                Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Task
                    Return Images.OutLookTasks
            End Select

            ' Final fallback: the icon is derived from the extension together with the shortcut,
            ' mobile-lock and attachment flags.
            Return Model.DocumentExtension.GetImage(extension, isShortcut, lockedAndForMobileApi, hasAttachment)
        End If
    End Function

    ''' <summary>
    ''' Returns true for exactly the Outlook kinds that `GetImage` maps to a dedicated icon. Adding
    ''' a case there requires adding it here too.
    ''' </summary>
    Public Shared Function ExistsSpescalIconForOutlookItemKind(outlookItemKind As OutlookItemKind) As Boolean
        Dim existsSpescalIcon As Boolean = False
        Select Case outlookItemKind
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Inbox,
                 Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Outbox
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Calendar
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Appointment
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Contacts
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Contact
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Deletedobject
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.EmailResponseButton
                existsSpescalIcon = True
            Case Global.GartaNia.Fundamentals.Enums.OutlookItemKind.Task
                existsSpescalIcon = True
        End Select
        Return existsSpescalIcon
    End Function

#End Region

    Public Property CustomData As String Implements ICustomData.CustomData
        Get
            Return _CustomData
        End Get
        Set(value As String)
            _CustomData = value
        End Set
    End Property

    Public Property Summary As String
        Get
            Return _Summary
        End Get
        Set(value As String)
            _Summary = value
        End Set
    End Property

    Public Property ActiveVersion As DocumentVersion
        Get
            ' Loads the active version by `Id` even when `Id` is 0.
            If _ActiveVersion Is Nothing Then
                _ActiveVersion = Me.Provider.DocumentVersion.LoadActive(Id)
            End If
            ' When no active version exists, an empty `DocumentVersion` is cached, so this getter
            ' never returns `Nothing`. That empty object then stays cached and is not reloaded on
            ' later reads.
            If _ActiveVersion Is Nothing Then
                _ActiveVersion = New DocumentVersion(Me.Provider)
            End If
            Return _ActiveVersion
        End Get
        Set(value As DocumentVersion)
            _ActiveVersion = value
        End Set
    End Property

    Public Property DraftVersion As DocumentVersion
        Get
            ' Same pattern as `ActiveVersion`: a missing draft is replaced by an empty cached
            ' `DocumentVersion`.
            If _DraftVersion Is Nothing Then
                _DraftVersion = Me.Provider.DocumentVersion.LoadDraft(Id)
            End If
            If _DraftVersion Is Nothing Then
                _DraftVersion = New DocumentVersion(Me.Provider)
            End If
            Return _DraftVersion
        End Get
        Set(value As DocumentVersion)
            _DraftVersion = value
        End Set
    End Property

    Public ReadOnly Property Version As String
        Get
            ' Formats major and minor as "major.minor", for example 2 and 5 give "2.5". Because
            ' `ActiveVersion` never returns `Nothing`, an empty version object produces its
            ' default numbers rather than an empty string.
            Dim versionText As String = String.Empty
            If ActiveVersion IsNot Nothing Then
                versionText = CStr(ActiveVersion.MajorVersion) & "." & CStr(ActiveVersion.MinorVersion)
            End If
            Return versionText
        End Get
    End Property

    ''' <summary>
    ''' Checks the backing field directly so callers can test for a cached version without
    ''' triggering a provider load.
    ''' </summary>
    Public ReadOnly Property ActiveVersionIsLoaded As Boolean
        Get
            Return _ActiveVersion IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property LatestVersionIsLoaded As Boolean
        Get
            Return _LatestVersion IsNot Nothing
        End Get
    End Property

    Public Property ActiveVersionWebCommentText As String
        Get
            Return _ActiveVersionWebCommentText
        End Get
        Set(value As String)
            _ActiveVersionWebCommentText = value
        End Set
    End Property

    Public Property ActiveVersionTeaserImageDocumentId As Integer
        Get
            Return _ActiveVersionTeaserImageDocumentId
        End Get
        Set(value As Integer)
            _ActiveVersionTeaserImageDocumentId = value
        End Set
    End Property

    Public Property ActiveVersionTeaserImageSize As String
        Get
            Return _ActiveVersionTeaserImageSize
        End Get
        Set(value As String)
            _ActiveVersionTeaserImageSize = value
        End Set
    End Property

    Public Property ImageSize As String
        Get
            Return _ImageSize
        End Get
        Set(value As String)
            _ImageSize = value
        End Set
    End Property

    Public Property WebCommentCountWithoutDeleted As Integer
        Get
            Return _WebCommentCountWithoutDeleted
        End Get
        Set(value As Integer)
            _WebCommentCountWithoutDeleted = value
        End Set
    End Property

    Public Property WebCommentCountWithDeleted As Integer
        Get
            Return _WebCommentCountWithDeleted
        End Get
        Set(value As Integer)
            _WebCommentCountWithDeleted = value
        End Set
    End Property

    Public Property WebEditedDocumentToken As String
        Get
            Return _WebEditedDocumentToken
        End Get
        Set(value As String)
            _WebEditedDocumentToken = value
        End Set
    End Property

    Public Property SqlServerUtcDate As Date
        Get
            Return _SqlServerUtcDate
        End Get
        Set(value As Date)
            _SqlServerUtcDate = value
        End Set
    End Property

    Public Property Version_UseCachedValue As Boolean
        Get
            Return _Version_UseCachedValue
        End Get
        Set(value As Boolean)
            _Version_UseCachedValue = value
        End Set
    End Property

    Public ReadOnly Property LatestPublishVersionFromLog As DocumentVersion
        Get
            ' Reloads from the log on every read unless `Version_UseCachedValue` is true and a
            ' value is already cached.
            If Not _Version_UseCachedValue OrElse _LatestPublishVersionFromLog Is Nothing Then
                _LatestPublishVersionFromLog = DocumentVersion.LoadLatestPublishFromLog(Me.Provider, Id)
            End If
            ' A missing log entry is replaced with a fresh `DocumentVersion.Create` result, so
            ' callers always receive an object.
            If _LatestPublishVersionFromLog Is Nothing Then
                _LatestPublishVersionFromLog = DocumentVersion.Create(Me.Provider)
            End If
            Return _LatestPublishVersionFromLog
        End Get
    End Property

    Public Property LatestVersion As DocumentVersion
        Get
            ' Unlike `ActiveVersion`, no load is attempted for new documents (`Id` 0). They get an
            ' empty version object straight away.
            If _LatestVersion Is Nothing AndAlso Id > 0 Then
                _LatestVersion = Me.Provider.DocumentVersion.LoadLatest(Id)
            End If
            If _LatestVersion Is Nothing Then
                _LatestVersion = New DocumentVersion(Me.Provider)
            End If
            Return _LatestVersion
        End Get
        Set(value As DocumentVersion)
            _LatestVersion = value
        End Set
    End Property

    Public Property Path As GartaNiaObjectList(Of PathElement)
        Get
            ' Loaded once for this document's own node id and then cached. Later changes to `Id`
            ' or to the provider do not refresh it until it is set to `Nothing`.
            If _Path Is Nothing Then
                _Path = Me.Provider.PathElement.GetPath(NodeType.Document, Id)
            End If
            Return _Path
        End Get
        Set(value As GartaNiaObjectList(Of PathElement))
            _Path = value
        End Set
    End Property

    Public Property ParentPath As GartaNiaObjectList(Of PathElement)
        Get
            ' The parent path is resolved from `ParentType` (passed through
            ' `OfflineToOnlineNodeType`) and `ParentId`, and cached like `Path`.
            If _ParentPath Is Nothing Then
                _ParentPath = Me.Provider.PathElement.GetPath(OfflineToOnlineNodeType(ParentType), ParentId)
            End If
            Return _ParentPath
        End Get
        Set(value As GartaNiaObjectList(Of PathElement))
            _ParentPath = value
        End Set
    End Property

    ''' <summary>
    ''' Returns its argument unchanged. It is used as the mapping hook for `ParentPath`.
    ''' </summary>
    Public ReadOnly Property OfflineToOnlineNodeType(nodeType As NodeType) As NodeType
        Get
            Return nodeType
        End Get
    End Property

    Public ReadOnly Property PathString(provider As Provider) As String
        Get
            ' The current provider is cloned and restored in `Finally`, so the given provider is
            ' used only for this computation. Because `Path` and `ParentPath` are cached, the
            ' passed provider affects only a path that has not been loaded yet.
            Dim oldProvider As Provider = CType(Me.Provider.Clone(), Provider)
            SetProvider(provider)
            Try
                Dim separator As String = " \ "
                If Path IsNot Nothing AndAlso Path.Count > 0 Then
                    Dim pathText As String = Nothing
                    ' Concatenation starts from `Nothing`, which Visual Basic treats as an empty
                    ' string. Each element name is followed by the separator.
                    For Each element As PathElement In Path
                        pathText = pathText & element.Name & separator
                    Next
                    ' `TrimEnd` removes every trailing space or backslash character, not the
                    ' separator as a unit, before the extension is appended. For example, elements
                    ' "A","B" give "A \ B" + `Extension`.
                    pathText = pathText.TrimEnd(separator.ToCharArray) & Extension
                    Return pathText
                End If
                ' Fallback used when the document's own path is empty: the parent elements are
                ' joined, then `Title` and `Extension` are appended after the last separator.
                If ParentPath IsNot Nothing AndAlso ParentPath.Count > 0 Then
                    Dim parentPathText As String = Nothing
                    For Each element As PathElement In ParentPath
                        parentPathText = parentPathText & element.Name & separator
                    Next
                    parentPathText = parentPathText & Title & Extension
                    Return parentPathText
                End If
                ' An empty string is returned when neither path has elements.
                Return ""
            Finally
                SetProvider(oldProvider)
            End Try
        End Get
    End Property

    Public ReadOnly Property PathString As String
        Get
            ' Uses the document's own provider, so the provider swap in the parameterised overload
            ' has no effect.
            Return PathString(Me.Provider)
        End Get
    End Property

    Public Property PathToPreview As String
        Get
            ' Normalises `Nothing` to an empty string on read, so callers never see `Nothing`.
            If _PathToPreview Is Nothing Then
                _PathToPreview = String.Empty
            End If
            Return _PathToPreview
        End Get
        Set(value As String)
            _PathToPreview = value
        End Set
    End Property

    Public Property PreviewFileContent As Byte()
        Get
            Return _PreviewFileContent
        End Get
        Set(value As Byte())
            _PreviewFileContent = value
        End Set
    End Property

    Public Property PathToThumbnail As String
        Get
            ' Same `Nothing`-to-empty normalisation as `PathToPreview`.
            If _PathToThumbnail Is Nothing Then
                _PathToThumbnail = String.Empty
            End If
            Return _PathToThumbnail
        End Get
        Set(value As String)
            _PathToThumbnail = value
        End Set
    End Property

    Public Property ThumbnailFileContent As Byte()
        Get
            Return _ThumbnailFileContent
        End Get
        Set(value As Byte())
            _ThumbnailFileContent = value
        End Set
    End Property

    Public Property TreePath As String
        Get
            Return _TreePath
        End Get
        Set(value As String)
            _TreePath = value
        End Set
    End Property

    Public Property TemplatePath As String
        Get
            Return _TemplatePath
        End Get
        Set(value As String)
            _TemplatePath = value
        End Set
    End Property

    Public Property DocumentStore As DocumentStore
        Get
            If _DocumentStore Is Nothing Then
                ' Falls back to the store with id 1 when `DocumentStoreId` does not resolve to a
                ' store. The fallback is cached, so later reads do not retry the original id.
                _DocumentStore = Me.Provider.DocumentStore.LoadById(DocumentStoreId)
                If _DocumentStore Is Nothing Then
                    _DocumentStore = Me.Provider.DocumentStore.LoadById(1)
                End If
            End If
            Return _DocumentStore
        End Get
        Set(value As DocumentStore)
            _DocumentStore = value
        End Set
    End Property

    Public Property Template As Document
        Get
            ' Loads the template only for a positive `TemplateId`, with every optional load flag
            ' off. The first loaded template stays cached even if `TemplateId` changes later.
            If TemplateId > 0 AndAlso _Template Is Nothing Then
                _Template = Me.Provider.Document.LoadById(TemplateId, False, False, False, False, False, False, False)
            End If
            Return _Template
        End Get
        Set(value As Document)
            _Template = value
        End Set
    End Property

    Public Property TemplateVersion As String
        Get
            Return _TemplateVersion
        End Get
        Set(value As String)
            _TemplateVersion = value
        End Set
    End Property

End Class
End Namespace
