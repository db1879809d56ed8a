' Turns rows of SQL Server result sets into typed, read-only objects, using one nested wrapper
' class per result shape inside the database MostRecentlyUsed provider. A wrapper first resolves
' each expected column name to its position in GetOrdinal and keeps those positions in Integer
' fields. Each property getter then passes its stored position to a typed GartaNiaDB helper, which
' reads the current row of the shared GartaNiaDB.SQLDataReader. Getters give meaningful values
' only after GetOrdinal has run and while the reader sits on a row. Values are read afresh on
' every call, so they follow the reader as it advances.
Namespace Model.Providers.Database

Partial Public Class MostRecentlyUsed
	Inherits GartaNia.Fundamentals.Model.Providers.MostRecentlyUsed


	Partial Private Class LoadMyDraftDocuments
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' Resolves each column name of the draft-documents result to its position once, so the
		''' getters below can read by index instead of looking names up on every row.
		''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so the
		''' procedure must return every name listed here. The order of these assignments does not
		''' matter, because each lookup is by name and the procedure may order its columns freely.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			' SqlDataReader.GetOrdinal tries a case-sensitive match first and then falls back to a
			' case-insensitive one. The lower-case "id" therefore still finds a column spelled
			' with different case.
			_id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
			_recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
			_MostRecentlyUsedType= GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
			_DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
			_CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
			_summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
			_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
			_FileId= GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
			_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
			_ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
			_Extension= GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
			_MajorVersion= GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
			_MinorVersion= GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
			_IsOffline= GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
			_EncryptContractId= GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
			_ReadOnlyExtension= GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
			_TypeName= GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
			_Link= GartaNiaDB.SQLDataReader.GetOrdinal("Link")
			_LinkType= GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
			_Number= GartaNiaDB.SQLDataReader.GetOrdinal("Number")
			_TypeId= GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
			' DisplayNamePattern, AttachmentCount, SynchronizeSource, HasChildren and HasDocuments
			' are resolved here but not by LoadMyCheckedOutDocuments. The two wrappers therefore
			' cannot be swapped over the same result set without one of them throwing.
			_DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
			_FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
			_AttachmentCount = GartaNiaDB.SQLDataReader.GetOrdinal("AttachmentCount")
			_Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
			_SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
			_CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
			_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
			_FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			_HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
			_HasDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocuments")
			_DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
			_HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
			_AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
			_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			_HasAttachment= GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
			_OutlookItemKind= GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
			_SigningRoleTypeId= GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
			_SkipRequestSigningForm= GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
			_SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
			_IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
			_IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
			_EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
			_CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
			_ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
			_OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
			_UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
			' This is the last lookup. A column added to the result needs a lookup here and a
			' matching getter below, or its value stays unreachable through this wrapper.
			_IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
		End Sub

		''' <summary>
		''' Each getter passes its cached position to a GartaNiaDB helper chosen by the column's
		''' expected type and returns whatever that helper yields. Nothing is cached, so reading a
		''' property after the reader moves to the next row returns that row's value.
		''' </summary>
		Public ReadOnly Property id As Integer
			Get
				Return GartaNiaDB.GetInteger(_id)
			End Get
		End Property
		Public ReadOnly Property recordid As Integer
			Get
				Return GartaNiaDB.GetInteger(_recordid)
			End Get
		End Property
		Public ReadOnly Property MostRecentlyUsedType As Integer
			Get
				Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
			End Get
		End Property
		''' <summary>
		''' Text columns go through GetString. The argument is still the Integer position held in
		''' the field, which is why the field and the property have different types.
		''' </summary>
		Public ReadOnly Property DisplayName As String
			Get
				Return GartaNiaDB.GetString(_DisplayName)
			End Get
		End Property
		Public ReadOnly Property CheckedOutToUserId As Integer
			Get
				Return GartaNiaDB.GetInteger(_CheckedOutToUserId)
			End Get
		End Property
		Public ReadOnly Property summary As String
			Get
				Return GartaNiaDB.GetString(_summary)
			End Get
		End Property
		''' <summary>
		''' Date columns go through GetDateTime. How a database null becomes a Date is decided by
		''' that helper, since this getter returns its result unchanged.
		''' </summary>
		Public ReadOnly Property LastUsed As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastUsed)
			End Get
		End Property
		Public ReadOnly Property FileId As Integer
			Get
				Return GartaNiaDB.GetInteger(_FileId)
			End Get
		End Property
		Public ReadOnly Property ParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentId)
			End Get
		End Property
		Public ReadOnly Property ParentType As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentType)
			End Get
		End Property
		Public ReadOnly Property Extension As String
			Get
				Return GartaNiaDB.GetString(_Extension)
			End Get
		End Property
		Public ReadOnly Property MajorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MajorVersion)
			End Get
		End Property
		Public ReadOnly Property MinorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MinorVersion)
			End Get
		End Property
		''' <summary>
		''' Flag-like columns are exposed as Boolean through GetBoolean, so any conversion from the
		''' stored type happens inside that helper.
		''' </summary>
		Public ReadOnly Property IsOffline As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsOffline)
			End Get
		End Property
		Public ReadOnly Property EncryptContractId As Integer
			Get
				Return GartaNiaDB.GetInteger(_EncryptContractId)
			End Get
		End Property
		Public ReadOnly Property ReadOnlyExtension As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
			End Get
		End Property
		Public ReadOnly Property TypeName As String
			Get
				Return GartaNiaDB.GetString(_TypeName)
			End Get
		End Property
		Public ReadOnly Property Link As String
			Get
				Return GartaNiaDB.GetString(_Link)
			End Get
		End Property
		Public ReadOnly Property LinkType As Integer
			Get
				Return GartaNiaDB.GetInteger(_LinkType)
			End Get
		End Property
		Public ReadOnly Property Number As String
			Get
				Return GartaNiaDB.GetString(_Number)
			End Get
		End Property
		Public ReadOnly Property TypeId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TypeId)
			End Get
		End Property
		Public ReadOnly Property DisplayNamePattern As String
			Get
				Return GartaNiaDB.GetString(_DisplayNamePattern)
			End Get
		End Property
		''' <summary>
		''' FullOffline is exposed as Integer rather than Boolean like IsOffline, so callers must
		''' compare it numerically.
		''' </summary>
		Public ReadOnly Property FullOffline As Integer
			Get
				Return GartaNiaDB.GetInteger(_FullOffline)
			End Get
		End Property
		Public ReadOnly Property AttachmentCount As Integer
			Get
				Return GartaNiaDB.GetInteger(_AttachmentCount)
			End Get
		End Property
		Public ReadOnly Property Description As String
			Get
				Return GartaNiaDB.GetString(_Description)
			End Get
		End Property
		Public ReadOnly Property SynchronizeSource As Integer
			Get
				Return GartaNiaDB.GetInteger(_SynchronizeSource)
			End Get
		End Property
		Public ReadOnly Property CheckOutDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_CheckOutDate)
			End Get
		End Property
		Public ReadOnly Property Status As Integer
			Get
				Return GartaNiaDB.GetInteger(_Status)
			End Get
		End Property
		''' <summary>
		''' FileSize is read with GetLong into a 64-bit Long. For example, a 3 GB file of
		''' 3,221,225,472 bytes fits, although it is above Integer's maximum of 2,147,483,647.
		''' </summary>
		Public ReadOnly Property FileSize As Long
			Get
				Return GartaNiaDB.GetLong(_FileSize)
			End Get
		End Property
		Public ReadOnly Property Created As Date
			Get
				Return GartaNiaDB.GetDateTime(_Created)
			End Get
		End Property
		Public ReadOnly Property LastEdited As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property
		Public ReadOnly Property DocumentType As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentType)
			End Get
		End Property
		Public ReadOnly Property CreatedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_CreatedBy)
			End Get
		End Property
		Public ReadOnly Property HasChildren As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_HasChildren)
			End Get
		End Property
		Public ReadOnly Property HasDocuments As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_HasDocuments)
			End Get
		End Property
		Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
			End Get
		End Property
		Public ReadOnly Property HasShortcut As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_HasShortcut)
			End Get
		End Property
		Public ReadOnly Property AgendaItemId As Integer
			Get
				Return GartaNiaDB.GetInteger(_AgendaItemId)
			End Get
		End Property
		Public ReadOnly Property Locked As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_Locked)
			End Get
		End Property
		Public ReadOnly Property HasAttachment As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_HasAttachment)
			End Get
		End Property
		Public ReadOnly Property OutlookItemKind As Integer
			Get
				Return GartaNiaDB.GetInteger(_OutlookItemKind)
			End Get
		End Property
		Public ReadOnly Property SigningRoleTypeId As Integer
			Get
				Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
			End Get
		End Property
		Public ReadOnly Property SkipRequestSigningForm As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_SkipRequestSigningForm)
			End Get
		End Property
		Public ReadOnly Property SkipSigningMarkerEditor As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_SkipSigningMarkerEditor)
			End Get
		End Property
		Public ReadOnly Property IsInProcessSigning As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
			End Get
		End Property
		Public ReadOnly Property IsInFavourites As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsInFavourites)
			End Get
		End Property
		Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
			Get
				' The whole column value comes back as one Integer, and this wrapper does not
				' split it into separate parts.
				Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
			End Get
		End Property
		Public ReadOnly Property CertifiedBySigning As Integer
			Get
				' Unlike every other integer getter, this one calls a different helper and passes
				' -1 as a second argument. To change how an absent or zero value is reported here,
				' look at GetIntegerButZeroNotConsiderAsNull rather than GetInteger.
				Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning,- 1)
			End Get
		End Property
		Public ReadOnly Property ParentFileIsLocked As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
			End Get
		End Property
		Public ReadOnly Property OneDriveId As String
			Get
				Return GartaNiaDB.GetString(_OneDriveId)
			End Get
		End Property
		Public ReadOnly Property UseAsSource As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseAsSource)
			End Get
		End Property
		Public ReadOnly Property IsPublishedOnExternalSite As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
			End Get
		End Property
	End Class

	''' <summary>
	''' Reads rows of the checked-out-documents result. The columns match LoadMyDraftDocuments with
	''' CheckOutPath added and with DisplayNamePattern, AttachmentCount, SynchronizeSource,
	''' HasChildren and HasDocuments left out. This class declares all of its ordinal fields and its
	''' constructor itself.
	''' </summary>
	Private Class LoadMyCheckedOutDocuments
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' Every field from here through _IsPublishedOnExternalSite holds a column position filled
		''' by GetOrdinal, never a column value, which is why even text and date columns use Integer
		''' fields. Until GetOrdinal runs they all hold the Integer default of 0, so a getter called
		''' earlier would read column 0 as whatever type its helper expects.
		''' </summary>
		Private _id As Integer
		Private _recordid As Integer
		Private _MostRecentlyUsedType As Integer
		Private _DisplayName As Integer
		Private _CheckedOutToUserId As Integer
		''' <summary>
		''' _CheckOutPath is the one ordinal in this wrapper that the draft wrapper does not
		''' resolve.
		''' </summary>
		Private _CheckOutPath As Integer
		Private _summary As Integer
		Private _LastUsed As Integer
		Private _FileId As Integer
		Private _ParentId As Integer
		Private _ParentType As Integer
		Private _Extension As Integer
		Private _MajorVersion As Integer
		Private _MinorVersion As Integer
		Private _IsOffline As Integer
		Private _EncryptContractId As Integer
		Private _ReadOnlyExtension As Integer
		Private _TypeName As Integer
		Private _Link As Integer
		Private _LinkType As Integer
		Private _Number As Integer
		Private _TypeId As Integer
		Private _FullOffline As Integer
		Private _Description As Integer
		Private _CheckOutDate As Integer
		Private _Status As Integer
		Private _FileSize As Integer
		Private _Created As Integer
		Private _LastEdited As Integer
		Private _DocumentType As Integer
		Private _CreatedBy As Integer
		Private _DocumentIsUsedAsLetterMergeSource As Integer
		Private _HasShortcut As Integer
		Private _AgendaItemId As Integer
		Private _HasAttachment As Integer
		Private _OutlookItemKind As Integer
		Private _SigningRoleTypeId As Integer
		Private _SkipRequestSigningForm As Integer
		Private _SkipSigningMarkerEditor As Integer
		Private _IsInProcessSigning As Integer
		Private _IsInFavourites As Integer
		Private _EnvelopesSubStatusesBitSum As Integer
		Private _CertifiedBySigning As Integer
		Private _Locked As Integer
		Private _ParentFileIsLocked As Integer
		Private _OneDriveId As Integer
		Private _UseAsSource As Integer
		Private _IsPublishedOnExternalSite As Integer

		''' <summary>
		''' Hands the open reader to the base wrapper. GetOrdinal and the getters read through
		''' GartaNiaDB.SQLDataReader, not through a field of this class.
		''' </summary>
		Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
			' Visual Basic requires the base constructor call to be the first statement, so any
			' setup added to this constructor must follow it.
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Performs the same name-to-position lookup as the draft wrapper, over this result's
		''' column list. A name missing from the procedure's output makes SqlDataReader.GetOrdinal
		''' throw, so this list and the procedure must change together.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			_id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
			_recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
			_MostRecentlyUsedType= GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
			_DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
			_CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
			' CheckOutPath is looked up between CheckedOutToUserId and summary here. Because
			' lookups go by name, its place in the procedure's column list can differ without
			' effect.
			_CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
			_summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
			_LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
			_FileId= GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
			_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
			_ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
			_Extension= GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
			_MajorVersion= GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
			_MinorVersion= GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
			_IsOffline= GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
			_EncryptContractId= GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
			_ReadOnlyExtension= GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
			_TypeName= GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
			_Link= GartaNiaDB.SQLDataReader.GetOrdinal("Link")
			_LinkType= GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
			_Number= GartaNiaDB.SQLDataReader.GetOrdinal("Number")
			_TypeId= GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
			_FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
			_Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
			_CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
			_Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
			_FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			_DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
			_HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
			_AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
			_HasAttachment= GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
			_OutlookItemKind= GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
			_SigningRoleTypeId= GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
			_SkipRequestSigningForm= GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
			_SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
			_IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
			_IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
			_EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
			_CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
			' Locked is looked up later here than in the draft wrapper. Only the name matters, so
			' this ordering does not change any result.
			_Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
			_ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
			_OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
			_UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
			' Each field declared above receives exactly one assignment in this method, so after
			' it returns no ordinal is left at its default 0 unless that column really sits at
			' position 0.
			_IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
		End Sub

		Public ReadOnly Property id As Integer
			Get
				Return GartaNiaDB.GetInteger(_id)
			End Get
		End Property
		Public ReadOnly Property recordid As Integer
			Get
				Return GartaNiaDB.GetInteger(_recordid)
			End Get
		End Property
		Public ReadOnly Property MostRecentlyUsedType As Integer
			Get
				Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
			End Get
		End Property
		Public ReadOnly Property DisplayName As String
			Get
				Return GartaNiaDB.GetString(_DisplayName)
			End Get
		End Property
		''' <summary>
		''' For this result, CheckedOutToUserId comes alongside CheckOutPath and CheckOutDate. All
		''' three are read independently, and none is checked against the others.
		''' </summary>
		Public ReadOnly Property CheckedOutToUserId As Integer
			Get
				Return GartaNiaDB.GetInteger(_CheckedOutToUserId)
			End Get
		End Property
		''' <summary>
		''' CheckOutPath is read as text through GetString, and among these wrappers only this one
		''' exposes it.
		''' </summary>
		Public ReadOnly Property CheckOutPath As String
			Get
				Return GartaNiaDB.GetString(_CheckOutPath)
			End Get
		End Property
		Public ReadOnly Property summary As String
			Get
				Return GartaNiaDB.GetString(_summary)
			End Get
		End Property
		Public ReadOnly Property LastUsed As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastUsed)
			End Get
		End Property
		Public ReadOnly Property FileId As Integer
			Get
				Return GartaNiaDB.GetInteger(_FileId)
			End Get
		End Property
		Public ReadOnly Property ParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentId)
			End Get
		End Property
		Public ReadOnly Property ParentType As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentType)
			End Get
		End Property
		Public ReadOnly Property Extension As String
			Get
				Return GartaNiaDB.GetString(_Extension)
			End Get
		End Property
		Public ReadOnly Property MajorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MajorVersion)
			End Get
		End Property
		Public ReadOnly Property MinorVersion As Integer
			Get
				Return GartaNiaDB.GetInteger(_MinorVersion)
			End Get
		End Property
		Public ReadOnly Property IsOffline As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsOffline)
			End Get
		End Property
		Public ReadOnly Property EncryptContractId As Integer
			Get
				Return GartaNiaDB.GetInteger(_EncryptContractId)
			End Get
		End Property
		Public ReadOnly Property ReadOnlyExtension As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
			End Get
		End Property
		Public ReadOnly Property TypeName As String
			Get
				Return GartaNiaDB.GetString(_TypeName)
			End Get
		End Property
		Public ReadOnly Property Link As String
			Get
				Return GartaNiaDB.GetString(_Link)
			End Get
		End Property
		Public ReadOnly Property LinkType As Integer
			Get
				Return GartaNiaDB.GetInteger(_LinkType)
			End Get
		End Property
		Public ReadOnly Property Number As String
			Get
				Return GartaNiaDB.GetString(_Number)
			End Get
		End Property
		Public ReadOnly Property TypeId As Integer
			Get
				Return GartaNiaDB.GetInteger(_TypeId)
			End Get
		End Property
		Public ReadOnly Property FullOffline As Integer
			Get
				Return GartaNiaDB.GetInteger(_FullOffline)
			End Get
		End Property
		Public ReadOnly Property Description As String
			Get
				Return GartaNiaDB.GetString(_Description)
			End Get
		End Property
		Public ReadOnly Property CheckOutDate As Date
			Get
				Return GartaNiaDB.GetDateTime(_CheckOutDate)
			End Get
		End Property
		Public ReadOnly Property Status As Integer
			Get
				Return GartaNiaDB.GetInteger(_Status)
			End Get
		End Property
		''' <summary>
		''' As in the draft wrapper, FileSize is read as a 64-bit Long, so files larger than
		''' 2,147,483,647 bytes are not truncated.
		''' </summary>
		Public ReadOnly Property FileSize As Long
			Get
				Return GartaNiaDB.GetLong(_FileSize)
			End Get
		End Property
		Public ReadOnly Property Created As Date
			Get
				Return GartaNiaDB.GetDateTime(_Created)
			End Get
		End Property
		Public ReadOnly Property LastEdited As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property
		Public ReadOnly Property DocumentType As Integer
			Get
				Return GartaNiaDB.GetInteger(_DocumentType)
			End Get
		End Property
		Public ReadOnly Property CreatedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_CreatedBy)
			End Get
		End Property
		Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
			End Get
		End Property
		Public ReadOnly Property HasShortcut As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_HasShortcut)
			End Get
		End Property
		Public ReadOnly Property AgendaItemId As Integer
			Get
				Return GartaNiaDB.GetInteger(_AgendaItemId)
			End Get
		End Property
		''' <summary>
		''' HasAttachment is read here as an Integer through GetInteger, while the draft wrapper
		''' exposes the same column name as Boolean. Code that copies either wrapper into a shared
		''' model must convert between the two forms.
		''' </summary>
		Public ReadOnly Property HasAttachment As Integer
			Get
				Return GartaNiaDB.GetInteger(_HasAttachment)
			End Get
		End Property
		Public ReadOnly Property OutlookItemKind As Integer
			Get
				Return GartaNiaDB.GetInteger(_OutlookItemKind)
			End Get
		End Property
		Public ReadOnly Property SigningRoleTypeId As Integer
			Get
				Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
			End Get
		End Property
		Public ReadOnly Property SkipRequestSigningForm As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_SkipRequestSigningForm)
			End Get
		End Property
		Public ReadOnly Property SkipSigningMarkerEditor As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_SkipSigningMarkerEditor)
			End Get
		End Property
		Public ReadOnly Property IsInProcessSigning As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
			End Get
		End Property
		Public ReadOnly Property IsInFavourites As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsInFavourites)
			End Get
		End Property
		Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
			Get
				Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
			End Get
		End Property
		Public ReadOnly Property CertifiedBySigning As Integer
			Get
				' This getter passes the same -1 second argument as in the draft wrapper. If the
				' meaning of an absent value changes, keep both getters in step so the two lists
				' report it alike.
				Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning,- 1)
			End Get
		End Property
		Public ReadOnly Property Locked As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_Locked)
			End Get
		End Property
		Public ReadOnly Property ParentFileIsLocked As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
			End Get
		End Property
		Public ReadOnly Property OneDriveId As String
			Get
				Return GartaNiaDB.GetString(_OneDriveId)
			End Get
		End Property
		Public ReadOnly Property UseAsSource As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseAsSource)
			End Get
		End Property
		''' <summary>
		''' This is the last getter. The properties mirror the GetOrdinal list one-to-one, and each
		''' reads exactly the column its field was resolved for.
		''' </summary>
		Public ReadOnly Property IsPublishedOnExternalSite As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
			End Get
		End Property
	End Class

	Partial Private Class LoadMRUDocumentsByDocumentFormat
		Inherits Provider.StoredProcedureWrapperBase

		''' <summary>
		''' These are the ordinal slots for this result. They cover all of the draft wrapper's
		''' columns plus FileStatusId, HasWebPage, PermissionRootRecordId, PermissionRootTableId and
		''' PACReferenceId. As in the wrapper above, they hold positions rather than values and are
		''' 0 until assigned.
		''' </summary>
		Private _id As Integer
		Private _recordid As Integer
		Private _MostRecentlyUsedType As Integer
		Private _DisplayName As Integer
		Private _CheckedOutToUserId As Integer
		Private _summary As Integer
		Private _LastUsed As Integer
		Private _FileId As Integer
		Private _ParentId As Integer
		Private _ParentType As Integer
		Private _Extension As Integer
		Private _MajorVersion As Integer
		Private _MinorVersion As Integer
		Private _IsOffline As Integer
		Private _EncryptContractId As Integer
		Private _ReadOnlyExtension As Integer
		Private _TypeName As Integer
		Private _Link As Integer
		Private _LinkType As Integer
		Private _Number As Integer
		Private _TypeId As Integer
		Private _DisplayNamePattern As Integer
		Private _FullOffline As Integer
		Private _AttachmentCount As Integer
		Private _Description As Integer
		Private _SynchronizeSource As Integer
		Private _CheckOutDate As Integer
		Private _Status As Integer
		Private _FileSize As Integer
		Private _Created As Integer
		Private _LastEdited As Integer
		Private _DocumentType As Integer
		Private _CreatedBy As Integer
		Private _HasChildren As Integer
		Private _HasDocuments As Integer
		Private _DocumentIsUsedAsLetterMergeSource As Integer
		Private _HasShortcut As Integer
		''' <summary>
		''' These five slots through _PACReferenceId have no counterpart in the other two wrappers.
		''' </summary>
		Private _FileStatusId As Integer
		Private _HasWebPage As Integer
		Private _PermissionRootRecordId As Integer
		Private _PermissionRootTableId As Integer
		Private _PACReferenceId As Integer
		Private _AgendaItemId As Integer
		Private _HasAttachment As Integer
		Private _OutlookItemKind As Integer
		Private _SigningRoleTypeId As Integer
		Private _SkipRequestSigningForm As Integer
		Private _SkipSigningMarkerEditor As Integer
		Private _IsInProcessSigning As Integer
		Private _IsInFavourites As Integer
		Private _EnvelopesSubStatusesBitSum As Integer
		Private _CertifiedBySigning As Integer
		Private _Locked As Integer
		Private _ParentFileIsLocked As Integer
		Private _OneDriveId As Integer
		Private _UseAsSource As Integer
		Private _IsPublishedOnExternalSite As Integer

		''' <summary>
		''' Passes the reader to the base wrapper, just as the checked-out wrapper does. Nothing
		''' else is set up here, so every ordinal field still holds 0 when construction ends.
		''' </summary>
		Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
			MyBase.New(dataReader)
		End Sub

	End Class

End Class

End Namespace
