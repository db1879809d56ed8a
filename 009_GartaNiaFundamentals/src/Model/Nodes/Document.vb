' Wraps a stored document as a tree node, so that navigation, icons, labels and XML output can
' work from one flat object. The two Create factories and CreateDocument copy fields between the
' node and Model.Document, and ExtendedNodeType decides the node's display category for
' TypeNameSingle and TypeNamePlural. DocumentStatus, FileStatus and RealDocumentNode load related
' records through the inherited Provider only when first read. They then cache the result, so the
' provider must be set before those getters are used. ToXml writes the node's state as attributes
' on top of what the base class emits.
Imports GartaNia.Fundamentals.Interfaces
Imports SigningEnums
Imports Gartania.StringHelperFunctions

Namespace Model.Nodes

''' <summary>
''' Instances come from the Create factories or, within the assembly, from the Friend constructor;
''' both set NodeType to Document.
''' </summary>
Public Class Document
	Inherits NodeBase
	Implements INodeWithFilePermissions, IObjectWithOffline, IObjectWithPermissions

    Property CheckedOutTo As Integer
    Property HasShortcut As Boolean
    Property Extension As String
    Property IsShortCut As Boolean
    Property ShortCutId As Integer
    Property Published As Boolean
    Property Title As String = ""
    Property Link As String
    Property LinkType As Fundamentals.Enums.LinkType
    ''' <summary>
    ''' Reads the backing field directly. A Nothing or empty Link both count as not linked.
    ''' </summary>
    Public ReadOnly Property IsLinkedDocument As Boolean
        Get
            Return Not String.IsNullOrEmpty(_Link)
        End Get
    End Property
    Property DocumentTypeId As Integer
    Property FileId As Integer Implements INodeWithFilePermissions.FileId
    Property MailListId As Integer
    ''' <summary>
    ''' True only when the document has no file (FileId is 0) and sits directly under a folder node;
    ''' a FileId above 0 always gives False.
    ''' </summary>
    Function IsDocumentMailList() As Boolean
        Return FileId = 0 AndAlso ParentNodeType = Enums.NodeType.Folder
    End Function
    Property Deleted As Boolean = False

    ''' <summary>
    ''' Classification relies on the stored Extension string, so it changes as soon as Extension is
    ''' reassigned.
    ''' </summary>
    Public ReadOnly Property IsImage() As Boolean
        Get
            Return ExtensionHelper.IsExtensionImage(Extension)
        End Get
    End Property

    Public ReadOnly Property IsVideo() As Boolean
        Get
            Return ExtensionHelper.IsExtensionVideo(Extension)
        End Get
    End Property

    Public ReadOnly Property IsEmail() As Boolean
        Get
            Return ExtensionHelper.IsExtensionEmail(Extension)
        End Get
    End Property

    Property IsOffline As Boolean Implements IObjectWithOffline.IsOffline
    Property OfflineState As Enums.OfflineState = Enums.OfflineState.Unknown Implements IObjectWithOffline.OfflineState
    Property FileStatusId As Integer
    Public Property FileSize As Long
    Property Created_LocalTime As DateTime
    Property LastEdited_LocalTime As DateTime
    Property LastEditedBy As String
    Property CreatedBy As String
    Property CreatedById As Integer
    Property MergeActionType As Enums.ActionType
    Property Type As Enums.DocumentType
    Property LetterMailingListId As Integer
    ''' <summary>
    ''' Requires both the Letter document type and an extension accepted by Model.Document. A Letter
    ''' with any other extension is not a merge document.
    ''' </summary>
    Public ReadOnly Property IsLetterMergeDocument As Boolean
        Get
            Return (Type = Enums.DocumentType.Letter AndAlso Model.Document.IsLetterMergeDocumentExtension(Extension))
        End Get
    End Property
    ''' <summary>
    ''' A merge source must be of type Letter or LetterMergeSourceComplex, must have a document node
    ''' as its parent, and must pass the extension check. All other cases return False.
    ''' </summary>
    Public ReadOnly Property IsLetterMergeSource As Boolean
        Get
            If Type = Enums.DocumentType.Letter OrElse Type = Enums.DocumentType.LetterMergeSourceComplex Then
                If ParentNodeType = Enums.NodeType.Document Then
                    Return Model.Document.IsLetterMergeSourceDocumentExtension(Extension)
                End If
            End If
            Return False
        End Get
    End Property
    Property IsUsedAsLetterMergeSource As Boolean
    Property IsLetterMergeSourceShortcut As Boolean
    Property Status As Integer

    Private _DocumentStatus As DocumentStatus
    ''' <summary>
    ''' Loaded once from the provider when first read with a Status above 0; a Status of 0 or below
    ''' always yields Nothing. If the load returns Nothing, the field stays empty and the next read
    ''' tries the load again.
    ''' </summary>
    Public ReadOnly Property DocumentStatus As DocumentStatus
        Get
            If _DocumentStatus Is Nothing AndAlso Status > 0 Then
                _DocumentStatus = DocumentStatus.LoadById(Provider, Status)
            End If
            Return _DocumentStatus
        End Get
    End Property

    Property CustomData As String

    Private _ShowIconInGreyTone As Nullable(Of Boolean)
    ''' <summary>
    ''' The Nullable field tells "not yet decided" apart from False. The first read defaults to
    ''' False and then takes the value from DocumentStatus if one exists. A value assigned through
    ''' the setter wins, and no status load happens after that.
    ''' </summary>
    Public Property ShowIconInGreyTone As Boolean
        Get
            If _ShowIconInGreyTone Is Nothing Then
                _ShowIconInGreyTone = False
                If DocumentStatus IsNot Nothing Then
                    _ShowIconInGreyTone = DocumentStatus.ShowIconInGreyTone
                End If
            End If
            Return _ShowIconInGreyTone
        End Get
        Set(value As Boolean)
            _ShowIconInGreyTone = value
        End Set
    End Property

    Private _ShowDocumentAsConfidential As Nullable(Of Boolean)
    ''' <summary>
    ''' Works like ShowIconInGreyTone. The first read may load DocumentStatus through the provider,
    ''' and CreateDocument reads this property, which can trigger that load.
    ''' </summary>
    Public Property ShowDocumentAsConfidential As Boolean
        Get
            If _ShowDocumentAsConfidential Is Nothing Then
                _ShowDocumentAsConfidential = False
                If DocumentStatus IsNot Nothing Then
                    _ShowDocumentAsConfidential = DocumentStatus.ShowDocumentAsConfidential
                End If
            End If
            Return _ShowDocumentAsConfidential
        End Get
        Set(value As Boolean)
            _ShowDocumentAsConfidential = value
        End Set
    End Property


    Private _FileStatus As FileStatus
    ''' <summary>
    ''' Loaded on demand in the same way as DocumentStatus, keyed by FileStatusId; ids of 0 or below
    ''' give Nothing.
    ''' </summary>
    Public ReadOnly Property FileStatus As FileStatus
        Get
            If _FileStatus Is Nothing AndAlso FileStatusId > 0 Then
                _FileStatus = FileStatus.LoadById(Provider, FileStatusId)
            End If
            Return _FileStatus
        End Get
    End Property

    ''' <summary>
    ''' Maps the category chosen by ExtendedNodeType to a localized label. The six cases cover every
    ''' value that getter can return in this class.
    ''' </summary>
    Public Overrides ReadOnly Property TypeNameSingle() As String
        Get
            Select Case ExtendedNodeType
                Case Enums.NodeType.Document '.Document
                    Return Label.GetLabel("@General_Document")
                Case Enums.NodeType.DocumentImage 'DocumentImage
                    Return Label.GetLabel("@picture_picture")
                Case Enums.NodeType.DocumentShortcut 'DocumentShortcut
                    Return Label.GetLabel("@document_shortcut")
                Case Enums.NodeType.DocumentLink 'DocumentLink
                    Return Label.GetLabel("@ContextMenu_ExternalDocumentLink")
                Case Enums.NodeType.DocumentVideo 'Document Video
                    Return Label.GetLabel("@General_Video")
                Case Enums.NodeType.DocumentEmail
                    Return Label.GetLabel("@general_mail")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Plural counterpart of TypeNameSingle, using the same six categories with their own label
    ''' keys.
    ''' </summary>
    Public Overrides ReadOnly Property TypeNamePlural() As String
        Get
            Select Case ExtendedNodeType
                Case Enums.NodeType.Document '.Document
                    Return Label.GetLabel("@General_Documents")
                Case Enums.NodeType.DocumentImage 'DocumentImage
                    Return Label.GetLabel("@OU_Pictures")
                Case Enums.NodeType.DocumentShortcut 'DocumentShortcut
                    Return Label.GetLabel("@general_documentshortcuts")
                Case Enums.NodeType.DocumentLink 'DocumentLink
                    Return Label.GetLabel("@General_ShortcutsToExternalDocuments")
                Case Enums.NodeType.DocumentVideo 'DocumentVideo
                    Return Label.GetLabel("@General_Videos")
                Case Enums.NodeType.DocumentEmail
                    Return Label.GetLabel("@general_settingsforemails")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The checks run in priority order. Being a shortcut comes first, so a shortcut to a ".jpg"
    ''' file is still a DocumentShortcut. Next come image, video and email by extension. Only then
    ''' does Type matter: InternDocument becomes DocumentLink and everything else is a plain
    ''' Document.
    ''' </summary>
    Public Overrides ReadOnly Property ExtendedNodeType As Enums.NodeType
        Get
            Dim _NodeType As Enums.NodeType
            If Me.IsShortCut Then
                _NodeType = Enums.NodeType.DocumentShortcut
            Else
                If Me.IsImage Then
                    _NodeType = Enums.NodeType.DocumentImage
                ElseIf Me.IsVideo Then
                    _NodeType = Enums.NodeType.DocumentVideo
                ElseIf Me.IsEmail Then
                    _NodeType = Enums.NodeType.DocumentEmail
                Else
                    If Me.Type = Enums.DocumentType.InternDocument Then
                        _NodeType = Enums.NodeType.DocumentLink
                    Else
                        _NodeType = Enums.NodeType.Document
                    End If
                End If
            End If
            Return _NodeType
        End Get
    End Property

    Public Property MajorVersion As Integer
    Public Property MinorVersion As Integer
    Public Property HasAttachment As Boolean
    ''' <summary>
    ''' HasAttachment and HasAttachments are separate properties, and ToXml writes each one under
    ''' its own attribute name.
    ''' </summary>
    Property HasAttachments As Boolean = False
    Public Property OutlookItemKind As Enums.OutlookItemKind

    Public ReadOnly Property IsNative As Boolean
        Get
            ' Exact, case-sensitive match including the leading dot, so ".GARTANIA" is not native.
            Return Extension = ".gartania"
        End Get
    End Property

    ''' <summary>
    ''' These three values travel unchanged through both Create and CreateDocument, so permission
    ''' lookups see the same root on either side.
    ''' </summary>
    Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
    Public Property PermissionRootTableId As Enums.TableId Implements IObjectWithPermissions.PermissionRootTableId
    Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

	''' <summary>
	''' Used in daily mail filter results only to indicate whether the document can be put on a daily mail.
	''' </summary>
	Public Property IsDailyMail As Boolean

	''' <summary>
	''' Indicates whether the document is an E-Mail Document (what we call "inbox" or "Posteingang" in German) that has not yet been journalized/catalogized, that is copied to a real folder.
	''' </summary>
	Public ReadOnly Property IsNotJournalizedDailyMailDocument As Boolean
		Get
			' Any document that already has a file is excluded at once. Otherwise both the parent
			' node type and the parent id must match the daily mail root.
			If FileId > 0 Then Return False
			If ParentNodeType = Enums.NodeType.DailyMailFolder Then
				If Parent = Enums.VirtualNodeType.DailyMailRoot Then
					Return True
				End If
			End If
			Return False
		End Get
	End Property

	''' <summary>
	''' The flag is separate from the cached node, so a load that found nothing is not repeated on
	''' every read.
	''' </summary>
	Private _RealDocumentNode As Document
	Private WasLoadedRealDocumentNode As Boolean = False
	''' <summary>
	''' For shortcuts, in the tree navigator it makes sense to return the original las data , so that we can improve user experience by showing differen icons for real documents and shortcuts.
	''' </summary>
	Public ReadOnly Property RealDocumentNode As Document
		Get
			' The load happens only for shortcuts with a positive Id and a Provider. The flag is
			' set before loading, so even a failed or non-document result is never retried.
			If IsShortCut AndAlso _RealDocumentNode Is Nothing AndAlso Provider IsNot Nothing AndAlso WasLoadedRealDocumentNode = False AndAlso Id > 0 Then

				WasLoadedRealDocumentNode = True
				' The document is turned into a hierarchy item and then into a node, so the result
				' is built the same way as other tree nodes. Only a Nodes.Document result is kept.
				Dim _Document As Model.Document = Model.Document.LoadById(Provider, Me.Id, False, False, False, False, False, False, False)
				If _Document IsNot Nothing Then
					Dim _HierarchyItem As Model.HierachyItems.HierarchyItem = Model.HierachyItems.HierarchyItem.ConvertOUObjectToHierarchyItem(Provider, _Document)
					If _HierarchyItem IsNot Nothing Then
						Dim _Node As Nodes.NodeBase = Model.HierachyItems.HierarchyItem.ConvertHierarchyItemToNodeBase(Provider, _HierarchyItem)
						If _Node IsNot Nothing AndAlso TypeOf _Node Is Nodes.Document Then
							_RealDocumentNode = TryCast(_Node, Nodes.Document)
						End If
					End If
				End If

			End If
			Return _RealDocumentNode
		End Get
	End Property

	Public Property PACReferenceId As Integer
	Public Property PublicAccess As Enums.PublicAccess
	Property HasNotes As Boolean

	''' <summary>
	''' An explicitly set OverridenImage takes precedence; otherwise the icon is worked out by
	''' Model.Document.GetImage from this node's state.
	''' </summary>
	Public Overrides ReadOnly Property Image() As Enums.Images
		Get
			If _OverridenImage <> Enums.Images.None Then
				Return OverridenImage
			Else
				Return Model.Document.GetImage(Me)
			End If
		End Get
	End Property

	Public Property DocumentNumber As String
	Public Property PublicAccessStatus As Integer
	Public Property DocumentDirection As Enums.DocumentDirection
	Property AgendaItemId As Integer
	Property UseAsSource As Boolean
	Property Locked As Boolean
	Public Property ParentFileIsLocked As Boolean

    Public Property AutomaticDiscardingState As Enums.DiscardingState = Enums.DiscardingState.Unknown

	Public Property IsPublishedOnExternalSite As Boolean = False

	Property IsInProcessSigning As Boolean = False
	Property EnvelopesSubStatusesBitSum As Integer = 0
	Property CertifiedBySigning As SigningEnums.SigningType = SigningType.Unknown

    Property DateTaken As DateTime?
	Public ReadOnly Property IsDateTakenDateFilled As Boolean
		Get
			' Delegates to the base class test for whether the nullable date counts as filled;
			' ToXml uses the same test before writing dateTaken.
			Return Me.IsDateFilled(Me.DateTaken)
		End Get
	End Property

	Public ReadOnly Property DateTaken_AsShortDateTimeString As String
		Get
			Return Me.GetShortDateTimeString(Me.DateTaken)
		End Get
	End Property

	''' <summary>
	''' Friend visibility means code outside the assembly must use Create. Setting NodeType here
	''' makes Document the starting value for every instance.
	''' </summary>
	Friend Sub New(provider As Model.Provider)

		MyBase.New(provider)

		NodeType = Enums.NodeType.Document

	End Sub

	''' <summary>
	''' Rejects a null provider up front, because the lazy loaders and CreateDocument all depend on
	''' it.
	''' </summary>
	Public Shared Function Create(provider As Model.Provider) As Nodes.Document
		If provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		Return New Document(provider)
	End Function

	''' <summary>
	''' Copies a loaded Model.Document into a new node that shares the document's provider. Name and
	''' Title both receive the document's Title. The model's CreatedBy id goes to CreatedById, and
	''' its FileStatus goes to FileStatusId. ShortCutId, HasShortcut and IsShortCut are not set
	''' here, so they keep their defaults.
	''' </summary>
	Public Shared Function Create(document As Model.Document) As Nodes.Document
		If document Is Nothing Then
			Throw New ArgumentNullException("document")
		End If

		' A document without a provider is refused as well, since the node cannot be built without
		' one.
		If document.Provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		Dim result As Nodes.Document = New Nodes.Document(document.Provider)
		result.Id = document.Id
		result.Parent = document.ParentId
		result.ParentNodeType = document.ParentType
		result.Name = document.Title
		result.Title = document.Title
		result.Description = document.Description
		result.IsOffline = document.IsOffline
		result.OfflineState = document.OfflineState
		result.FileId = document.FileId
		result.Extension = document.Extension
		result.Type = document.Type
		result.CheckedOutTo = document.CheckOutToId
		result.IsLetterMergeSourceShortcut = document.IsLetterMergeSourceShortcut
		result.IsUsedAsLetterMergeSource = document.IsUsedAsLetterMergeSource
		result.LetterMailingListId = document.LetterMailingListId
		result.Link = document.Link
		result.LinkType = document.LinkType
		result.DocumentTypeId = document.DocumentTypeId
		result.FileStatusId = document.FileStatus
		result.Status = document.Status
		result.DocumentTypeId = document.DocumentTypeId
		result.MailListId = document.MailListId
		result.Deleted = document.Deleted

		result.OutlookItemKind = document.OutlookItemKind

		result.AgendaItemId = document.AgendaItemId

		result.Locked = document.Locked
		result.ParentFileIsLocked = document.ParentFileIsLocked

		result.PermissionRootRecordId = document.PermissionRootRecordId
		result.PermissionRootTableId = document.PermissionRootTableId
		result.PermissionsDisconnected = document.PermissionsDisconnected
		result.CreatedById = document.CreatedBy

		Return result
	End Function

	''' <summary>
	''' Starts from the base element and adds document attributes. Enums are written as integers,
	''' and FileSize is written as a Double.
	''' </summary>
	Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
		Me.SetAttribute(result, "checkedoutto", CheckedOutTo)
		Me.SetAttribute(result, "extension", Extension)
		Me.SetAttribute(result, "isshortcut", IsShortCut)
		Me.SetAttribute(result, "published", Published)
		Me.SetAttribute(result, "title", Title)
		Me.SetAttribute(result, "link", Link)
		Me.SetAttribute(result, "linkType", CType(LinkType, Integer))
		Me.SetAttribute(result, "documentTypeId", DocumentTypeId)
		Me.SetAttribute(result, "FileID", FileId)
		Me.SetAttribute(result, "offlineState", CType(OfflineState, Integer))
		Me.SetAttribute(result, "isOffline", IsOffline)
		Me.SetAttribute(result, "fileStatusId", FileStatusId)
		Me.SetAttribute(result, "mergeActionType", CType(MergeActionType, Integer))
		Me.SetAttribute(result, "fileSize", CType(FileSize, Double))
		Me.SetAttribute(result, "type", CType(Type, Integer))
		Me.SetAttribute(result, "status", Status)
		Me.SetAttribute(result, "majorVersion", MajorVersion)
		Me.SetAttribute(result, "minorVersion", MinorVersion)
		Me.SetAttribute(result, "shortCutId", ShortCutId)
		Me.SetAttribute(result, "outlookItemKind", CType(OutlookItemKind, Integer))
		Me.SetAttribute(result, "hasShortcut", HasShortcut)
		Me.SetAttribute(result, "permissionRootRecordId", PermissionRootRecordId)
		Me.SetAttribute(result, "permissionRootTableId", CType(PermissionRootTableId, Integer))
		Me.SetAttribute(result, "permissionsDisconnected", PermissionsDisconnected)
		Me.SetAttribute(result, "pacReferenceId", PACReferenceId)
		Me.SetAttribute(result, "publicAccess", CType(PublicAccess, Integer))
		Me.SetAttribute(result, "hasAttachments", HasAttachments)
		Me.SetAttribute(result, "hasAttachment", HasAttachment)
		Me.SetAttribute(result, "hasNotes", HasNotes)
		Me.SetAttribute(result, "documentNumber", DocumentNumber)
		Me.SetAttribute(result, "publicAccessStatus", PublicAccessStatus)
		Me.SetAttribute(result, "documentDirection", CType(DocumentDirection, Integer))
		Me.SetAttribute(result, "agendaItemId", AgendaItemId)
		Me.SetAttribute(result, "useAsSource", UseAsSource)
		Me.SetAttribute(result, "locked", Locked)
		Me.SetAttribute(result, "parentFileIsLocked", ParentFileIsLocked)

		Me.SetAttribute(result, "lastEdited_LocalTime", LastEdited_LocalTime)
		Me.SetAttribute(result, "lastEditedBy", LastEditedBy)

		Me.SetAttribute(result, "created_LocalTime", Created_LocalTime)
		Me.SetAttribute(result, "createdBy", CreatedBy)
		' The attributes from here on are written only when they differ from their defaults
		' (Unknown, False, 0 or an unfilled date). Code reading this XML must therefore treat a
		' missing attribute as the default value.
		If Me.AutomaticDiscardingState <> Enums.DiscardingState.Unknown Then
			Me.SetAttribute(result, "automaticDiscardingState", CType(Me.AutomaticDiscardingState, Integer))
		End If

		If Me.IsInProcessSigning Then Me.SetAttribute(result, "isInProcessSigning", Me.IsInProcessSigning)
		If Me.EnvelopesSubStatusesBitSum > 0 Then Me.SetAttribute(result, "envelopesSubStatusesBitSum", Me.EnvelopesSubStatusesBitSum)
		If Me.CertifiedBySigning <> SigningType.Unknown Then Me.SetAttribute(result, "certifiedBySigning", CType(Me.CertifiedBySigning, Integer))

		If Me.IsDateTakenDateFilled Then Me.SetAttribute(result, "dateTaken", Me.DateTaken)
		If Me.IsPublishedOnExternalSite Then Me.SetAttribute(result, "isPublishedOnExternalSite", Me.IsPublishedOnExternalSite)

		Return result
	End Function

	''' <summary>
	''' None means no override is active; any other value replaces the computed icon in the Image
	''' property.
	''' </summary>
	Private _OverridenImage As Enums.Images = Enums.Images.None
	Public Property OverridenImage As Enums.Images
		Set(value As Enums.Images)
			_OverridenImage = value
		End Set
		Get
			Return _OverridenImage
		End Get
	End Property

	''' <summary>
	''' Builds a Model.Document from the node's fields, roughly the reverse of Create(document).
	''' CreatedById returns to CreatedBy, and FileStatusId returns to FileStatus.
	''' </summary>
	Public Function CreateDocument() As Model.Document
		Dim doc As Model.Document = Model.Document.Create(Provider)
		doc.Id = Id
		doc.Name = Name
		doc.Title = Title
		doc.Description = Description
		doc.CheckOutToId = CheckedOutTo
		doc.Extension = Extension
		doc.Link = Link
		doc.LinkType = LinkType
		doc.ParentId = Parent
		doc.ParentType = ParentNodeType
		doc.FileId = FileId
		doc.FileStatus = FileStatusId
		doc.IsOffline = IsOffline
		doc.OfflineState = OfflineState
		doc.DocumentTypeId = DocumentTypeId
		doc.Type = Type
		doc.Status = Status
		doc.MailListId = MailListId
		doc.LetterMailingListId = LetterMailingListId
		doc.IsUsedAsLetterMergeSource = IsUsedAsLetterMergeSource
		doc.IsLetterMergeSourceShortcut = IsLetterMergeSourceShortcut
		doc.Deleted = Deleted

		doc.OutlookItemKind = OutlookItemKind

		' Taken from the IsShortCut property, or from NodeType as read from the node's XML.
		doc.IsShortcut = IsShortCut OrElse Me.NodeType = Enums.NodeType.DocumentShortcut

		doc.AgendaItemId = AgendaItemId
		doc.Locked = Locked
		doc.ParentFileIsLocked = ParentFileIsLocked
		doc.CreatedBy = CreatedById

		doc.PermissionRootRecordId = PermissionRootRecordId
		doc.PermissionRootTableId = PermissionRootTableId
		doc.PermissionsDisconnected = PermissionsDisconnected
		doc.ShortcutId = ShortCutId
		doc.HasShortcut = HasShortcut
        ' Reading this property here can load DocumentStatus through the provider if the value has
        ' not been decided yet.
        doc.ShowDocumentAsConfidential = ShowDocumentAsConfidential
        Return doc
	End Function

	''' <summary>
	''' Returns one line per problem found, or an empty string when the node passes; the only check
	''' is that DocumentTypeId is positive. For example, DocumentTypeId 0 gives the text
	''' "DocumentTypeId = 0" followed by a line break.
	''' </summary>
	Public Overrides Function Debug_CheckNode() As String
		Dim sb As New System.Text.StringBuilder

		If Me.DocumentTypeId <= 0 Then sb.AppendLine($"DocumentTypeId = {Me.DocumentTypeId}")

		If sb.ToString.Length > 0 Then
			Return sb.ToString
		End If
		Return String.Empty
	End Function

End Class

End Namespace
