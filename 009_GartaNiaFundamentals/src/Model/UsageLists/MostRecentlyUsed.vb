' Defines the entry types of a most-recently-used list, one class per kind of remembered object,
' each built around the provider passed to its Friend constructor and handed on to the base item.
' Entries mostly hold ids and display values copied in by the caller. Related objects such as the
' file record, file type, status, icon, metafield or search criteria are loaded through that
' provider on first read and then cached in a private field. MostRecentlyUsedFile can be built
' from a Nodes.File and turned back into one. The template entry writes its state as attributes of
' an XML element and reads it back with FromXml, which uses the same attribute names as ToXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.UsageLists

	''' <summary>
	''' Favourite-folder entry; it only adds a table id and a fixed image.
	''' </summary>
	Public Class MostRecentlyUsedFavouriteFolder
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property TableId As Enums.TableId

		Public ReadOnly Property Image As Enums.Images
			Get
				Return Enums.Images.FavouriteFolder
			End Get
		End Property

	End Class

	''' <summary>
	''' Contains most recently/last used objects such as files or document links.
	''' </summary>
	Public Class MostRecentlyUsedFile
		Inherits MostRecentlyUsedBaseItem

		''' <summary>
		''' Sets the backing fields directly, so a new entry starts in desktop mode (ForMobileApi
		''' False) with an empty display-name pattern.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			_ForMobileApi = False
			_DisplayNamePattern = String.Empty
		End Sub

		''' <summary>
		''' Factory method for easier creation of most recently used file.
		''' </summary>
		Public Shared Function Create(provider As Provider) As MostRecentlyUsedFile
			Return New MostRecentlyUsedFile(provider)
		End Function

		''' <summary>
		''' Factory method for easier creation of most recently used file from file node.
		''' </summary>
		Public Shared Function Create(node As Nodes.File) As MostRecentlyUsedFile
			' A missing node gives Nothing rather than an empty entry, so callers must check the
			' result.
			If (node Is Nothing) Then Return Nothing
			Dim result As New MostRecentlyUsedFile(node.Provider)
			' RecordId and FileId both take node.FileId, so the lazy File property and the FileId
			' value point at the same record.
			result.RecordId = node.FileId
			result.ParentId = node.Parent
			result.ParentType = node.ParentNodeType
			result.Title = node.Name
			result.DisplayName = node.Name
			result.TypeName = node.TypeName
			result.Number = node.Number
			result.Description = node.Description
			' Summary has a Friend setter, and this factory is one place that fills it, reusing
			' the node description.
			result.Summary = node.Description
			result.FileId = node.FileId
			result.TypeId = node.FileTypeId
			result.OfflineState = node.OfflineState
			' Status and StatusId both receive node.Status, so FileStatus and ConvertToNode see
			' the same value whichever one they read.
			result.StatusId = node.Status
			result.Status = node.Status
			result.HasWebPage = node.HasWebPage
			result.PACReferenceId = node.PACReferenceId
			result.HasAgendaFolder = node.HasAgendaFolder
			result.Locked = node.Locked
			result.LastUsed = node.LastUsed
			result.IsInFavourites = node.IsInFavourites
			' Icon ids are copied only when the whole chain exists and the id is positive, so a
			' status with an icon id of 0 leaves FileStatusIconId as it was.
			If (node.FileStatus IsNot Nothing AndAlso node.FileStatus.Icon IsNot Nothing AndAlso node.FileStatus.Icon.IconId > 0) Then
				result.FileStatusIconId = node.FileStatus.Icon.IconId
			End If
			If (node.FileType IsNot Nothing AndAlso node.FileType.Icon IsNot Nothing AndAlso node.FileType.Icon.IconId > 0) Then
				result.FileTypeIconId = node.FileType.Icon.IconId
			End If
			Return result
		End Function

		''' <summary>
		''' Loads the file record by RecordId on first read and caches it. If the load gives
		''' Nothing, every later read tries again. Setting a value first skips the load entirely.
		''' </summary>
		Public Property File As File
			Get
				If (_File Is Nothing) Then
					_File = Provider.File.LoadById(RecordId, False, False, True, True, False, False)
				End If
				Return _File
			End Get
			Set(value As File)
				_File = value
			End Set
		End Property
		Private _File As File

		''' <summary>
		''' Readable everywhere but settable only inside the assembly, for example by Create.
		''' </summary>
		Public Property Summary As String
			Get
				Return _Summary
			End Get
			Friend Set(value As String)
				_Summary = value
			End Set
		End Property
		Private _Summary As String

		''' <summary>
		''' Chooses the icon from two flags. With HasWebPage True, ForMobileApi True and Locked True
		''' it returns FileWebPageLocked. With HasWebPage False, ForMobileApi False and Locked True
		''' it returns File, because the locked variants are only used for the mobile API.
		''' </summary>
		Public ReadOnly Property Image As Enums.Images
			Get
				If (HasWebPage) Then
					If (ForMobileApi AndAlso Locked) Then Return Enums.Images.FileWebPageLocked
					Return Enums.Images.Web
				Else
					If (ForMobileApi AndAlso Locked) Then Return Enums.Images.FileLocked
					Return Enums.Images.File
				End If
			End Get
		End Property

		Public ReadOnly Property MobileImage As Enums.Images
			Get
				' Reading this property sets ForMobileApi as a side effect, so later reads of
				' Image on the same entry also return the locked variants.
				ForMobileApi = True
				Return Image
			End Get
		End Property

		Public Property ForMobileApi As Boolean

		Public Property SynchronizeSource As Enums.SynchronizeSource

		Public Property Number As String

		Public Property Title As String

		Public Property HasShortcut As Boolean

		Public Property DisplayNamePattern As String
		Public Property Description As String

		Public ReadOnly Property FileType As FileType
			Get
				' Nothing is loaded while TypeId is 0 or negative, so the property returns
				' Nothing. If a load returns Nothing, it is repeated on the next read.
				If (_FileType Is Nothing AndAlso TypeId > 0) Then
					_FileType = FileType.LoadById(Provider, TypeId)
				End If
				Return _FileType
			End Get
		End Property
		Private _FileType As FileType

		Public Property Status As Integer

		Public ReadOnly Property FileStatus As FileStatus
			Get
				' Status is checked before StatusId. With Status 0 and StatusId 7, the second
				' branch loads status 7. With Status 3 and StatusId 7, status 3 wins.
				If (_FileStatus Is Nothing AndAlso Status > 0) Then
					_FileStatus = FileStatus.LoadById(Provider, Status)
				ElseIf (_FileStatus Is Nothing AndAlso StatusId > 0) Then
					_FileStatus = FileStatus.LoadById(Provider, StatusId)
				End If
				Return _FileStatus
			End Get
		End Property
		Private _FileStatus As FileStatus

		''' <summary>
		''' Greyed display follows the lock flag exactly.
		''' </summary>
		Public ReadOnly Property ShowFileNameInGreyTone As Boolean
			Get
				Return Locked
			End Get
		End Property

		Public Property FileId As Integer

		Public Property CreatedBy As Integer

		Public Property HasChildren As Boolean

		Public Property HasDocuments As Boolean

		Public Property HasWebPage As Boolean

		''' <summary>
		''' The status icon takes precedence. The type icon is used only when there is no status or
		''' the status has no icon. With neither, the result is Nothing, and reading this may
		''' trigger both lazy loads.
		''' </summary>
		Public ReadOnly Property Icon As Model.Icon.Icon
			Get
				If (FileStatus IsNot Nothing AndAlso FileStatus.Icon IsNot Nothing) Then
					Return FileStatus.Icon
				ElseIf (FileType IsNot Nothing AndAlso FileType.Icon IsNot Nothing) Then
					Return FileType.Icon
				End If
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' This entry type never reports itself as the general archive.
		''' </summary>
		Public ReadOnly Property IsGeneralArchive As Boolean
			Get
				Return False
			End Get
		End Property

		Public Property PACReferenceId As Integer

		Public Property HasAgendaFolder As Boolean

		Public Property Locked As Boolean

		''' <summary>
		''' Builds a node from the stored values only and never reads the lazily loaded File,
		''' FileType or FileStatus.
		''' </summary>
		Public Function ConvertToNode() As Nodes.File
			' The node is created with the entry's own provider, so the file record is not loaded.
			Dim fileNode As New Nodes.File(Provider)
			fileNode.FileId = RecordId
			fileNode.Parent = ParentId
			fileNode.ParentNodeType = ParentType
			fileNode.Name = Title
			fileNode.Number = Number
			fileNode.Description = Description
			' FileId is assigned a second time here, so the node keeps the entry's FileId value
			' rather than RecordId when the two differ.
			fileNode.FileId = FileId
			fileNode.FileTypeId = TypeId
			fileNode.OfflineState = OfflineState
			' The node status comes from StatusId, not from Status, which FileStatus prefers.
			fileNode.Status = StatusId
			fileNode.HasWebPage = HasWebPage
			' Always marks the node as having children, whatever the entry's own HasChildren
			' holds.
			fileNode.HasChildren = True
			fileNode.PACReferenceId = PACReferenceId
			fileNode.HasAgendaFolder = HasAgendaFolder
			fileNode.Locked = Locked
			Return fileNode
		End Function

	End Class

	''' <summary>
	''' Outlook folder entry that only adds a file id to the base item.
	''' </summary>
	Public Class MostRecentlyUsedFileFolderOutlook
		Inherits MostRecentlyUsedBaseItem

		Public Property FileId As Integer

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

	End Class

	''' <summary>
	''' Outlook file entry with the same lazy file loading as MostRecentlyUsedFile, but with a fixed
	''' image and no node conversion.
	''' </summary>
	Public Class MostRecentlyUsedFileOutlook
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property File As File
			Get
				If (_File Is Nothing) Then
					' Loads by RecordId on first read and retries while the result stays Nothing.
					_File = Provider.File.LoadById(RecordId, False, False, True, True, False, False)
				End If
				Return _File
			End Get
			Set(value As File)
				_File = value
			End Set
		End Property
		Private _File As File

		Public Property Summary As String
			Get
				Return _Summary
			End Get
			Friend Set(value As String)
				_Summary = value
			End Set
		End Property
		Private _Summary As String


		Public ReadOnly Property Image As Enums.Images
			Get
				Return Enums.Images.File
			End Get
		End Property

		Public Property SynchronizeSource As Enums.SynchronizeSource

	End Class

	Public Class MostRecentlyUsedFileType
		Inherits MostRecentlyUsedDocument

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			' Starts at 0 so that Icon loads nothing until a positive id is assigned.
			IconId = 0
		End Sub

		Public Property DisplayName As String
			Get
				Return _DisplayName
			End Get
			Friend Set(value As String)
				_DisplayName = value
			End Set
		End Property
		Private _DisplayName As String

		Public Property IconId As Integer

		Public ReadOnly Property Icon As GartaNia.Fundamentals.Model.Icon.Icon
			Get
				' Once IconId is positive, this branch always leaves a non-null icon cached. A
				' failed load is replaced by a new icon from Icon.Create, so later reads never
				' reload. Changing IconId after the first read has no effect on the cached icon.
				If (_Icon Is Nothing AndAlso IconId > 0) Then
					' LoadById takes the database provider type, so TryCast gives Nothing when the
					' entry's provider is of another kind.
					Dim sqlProvider = TryCast(Provider, Providers.Database.Provider)
					_Icon = Fundamentals.Model.Icon.Icon.LoadById(sqlProvider, IconId, True)
					If (_Icon Is Nothing) Then _Icon = Fundamentals.Model.Icon.Icon.Create(Provider)
				End If
				Return _Icon
			End Get
		End Property
		Private _Icon As Fundamentals.Model.Icon.Icon

	End Class

	''' <summary>
	''' Keyword-attachment entry that serves as the base for the document and file attachment
	''' variants.
	''' </summary>
	Public Class MostRecentlyUsedKeywordAttach
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property DisplayName As String
			Get
				Return _DisplayName
			End Get
			Friend Set(value As String)
				_DisplayName = value
			End Set
		End Property
		Private _DisplayName As String

		Public Property TableId As Enums.TableId

		Public Property Description As String

	End Class

	''' <summary>
	''' Adds the document extension and link details to a keyword attachment.
	''' </summary>
	Public Class MostRecentlyUsedKeywordAttachDocument
		Inherits MostRecentlyUsedKeywordAttach

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property Extension As String
			Get
				Return _Extension
			End Get
			Friend Set(value As String)
				_Extension = value
			End Set
		End Property
		Private _Extension As String

		Public Property Link As String

		Public Property LinkType As Enums.LinkType

	End Class

	''' <summary>
	''' Adds only the web-page flag to a keyword attachment.
	''' </summary>
	Public Class MostRecentlyUsedKeywordAttachFile
		Inherits MostRecentlyUsedKeywordAttach

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property HasWebPage As Boolean

	End Class


	''' <summary>
	''' Metafield entry that loads its field lazily from MetaFieldId.
	''' </summary>
	Public Class MostRecentlyUsedMetaFields
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property MetaFieldId As Integer

		Public Property MetaField As Field
			Get
				' Reads the auto-property backing field directly. An id of 0 or less never
				' triggers a load, and a Nothing result is retried on the next read.
				If (_MetaField Is Nothing AndAlso _MetaFieldId > 0) Then
					_MetaField = Provider.MetaForms_Field.LoadByFieldId(_MetaFieldId)
				End If
				Return _MetaField
			End Get
			Set(value As Field)
				_MetaField = value
			End Set
		End Property
		Private _MetaField As Field

	End Class

	Public Class MostRecentlyUsedSearchCriteria
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Property SearchCriteria As SearchCriteria
			Get
				If (_SearchCriteria Is Nothing) Then
					' Loads the search criteria by RecordId on first read. Assigning a value
					' beforehand avoids the lookup.
					_SearchCriteria = Provider.SearchCriteria.LoadById(RecordId)
				End If
				Return _SearchCriteria
			End Get
			Set(value As SearchCriteria)
				_SearchCriteria = value
			End Set
		End Property
		Private _SearchCriteria As SearchCriteria

		Public Property DisplayName As String
			Get
				Return _DisplayName
			End Get
			Friend Set(value As String)
				_DisplayName = value
			End Set
		End Property
		Private _DisplayName As String

	End Class

	Public Class MostRecentlyUsedSearchFreeText
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			' Each search and subject constructor fixes its own MostRecentlyUsedType, so callers
			' need not set it.
			MostRecentlyUsedType = Enums.MostRecentlyUsedId.SearchFreeText
		End Sub

		Public Property FreeText As String

	End Class

	Public Class MostRecentlyUsedSearchTitle
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			MostRecentlyUsedType = Enums.MostRecentlyUsedId.SearchTitle
		End Sub

		Public Property Title As String

	End Class

	Public Class MostRecentlyUsedSubject
		Inherits MostRecentlyUsedBaseItem

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			MostRecentlyUsedType = Enums.MostRecentlyUsedId.Subject
		End Sub

		Public Property SubjectId As Integer

		Public Property Subject As String

		Public Property Description As String

		''' <summary>
		''' A null or empty value is stored as String.Empty. Before any assignment, the getter still
		''' returns the field's default of Nothing.
		''' </summary>
		Public Property UserGroups As String
			Get
				Return _UserGroups
			End Get
			Set(value As String)
				If (String.IsNullOrEmpty(value)) Then value = String.Empty
				_UserGroups = value
			End Set
		End Property
		Private _UserGroups As String


	End Class

	Public Class MostRecentlyUsedTemplate
		Inherits MostRecentlyUsedDocument

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			' Starting at 0 matters for XML round trips: ToXml omits the attribute for 0, and
			' FromXml then leaves this value untouched.
			AutomaticDiscardingCodeId = 0
		End Sub

		Public Property TemplatePath As String

		Public Property AutomaticDiscardingCodeId As Integer

		''' <summary>
		''' Writes each property as an attribute of the given element. The names, including the
		''' capitalised "Number", must match those FromXml reads, or values are lost on the way
		''' back.
		''' </summary>
		Friend Overloads Sub ToXml(ByRef currentElement As XmlElement)
			SetAttribute(currentElement, "summary", Summary)
			SetAttribute(currentElement, "fileSize", FileSize)
			SetAttribute(currentElement, "checkedOutToUserId", CheckedOutToUserId)
			SetAttribute(currentElement, "extension", Extension)
			SetAttribute(currentElement, "fileId", FileId)
			SetAttribute(currentElement, "majorVersion", MajorVersion)
			SetAttribute(currentElement, "minorVersion", MinorVersion)
			SetAttribute(currentElement, "Number", Number)
			' The checked-out user is written through its own ToXml under the "checkedOutTo" name,
			' and only when present.
			If (CheckedOutTo IsNot Nothing) Then CheckedOutTo.ToXml(currentElement, "checkedOutTo")
			SetAttribute(currentElement, "readOnlyExtension", ReadOnlyExtension)
			SetAttribute(currentElement, "link", Link)
			SetAttribute(currentElement, "linkType", LinkType)
			SetAttribute(currentElement, "locked", Locked)
			SetAttribute(currentElement, "attachmentCount", AttachmentCount)

			SetAttribute(currentElement, "published", Published)
			SetAttribute(currentElement, "publishedBy", PublishedBy)
			SetAttribute(currentElement, "publishedBy_Name", PublishedBy_Name)
			SetAttribute(currentElement, "created", Created)
			SetAttribute(currentElement, "createdBy", CreatedBy)
			SetAttribute(currentElement, "createdBy_Name", CreatedBy_Name)
			SetAttribute(currentElement, "lastEdited", LastEdited)
			SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
			SetAttribute(currentElement, "lastEditedBy_Name", LastEditedBy_Name)
			SetAttribute(currentElement, "checkOutDate", CheckOutDate)
			SetAttribute(currentElement, "defaultNameFormat", DefaultNameFormat)
			SetAttribute(currentElement, "creationPath", CreationPath)

			SetAttribute(currentElement, "description", Description)

			SetAttribute(currentElement, "pathToThumbnail", PathToThumbnail)
			' Binary thumbnail and preview content is written only when present, while the paths
			' are always written.
			If (ThumbnailFileContent IsNot Nothing) Then SetAttribute(currentElement, "thumbnailFileContent", ThumbnailFileContent)
			SetAttribute(currentElement, "pathToPreview", PathToPreview)
			If (PreviewFileContent IsNot Nothing) Then SetAttribute(currentElement, "previewFileContent", PreviewFileContent)

			SetAttribute(currentElement, "templatePath", TemplatePath)
			' A code of 0 or less is left out entirely, so reading the element back keeps the
			' constructor's 0.
			If (AutomaticDiscardingCodeId > 0) Then
				SetAttribute(currentElement, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)
			End If
		End Sub

		''' <summary>
		''' Restores the state written by ToXml. Attributes read only when present (locked,
		''' checkOutDate, description, thumbnail and preview content, automaticDiscardingCodeId)
		''' keep their current values when missing, while the others are overwritten from the Get
		''' helpers.
		''' </summary>
		Friend Overloads Sub FromXml(currentElement As XmlElement)
			Summary = GetString(currentElement, "summary")
			FileSize = GetLong(currentElement, "fileSize")
			Number = GetString(currentElement, "Number")
			CheckedOutToUserId = GetInteger(currentElement, "checkedOutToUserId")
			CheckedOutTo = Users.UserInformation.FromXml(Provider, currentElement, "checkedOutTo")
			Extension = GetString(currentElement, "extension")
			FileId = GetInteger(currentElement, "fileId")
			MajorVersion = GetInteger(currentElement, "majorVersion")
			MinorVersion = GetInteger(currentElement, "minorVersion")
			ReadOnlyExtension = GetBoolean(currentElement, "readOnlyExtension")
			AttachmentCount = GetInteger(currentElement, "attachmentCount")
			' Any exception while reading the link or its type is swallowed. If only the link type
			' fails, Link is already updated and LinkType keeps its old value.
			Try
				Link = GetString(currentElement, "link")
				LinkType = CType(GetInteger(currentElement, "linkType"), Enums.LinkType)
			Catch ex As Exception

			End Try

			' Checks the attribute first so that an element without "locked" leaves the current
			' Locked value unchanged.
			If (currentElement.Attributes("locked") IsNot Nothing) Then Locked = GetBoolean(currentElement, "locked")

			Published = GetDate(currentElement, "published")
			PublishedBy = GetInteger(currentElement, "publishedBy")
			PublishedBy_Name = GetString(currentElement, "publishedBy_Name")
			Created = GetDate(currentElement, "created")
			CreatedBy = GetInteger(currentElement, "createdBy")
			CreatedBy_Name = GetString(currentElement, "createdBy_Name")
			LastEdited = GetDate(currentElement, "lastEdited")
			LastEditedBy = GetInteger(currentElement, "lastEditedBy")
			LastEditedBy_Name = GetString(currentElement, "lastEditedBy_Name")
			If (currentElement.Attributes("checkOutDate") IsNot Nothing) Then CheckOutDate = GetDate(currentElement, "checkOutDate")
			DefaultNameFormat = GetString(currentElement, "defaultNameFormat")
			CreationPath = GetString(currentElement, "creationPath")

			If (currentElement.Attributes("description") IsNot Nothing) Then Description = GetString(currentElement, "description")

			PathToThumbnail = GetString(currentElement, "pathToThumbnail")
			If (currentElement.Attributes("thumbnailFileContent") IsNot Nothing) Then ThumbnailFileContent = GetByteArray(currentElement, "thumbnailFileContent")
			PathToPreview = GetString(currentElement, "pathToPreview")
			If (currentElement.Attributes("previewFileContent") IsNot Nothing) Then PreviewFileContent = GetByteArray(currentElement, "previewFileContent")

			TemplatePath = GetString(currentElement, "templatePath")
			' Uses HasAttribute rather than the Attributes indexer, but with the same effect: a
			' missing code keeps the existing value, which is 0 on a new template.
			If (currentElement.HasAttribute("automaticDiscardingCodeId")) Then
				AutomaticDiscardingCodeId = GetInteger(currentElement, "automaticDiscardingCodeId")
			End If
		End Sub

	End Class

End Namespace
