' Exposes the columns of three stored-procedure result sets as typed, read-only properties inside
' the database MostRecentlyUsed provider, with one nested class per result set. Each class derives
' from Provider.StoredProcedureWrapperBase and hands its SqlDataReader to that base. In
' LoadMFUDocumentsAndFiles and LoadFavouriteDocumentsAndFilesSPWrapper, GetOrdinal resolves every
' column name to a position once and stores it in a private Integer field, and each property
' passes that field to a typed GartaNiaDB getter. The ordinal fields must be filled before any
' property is read. The three column lists overlap heavily but are not identical, so each class
' follows its own procedure's columns.
Imports System.Text
Imports GartaNia.Fundamentals.Model.Enums

Namespace Model.Providers.Database

    Partial Public Class MostRecentlyUsed
        Inherits Fundamentals.Model.Providers.MostRecentlyUsed

        Partial Private Class LoadMyDraftDocuments
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds a column position, not a column value, which is why every one is
            ''' Integer whatever the column's data type. Up to and including HasShortcut, this list
            ''' matches the favourites wrapper's fields name for name. It also shares that wrapper's
            ''' trailing signing, lock and OneDrive columns. It has no FileStatusId, HasWebPage,
            ''' permission-root, PACReferenceId, HasAgendaFolder or icon fields.
            ''' </summary>
            Private _id As Integer
            Private _recordid As Integer
            Private _MostRecentlyUsedType As Integer
            Private _DisplayName As Integer
            Private _CheckedOutToUserId As Integer
            Private _summary As Integer
            ''' <summary>
            ''' Drafts carry LastUsed, as the favourites wrapper does. The MFU wrapper has TimesUsed
            ''' in this slot instead.
            ''' </summary>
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
            ''' <summary>
            ''' DocumentType, CreatedBy, HasChildren, HasDocuments and HasShortcut appear here and
            ''' in the favourites wrapper, but LoadMFUDocumentsAndFiles declares none of them.
            ''' </summary>
            Private _DocumentType As Integer
            Private _CreatedBy As Integer
            Private _HasChildren As Integer
            Private _HasDocuments As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _HasShortcut As Integer
            Private _AgendaItemId As Integer
            Private _Locked As Integer
            Private _HasAttachment As Integer
            Private _OutlookItemKind As Integer
            Private _SigningRoleTypeId As Integer
            Private _SkipRequestSigningForm As Integer
            Private _SkipSigningMarkerEditor As Integer
            Private _IsInProcessSigning As Integer
            Private _IsInFavourites As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _ParentFileIsLocked As Integer
            Private _OneDriveId As Integer
            ''' <summary>
            ''' UseAsSource sits after OneDriveId here but before Locked in the other two wrappers.
            ''' Ordinals are resolved by column name, so the order in which fields are declared has
            ''' no effect on which column a field ends up pointing at.
            ''' </summary>
            Private _UseAsSource As Integer
            Private _IsPublishedOnExternalSite As Integer

            ''' <summary>
            ''' Nothing in these classes reads this parameter directly. Column lookups and value
            ''' reads go through GartaNiaDB.SQLDataReader.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' The reader goes straight to StoredProcedureWrapperBase, and the class adds no
                ' setup of its own at construction.
                MyBase.New(dataReader)
            End Sub

        End Class

        ''' <summary>
        ''' Wraps the result set whose rows carry TimesUsed where the other two wrappers carry
        ''' LastUsed. Fields are filled by GetOrdinal and read back by the matching properties.
        ''' Adding a column therefore takes three edits kept in step: a field, a lookup line naming
        ''' the column exactly as the procedure returns it, and a property using the right typed
        ''' getter.
        ''' </summary>
        Private Class LoadMFUDocumentsAndFiles
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Position fields, all Integer whatever the column's type. They hold 0, the Integer
            ''' default, until GetOrdinal assigns them, so a property read before that would use
            ''' position 0 and read the first column of the row instead of its own.
            ''' </summary>
            Private _id As Integer
            Private _recordid As Integer
            Private _MostRecentlyUsedType As Integer
            Private _DisplayName As Integer
            Private _CheckedOutToUserId As Integer
            Private _summary As Integer
            Private _TimesUsed As Integer
            Private _FileId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Extension As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _IsOffline As Integer
            Private _EncryptContractId As Integer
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
            Private _ReadOnlyExtension As Integer
            Private _CheckOutDate As Integer
            ''' <summary>
            ''' Among the three wrappers, only this one declares ParentFileEncryptContractId.
            ''' </summary>
            Private _ParentFileEncryptContractId As Integer
            Private _FileSize As Integer
            Private _Created As Integer
            Private _LastEdited As Integer
            Private _Status As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _FileStatusId As Integer
            Private _HasWebPage As Integer
            Private _HasAgendaFolder As Integer
            Private _AgendaItemId As Integer
            Private _UseAsSource As Integer
            Private _Locked As Integer
            Private _HasAttachment As Integer
            Private _OutlookItemKind As Integer
            Private _SigningRoleTypeId As Integer
            Private _SkipRequestSigningForm As Integer
            Private _SkipSigningMarkerEditor As Integer
            Private _IsInProcessSigning As Integer
            Private _IsInFavourites As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _ParentFileIsLocked As Integer
            Private _OneDriveId As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _FileTypeIconId As Integer
            Private _FileStatusIconId As Integer

            ''' <summary>
            ''' As in the other wrappers, construction only forwards the reader to the base class.
            ''' Column positions are worked out later, in the GetOrdinal override.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Overrides the base's GetOrdinal, so a call made through StoredProcedureWrapperBase
            ''' runs this version. It resolves all columns in one pass, so the properties can read
            ''' by position on each row without repeating a name search per value. Because lookup is
            ''' by name, the procedure may return its columns in any order, but every name listed
            ''' here must exist in its result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
                _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
                ' This lookup asks for TimesUsed at the point where the favourites lookup asks for
                ' LastUsed. That is the main way the two row shapes differ.
                _TimesUsed = GartaNiaDB.SQLDataReader.GetOrdinal("TimesUsed")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _AttachmentCount = GartaNiaDB.SQLDataReader.GetOrdinal("AttachmentCount")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                ' ParentFileEncryptContractId is requested by this lookup alone.
                _ParentFileEncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileEncryptContractId")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                ' The signing-related lookups that follow share their names with the favourites
                ' wrapper. A rename in either procedure has to be mirrored in both lookups.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
                _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
                _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                ' The two icon columns come last here and in the favourites lookup. The drafts
                ' wrapper has no fields for them.
                _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
                _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
            End Sub

            Public ReadOnly Property id As Integer
                Get
                    ' No value is stored in this class. Each property read passes the cached
                    ' ordinal to GartaNiaDB, so a value always comes from whatever row the reader
                    ' is on at that moment.
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            ''' <summary>
            ''' recordid is kept as a value separate from id and is read through the same GetInteger
            ''' path. Callers needing a record key use this property rather than id.
            ''' </summary>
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
            ''' String columns go through GetString. What a caller receives for a database NULL is
            ''' decided there, not in this property.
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
            ''' This wrapper exposes TimesUsed as an Integer where the favourites wrapper exposes
            ''' LastUsed as a DateTime. Code handling both row types cannot read one shared property
            ''' for this field.
            ''' </summary>
            Public ReadOnly Property TimesUsed As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TimesUsed)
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

            ''' <summary>
            ''' MajorVersion and MinorVersion are read as two separate integers. Combining them into
            ''' one version value is left to callers.
            ''' </summary>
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
            ''' IsOffline is exposed as a Boolean flag, while FullOffline further down is exposed as
            ''' an Integer.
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

            ''' <summary>
            ''' Number is read as a String, not a numeric type, so callers compare and display it as
            ''' text.
            ''' </summary>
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
            ''' Unlike IsOffline, FullOffline is read through GetInteger, so callers must compare
            ''' its value as a number rather than test it as a true/false flag.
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

            ''' <summary>
            ''' ReadOnlyExtension is read as a Boolean even though Extension above is a String. They
            ''' are separate columns with separate ordinals.
            ''' </summary>
            Public ReadOnly Property ReadOnlyExtension As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            ''' <summary>
            ''' DateTime is a value type, so this property can never return Nothing. Whatever
            ''' GetDateTime yields for a row without a check-out date is what callers see.
            ''' </summary>
            Public ReadOnly Property CheckOutDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            Public ReadOnly Property ParentFileEncryptContractId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentFileEncryptContractId)
                End Get
            End Property

            ''' <summary>
            ''' FileSize is the only column in this wrapper read with GetLong. It gives a 64-bit
            ''' Long, so values above Integer.MaxValue (2,147,483,647) still fit.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' Flag columns such as this one go through GetBoolean. How a NULL or a non-bit value
            ''' maps to True or False is settled there.
            ''' </summary>
            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            ''' <summary>
            ''' FileStatusId is shared with the favourites wrapper and absent from the drafts
            ''' wrapper.
            ''' </summary>
            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            Public ReadOnly Property HasAgendaFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property

            ''' <summary>
            ''' Locked describes this row's own item. ParentFileIsLocked further down is a separate
            ''' column read through its own ordinal.
            ''' </summary>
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

            ''' <summary>
            ''' Returned as one Integer. Any splitting of this value into individual parts is left
            ''' to the caller.
            ''' </summary>
            Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' This is the only property in this wrapper read through
            ''' GetIntegerButZeroNotConsiderAsNull, with -1 passed as a second argument. It
            ''' therefore does not follow the plain GetInteger rules used everywhere else here. Any
            ''' change to it should be made identically in the favourites wrapper, which reads the
            ''' same column the same way.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            ''' <summary>
            ''' OneDriveId is a String, not an Integer like the other id columns, so callers must
            ''' not parse it as a number.
            ''' </summary>
            Public ReadOnly Property OneDriveId As String
                Get
                    Return GartaNiaDB.GetString(_OneDriveId)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            ''' <summary>
            ''' FileTypeIconId and FileStatusIconId are plain integers here. Turning them into an
            ''' actual icon happens outside this wrapper.
            ''' </summary>
            Public ReadOnly Property FileTypeIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeIconId)
                End Get
            End Property

            Public ReadOnly Property FileStatusIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusIconId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the widest of the three result sets. Along with LastUsed, the document-type and
        ''' child flags, and the icon columns, it adds PermissionRootRecordId, PermissionRootTableId
        ''' and PACReferenceId, which neither of the other wrappers declares.
        ''' </summary>
        Private Class LoadFavouriteDocumentsAndFilesSPWrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' As in the other wrappers, every field is an Integer column position. Each stays 0
            ''' until this class's GetOrdinal assigns it.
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
            Private _FileStatusId As Integer
            Private _HasWebPage As Integer
            ''' <summary>
            ''' The three permission and PAC fields exist only in this wrapper, so they are only
            ''' available from rows read through this class.
            ''' </summary>
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PACReferenceId As Integer
            Private _HasAgendaFolder As Integer
            Private _AgendaItemId As Integer
            Private _UseAsSource As Integer
            Private _Locked As Integer
            Private _HasAttachment As Integer
            Private _OutlookItemKind As Integer
            Private _SigningRoleTypeId As Integer
            Private _SkipRequestSigningForm As Integer
            Private _SkipSigningMarkerEditor As Integer
            Private _IsInProcessSigning As Integer
            Private _IsInFavourites As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _ParentFileIsLocked As Integer
            Private _OneDriveId As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _FileTypeIconId As Integer
            Private _FileStatusIconId As Integer

            ''' <summary>
            ''' Construction only forwards the reader to the base class. Every ordinal below is
            ''' assigned in GetOrdinal, not here.
            ''' </summary>
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Follows the same one-pass, by-name pattern as the MFU lookup. Compared with it, this
            ''' lookup asks for LastUsed instead of TimesUsed, omits ParentFileEncryptContractId,
            ''' and adds DocumentType, CreatedBy, HasChildren, HasDocuments, HasShortcut, the two
            ''' permission-root columns and PACReferenceId. Each of those names must be present in
            ''' the favourites procedure's result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
                _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
                ' LastUsed is resolved in the slot where the MFU lookup resolves TimesUsed.
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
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
                ' These four columns, together with HasShortcut a few lines down, are looked up
                ' only in this wrapper and in the drafts field list, not in the MFU lookup.
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
                _HasDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocuments")
                _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                ' The permission-root and PAC lookups are unique to this wrapper. A procedure that
                ' stops returning any of them would affect only this class.
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
                _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
                _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                ' The icon columns close the list, in the same order as in the MFU lookup.
                _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
                _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
            End Sub

            ''' <summary>
            ''' As in every property in these wrappers, the value comes through the cached ordinal
            ''' and a typed GartaNiaDB getter, with nothing held in the object between reads.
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
            ''' LastUsed is a DateTime and so cannot be Nothing. Ordering rows by this value relies
            ''' on whatever GetDateTime returns for a row without a date.
            ''' </summary>
            Public ReadOnly Property LastUsed As DateTime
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

            ''' <summary>
            ''' In this wrapper ReadOnlyExtension is resolved right after EncryptContractId. In the
            ''' MFU wrapper it comes after SynchronizeSource. Name-based lookup makes that
            ''' difference harmless.
            ''' </summary>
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
            ''' FullOffline is an Integer here too, unlike the Boolean IsOffline, matching the MFU
            ''' wrapper's treatment.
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

            Public ReadOnly Property CheckOutDate As DateTime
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
            ''' The only GetLong read in this wrapper. It keeps 64-bit sizes intact where an Integer
            ''' would stop at 2,147,483,647.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' DocumentType and CreatedBy are returned as raw integers, with no mapping to an
            ''' enumeration in this class.
            ''' </summary>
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

            ''' <summary>
            ''' HasChildren and HasDocuments are separate Boolean columns, each read through its own
            ''' ordinal, so one can be True while the other is False.
            ''' </summary>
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

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' PermissionRootRecordId and PermissionRootTableId are read as independent integers. A
            ''' caller that needs both must read both properties while the reader is still on the
            ''' same row.
            ''' </summary>
            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            ''' <summary>
            ''' PACReferenceId is returned as a raw Integer exactly as the column holds it.
            ''' </summary>
            Public ReadOnly Property PACReferenceId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property HasAgendaFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAgendaFolder)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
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
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' The same GetIntegerButZeroNotConsiderAsNull call with -1 as in the MFU wrapper. The
            ''' two must change together so both row types report this column alike.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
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

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            Public ReadOnly Property FileTypeIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeIconId)
                End Get
            End Property

            ''' <summary>
            ''' This last property mirrors the MFU wrapper's. Both wrappers expose FileTypeIconId
            ''' and FileStatusIconId as integers from identically named columns.
            ''' </summary>
            Public ReadOnly Property FileStatusIconId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusIconId)
                End Get
            End Property

        End Class

    End Class

End Namespace
