' Holds one document entry of a most-recently-used list as a flat set of fields, which are written
' to and read back from attributes of an XmlElement by ToXml and FromXml and copied into a
' Nodes.Document by ConvertToNode. Several members load related data through Provider on first
' read and cache it: Document by RecordId, DocumentStatus by StatusId, and AgendaItem only when a
' load is asked for. The ShowIconInGreyTone and ShowDocumentAsConfidential flags are taken once
' from DocumentStatus and then frozen. Image derives an icon from many fields through
' Model.Document.GetImage, and MobileImage sets a private flag for the length of one Image read.
' ConvertToNode only copies the check-out and mailing fields when Document has already been
' loaded, because it checks the backing field and does not start the load.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.Users
Imports SigningEnums

Namespace Model.UsageLists
	Public Class MostRecentlyUsedDocument
		Inherits MostRecentlyUsedBaseItem
		''' <summary>
		''' Friend, so only code in the same assembly creates entries; the provider passed here is
		''' what the Document, DocumentStatus and AgendaItem loads and FromXml later reach through
		''' Provider.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Private _Number As String

		''' <summary>
		''' The setter is Friend, so outside the assembly the number can only be read; FromXml fills
		''' it from the "Number" attribute.
		''' </summary>
		Public Property Number As String
			Get
				Return _Number
			End Get
			Friend Set
				_Number = Value
			End Set
		End Property

		''' <summary>
		''' Kept apart from CheckedOutToUserId, and nothing in this class keeps the two in step;
		''' ToXml writes this one as a nested "checkedOutTo" entry and the id as a plain attribute.
		''' </summary>
		Private _CheckedOutTo As UserInformation

		Public Property CheckedOutTo As UserInformation
			Get
				Return _CheckedOutTo
			End Get
			Set
				_CheckedOutTo = Value
			End Set
		End Property

		Private _CheckedOutToUserId As Integer

		Public Property CheckedOutToUserId As Integer
			Get
				Return _CheckedOutToUserId
			End Get
			Set
				_CheckedOutToUserId = Value
			End Set
		End Property

		''' <summary>
		''' Starts as an empty string rather than Nothing, so ToXml's IsNullOrEmpty check leaves the
		''' attribute out until a path is set.
		''' </summary>
		Private _CheckOutPath As String = ""

		Public Property CheckOutPath As String
			Get
				Return _CheckOutPath
			End Get
			Set
				_CheckOutPath = Value
			End Set
		End Property

		Private _AttachmentCount As Integer

		Public Property AttachmentCount As Integer
			Get
				Return _AttachmentCount
			End Get
			Set
				_AttachmentCount = Value
			End Set
		End Property

		Private _Summary As String

		''' <summary>
		''' Friend setter: callers outside the assembly only read the summary, which FromXml fills
		''' when the attribute is present.
		''' </summary>
		Public Property Summary As String
			Get
				Return _Summary
			End Get
			Friend Set
				_Summary = Value
			End Set
		End Property

		Private _Extension As String

		''' <summary>
		''' Image and MobileImage call ToLower on this value, so it must be set to a non-Nothing
		''' string before either is read or a NullReferenceException is thrown.
		''' </summary>
		Public Property Extension As String
			Get
				Return _Extension
			End Get
			Set
				_Extension = Value
			End Set
		End Property

		Private _FileId As Integer

		Public Property FileId As Integer
			Get
				Return _FileId
			End Get
			Set
				_FileId = Value
			End Set
		End Property

		Private _Document As Model.Document

		''' <summary>
		''' Loaded on first read by RecordId and cached; assigning Nothing makes the next read load
		''' again, and if LoadById yields Nothing the load is repeated on every read.
		''' </summary>
		Public Property Document As Model.Document
			Get
				If _Document Is Nothing Then _Document = Provider.Document.LoadById(RecordId, False, False, False, False, False, False, False)
				Return _Document
			End Get
			Set
				_Document = Value
			End Set
		End Property

		Private _MajorVersion As Integer

		Public Property MajorVersion As Integer
			Get
				Return _MajorVersion
			End Get
			Set
				_MajorVersion = Value
			End Set
		End Property

		Private _MinorVersion As Integer

		Public Property MinorVersion As Integer
			Get
				Return _MinorVersion
			End Get
			Set
				_MinorVersion = Value
			End Set
		End Property

		''' <summary>
		''' Recomputed on every read from the current fields; the extension is lower-cased first, so
		''' "DOCX" and "docx" give the same image.
		''' </summary>
		Public ReadOnly Property Image As GartaNia.Fundamentals.Enums.Images
			Get
				' The lock argument is Locked AndAlso ForMobileApi, so a plain read always passes
				' False; with Locked = True, Image passes False while MobileImage passes True. Two
				' other arguments are fixed at False and the signing type at NotSet.
				Return Model.Document.GetImage(Extension.ToLower(), DocumentType, IsLinkedDocument, LinkType, False, IsLetterMergeDocument, IsLetterMergeSource, IsLetterMergeSourceShortcut, OutlookItemKind, UseAsSource, False, Locked AndAlso ForMobileApi, HasAttachment, SigningType.NotSet)
			End Get
		End Property

		''' <summary>
		''' True only while the MobileImage getter runs; every other read of Image sees False.
		''' </summary>
		Private ForMobileApi As Boolean = False

		Public ReadOnly Property MobileImage As Images
			Get
				' The flag is set only for this read, so later reads of Image on this instance do
				' not pass the lock state to GetImage.
				ForMobileApi = True
				' Finally restores the flag even when GetImage throws, for example when Extension
				' is Nothing.
				Try
					Return Image
				Finally
					ForMobileApi = False
				End Try
			End Get
		End Property

		Public ReadOnly Property Version As String
			Get
				' Joins the two numbers with a dot and no padding: major 3 and minor 12 give
				' "3.12", major 1 and minor 2 give "1.2".
				Return MajorVersion.ToString & "." & MinorVersion.ToString
			End Get
		End Property

		Private _ReadOnlyExtension As Boolean

		Public Property ReadOnlyExtension As Boolean
			Get
				Return _ReadOnlyExtension
			End Get
			Set
				_ReadOnlyExtension = Value
			End Set
		End Property

		Private _Link As String

		Public Property Link As String
			Get
				Return _Link
			End Get
			Set
				_Link = Value
			End Set
		End Property

		Private _LinkType As LinkType

		Public Property LinkType As LinkType
			Get
				Return _LinkType
			End Get
			Set
				_LinkType = Value
			End Set
		End Property

		''' <summary>
		''' Depends only on Link being non-empty; LinkType is not consulted, so a set LinkType with
		''' an empty Link still reports False.
		''' </summary>
		Public ReadOnly Property IsLinkedDocument As Boolean
			Get
				Return Not String.IsNullOrEmpty(Link)
			End Get
		End Property

		Private _Created As Date

		Public Property Created As Date
			Get
				Return _Created
			End Get
			Set
				_Created = Value
			End Set
		End Property

		''' <summary>
		''' Written to XML as "createdBy"; CreatedBy_Name, the LastEdited fields and the Published
		''' fields are not written by ToXml and so do not survive a round trip through it.
		''' </summary>
		Public Property CreatedBy As Integer

		Public Property CreatedBy_Name As String

		''' <summary>
		''' Reads convert the stored Created value with Date.ToLocalTime and writes store
		''' Value.ToUniversalTime; in a UTC+2 zone, setting 14:00 local stores 12:00 and reading
		''' gives 14:00 back.
		''' </summary>
		Public Property Created_LocalTime As Date
			Get
				Return Created.ToLocalTime
			End Get
			Set
				Created = Value.ToUniversalTime
			End Set
		End Property

		Private _LastEdited As Date

		Public Property LastEdited As Date
			Get
				Return _LastEdited
			End Get
			Set
				_LastEdited = Value
			End Set
		End Property

		Public Property LastEditedBy As Integer

		Public Property LastEditedBy_Name As String

		''' <summary>
		''' Same conversion pair as Created_LocalTime, applied to LastEdited.
		''' </summary>
		Public Property LastEdited_LocalTime As Date
			Get
				Return LastEdited.ToLocalTime
			End Get
			Set
				LastEdited = Value.ToUniversalTime
			End Set
		End Property

		Private _CheckOutDate As Date

		Public Property CheckOutDate As Date
			Get
				Return _CheckOutDate
			End Get
			Set
				_CheckOutDate = Value
			End Set
		End Property

		''' <summary>
		''' Same conversion pair as Created_LocalTime, applied to CheckOutDate, which ToXml always
		''' writes.
		''' </summary>
		Public Property CheckOutDate_LocalTime As Date
			Get
				Return CheckOutDate.ToLocalTime
			End Get
			Set
				CheckOutDate = Value.ToUniversalTime
			End Set
		End Property

		Private _Published As Date

		Public Property Published As Date
			Get
				Return _Published
			End Get
			Set
				_Published = Value
			End Set
		End Property

		Private _PublishedBy As Integer

		Public Property PublishedBy As Integer
			Get
				Return _PublishedBy
			End Get
			Set
				_PublishedBy = Value
			End Set
		End Property

		Private _PublishedBy_Name As String

		''' <summary>
		''' The limit is only declared here; the PublishedBy_Name setter does not check or trim to
		''' it.
		''' </summary>
		Public Const PublishedBy_NameMaxLength As Integer = 50

		Public Property PublishedBy_Name As String
			Get
				Return _PublishedBy_Name
			End Get
			Set
				_PublishedBy_Name = Value
			End Set
		End Property

		''' <summary>
		''' Same conversion pair as Created_LocalTime, applied to Published.
		''' </summary>
		Public Property Published_LocalTime As Date
			Get
				Return Published.ToLocalTime
			End Get
			Set
				Published = Value.ToUniversalTime
			End Set
		End Property

		Private _Title As String

		Public Property Title As String
			Get
				Return _Title
			End Get
			Set
				_Title = Value
			End Set
		End Property

		Private _Description As String

		Public Property Description As String
			Get
				Return _Description
			End Get
			Set
				_Description = Value
			End Set
		End Property

		Private _PathToPreview As String

		Public Property PathToPreview As String
			Get
				' Replaces Nothing with an empty string and stores it, so this getter never
				' returns Nothing and ToXml always writes a "pathToPreview" attribute, possibly
				' empty.
				If _PathToPreview Is Nothing Then _PathToPreview = String.Empty
				Return _PathToPreview
			End Get
			Set
				_PathToPreview = Value
			End Set
		End Property

		Private _PreviewFileContent As Byte()

		''' <summary>
		''' Written to XML only when not Nothing, so an entry without preview bytes carries just the
		''' path.
		''' </summary>
		Public Property PreviewFileContent As Byte()
			Get
				Return _PreviewFileContent
			End Get
			Set
				_PreviewFileContent = Value
			End Set
		End Property

		Private _PathToThumbnail As String

		Public Property PathToThumbnail As String
			Get
				' Same normalisation as PathToPreview: the getter never returns Nothing, so
				' "pathToThumbnail" is always written.
				If _PathToThumbnail Is Nothing Then _PathToThumbnail = String.Empty
				Return _PathToThumbnail
			End Get
			Set
				_PathToThumbnail = Value
			End Set
		End Property

		Private _ThumbnailFileContent As Byte()

		Public Property ThumbnailFileContent As Byte()
			Get
				Return _ThumbnailFileContent
			End Get
			Set
				_ThumbnailFileContent = Value
			End Set
		End Property

		Private _DefaultNameFormat As String

		Public Property DefaultNameFormat As String
			Get
				Return _DefaultNameFormat
			End Get
			Set
				_DefaultNameFormat = Value
			End Set
		End Property

		Private _FileSize As Long

		Public Property FileSize As Long
			Get
				Return _FileSize
			End Get
			Set
				_FileSize = Value
			End Set
		End Property

		Private _HasAttachment As Boolean

		''' <summary>
		''' The singular flag is the one passed to GetImage for the icon; HasAttachments is a
		''' separate value and does not feed Image.
		''' </summary>
		Public Property HasAttachment As Boolean
			Get
				Return _HasAttachment
			End Get
			Set
				_HasAttachment = Value
			End Set
		End Property

		Private _HasAttachments As Boolean

		Public Property HasAttachments As Boolean
			Get
				Return _HasAttachments
			End Get
			Set
				_HasAttachments = Value
			End Set
		End Property

		Private _OutlookItemKind As OutlookItemKind

		Public Property OutlookItemKind As OutlookItemKind
			Get
				Return _OutlookItemKind
			End Get
			Set
				_OutlookItemKind = Value
			End Set
		End Property

		Private _DocumentType As Enums.DocumentType

		Public Property DocumentType As Enums.DocumentType
			Get
				Return _DocumentType
			End Get
			Set
				_DocumentType = Value
			End Set
		End Property

		Public ReadOnly Property IsLetterMergeDocument As Boolean
			Get
				' Needs both the LetterMergeDocument type and an extension that Model.Document
				' accepts for a letter-merge document; either alone gives False.
				Return DocumentType = GartaNia.Fundamentals.Enums.DocumentType.LetterMergeDocument AndAlso Model.Document.IsLetterMergeDocumentExtension(Extension)
			End Get
		End Property

		Public ReadOnly Property IsLetterMergeSource As Boolean
			Get
				' The document must be a letter-merge document or template, and it must sit under
				' a LetterMergeListFolder parent, before the extension is checked; any other
				' combination falls through to False.
				If DocumentType = GartaNia.Fundamentals.Enums.DocumentType.LetterMergeDocument OrElse DocumentType = Enums.DocumentType.LetterMergeTemplate Then
					If ParentType = NodeType.LetterMergeListFolder Then
						Return Model.Document.IsLetterMergeSourceDocumentExtension(Extension)
					End If
				End If

				Return False
			End Get
		End Property

		Private _IsLetterMergeSourceShortcut As Boolean

		Public Property IsLetterMergeSourceShortcut As Boolean
			Get
				Return _IsLetterMergeSourceShortcut
			End Get
			Set
				_IsLetterMergeSourceShortcut = Value
			End Set
		End Property

		Private _IsUsedAsLetterMergeSource As Boolean

		Public Property IsUsedAsLetterMergeSource As Boolean
			Get
				Return _IsUsedAsLetterMergeSource
			End Get
			Set
				_IsUsedAsLetterMergeSource = Value
			End Set
		End Property

		Private _DocumentStatus As DocumentStatus

		Public ReadOnly Property DocumentStatus As DocumentStatus
			Get
				' No load happens while StatusId is zero or negative, and then Nothing is
				' returned. A load that returns Nothing is not cached, so it is tried again on
				' each read.
				If _DocumentStatus Is Nothing AndAlso StatusId > 0 Then
					_DocumentStatus = Model.DocumentStatus.LoadById(Provider,
					                                          StatusId)
				End If

				Return _DocumentStatus
			End Get
		End Property

		Private _ShowIconInGreyTone? As Boolean

		Public ReadOnly Property ShowIconInGreyTone As Boolean
			Get
				' The first read fixes the value: False when there is no status, otherwise the
				' status flag. Later changes to StatusId do not change what this returns for the
				' instance.
				If Not _ShowIconInGreyTone.HasValue Then
					_ShowIconInGreyTone = False
					If DocumentStatus IsNot Nothing Then _ShowIconInGreyTone = DocumentStatus.ShowIconInGreyTone
				End If

				Return _ShowIconInGreyTone.Value
			End Get
		End Property

		Private _ShowDocumentAsConfidential? As Boolean

		Public ReadOnly Property ShowDocumentAsConfidential As Boolean
			Get
				' Cached the same way as ShowIconInGreyTone, defaulting to False when no
				' DocumentStatus can be loaded.
				If Not _ShowDocumentAsConfidential.HasValue Then
					_ShowDocumentAsConfidential = False
					If DocumentStatus IsNot Nothing Then _ShowDocumentAsConfidential = DocumentStatus.ShowDocumentAsConfidential
				End If

				Return _ShowDocumentAsConfidential.Value
			End Get
		End Property

		Private _CreationPath As String

		Public Property CreationPath As String
			Get
				Return _CreationPath
			End Get
			Set
				_CreationPath = Value
			End Set
		End Property

		Private _HasShortcut As Boolean

		Public Property HasShortcut As Boolean
			Get
				Return _HasShortcut
			End Get
			Set
				_HasShortcut = Value
			End Set
		End Property

		Private _FileStatusId As Integer

		Public Property FileStatusId As Integer
			Get
				Return _FileStatusId
			End Get
			Set
				_FileStatusId = Value
			End Set
		End Property

		Private _PACReferenceId As Integer

		Public Property PACReferenceId As Integer
			Get
				Return _PACReferenceId
			End Get
			Set
				_PACReferenceId = Value
			End Set
		End Property

		Private _AgendaItemId As Integer

		Public Property AgendaItemId As Integer
			Get
				Return _AgendaItemId
			End Get
			Set
				_AgendaItemId = Value
			End Set
		End Property

		Private _AgendaItem As AgendaItem

		''' <summary>
		''' A plain read returns only what is already cached; the load by AgendaItemId happens only
		''' when loadIfNotExists is True and the id is positive.
		''' </summary>
		Public Property AgendaItem(Optional loadIfNotExists As Boolean = False) As AgendaItem
			Get
				' Once loaded or assigned, the cached item is returned whatever loadIfNotExists
				' is, until it is set again.
				If _AgendaItem Is Nothing AndAlso loadIfNotExists AndAlso AgendaItemId > 0 Then _AgendaItem = Provider.AgendaItem.LoadById(AgendaItemId)

				Return _AgendaItem
			End Get
			Set
				_AgendaItem = Value
			End Set
		End Property

		Private _UseAsSource As Boolean

		Public Property UseAsSource As Boolean
			Get
				Return _UseAsSource
			End Get
			Set
				_UseAsSource = Value
			End Set
		End Property

		Private _Locked As Boolean

		Public Property Locked As Boolean
			Get
				Return _Locked
			End Get
			Set
				_Locked = Value
			End Set
		End Property

		Private _ParentFileIsLocked As Boolean

		Public Property ParentFileIsLocked As Boolean
			Get
				Return _ParentFileIsLocked
			End Get
			Set
				_ParentFileIsLocked = Value
			End Set
		End Property

		Private _IsPublishedOnExternalSite As Boolean = False

		Public Property IsPublishedOnExternalSite As Boolean
			Get
				Return _IsPublishedOnExternalSite
			End Get
			Set
				_IsPublishedOnExternalSite = Value
			End Set
		End Property

		Private _SigningRoleTypeId As Integer

		Public Property SigningRoleTypeId As Integer
			Get
				Return _SigningRoleTypeId
			End Get
			Set
				_SigningRoleTypeId = Value
			End Set
		End Property

		Private _SkipSigningMarkerEditor As Boolean = False

		Public Property SkipSigningMarkerEditor As Boolean
			Get
				Return _SkipSigningMarkerEditor
			End Get
			Set
				_SkipSigningMarkerEditor = Value
			End Set
		End Property

		Private _SkipRequestSigningForm As Boolean = False

		Public Property SkipRequestSigningForm As Boolean
			Get
				Return _SkipRequestSigningForm
			End Get
			Set
				_SkipRequestSigningForm = Value
			End Set
		End Property

		Private _SigningMessageId As Integer

		Public Property SigningMessageId As Integer
			Get
				Return _SigningMessageId
			End Get
			Set
				_SigningMessageId = Value
			End Set
		End Property

		Private _IsInProcessSigning As Boolean = False

		Public Property IsInProcessSigning As Boolean
			Get
				Return _IsInProcessSigning
			End Get
			Set
				_IsInProcessSigning = Value
			End Set
		End Property

		Private _IsInFavourites As Boolean = False

		Public Property IsInFavourites As Boolean
			Get
				Return _IsInFavourites
			End Get
			Set
				_IsInFavourites = Value
			End Set
		End Property

		''' <summary>
		''' Written to XML only when greater than zero and read back only when the attribute exists,
		''' so zero is the default on both sides.
		''' </summary>
		Private _EnvelopesSubStatusesBitSum As Integer = 0
		
		Public Property EnvelopesSubStatusesBitSum As Integer
			Get
				Return _EnvelopesSubStatusesBitSum
			End Get
			Set
				_EnvelopesSubStatusesBitSum = Value
			End Set
		End Property

		''' <summary>
		''' NotSet is the default and the value ToXml leaves out, so FromXml keeps NotSet when the
		''' attribute is absent.
		''' </summary>
		Private _CertifiedBySigning As SigningType = SigningType.NotSet

		Public Property CertifiedBySigning As SigningType
			Get
				Return _CertifiedBySigning
			End Get
			Set
				_CertifiedBySigning = Value
			End Set
		End Property

		Private _DateTaken As Nullable(Of Date)

		Public Property DateTaken As Nullable(Of Date)
			Get
				Return _DateTaken
			End Get
			Set
				_DateTaken = Value
			End Set
		End Property

		Public ReadOnly Property IsDateTakenDateFilled As Boolean
			Get
				' ToXml tests this before converting DateTaken with CDate, so the "dateTaken"
				' attribute is written only when the helper counts the date as filled.
				Return IsDateFilled(DateTaken)
			End Get
		End Property

		Public ReadOnly Property DateTaken_AsShortDateTimeString As String
			Get
				Return GetShortDateTimeString(DateTaken)
			End Get
		End Property

		Private _OneDriveId As String

		Public Property OneDriveId As String
			Get
				Return _OneDriveId
			End Get
			Set
				_OneDriveId = Value
			End Set
		End Property

		Private _ETag As String

		Public Property ETag As String
			Get
				Return _ETag
			End Get
			Set
				_ETag = Value
			End Set
		End Property

		''' <summary>
		''' Attributes fall into two groups. Core fields such as fileSize, created, extension,
		''' fileId and the version numbers are always written. Optional ones are written only when
		''' non-empty, non-zero or True, so FromXml must leave a default in place when an attribute
		''' is missing. The element is passed ByRef but is never reassigned here.
		''' </summary>
		Friend Overloads Sub ToXml(ByRef currentElement As XmlElement)
			If Not String.IsNullOrEmpty(Summary) Then SetAttribute(currentElement, "summary", Summary)

			' Only a positive id is written, so zero and negative ids read back as whatever
			' CheckedOutToUserId already held.
			If CheckedOutToUserId > 0 Then SetAttribute(currentElement, "checkedOutToUserId", CheckedOutToUserId)
			If Not String.IsNullOrEmpty(CheckOutPath) Then SetAttribute(currentElement, "checkOutPath", CheckOutPath)
			SetAttribute(currentElement, "fileSize", FileSize)

			If HasAttachment Then SetAttribute(currentElement, "hasAttachment", HasAttachment)

			If HasAttachments Then SetAttribute(currentElement, "hasAttachments", HasAttachments)

			' Both dates are written as stored, without local-time conversion.
			SetAttribute(currentElement, "created", Created)
			SetAttribute(currentElement, "lastEdited", LastEdited)
			SetAttribute(currentElement, "extension", Extension)
			SetAttribute(currentElement, "fileId", FileId)
			SetAttribute(currentElement, "majorVersion", MajorVersion)
			SetAttribute(currentElement, "minorVersion", MinorVersion)

			' This attribute name is capitalised, unlike the others, and FromXml reads the same
			' "Number" key, so the two must be changed together.
			SetAttribute(currentElement, "Number", Number)
			If CheckedOutTo IsNot Nothing Then
				' The user is written under the "checkedOutTo" name that UserInformation.FromXml
				' reads back in FromXml.
				CheckedOutTo.ToXml(currentElement, "checkedOutTo")
			End If

			If ReadOnlyExtension Then SetAttribute(currentElement, "readOnlyExtension", ReadOnlyExtension)

			If Not String.IsNullOrEmpty(Link) Then SetAttribute(currentElement, "link", Link)

			' Always written, even for a document with no link.
			SetAttribute(currentElement, "linkType", LinkType)
			If AttachmentCount > 0 Then SetAttribute(currentElement, "attachmentCount", AttachmentCount)

			SetAttribute(currentElement, "title", Title)
			SetAttribute(currentElement, "checkOutDate", CheckOutDate)
			If Not String.IsNullOrEmpty(Description) Then SetAttribute(currentElement, "description", Description)

			SetAttribute(currentElement, "documentType", DocumentType)
			SetAttribute(currentElement, "createdBy", CreatedBy)
			If IsLetterMergeSourceShortcut Then SetAttribute(currentElement, "isLetterMergeSourceShortcut", IsLetterMergeSourceShortcut)

			If IsUsedAsLetterMergeSource Then SetAttribute(currentElement, "isUsedAsLetterMergeSource", IsUsedAsLetterMergeSource)

			If HasShortcut Then SetAttribute(currentElement, "hasShortcut", HasShortcut)

			SetAttribute(currentElement, "pathToThumbnail", PathToThumbnail)
			If ThumbnailFileContent IsNot Nothing Then SetAttribute(currentElement, "thumbnailFileContent", ThumbnailFileContent)

			SetAttribute(currentElement, "pathToPreview", PathToPreview)
			If PreviewFileContent IsNot Nothing Then SetAttribute(currentElement, "previewFileContent", PreviewFileContent)

			SetAttribute(currentElement, "fileStatusId", FileStatusId)
			If PACReferenceId > 0 Then SetAttribute(currentElement, "pacReferenceId", PACReferenceId)

			If AgendaItemId > 0 Then SetAttribute(currentElement, "agendaItemId", AgendaItemId)

			' AgendaItem() is called without asking for a load, so the nested "agendaItem" entry
			' appears only when an item was already cached or assigned; a bare AgendaItemId is
			' written only as the attribute above.
			If AgendaItemId > 0 AndAlso AgendaItem() IsNot Nothing Then AgendaItem().ToXml(currentElement, "agendaItem")

			If UseAsSource Then SetAttribute(currentElement, "useAsSource", UseAsSource)

			If Locked Then SetAttribute(currentElement, "locked", Locked)

			If ParentFileIsLocked Then SetAttribute(currentElement, "parentFileIsLocked", ParentFileIsLocked)

			SetAttribute(currentElement, "outlookItemKind", OutlookItemKind)
			If SigningRoleTypeId > 0 Then SetAttribute(currentElement, "signingRoleTypeId", SigningRoleTypeId)
			If SkipRequestSigningForm Then SetAttribute(currentElement, "skipRequestSigningForm", SkipRequestSigningForm)
			If SkipSigningMarkerEditor Then SetAttribute(currentElement, "skipSigningMarkerEditor", SkipSigningMarkerEditor)
			If SigningMessageId > 0 Then SetAttribute(currentElement, "signingMessageId", SigningMessageId)
			If IsInProcessSigning Then SetAttribute(currentElement, "isInProcessSigning", IsInProcessSigning)
			If IsInFavourites Then SetAttribute(currentElement, "isInFavourites", IsInFavourites)
			If EnvelopesSubStatusesBitSum > 0 Then SetAttribute(currentElement, "envelopesSubStatusesBitSum", EnvelopesSubStatusesBitSum)
			If CertifiedBySigning <> SigningType.NotSet Then SetAttribute(currentElement, "certifiedBySigning", CertifiedBySigning)

			' The Nullable value is converted to a plain date only after IsDateTakenDateFilled has
			' passed.
			If IsDateTakenDateFilled Then SetAttribute(currentElement, "dateTaken", CDate(DateTaken))
			If Not String.IsNullOrEmpty(OneDriveId) Then SetAttribute(currentElement, "oneDriveId", OneDriveId)

			If Not String.IsNullOrEmpty(ETag) Then SetAttribute(currentElement, "eTag", ETag)

			' Always written, including False, unlike the other boolean flags in this method.
			SetAttribute(currentElement, "isPublishedOnExternalSite", IsPublishedOnExternalSite)
		End Sub

		''' <summary>
		''' Mirrors ToXml. An optional attribute that is missing leaves the property at its current
		''' value, so on a fresh instance that is the field initialiser, for example "" for
		''' CheckOutPath and NotSet for CertifiedBySigning. Attributes that ToXml always writes are
		''' read without a presence check.
		''' </summary>
		Friend Overloads Sub FromXml(currentElement As XmlElement)
			If currentElement.HasAttribute("summary") Then Summary = SerializableObject.GetString(currentElement, "summary")


			' Read without a presence check because ToXml always writes "fileSize".
			FileSize = SerializableObject.GetLong(currentElement, "fileSize")

			If currentElement.HasAttribute("hasAttachment") Then HasAttachment = SerializableObject.GetBoolean(currentElement, "hasAttachment")


			If currentElement.HasAttribute("hasAttachments") Then HasAttachments = SerializableObject.GetBoolean(currentElement, "hasAttachments")

			Number = SerializableObject.GetString(currentElement, "Number")
			If currentElement.HasAttribute("checkedOutToUserId") Then CheckedOutToUserId = SerializableObject.GetInteger(currentElement, "checkedOutToUserId")

			' Assigned without a check, so any CheckedOutTo already on the instance is replaced by
			' whatever UserInformation.FromXml returns for the "checkedOutTo" name.
			CheckedOutTo = UserInformation.FromXml(Provider, currentElement, "checkedOutTo")
			If currentElement.HasAttribute("checkOutPath") Then CheckOutPath = SerializableObject.GetString(currentElement, "checkOutPath")

			Extension = SerializableObject.GetString(currentElement, "extension")
			FileId = SerializableObject.GetInteger(currentElement, "fileId")
			MajorVersion = SerializableObject.GetInteger(currentElement, "majorVersion")
			MinorVersion = SerializableObject.GetInteger(currentElement, "minorVersion")
			If currentElement.HasAttribute("readOnlyExtension") Then ReadOnlyExtension = SerializableObject.GetBoolean(currentElement, "readOnlyExtension")


			If currentElement.HasAttribute("attachmentCount") Then AttachmentCount = SerializableObject.GetInteger(currentElement, "attachmentCount")

			' Both dates are assigned directly to the stored properties, matching how ToXml wrote
			' them.
			Created = SerializableObject.GetDate(currentElement, "created")
			LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")

			' Any exception while reading link or linkType is caught and ignored. If link reads
			' but linkType fails, Link keeps the new value and LinkType keeps its previous one.
			Try
				If currentElement.HasAttribute("link") Then Link = SerializableObject.GetString(currentElement, "link")


				LinkType = SerializableObject.GetInteger(currentElement, "linkType")
			Catch ex As Exception
			End Try

			' Presence here is tested through Attributes(...) IsNot Nothing, which has the same
			' effect as the HasAttribute checks used elsewhere in this method.
			If currentElement.Attributes("title") IsNot Nothing Then Title = SerializableObject.GetString(currentElement, "title")

			If currentElement.Attributes("checkOutDate") IsNot Nothing Then CheckOutDate = SerializableObject.GetDate(currentElement, "checkOutDate")
			If currentElement.Attributes("description") IsNot Nothing Then Description = SerializableObject.GetString(currentElement, "description")

			If currentElement.Attributes("documentType") IsNot Nothing Then DocumentType = SerializableObject.GetInteger(currentElement, "documentType")
			If currentElement.Attributes("createdBy") IsNot Nothing Then CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
			If currentElement.Attributes("isLetterMergeSourceShortcut") IsNot Nothing Then IsLetterMergeSourceShortcut = SerializableObject.GetBoolean(currentElement, "isLetterMergeSourceShortcut")

			If currentElement.Attributes("isUsedAsLetterMergeSource") IsNot Nothing Then IsUsedAsLetterMergeSource = SerializableObject.GetBoolean(currentElement, "isUsedAsLetterMergeSource")

			If currentElement.Attributes("hasShortcut") IsNot Nothing Then HasShortcut = SerializableObject.GetBoolean(currentElement, "hasShortcut")

			' Read without a presence check, matching ToXml, which always writes "pathToThumbnail"
			' through the non-Nothing getter.
			PathToThumbnail = SerializableObject.GetString(currentElement, "pathToThumbnail")
			If currentElement.Attributes("thumbnailFileContent") IsNot Nothing Then ThumbnailFileContent = SerializableObject.GetByteArray(currentElement, "thumbnailFileContent")

			' Only overwritten when the attribute exists; otherwise the getter's empty-string
			' fallback still applies.
			If currentElement.HasAttribute("pathToPreview") Then PathToPreview = SerializableObject.GetString(currentElement, "pathToPreview")
			If currentElement.Attributes("previewFileContent") IsNot Nothing Then PreviewFileContent = SerializableObject.GetByteArray(currentElement, "previewFileContent")

			If currentElement.Attributes("fileStatusId") IsNot Nothing Then FileStatusId = SerializableObject.GetInteger(currentElement, "fileStatusId")
			If currentElement.Attributes("pacReferenceId") IsNot Nothing Then PACReferenceId = SerializableObject.GetInteger(currentElement, "pacReferenceId")
			If currentElement.Attributes("agendaItemId") IsNot Nothing Then AgendaItemId = SerializableObject.GetInteger(currentElement, "agendaItemId")

			' The agenda item is rebuilt only when AgendaItemId is positive, a child element named
			' "agendaItem" exists and the provider is not the offline provider; the first child
			' node of that element is what gets parsed.
			If AgendaItemId > 0 AndAlso (currentElement("agendaItem") IsNot Nothing) AndAlso (Not TypeOf Provider Is Providers.Offline.Provider) Then AgendaItem() = Agenda.AgendaItem.FromXml(Provider, currentElement("agendaItem").FirstChild)

			If currentElement.Attributes("useAsSource") IsNot Nothing Then UseAsSource = SerializableObject.GetBoolean(currentElement, "useAsSource")

			If currentElement.Attributes("locked") IsNot Nothing Then Locked = SerializableObject.GetBoolean(currentElement, "locked")

			If currentElement.HasAttribute("parentFileIsLocked") Then ParentFileIsLocked = SerializableObject.GetBoolean(currentElement, "parentFileIsLocked")

			If currentElement.HasAttribute("outlookItemKind") Then OutlookItemKind = SerializableObject.GetInteger(currentElement, "outlookItemKind")

			If currentElement.HasAttribute("signingRoleTypeId") Then SigningRoleTypeId = SerializableObject.GetInteger(currentElement, "signingRoleTypeId")

			If currentElement.HasAttribute("skipSigningMarkerEditor") Then SkipSigningMarkerEditor = SerializableObject.GetBoolean(currentElement, "skipSigningMarkerEditor")

			If currentElement.HasAttribute("skipRequestSigningForm") Then SkipRequestSigningForm = SerializableObject.GetBoolean(currentElement, "skipRequestSigningForm")

			If currentElement.HasAttribute("signingMessageId") Then SigningMessageId = SerializableObject.GetInteger(currentElement, "signingMessageId")

			If currentElement.HasAttribute("isInProcessSigning") Then IsInProcessSigning = SerializableObject.GetBoolean(currentElement, "isInProcessSigning")

			If currentElement.HasAttribute("isInFavourites") Then IsInFavourites = SerializableObject.GetBoolean(currentElement, "isInFavourites")

			If currentElement.HasAttribute("envelopesSubStatusesBitSum") Then EnvelopesSubStatusesBitSum = SerializableObject.GetInteger(currentElement, "envelopesSubStatusesBitSum")

			If currentElement.HasAttribute("certifiedBySigning") Then CertifiedBySigning = SerializableObject.GetInteger(currentElement, "certifiedBySigning")

			' The attribute is written only when IsDateTakenDateFilled held, so a missing
			' attribute leaves DateTaken unset.
			If currentElement.HasAttribute("dateTaken") Then DateTaken = SerializableObject.GetDate(currentElement, "dateTaken")
			If currentElement.HasAttribute("oneDriveId") Then OneDriveId = SerializableObject.GetString(currentElement, "oneDriveId")

			If currentElement.HasAttribute("eTag") Then ETag = SerializableObject.GetString(currentElement, "eTag")

			If currentElement.HasAttribute("isPublishedOnExternalSite") Then IsPublishedOnExternalSite = SerializableObject.GetBoolean(currentElement, "isPublishedOnExternalSite")
		End Sub

		''' <summary>
		''' Builds a new Nodes.Document from this entry's own fields plus RecordId, ParentId,
		''' ParentType, TypeId, StatusId and the offline state. Both Name and Title on the node come
		''' from Title.
		''' </summary>
		Public Function ConvertToNode() As Nodes.Document
			Dim Document_ As New Nodes.Document(Provider)

			Document_.Id = RecordId
			Document_.Parent = ParentId
			Document_.ParentNodeType = ParentType
			Document_.Name = Title
			Document_.Title = Title
			Document_.Description = Description
			Document_.IsOffline = IsOffline
			Document_.OfflineState = OfflineState
			Document_.FileId = FileId
			Document_.Extension = Extension
			Document_.Type = DocumentType
			Document_.IsLetterMergeSourceShortcut = IsLetterMergeSourceShortcut

			Document_.IsUsedAsLetterMergeSource = IsUsedAsLetterMergeSource
			Document_.Link = Link
			Document_.LinkType = LinkType
			Document_.DocumentTypeId = TypeId
			Document_.Status = StatusId
			Document_.PACReferenceId = PACReferenceId
			' Tests the backing field rather than the Document property so that converting never
			' starts a load; when nothing is loaded, these node fields stay at whatever the
			' Nodes.Document constructor set.
			If _Document IsNot Nothing Then
				' The check-out user, file status and Outlook item kind come from the loaded
				' Document here, not from this entry's CheckedOutToUserId, FileStatusId or
				' OutlookItemKind.
				Document_.CheckedOutTo = Document.CheckOutToId
				Document_.LetterMailingListId = Document.LetterMailingListId
				Document_.FileStatusId = Document.FileStatus

				Document_.MailListId = Document.MailListId
				Document_.Deleted = Document.Deleted
				Document_.OutlookItemKind = Document.OutlookItemKind
			End If

			Document_.AgendaItemId = AgendaItemId
			Document_.UseAsSource = UseAsSource
			Document_.Locked = Locked
			Document_.ParentFileIsLocked = ParentFileIsLocked
			Document_.CreatedById = CreatedBy
			' DateTaken is passed as the Nullable value, so an unset date stays unset on the node.
			Document_.DateTaken = DateTaken
			Document_.IsPublishedOnExternalSite = IsPublishedOnExternalSite

			Return Document_
		End Function
	End Class
End Namespace
