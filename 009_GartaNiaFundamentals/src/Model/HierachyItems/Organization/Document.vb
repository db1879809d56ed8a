' Keeps one document or attachment node of the organization hierarchy as a flat set of properties,
' plus read-only views derived from them. Values come in through the two constructors or FromXml
' and go out through the properties. Views such as CanConvertToPdf, IsLetterMergeSource and
' LocationPathTail are recomputed from Type, DocumentType, Extension, Link and Path on each read,
' so setting those fields is enough to change them. Document and DocumentStatus fetch related
' objects through the provider when their private cache is empty, AgendaItem does so only when
' asked, and each keeps what it gets. The two status-derived flags take their value on the first
' read, so StatusId should be set before they are read.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Functions

Namespace Model.HierachyItems.Organization
    <System.Diagnostics.DebuggerDisplay("EmailSentReceivedDate-{EmailSentReceivedDate}; Id-{Id}; DisplayName-{DisplayName}; Number-{Number}; ParentId-{ParentId}; ParentType-{ParentType}")>
    Partial Public Class Document
        Inherits OrganizationItem
        Implements IObjectWithPermissions
        Implements IObjectWithOffline

        ''' <summary>
        ''' An instance is filled either from a mail-list row by the second constructor or from XML
        ''' by FromXml. Display text and capability flags further down are computed on each read,
        ''' not stored.
        ''' </summary>
        Public Property AutomaticDiscardingCodeId As Integer = 0
        ''' <summary>
        ''' AutomaticDiscardingCodeName starts as "" rather than Nothing, so it reads as a string
        ''' even when no automaticDiscardingCodeName attribute is supplied.
        ''' </summary>
        Public Property AutomaticDiscardingCodeName As String = ""
        ''' <summary>
        ''' AutomaticDiscardingDate and AutomaticDiscardedDate use Date.MinValue as the unset value.
        ''' FromXml replaces each only when its attribute is present.
        ''' </summary>
        Public Property AutomaticDiscardingDate As Date = Date.MinValue
        Public Property AutomaticDiscardedDate As Date = Date.MinValue

        ''' <summary>
        ''' The plain date properties hold UTC, and the _LocalTime variants convert on every read
        ''' and write. ToLocalTime treats a value of unspecified Kind as UTC, while ToUniversalTime
        ''' treats it as local time.
        ''' </summary>
        Public Property AutomaticDiscardedDate_LocalTime As Date
            Get
                Return AutomaticDiscardedDate.ToLocalTime()
            End Get
            Set(value As Date)
                AutomaticDiscardedDate = value.ToUniversalTime()
            End Set
        End Property

        ''' <summary>
        ''' Discarded compares against this state. FromXml reads it before its deleted-or-discarded
        ''' branch, so a discarded item also takes its deleted reference from the same element.
        ''' </summary>
        Public Property AutomaticDiscardingState As DiscardingState = Enums.DiscardingState.None
        ''' <summary>
        ''' IsLetterMergeSource checks RealParentType for shortcuts and ParentType for everything
        ''' else. The two RealParent values come only from FromXml, and the default None makes a
        ''' shortcut fail that check.
        ''' </summary>
        Public Property RealParentType As NodeType = Enums.NodeType.None
        Public Property RealParentId As Integer
        Public Property IsShortCut As Boolean
        Public Property ShortCutId As Integer
        Public Property NearestOUName As String
        Public Property EmailGroupVirtualId As Integer
        Public Property EmailGroupType As EmailGroupType = Enums.EmailGroupType.Undefined
        Public Property EmailGroupName As String
        Public Property EmailSubject As String
        ''' <summary>
        ''' EmailSentReceivedDate has no local-time companion, so it is shown as stored, including
        ''' in the debugger display above the class.
        ''' </summary>
        Public Property EmailSentReceivedDate As Date
        Public Property EmailDatePeriod As EmailGroupDatePeriod

        Private _EmailParticipantList As String
        Public Property EmailParticipantList As String
            Get
                ' Both Nothing and empty are normalised to "", so the getter never returns
                ' Nothing. The setter still stores Nothing as given.
                If String.IsNullOrEmpty(_EmailParticipantList) Then
                    _EmailParticipantList = ""
                End If
                Return _EmailParticipantList
            End Get
            Set(value As String)
                _EmailParticipantList = value
            End Set
        End Property

        Public Property EmailAddedToList As Boolean = False
        Public Property IsEmailInConversation As Boolean = False
        Public Property Senders As String
        Public Property ParentEmailGroupExpanded As Boolean
        Public Property ShortCutParentId As Integer
        Public Property ShortCutParentType As NodeType = Enums.NodeType.None
        Public Property Status As String
        Public Property CustomData As String
        ''' <summary>
        ''' FileSize is a Long, copied from the mail-list row or read with GetLong from the fileSize
        ''' attribute. FileSizeString formats it on each read, so the text and the number cannot
        ''' drift apart.
        ''' </summary>
        Public Property FileSize As Long

        Public ReadOnly Property FileSizeString As String
            Get
                Return Functions.[String].FileSizeToString(FileSize)
            End Get
        End Property

        Public Property DocumentTypeName As String
        ''' <summary>
        ''' CheckedOutTo and CheckedOutToId are stored separately. FromXml fills the id only when
        ''' its attribute exists, but it replaces the user object in every call.
        ''' </summary>
        Public Property CheckedOutTo As UserInformation
        Public Property CheckedOutToId As Integer
        ''' <summary>
        ''' Date.MinValue means no check-out date has been set. CheckOutDate_LocalTime converts
        ''' whatever is stored, MinValue included.
        ''' </summary>
        Public Property CheckOutDate As Date = Date.MinValue

        ''' <summary>
        ''' Same UTC storage convention as AutomaticDiscardedDate_LocalTime.
        ''' </summary>
        Public Property CheckOutDate_LocalTime As Date
            Get
                Return CheckOutDate.ToLocalTime()
            End Get
            Set(value As Date)
                CheckOutDate = value.ToUniversalTime()
            End Set
        End Property

        Public Property Extension As String
        Public Property Attachments As Integer
        Public Property HasAttachment As Boolean = False
        Public Property HasAttachments As Boolean = False
        ''' <summary>
        ''' The signing fields come only from FromXml, and each is guarded by HasAttribute. An
        ''' element without them leaves the defaults of False and 0.
        ''' </summary>
        Public Property IsInProcessSigning As Boolean = False
        Public Property EnvelopesSubStatusesBitSum As Integer = 0
        ''' <summary>
        ''' Starts at -1 cast to the enum. FromXml replaces it only when the certifiedBySigning
        ''' attribute is present.
        ''' </summary>
        Public Property CertifiedBySigning As SigningEnums.SigningType = CType(-1, SigningEnums.SigningType)

        ''' <summary>
        ''' Cache behind the Document property. Its setter is Friend, so only code in this assembly
        ''' can place a loaded document here and spare the provider call.
        ''' </summary>
        Private _Document As Model.Document
        Public Property Document(Optional loadIfNotExists As Boolean = True) As Model.Document
            Get
                ' While the load returns Nothing, _Document stays Nothing, and every later read
                ' with loadIfNotExists True calls the provider again. The default is True, so a
                ' plain read of Document can go to the provider.
                If _Document Is Nothing Then
                    If loadIfNotExists Then
                        ' The load is keyed on Id alone, so Id must be set before the first read.
                        ' Once a document is cached it is returned from then on, even if Id
                        ' changes later.
                        _Document = Me.Provider.Document.LoadById(Id, False, False, False, False, False, False, False)
                    End If
                End If
                Return _Document
            End Get
            Friend Set(value As Model.Document)
                _Document = value
            End Set
        End Property

        Public Property Summary As String
        Public Property MajorVersion As Integer = 0
        Public Property MinorVersion As Integer = 0
        ''' <summary>
        ''' FromXml always overwrites Number from the number attribute, and the debugger display
        ''' shows it.
        ''' </summary>
        Public Property Number As String

        ''' <summary>
        ''' Computed from the current state on every read; nothing is cached.
        ''' </summary>
        Public ReadOnly Property Image As Images
            Get
                Return Model.Document.GetImageByHierachyItemsDocument(Me)
            End Get
        End Property

        Public Property FileId As Integer
        ''' <summary>
        ''' Published uses Date.MinValue as unset and holds UTC. The mail-list constructor and
        ''' FromXml both store their value without conversion.
        ''' </summary>
        Public Property Published As Date = Date.MinValue
        Public Property PublishedBy As Integer
        Public Property PublishedBy_Name As String
        ''' <summary>
        ''' The PublishedBy_Name property applies no length check itself.
        ''' </summary>
        Public Const PublishedBy_NameMaxLength As Integer = 50

        ''' <summary>
        ''' Same UTC storage convention. Published_Time exposes this local view to OrganizationItem.
        ''' </summary>
        Public Property Published_LocalTime As Date
            Get
                Return Published.ToLocalTime()
            End Get
            Set(value As Date)
                Published = value.ToUniversalTime()
            End Set
        End Property

        ''' <summary>
        ''' Starts as "" so the name reads as a string even when neither source provides one.
        ''' </summary>
        Public Property ResponsibleUserName As String = ""

        Private _IsOffline As Boolean
        Public Property IsOffline As Boolean Implements IObjectWithOffline.IsOffline
            Get
                Return False
            End Get
            Set(value As Boolean)
                _IsOffline = value
            End Set
        End Property

        ''' <summary>
        ''' FromXml casts the offlineState integer straight into this enum when the attribute is
        ''' present.
        ''' </summary>
        Public Property OfflineState As OfflineState = Enums.OfflineState.Unknown Implements IObjectWithOffline.OfflineState

        Private _PathToSlideShow As String
        Public Property PathToSlideShow As String
            Get
                ' Only Nothing is replaced; an empty string passes through unchanged. The getter
                ' never returns Nothing.
                If _PathToSlideShow Is Nothing Then
                    _PathToSlideShow = ""
                End If
                Return _PathToSlideShow
            End Get
            Set(value As String)
                _PathToSlideShow = value
            End Set
        End Property

        Private _PathToPreview As String
        Public Property PathToPreview As String
            Get
                ' Same Nothing-only replacement as PathToSlideShow. The empty string is written
                ' back into the field, so later reads skip the check.
                If _PathToPreview Is Nothing Then
                    _PathToPreview = String.Empty
                End If
                Return _PathToPreview
            End Get
            Set(value As String)
                _PathToPreview = value
            End Set
        End Property

        ''' <summary>
        ''' FromXml fills this only when the previewFileContent attribute exists. Without that
        ''' attribute the array stays as it was, even though PathToPreview reads as empty.
        ''' </summary>
        Public Property PreviewFileContent As Byte()

        Private _PathToThumbnail As String
        Public Property PathToThumbnail As String
            Get
                ' Same rule as PathToPreview. FromXml assigns this path without a presence test,
                ' so whatever GetString returns lands here, and a Nothing is turned into an empty
                ' string on the next read.
                If _PathToThumbnail Is Nothing Then
                    _PathToThumbnail = String.Empty
                End If
                Return _PathToThumbnail
            End Get
            Set(value As String)
                _PathToThumbnail = value
            End Set
        End Property

        ''' <summary>
        ''' Filled only when thumbnailFileContent is present, independently of PathToThumbnail.
        ''' </summary>
        Public Property ThumbnailFileContent As Byte()
        Public Property TemplatePath As String
        Public Property ImageSize As String
        ''' <summary>
        ''' DeletedDate uses Date.MinValue as unset. FromXml sets it only from a deletedDate
        ''' attribute, independently of the Deleted flag.
        ''' </summary>
        Public Property DeletedDate As Date = Date.MinValue

        ''' <summary>
        ''' Same UTC storage convention as the other _LocalTime properties.
        ''' </summary>
        Public Property DeletedDate_LocalTime As Date
            Get
                Return DeletedDate.ToLocalTime()
            End Get
            Set(value As Date)
                DeletedDate = value.ToUniversalTime()
            End Set
        End Property

        ''' <summary>
        ''' Deleted decides which FromXml branch fills DeletedById and the deleted reference. The
        ''' mail-list constructor copies it from the row but does not fill that reference.
        ''' </summary>
        Public Property Deleted As Boolean
        Public Property DeletedById As Integer
        Public Property DeletedBy As UserInformation
        ''' <summary>
        ''' FromXml sets DeletedRefNodeId and DeletedRefNodeType only when Deleted or Discarded is
        ''' true once the flags are read. Otherwise they keep their earlier values.
        ''' </summary>
        Public Property DeletedRefNodeId As Integer
        Public Property DeletedRefNodeType As NodeType
        Public Property ReadOnlyExtension As Boolean
        Public Property TypeName As String
        ''' <summary>
        ''' Any non-empty Link makes IsLinkedDocument true, which in turn turns off both PDF
        ''' conversion checks.
        ''' </summary>
        Public Property Link As String
        ''' <summary>
        ''' Defaults to FolderPath. FromXml replaces it by casting the linkType integer.
        ''' </summary>
        Public Property LinkType As LinkType = Enums.LinkType.FolderPath

        Public ReadOnly Property IsLinkedDocument As Boolean
            Get
                ' This reads the backing field of Link. Any non-empty link, even one of only
                ' spaces, makes this a linked document.
                Return Not String.IsNullOrEmpty(_Link)
            End Get
        End Property

        Public Property UseAsSource As Boolean
        ''' <summary>
        ''' DocumentTypeId is a number. The DocumentType enum below is a separate property, and the
        ''' letter-merge and template checks use that enum instead.
        ''' </summary>
        Public Property DocumentTypeId As Integer

        ''' <summary>
        ''' These overrides give code working through OrganizationItem the local-time views and the
        ''' user names.
        ''' </summary>
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Created_LocalTime
            End Get
        End Property

        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return CreatedBy_Name
            End Get
        End Property

        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return LastEdited_LocalTime
            End Get
        End Property

        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return LastEditedBy_Name
            End Get
        End Property

        Public Overrides ReadOnly Property Published_Time As Date
            Get
                Return Published_LocalTime
            End Get
        End Property

        Public Overrides ReadOnly Property Published_Name As String
            Get
                Return PublishedBy_Name
            End Get
        End Property

        Public Property FileStatusId As Integer
        Public Property DocumentUsageType As DocumentUsageTypes
        ''' <summary>
        ''' For example, FileId 0, ParentType MailList and MailListId 12 make IsDocumentMailList
        ''' True. The same values with FileId 5 make it False. The plain And evaluates all three
        ''' comparisons every time.
        ''' </summary>
        Public Property MailListId As Integer

        Public ReadOnly Property IsDocumentMailList As Boolean
            Get
                ' All three must hold: no file id, a mail-list parent and a positive mail list id.
                Return FileId = 0 And ParentType = Enums.NodeType.MailList And MailListId > 0
            End Get
        End Property

        ''' <summary>
        ''' CanEdit and CanDelete are plain flags taken from the canEdit and canDelete attributes.
        ''' Nothing in this class derives them from permissions.
        ''' </summary>
        Public Property CanEdit As Boolean
        Public Property CanDelete As Boolean
        ''' <summary>
        ''' DocumentType is distinct from the node Type inherited from OrganizationItem.
        ''' IsLetterMergeDocument, IsLetterMergeSource and IsTemplateReference test DocumentType,
        ''' while IsNativeDocument and the PDF checks test Type.
        ''' </summary>
        Public Property DocumentType As Enums.DocumentType

        ''' <summary>
        ''' Requires DocumentType Document, so an Attachment or Template with a matching extension
        ''' is not a letter-merge document. Model.Document decides which extensions match.
        ''' </summary>
        Public ReadOnly Property IsLetterMergeDocument As Boolean
            Get
                Return Me.DocumentType = Enums.DocumentType.Document AndAlso Model.Document.IsLetterMergeDocumentExtension(Extension)
            End Get
        End Property

        Public ReadOnly Property IsLetterMergeSource As Boolean
            Get
                Dim result As Boolean = False
                ' A Document or Attachment with a merge-source extension qualifies in two cases.
                ' Either it sits directly under a document or attachment, or it is a shortcut
                ' whose real parent is a document. A shortcut whose real parent is an attachment
                ' does not qualify.
                If Me.DocumentType = Enums.DocumentType.Document OrElse Me.DocumentType = Enums.DocumentType.Attachment Then
                    If Model.Document.IsLetterMergeSourceDocumentExtension(Extension) Then
                        ' Worked example: a Document with a merge-source extension under an
                        ' Attachment gives True. The same item as a shortcut whose RealParentType
                        ' is Attachment gives False, because shortcuts use RealParentType instead
                        ' of ParentType.
                        If Not IsShortCut AndAlso (ParentType = Enums.NodeType.Document OrElse ParentType = Enums.NodeType.Attachment) Then
                            result = True
                        ElseIf IsShortCut AndAlso RealParentType = Enums.NodeType.Document Then
                            result = True
                        End If
                    End If
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' IsLetterMergeSourceShortcut and IsUsedAsLetterMergeSource are stored flags read from
        ''' XML. They are not computed like IsLetterMergeSource above, so the two can disagree.
        ''' </summary>
        Public Property IsLetterMergeSourceShortcut As Boolean
        Public Property IsUsedAsLetterMergeSource As Boolean
        Public Property LetterMailingListId As Integer

        Private _DocumentStatus As DocumentStatus
        Public ReadOnly Property DocumentStatus As DocumentStatus
            Get
                ' The status is loaded once and then cached. A StatusId of 0 or less yields
                ' Nothing. Changing StatusId later does not reload the cached status.
                If _DocumentStatus Is Nothing AndAlso StatusId > 0 Then
                    ' If the load returns Nothing, the field stays empty, so the next read calls
                    ' the provider again while StatusId stays positive.
                    _DocumentStatus = Model.DocumentStatus.LoadById(Me.Provider, StatusId)
                End If
                Return _DocumentStatus
            End Get
        End Property

        Private _ShowIconInGreyTone As Boolean? = Nothing
        Public Property ShowIconInGreyTone As Boolean
            Get
                ' The first read fixes the value taken from DocumentStatus, or False when there is
                ' none. Later status changes are not seen. An explicit set replaces the
                ' status-derived value from then on.
                If Not _ShowIconInGreyTone.HasValue Then
                    _ShowIconInGreyTone = False
                    ' Reading DocumentStatus here can start the provider load when StatusId is
                    ' positive and no status is cached yet.
                    If Me.DocumentStatus IsNot Nothing Then
                        _ShowIconInGreyTone = Me.DocumentStatus.ShowIconInGreyTone
                    End If
                End If
                Return _ShowIconInGreyTone.Value
            End Get
            Set(value As Boolean)
                _ShowIconInGreyTone = value
            End Set
        End Property

        Private _ShowDocumentAsConfidential As Boolean? = Nothing
        Public Property ShowDocumentAsConfidential As Boolean
            Get
                ' Same caching as ShowIconInGreyTone: the first read or an explicit set decides
                ' the value.
                If Not _ShowDocumentAsConfidential.HasValue Then
                    _ShowDocumentAsConfidential = False
                    ' Same possible provider load as in ShowIconInGreyTone. Each flag caches its
                    ' value on its own, so reading one does not fix the other.
                    If Me.DocumentStatus IsNot Nothing Then
                        _ShowDocumentAsConfidential = Me.DocumentStatus.ShowDocumentAsConfidential
                    End If
                End If
                Return _ShowDocumentAsConfidential.Value
            End Get
            Set(value As Boolean)
                _ShowDocumentAsConfidential = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to None. FromXml casts the outlookItemKind integer when the attribute exists.
        ''' </summary>
        Public Property OutlookItemKind As OutlookItemKind = Enums.OutlookItemKind.None

        ''' <summary>
        ''' Both versions default to 0, so a Template whose XML has neither majorVersion nor
        ''' minorVersion counts as a reference. Versions 0.1 and 1.0 do not.
        ''' </summary>
        Public ReadOnly Property IsTemplateReference As Boolean
            Get
                Dim result As Boolean
                If Me.DocumentType = Enums.DocumentType.Template Then
                    ' A template counts as a reference only at version 0.0. Any other version
                    ' makes it an ordinary template.
                    result = MajorVersion = 0 AndAlso MinorVersion = 0
                Else
                    result = False
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' For example, a node of Type Document whose DocumentType is Template and whose extension
        ''' is .gartania still counts as native, because DocumentType is not consulted.
        ''' </summary>
        Public ReadOnly Property IsNativeDocument As Boolean
            Get
                ' The node Type decides here, not DocumentType, and the extension must equal
                ' ".gartania".
                Return New NodeType() {Enums.NodeType.Document, Enums.NodeType.Attachment}.Contains(Me.Type) AndAlso Extension = ".gartania"
            End Get
        End Property

        ''' <summary>
        ''' ArchivingAction is an integer taken from the archivingAction attribute, and no enum is
        ''' applied to it here.
        ''' </summary>
        Public Property ArchivingAction As Integer = 0

        ''' <summary>
        ''' Only the Discarded state counts. Any other DiscardingState, including an unnamed number
        ''' cast in by FromXml, reads as False.
        ''' </summary>
        Public ReadOnly Property Discarded As Boolean
            Get
                Return AutomaticDiscardingState = Enums.DiscardingState.Discarded
            End Get
        End Property

        Public Property DocumentProjectNumber As String
        Public Property DocumentProjectTitle As String
        Public Property IsPublishedOnExternalSite As Boolean = False

        ''' <summary>
        ''' These override OrganizationItem's permission members as plain auto-properties. The
        ''' mail-list constructor fills PermissionRootRecordId, PermissionRootTableId and the
        ''' separate PermissionDisconnected property, while FromXml fills PermissionsDisconnected.
        ''' </summary>
        Public Overrides Property PermissionRootRecordId As Integer
        Public Overrides Property PermissionRootTableId As TableId
        Public Overrides Property PermissionsDisconnected As Boolean

        ''' <summary>
        ''' TemplateVersion starts as "" and is replaced only by the templateVersion attribute.
        ''' </summary>
        Public Property TemplateVersion As String = ""
        Public Property DocumentIsBeingEditedNow As Boolean

        Public ReadOnly Property CanConvertToPdf As Boolean
            Get
                ' Worked example: any node Type other than Document or Attachment gives False at
                ' the first check. A Document node with Link "x" gives False at the second check
                ' even when its extension is allowed. A Document node with no link and an allowed
                ' extension stays True.
                Dim result As Boolean = True
                ' Type is the node type, not DocumentType. Only Document and Attachment nodes can
                ' convert, and linked documents never can. The extension rule is decided by
                ' Model.Document.
                If Me.Type <> Enums.NodeType.Document AndAlso Me.Type <> Enums.NodeType.Attachment Then
                    result = False
                End If
                If result Then
                    If IsLinkedDocument OrElse Not Model.Document.ConvertToPdfAllowed(Extension) Then
                        result = False
                    End If
                End If
                Return result
            End Get
        End Property

        Public ReadOnly Property CanConvertToPdfInWeb As Boolean
            Get
                Dim result As Boolean = True
                ' Same rules as CanConvertToPdf, except that the extension check uses the web
                ' variant.
                If Me.Type <> Enums.NodeType.Document AndAlso Me.Type <> Enums.NodeType.Attachment Then
                    result = False
                End If
                If result Then
                    If IsLinkedDocument OrElse Not Model.Document.ConvertToPdfAllowedInWeb(Extension) Then
                        result = False
                    End If
                End If
                Return result
            End Get
        End Property

        Public ReadOnly Property DocumentPropertiesNotSetByUser As Boolean
            Get
                ' This mirrors Locked; there is no separate stored flag.
                Return Locked
            End Get
        End Property

        Private _Length As String
        Public Property Length As String
            Get
                Dim result As String
                ' Nothing reads as an empty string, but the field itself is left as Nothing.
                If _Length Is Nothing Then
                    result = String.Empty
                Else
                    result = _Length
                End If
                Return result
            End Get
            Set(value As String)
                _Length = value
            End Set
        End Property

        Public Property IdentityValue As String
        ''' <summary>
        ''' Defaults to Public, so an element without a publicAccess attribute leaves that default
        ''' in place.
        ''' </summary>
        Public Property PublicAccess As PublicAccess = Enums.PublicAccess.Public
        Public Property LatestActiveVersion_Description As String
        Public Property PACReferenceId As Integer
        ''' <summary>
        ''' Locked also backs DocumentPropertiesNotSetByUser. ParentFileIsLocked is a separate flag,
        ''' and both the mail-list constructor and FromXml set it.
        ''' </summary>
        Public Property Locked As Boolean
        Public Property ParentFileIsLocked As Boolean
        Public Property LatestActiveVersion_Approved As Boolean
        ''' <summary>
        ''' The Properties_LastEdited values are copied from the mail-list row. FromXml reads no
        ''' attribute for them.
        ''' </summary>
        Public Property Properties_LastEdited As Date
        Public Property Properties_LastEditedBy As Integer
        Public Property Properties_LastEditedBy_Name As String
        Public Property Confidential As Boolean
        Public Property IsJournalized As Boolean
        Public Property IsAttachmentToNotJournalizedDailyMail As Boolean
        ''' <summary>
        ''' The daily-mail strings are stored as read from XML and are not parsed here.
        ''' </summary>
        Public Property DailyMailGroupsString As String
        Public Property DailyMailUsersString As String
        ''' <summary>
        ''' Path feeds LocationPathTail. The mail-list constructor fills it from OUTreePath and
        ''' FromXml from the path attribute.
        ''' </summary>
        Public Property Path As String

        Public ReadOnly Property LocationPathTail As String
            Get
                Dim result As String
                If Path Is Nothing OrElse DisplayName Is Nothing Then
                    result = String.Empty
                ElseIf Not Path.EndsWith(DisplayName) Then
                    result = ""
                Else
                    ' Worked example: Path "\Org\Dept\Team\Report.docx" with DisplayName
                    ' "Report.docx" gives parentPath "\Org\Dept\Team". The regex then matches
                    ' "\Dept\Team", and the result is "...\Dept\Team". Only trailing backslashes
                    ' are trimmed, although the regex also accepts forward slashes as separators.
                    Dim parentPath As String = Path.Substring(0, Path.Length - DisplayName.Length).TrimEnd("\".ToCharArray())
                    ' The pattern is anchored with $, so it takes only the last two segments of
                    ' the parent path and drops everything before them.
                    Dim tailRegex As New System.Text.RegularExpressions.Regex("[/\\][^/\\]+[/\\][^/\\]+$", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim tailMatch As System.Text.RegularExpressions.Match = tailRegex.Match(parentPath)
                    ' With fewer than two separator-led segments, for example "\Org", there is no
                    ' match. The whole parent path is then returned without the "..." prefix.
                    If Not tailMatch.Success Then
                        result = parentPath
                    Else
                        result = "..." & tailMatch.Value
                    End If
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' AgendaItemId gates both the lazy load below and the parsing of an embedded agenda item
        ''' in FromXml. Zero or a negative value means no agenda item is loaded.
        ''' </summary>
        Public Property AgendaItemId As Integer

        Private _AgendaItem As AgendaItem
        ''' <summary>
        ''' Unlike Document, this defaults to not loading. A read without an argument returns only
        ''' what was set or parsed from XML.
        ''' </summary>
        Public Property AgendaItem(Optional loadIfNotExists As Boolean = False) As AgendaItem
            Get
                If _AgendaItem Is Nothing Then
                    ' Without a positive AgendaItemId the property returns Nothing even when
                    ' loading is requested. A loaded item that is not Nothing is kept for later
                    ' reads.
                    If loadIfNotExists AndAlso AgendaItemId > 0 Then
                        _AgendaItem = Me.Provider.AgendaItem.LoadById(AgendaItemId)
                    End If
                End If
                Return _AgendaItem
            End Get
            Set(value As AgendaItem)
                _AgendaItem = value
            End Set
        End Property

        ''' <summary>
        ''' This passes True, so reading this property, or Agenda_FunctionToCheckUserCanSeeItem
        ''' which uses it, can load the agenda item through the provider. That happens when
        ''' AgendaItemId is positive and nothing is cached yet.
        ''' </summary>
        Public ReadOnly Property IsOwnAgendaItem As Boolean
            Get
                Return Model.Document.IsDocumentOwnAgendaItem(Me.AgendaItem(True), CreatedBy_Id, Me.Provider)
            End Get
        End Property

        Public ReadOnly Property Agenda_FunctionToCheckUserCanSeeItem As [Function]
            Get
                ' The returned function depends on both the own-item flag and ParentType, so
                ' moving the item to another parent type can change it.
                Return Model.Document.GetAgendaFunctionToCheckUserCanSeeItem(IsOwnAgendaItem, ParentType)
            End Get
        End Property

        Public Property AgendaItemNumber As String
        Public Property DocumentDirection As Enums.DocumentDirection = Enums.DocumentDirection.None

        ''' <summary>
        ''' The label is computed from the current DocumentDirection on each read. The default None
        ''' is passed through like any other value.
        ''' </summary>
        Public ReadOnly Property DocumentDirectionToString As String
            Get
                Return EnumValueToLabel.EnumValueToString(Me.DocumentDirection)
            End Get
        End Property

        ''' <summary>
        ''' IsWriteProtected defaults to False and changes only through the isWriteProtected
        ''' attribute or a setter.
        ''' </summary>
        Public Property IsWriteProtected As Boolean = False
        ''' <summary>
        ''' RefNodeId, NodeType, CheckOutPath, CheckOutTo, DocumentStoreId and Name are copied from
        ''' the mail-list row, and FromXml does not set them. NodeType here is a stored value
        ''' separate from the inherited Type that the capability checks use.
        ''' </summary>
        Public Property RefNodeId As Integer
        Public Property NodeType As NodeType
        Public Property CheckOutPath As String
        Public Property CheckOutTo As Integer
        Public Property DocumentStoreId As Integer
        Public Property Name As String
        Public Property PermissionDisconnected As Boolean
        ''' <summary>
        ''' SigningRoleTypeId and the two Skip flags come only from FromXml attributes, each guarded
        ''' by a presence check.
        ''' </summary>
        Public Property SigningRoleTypeId As Integer
        Public Property SkipSigningMarkerEditor As Boolean = False
        Public Property SkipRequestSigningForm As Boolean = False
        ''' <summary>
        ''' DateTaken is nullable, and Nothing means no date. The two properties below pass the
        ''' nullable value on to their helpers unchanged.
        ''' </summary>
        Public Property DateTaken As Date?

        Public ReadOnly Property IsDateTakenDateFilled As Boolean
            Get
                Return IsDateFilled(DateTaken)
            End Get
        End Property

        Public ReadOnly Property DateTaken_AsShortDateTimeString As String
            Get
                Return GetShortDateTimeString(DateTaken)
            End Get
        End Property

        ''' <summary>
        ''' OneDriveId, OneDrivePublishDate and ETag are plain values, and FromXml sets each only
        ''' when its attribute exists. OneDrivePublishDate holds UTC like the other stored dates.
        ''' </summary>
        Public Property OneDriveId As String
        Public Property OneDrivePublishDate As Date

        ''' <summary>
        ''' This reads and writes the backing field of OneDrivePublishDate directly, with the same
        ''' UTC convention as the other local-time properties.
        ''' </summary>
        Public Property OneDrivePublishDate_Local As Date
            Get
                Return _OneDrivePublishDate.ToLocalTime()
            End Get
            Set(value As Date)
                _OneDrivePublishDate = value.ToUniversalTime()
            End Set
        End Property

        Public Property ETag As String

        ''' <summary>
        ''' Every property keeps its declared default until FromXml or a setter fills it.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Type is always Document, and ParentId is taken from FileId, so the file is the parent.
        ''' TypeName and DocumentTypeName both receive the row's document type name. MailListId
        ''' comes from MailListTypeId.
        ''' </summary>
        Public Sub New(provider As Provider, documentMailList As DocumentMailList)
            MyBase.New(provider)
            With documentMailList
                ' Id comes from the row's DocumentId, so a later read of Document loads that
                ' document through the provider.
                Me.Id = .DocumentId
                Me.Type = Enums.NodeType.Document
                Me.Senders = .Sender
                Me.DisplayName = .Title
                Me.Extension = .Extension
                Me.DocumentTypeName = .DocumentTypeName
                Me.TypeName = .DocumentTypeName
                Me.Number = .Number
                Me.ResponsibleUserName = .ResponsibleUserName
                Me.HasNotes = .HasNotes
                Me.FileId = .FileId
                Me.ParentId = .FileId
                Me.Created = .Created
                Me.Path = .OUTreePath
                Me.StatusId = .StatusId
                Me.Status = .Status
                ' DocumentType comes from the row's Type column, while the node Type is fixed to
                ' Document above. The letter-merge checks and the PDF checks therefore read
                ' different values.
                Me.DocumentType = .Type
                Me.Locked = .Locked
                Me.ParentFileIsLocked = .ParentFileIsLocked
                Me.Attachments = .AttachmentsNumber
                Me.MailListId = .MailListTypeId
                Me.MajorVersion = .MajorVersion
                Me.MinorVersion = .MinorVersion
                Me.LastEdited = .LastEdited
                Me.CustomData = .CustomData
                Me.LastEditedBy_Id = .LastEditedBy
                Me.LastEditedBy_Name = .LastEditedBy_Name
                Me.Properties_LastEdited = .Properties_LastEdited
                Me.Properties_LastEditedBy = .Properties_LastEditedBy
                Me.Properties_LastEditedBy_Name = .Properties_LastEditedBy_Name
                ' Published is copied without conversion, and Published_LocalTime treats the
                ' copied value as UTC.
                Me.Published = .Published
                Me.PublishedBy = .PublishedBy
                Me.PublishedBy_Name = .PublishedBy_Name
                Me.RefNodeId = .RefNodeId
                Me.NodeType = .NodeType
                Me.CheckOutPath = .CheckOutPath
                Me.CheckOutTo = .CheckOutTo
                Me.DocumentStoreId = .DocumentStoreId
                Me.Deleted = .Deleted
                Me.Name = .Name
                Me.DocumentTypeId = .DocumentTypeId
                Me.CreatedBy_Id = .CreatedBy
                Me.CreatedBy_Name = .CreatedBy_Name
                Me.Summary = .Summary
                Me.DocumentProjectNumber = .CaseNumber
                Me.DocumentProjectTitle = .CaseTitle
                Me.IdentityValue = .IdentityValue
                Me.Description = .Description
                Me.PermissionRootRecordId = .PermissionRootRecordId
                ' The row's table id is cast to TableId without a range check.
                Me.PermissionRootTableId = CType(.PermissionRootTableId, TableId)
                ' Only PermissionDisconnected is filled here. The overridden
                ' PermissionsDisconnected keeps its default.
                Me.PermissionDisconnected = .PermissionDisconnected
                Me.FileSize = .FileSize
            End With
        End Sub

        ''' <summary>
        ''' Most attributes are applied only when present, so values already on the object survive a
        ''' partial element. Number, DocumentTypeId, DocumentUsageType, CheckedOutTo,
        ''' PathToThumbnail and PathToPreview are read unconditionally. For those, whatever the
        ''' helpers return for a missing attribute replaces the current value.
        ''' </summary>
        Friend Sub FromXml(currentElement As System.Xml.XmlElement)
            ' Attributes(name) IsNot Nothing and HasAttribute(name) both test whether an attribute
            ' is present on this element, and the method uses the two forms interchangeably.
            If currentElement.Attributes("checkedOutToId") IsNot Nothing Then Me.CheckedOutToId = SerializableObject.GetInteger(currentElement, "checkedOutToId")
            Me.CheckedOutTo = UserInformation.FromXml(Me.Provider, currentElement, "checkedOutTo")
            If currentElement.Attributes("extension") IsNot Nothing Then Me.Extension = SerializableObject.GetString(currentElement, "extension")
            If currentElement.Attributes("attachments") IsNot Nothing Then Me.Attachments = SerializableObject.GetInteger(currentElement, "attachments")
            If currentElement.Attributes("summary") IsNot Nothing Then Me.Summary = SerializableObject.GetString(currentElement, "summary")
            ' IsShortCut decides whether IsLetterMergeSource looks at ParentType or at
            ' RealParentType. A shortcut qualifies only if realParentType is supplied as well.
            If currentElement.Attributes("isShortCut") IsNot Nothing Then Me.IsShortCut = SerializableObject.GetBoolean(currentElement, "isShortCut")
            If currentElement.Attributes("shortCutParentId") IsNot Nothing Then
                Me.ShortCutParentId = SerializableObject.GetInteger(currentElement, "shortCutParentId")
            End If
            ' Integers are cast to enums here and throughout this method without any range check.
            ' A number with no named member stays as an unnamed enum value.
            If currentElement.HasAttribute("shortCutParentType") Then Me.ShortCutParentType = CType(SerializableObject.GetInteger(currentElement, "shortCutParentType"), NodeType)
            If currentElement.Attributes("fileId") IsNot Nothing Then Me.FileId = SerializableObject.GetInteger(currentElement, "fileId")
            ' The versions read here feed IsTemplateReference, which is true for a Template only
            ' while both are 0.
            If currentElement.HasAttribute("majorVersion") Then Me.MajorVersion = SerializableObject.GetInteger(currentElement, "majorVersion")
            If currentElement.HasAttribute("minorVersion") Then Me.MinorVersion = SerializableObject.GetInteger(currentElement, "minorVersion")
            Me.Number = SerializableObject.GetString(currentElement, "number")
            If currentElement.Attributes("defaultNameFormat") IsNot Nothing Then
                Me.DefaultNameFormat = SerializableObject.GetString(currentElement, "defaultNameFormat")
            End If
            ' Dates are stored as GetDate returns them. Published_LocalTime, DeletedDate_LocalTime
            ' and the other local views later convert them as UTC.
            If currentElement.HasAttribute("published") Then Me.Published = SerializableObject.GetDate(currentElement, "published")
            If currentElement.Attributes("publishedBy") IsNot Nothing Then
                Me.PublishedBy = SerializableObject.GetInteger(currentElement, "publishedBy")
            End If
            If currentElement.Attributes("publishedBy_Name") IsNot Nothing Then
                Me.PublishedBy_Name = SerializableObject.GetString(currentElement, "publishedBy_Name")
            End If
            If currentElement.HasAttribute("responsibleUserName") Then _
                Me.ResponsibleUserName = SerializableObject.GetString(currentElement, "responsibleUserName")

            If currentElement.Attributes("isOffline") IsNot Nothing Then _
                Me.IsOffline = SerializableObject.GetBoolean(currentElement, "isOffline")
            If currentElement.HasAttribute("offlineState") Then Me.OfflineState = CType(SerializableObject.GetInteger(currentElement, "offlineState"), OfflineState)
            If currentElement.Attributes("imageSize") IsNot Nothing Then Me.ImageSize = SerializableObject.GetString(currentElement, "imageSize")
            If currentElement.Attributes("templatePath") IsNot Nothing Then Me.TemplatePath = SerializableObject.GetString(currentElement, "templatePath")
            ' Unlike CheckedOutTo, DeletedBy is replaced only when a deletedBy attribute exists.
            If currentElement.HasAttribute("deletedBy") Then Me.DeletedBy = UserInformation.FromXml(Me.Provider, currentElement, "deletedBy")
            If currentElement.HasAttribute("deletedDate") Then Me.DeletedDate = SerializableObject.GetDate(currentElement, "deletedDate")
            ' Deleted must be read before the branch below. An element without the deleted
            ' attribute keeps the previous Deleted value, and that value then decides the branch.
            If currentElement.Attributes("deleted") IsNot Nothing Then Me.Deleted = SerializableObject.GetBoolean(currentElement, "deleted")
            If currentElement.Attributes("typeName") IsNot Nothing Then Me.TypeName = SerializableObject.GetString(currentElement, "typeName")
            Me.DocumentTypeId = SerializableObject.GetInteger(currentElement, "documentTypeId")

            ' These two reads must stay above the branch below. Discarded is computed from
            ' AutomaticDiscardingState, so reading the state later would make the branch test the
            ' state from before this element.
            If currentElement.HasAttribute("automaticDiscardingState") Then
                Me.AutomaticDiscardingState = CType(SerializableObject.GetInteger(currentElement, "automaticDiscardingState"), DiscardingState)
            End If
            If currentElement.HasAttribute("automaticDiscardedDate") Then
                Me.AutomaticDiscardedDate = SerializableObject.GetDate(currentElement, "automaticDiscardedDate")
            End If

            'If file is deleted - set the reference to how it is deleted
            '- deleted or discarded
            If Me.Deleted Then
                'It is deleted - set the reference as deleted
                Me.DeletedById = SerializableObject.GetInteger(currentElement, "deletedById")
                ' Deleted takes precedence over Discarded, so an item that is both takes only this
                ' branch. These attributes are read without a presence check, unlike most others
                ' in this method.
                Me.DeletedRefNodeId = SerializableObject.GetInteger(currentElement, "deletedRefNodeId")
                Me.DeletedRefNodeType = CType(SerializableObject.GetInteger(currentElement, "deletedRefNodeType"), NodeType)
            ElseIf Me.Discarded Then
                ' This branch reads only the reference, so DeletedById keeps its earlier value for
                ' a discarded item. For example, deleted "false" together with a discarded state
                ' runs this branch.
                Me.DeletedRefNodeId = SerializableObject.GetInteger(currentElement, "deletedRefNodeId")
                Me.DeletedRefNodeType = CType(SerializableObject.GetInteger(currentElement, "deletedRefNodeType"), NodeType)
            End If

            If currentElement.Attributes("readOnlyExtension") IsNot Nothing Then Me.ReadOnlyExtension = SerializableObject.GetBoolean(currentElement, "readOnlyExtension")
            ' A link makes IsLinkedDocument true, which turns off both PDF checks.
            If currentElement.Attributes("link") IsNot Nothing Then Me.Link = SerializableObject.GetString(currentElement, "link")
            If currentElement.HasAttribute("linkType") Then Me.LinkType = CType(SerializableObject.GetInteger(currentElement, "linkType"), LinkType)
            If currentElement.Attributes("fileStatusId") IsNot Nothing Then Me.FileStatusId = SerializableObject.GetInteger(currentElement, "fileStatusId")

            If currentElement.Attributes("description") IsNot Nothing Then Me.Description = SerializableObject.GetString(currentElement, "description")
            If currentElement.Attributes("fileSize") IsNot Nothing Then Me.FileSize = SerializableObject.GetLong(currentElement, "fileSize")
            If currentElement.Attributes("status") IsNot Nothing Then Me.Status = SerializableObject.GetString(currentElement, "status")
            If currentElement.Attributes("customData") IsNot Nothing Then Me.CustomData = SerializableObject.GetString(currentElement, "customData")

            If currentElement.Attributes("documentTypeName") IsNot Nothing Then
                Me.DocumentTypeName = SerializableObject.GetString(currentElement, "documentTypeName")
            End If
            Me.DocumentUsageType = CType(SerializableObject.GetInteger(currentElement, "documentUsageType"), Document.DocumentUsageTypes)
            If currentElement.Attributes("mailListId") IsNot Nothing Then Me.MailListId = SerializableObject.GetInteger(currentElement, "mailListId")
            If currentElement.Attributes("canEdit") IsNot Nothing Then Me.CanEdit = SerializableObject.GetBoolean(currentElement, "canEdit")
            If currentElement.Attributes("canDelete") IsNot Nothing Then Me.CanDelete = SerializableObject.GetBoolean(currentElement, "canDelete")
            If currentElement.Attributes("checkOutDate") IsNot Nothing Then Me.CheckOutDate = SerializableObject.GetDate(currentElement, "checkOutDate")

            ' Without a documentType attribute, DocumentType keeps its earlier value, and the
            ' letter-merge and template checks use that value.
            If currentElement.Attributes("documentType") IsNot Nothing Then
                Me.DocumentType = CType(SerializableObject.GetInteger(currentElement, "documentType"), Enums.DocumentType)
            End If

            If currentElement.Attributes("isLetterMergeSourceShortcut") IsNot Nothing Then
                Me.IsLetterMergeSourceShortcut = SerializableObject.GetBoolean(currentElement, "isLetterMergeSourceShortcut")
            End If

            If currentElement.Attributes("isUsedAsLetterMergeSource") IsNot Nothing Then
                Me.IsUsedAsLetterMergeSource = SerializableObject.GetBoolean(currentElement, "isUsedAsLetterMergeSource")
            End If

            If currentElement.Attributes("shortCutId") IsNot Nothing Then Me.ShortCutId = SerializableObject.GetInteger(currentElement, "shortCutId")
            If currentElement.Attributes("creationPath") IsNot Nothing Then Me.CreationPath = SerializableObject.GetString(currentElement, "creationPath")
            If currentElement.Attributes("outlookItemKind") IsNot Nothing Then
                Me.OutlookItemKind = CType(SerializableObject.GetInteger(currentElement, "outlookItemKind"), OutlookItemKind)
            End If

            ' Together with isShortCut, this decides the shortcut case of IsLetterMergeSource.
            If currentElement.Attributes("realParentType") IsNot Nothing Then
                Me.RealParentType = CType(
                    SerializableObject.GetInteger(currentElement, "realParentType"), NodeType)
            End If
            If currentElement.Attributes("realParentId") IsNot Nothing Then Me.RealParentId = SerializableObject.GetInteger(currentElement, "realParentId")
            ' The getters turn Nothing into an empty string, so a missing attribute never makes
            ' these paths read as Nothing.
            Me.PathToThumbnail = SerializableObject.GetString(currentElement, "pathToThumbnail")
            If currentElement.Attributes("thumbnailFileContent") IsNot Nothing Then _
                Me.ThumbnailFileContent = SerializableObject.GetByteArray(
                    currentElement, "thumbnailFileContent")
            Me.PathToPreview = SerializableObject.GetString(currentElement, "pathToPreview")
            If currentElement.Attributes("previewFileContent") IsNot Nothing Then _
                Me.PreviewFileContent = SerializableObject.GetByteArray(currentElement, "previewFileContent")
            ' Unlike the thumbnail and preview paths, the slide-show path is guarded, so a missing
            ' attribute keeps the earlier value.
            If currentElement.Attributes("pathToSlideShow") IsNot Nothing Then Me.PathToSlideShow = SerializableObject.GetString(currentElement, "pathToSlideShow")
            If currentElement.HasAttribute("hasAttachment") Then Me.HasAttachment = SerializableObject.GetBoolean(currentElement, "hasAttachment")
            If currentElement.HasAttribute("isInProcessSigning") _
                Then Me.IsInProcessSigning = SerializableObject.GetBoolean(currentElement, "isInProcessSigning")
            If currentElement.HasAttribute("envelopesSubStatusesBitSum") _
                Then Me.EnvelopesSubStatusesBitSum = SerializableObject.GetInteger(currentElement, "envelopesSubStatusesBitSum")
            ' Only a present attribute replaces the -1 starting value.
            If currentElement.HasAttribute("certifiedBySigning") _
               Then Me.CertifiedBySigning = CType(SerializableObject.GetInteger(currentElement, "certifiedBySigning"), SigningEnums.SigningType)
            If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then Me.AutomaticDiscardingCodeId = SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
            If currentElement.Attributes("automaticDiscardingCodeName") IsNot Nothing Then Me.AutomaticDiscardingCodeName = SerializableObject.GetString(currentElement, "automaticDiscardingCodeName")
            If currentElement.Attributes("automaticDiscardingDate") IsNot Nothing Then Me.AutomaticDiscardingDate = SerializableObject.GetDate(currentElement, "automaticDiscardingDate")
            If currentElement.Attributes("automaticDiscardedDate") IsNot Nothing Then Me.AutomaticDiscardedDate = SerializableObject.GetDate(currentElement, "automaticDiscardedDate")
            If currentElement.Attributes("archivingAction") IsNot Nothing Then Me.ArchivingAction = SerializableObject.GetInteger(currentElement, "archivingAction")

            If currentElement.Attributes("documentProjectNumber") IsNot Nothing _
                Then Me.DocumentProjectNumber = SerializableObject.GetString(currentElement, "documentProjectNumber")
            If currentElement.Attributes("documentProjectTitle") IsNot Nothing _
                Then Me.DocumentProjectTitle = SerializableObject.GetString(currentElement, "documentProjectTitle")
            If currentElement.Attributes("isPublishedOnExternalSite") IsNot Nothing _
                Then Me.IsPublishedOnExternalSite = SerializableObject.GetBoolean(currentElement, "isPublishedOnExternalSite")

            If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then _
                Me.PermissionRootRecordId = SerializableObject.GetInteger(currentElement, "permissionRootRecordId")
            If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then _
                Me.PermissionRootTableId = CType(SerializableObject.GetInteger(currentElement, "permissionRootTableId"), TableId)
            If currentElement.Attributes("permissionsDisconnected") IsNot Nothing Then _
                Me.PermissionsDisconnected = SerializableObject.GetBoolean(currentElement, "permissionsDisconnected")

            If currentElement.Attributes("templateVersion") IsNot Nothing _
                Then Me.TemplateVersion = SerializableObject.GetString(currentElement, "templateVersion")

            ' Length is stored as text. A missing attribute leaves the earlier value, which still
            ' reads as "" if it was Nothing.
            If currentElement.Attributes("length") IsNot Nothing _
                Then Me.Length = SerializableObject.GetString(currentElement, "length")

            If currentElement.Attributes("confidential") IsNot Nothing _
                Then Me.Confidential = SerializableObject.GetBoolean(currentElement, "confidential")
            If currentElement.Attributes("isJournalized") IsNot Nothing _
                Then Me.IsJournalized = SerializableObject.GetBoolean(currentElement, "isJournalized")

            If currentElement.Attributes("dailyMailGroupsString") IsNot Nothing _
                Then
                Me.DailyMailGroupsString = SerializableObject.GetString(currentElement, "dailyMailGroupsString")
            End If
            If currentElement.Attributes("dailyMailUsersString") IsNot Nothing _
                Then
                Me.DailyMailUsersString = SerializableObject.GetString(currentElement, "dailyMailUsersString")
            End If
            If currentElement.Attributes("path") IsNot Nothing _
                Then Me.Path = SerializableObject.GetString(currentElement, "path")

            If currentElement.Attributes("identityValue") IsNot Nothing _
                Then Me.IdentityValue = SerializableObject.GetString(currentElement, "identityValue")
            If currentElement.Attributes("identityType") IsNot Nothing _
                Then Me.IdentityType = SerializableObject.GetInteger(currentElement, "identityType")
            If currentElement.Attributes("isAttachmentToNotJournalizedDailyMail") IsNot Nothing _
                Then
                Me.IsAttachmentToNotJournalizedDailyMail = SerializableObject.GetBoolean(
                    currentElement, "isAttachmentToNotJournalizedDailyMail")
            End If

            If currentElement.Attributes("letterMailingListId") IsNot Nothing _
                Then Me.LetterMailingListId = SerializableObject.GetInteger(currentElement, "letterMailingListId")

            If currentElement.Attributes("publicAccess") IsNot Nothing _
                Then Me.PublicAccess = CType(SerializableObject.GetInteger(currentElement, "publicAccess"), PublicAccess)
            If currentElement.Attributes("pacReferenceId") IsNot Nothing _
                Then Me.PACReferenceId = SerializableObject.GetInteger(currentElement, "pacReferenceId")

            ' AgendaItemId is read first because the embedded agenda item below is parsed only
            ' when this id is positive.
            If currentElement.Attributes("agendaItemId") IsNot Nothing _
                Then Me.AgendaItemId = SerializableObject.GetInteger(currentElement, "agendaItemId")
            ' The embedded agenda item is parsed only when the id is positive, an agendaItem child
            ' element exists and the provider is not the offline provider. Otherwise AgendaItem
            ' keeps its current value. The first child of agendaItem is cast to XmlElement, so it
            ' must be an element.
            If Me.AgendaItemId > 0 _
                AndAlso currentElement.Item("agendaItem") IsNot Nothing _
                AndAlso TypeOf Me.Provider Is Providers.Offline.Provider = False _
                Then _
                Me.AgendaItem = Agenda.AgendaItem.FromXml(Me.Provider, CType(currentElement.Item("agendaItem").FirstChild, System.Xml.XmlElement))

            If currentElement.Attributes("useAsSource") IsNot Nothing _
                 Then Me.UseAsSource = SerializableObject.GetBoolean(currentElement, "useAsSource")

            If currentElement.Attributes("isEmailInConversation") IsNot Nothing _
                Then Me.IsEmailInConversation = SerializableObject.GetBoolean(currentElement, "isEmailInConversation")

            If currentElement.Attributes("senders") IsNot Nothing _
                Then Me.Senders = SerializableObject.GetString(currentElement, "senders")

            If currentElement.Attributes("latestActiveVersion_Description") IsNot Nothing _
                Then
                Me.LatestActiveVersion_Description = SerializableObject.GetString(
                    currentElement, "latestActiveVersion_Description")
            End If

            If currentElement.Attributes("documentDirection") IsNot Nothing Then Me.DocumentDirection = CType(SerializableObject.GetInteger(currentElement, "documentDirection"), Enums.DocumentDirection)
            If currentElement.Attributes("isWriteProtected") IsNot Nothing Then
                Me.IsWriteProtected = SerializableObject.GetBoolean(currentElement, "isWriteProtected")
            End If

            ' Setting Locked here also changes DocumentPropertiesNotSetByUser, which mirrors it.
            If currentElement.Attributes("locked") IsNot Nothing Then Me.Locked = SerializableObject.GetBoolean(currentElement, "locked")
            If currentElement.Attributes("parentFileIsLocked") IsNot Nothing Then Me.ParentFileIsLocked = SerializableObject.GetBoolean(currentElement, "parentFileIsLocked")
            If currentElement.Attributes("latestActiveVersion_Approved") IsNot Nothing Then Me.LatestActiveVersion_Approved = SerializableObject.GetBoolean(currentElement, "latestActiveVersion_Approved")

            If currentElement.Attributes("signingRoleTypeId") IsNot Nothing _
                Then Me.SigningRoleTypeId = SerializableObject.GetInteger(currentElement, "signingRoleTypeId")
            If currentElement.Attributes("skipRequestSigningForm") IsNot Nothing _
                Then Me.SkipRequestSigningForm = SerializableObject.GetBoolean(currentElement, "skipRequestSigningForm")
            If currentElement.Attributes("skipSigningMarkerEditor") IsNot Nothing _
                Then Me.SkipSigningMarkerEditor = SerializableObject.GetBoolean(currentElement, "skipSigningMarkerEditor")

            ' An element without dateTaken leaves DateTaken as it was, which on a fresh object is
            ' Nothing, and IsDateTakenDateFilled then reads that.
            If currentElement.HasAttribute("dateTaken") _
                Then Me.DateTaken = SerializableObject.GetDate(currentElement, "dateTaken")

            If currentElement.HasAttribute("oneDriveId") _
                Then Me.OneDriveId = SerializableObject.GetString(currentElement, "oneDriveId")
            ' The value is stored as read, and OneDrivePublishDate_Local converts it from UTC on
            ' each read.
            If currentElement.HasAttribute("oneDrivePublishDate") _
                Then Me.OneDrivePublishDate = SerializableObject.GetDate(currentElement, "oneDrivePublishDate")
            If currentElement.HasAttribute("eTag") _
                Then Me.ETag = SerializableObject.GetString(currentElement, "eTag")
        End Sub

        ''' <summary>
        ''' FromXml reads these values as integers and casts them, so the numbers must stay as they
        ''' are. Renumbering would change the meaning of existing XML.
        ''' </summary>
        Public Enum DocumentUsageTypes As Integer
            CustomTemplate = 0
            DocXTemplate = 1
            XlsXTemplate = 2
            TxtTemplate = 3
            DocTemplate = 4
            XlsTemplate = 5
            Document = 6
            MergeSourceTemplate = 7
            ' Further members that callers use, numbered after the last value in order of first use.
            Owner = 8
            Reference = 9
        End Enum

    End Class
End Namespace
