' Maps rows of two stored-procedure result sets onto typed, read-only properties, through two
' nested reader classes built on StoredProcedureWrapperBase. Each reader overrides GetOrdinal to
' turn every expected column name into a zero-based position, kept in an Integer field. Each
' property getter passes its position to a typed GartaNiaDB helper such as GetInteger, GetString,
' GetDateTime or GetBoolean, which reads the row the reader is on at that moment. GetOrdinal has
' to run before any property is read, because the positions are the only state the getters depend
' on besides GartaNiaDB. The two readers share many column names but keep separate lists, and a
' few of those names are read with different types in each.
Option Strict On
Option Explicit On

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy : Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

        Partial Private Class OrganizationHierachy_LoadById : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' This method resolves each column's position by name, once per result set, so every
            ''' property below can read by index. Every name listed must be a column of the stored
            ''' procedure's result. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a
            ''' name it cannot find, so renaming or dropping a column in the procedure breaks the
            ''' load. The order of the lines does not matter, because lookup is by name, not by
            ''' position.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' GetOrdinal tries an exact name match first and then a case-insensitive one. A
                ' difference only in letter case, such as "id" against "Id", therefore still
                ' resolves.
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                ' Each line stands alone and runs in order. If one lookup throws, this method
                ' stops there, and every field after it keeps whatever it held before, which is 0
                ' on a first run. A field paired with the wrong name does not throw at all: its
                ' property then silently reads another column.
                _parentid = GartaNiaDB.SQLDataReader.GetOrdinal("parentid")
                _parenttype = GartaNiaDB.SQLDataReader.GetOrdinal("parenttype")
                ' A worked example: if the procedure returns id, parentid, parenttype and
                ' DisplayName as its first four columns, _id becomes 0 and _DisplayName becomes 3.
                ' DisplayName then reads the fourth value of whichever row is current.
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                ' CreatedBy and CreatedBy_Name are two names in the result set and are resolved
                ' separately. The procedure must keep both, even if a caller only ever reads one
                ' of the pair, because this method asks for each of them.
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                ' GetOrdinal works from the column metadata of the result set, not from a row's
                ' values. So each position found here holds for every row of that same result set,
                ' and stops matching once the reader moves to a result set with a different column
                ' layout.
                _fileId = GartaNiaDB.SQLDataReader.GetOrdinal("fileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                ' The spelling passed here must match the procedure's column, apart from letter
                ' case. The property name does not take part in the lookup, so renaming a property
                ' alone changes nothing about which column it reads.
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _hasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("hasNotes")
                _tasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("tasksCount")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _DocumentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeName")
                _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                ' Published, PublishedBy and PublishedBy_Name are three independent lookups. If
                ' the procedure returned only some of them, this method would throw at the first
                ' one missing.
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
                ' IdentityValue is resolved here like any other column, and its property later
                ' reads it as text through GetString.
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                ' ParentFileNumber and ParentFileTitle are columns of this result set, so the
                ' parent's number and title arrive with the row itself, without a second query
                ' from this class.
                _ParentFileNumber = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileNumber")
                _ParentFileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileTitle")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                ' The position is taken like every other one here. Any meaning given to the bits
                ' of this integer is left entirely to code outside this reader.
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                ' This is resolved by plain name like its neighbours. What sets it apart is only
                ' how its property reads it later, through GetIntegerButZeroNotConsiderAsNull.
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                ' DateTaken's position is found the same way as the plain Date columns. Its
                ' nullable handling comes only from the helper its property calls.
                _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
                _OneDrivePublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("OneDrivePublishDate")
                _GartaNiaLocation = GartaNiaDB.SQLDataReader.GetOrdinal("GartaNiaLocation")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
                _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
                _AutomaticDiscardedDate = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardedDate")
                ' This is the last lookup of the by-id list. A new column in the procedure needs
                ' three matching pieces: a line here, an ordinal field and a property. Nothing
                ' maps names to properties automatically, so a new column gets no property until
                ' all three are added.
                _AutomaticDiscardingCodeName = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeName")
            End Sub

            ''' <summary>
            ''' The getters keep no value of their own. Each call reads through GartaNiaDB at the
            ''' stored position, so the result depends on the row the reader is on when the property
            ''' is read. Copy the values out before the reader advances or closes.
            ''' </summary>
            Public ReadOnly Property id As Integer
                Get
                    ' The helper each getter calls sets the property's type: GetInteger for whole
                    ' numbers, GetString for text, GetDateTime for dates and GetBoolean for flags.
                    ' Under Option Strict On, a helper whose result does not convert to the
                    ' property type without narrowing would not compile.
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            Public ReadOnly Property parentid As Integer
                Get
                    ' parentid and parenttype are read as two independent integers. Nothing in
                    ' this class checks that the parent they describe exists, or that the two
                    ' values agree with each other.
                    Return GartaNiaDB.GetInteger(_parentid)
                End Get
            End Property

            Public ReadOnly Property parenttype As Integer
                Get
                    Return GartaNiaDB.GetInteger(_parenttype)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    ' DisplayName comes back as the column's text as stored. DisplayNamePattern is
                    ' a separate column, and nothing in this class applies one to the other.
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    ' Created and LastEdited are read from their own columns and never compared
                    ' here. A LastEdited earlier than Created would reach the caller unchanged.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    ' The user id here and the text in CreatedBy_Name both come from the
                    ' procedure's row. The name is not looked up from the id in this class, so the
                    ' two agree only as far as the procedure makes them agree.
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    ' LastEditedBy and LastEditedBy_Name follow the same split as CreatedBy: an
                    ' integer id and a separate name column, read independently.
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    ' This is an integer column that callers read as an id. Nothing here checks
                    ' whether it refers to an existing row.
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            ''' <summary>
            ''' fileId is a plain integer read with no check that it refers to an existing file row.
            ''' It is spelled with a lowercase first letter to match the column name passed to
            ''' GetOrdinal.
            ''' </summary>
            Public ReadOnly Property fileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_fileId)
                End Get
            End Property

            ''' <summary>
            ''' OUId is returned as the raw integer of the current row, with no lookup or check
            ''' against other tables.
            ''' </summary>
            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            ''' <summary>
            ''' This is typed Integer here, while the agenda item reader returns IsImageFolder as
            ''' Boolean through GetBoolean.
            ''' </summary>
            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            ''' <summary>
            ''' PathToPreview and PathToThumbnail are returned as text exactly as the procedure
            ''' supplies them. This class does not check that the paths exist or are well formed.
            ''' </summary>
            Public ReadOnly Property PathToPreview As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property

            ''' <summary>
            ''' ImageSize is read as text, not as numbers, so a caller that needs numeric parts has
            ''' to parse the string itself.
            ''' </summary>
            Public ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            ''' <summary>
            ''' Link and LinkType are separate columns: Link is text and LinkType an integer. This
            ''' class does not check one against the other.
            ''' </summary>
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
            ''' Number is read as a String, so text such as 007 keeps its leading zeros and is never
            ''' converted to a numeric value here.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are two separate integer columns. Any combined form is
            ''' built by the caller, not here.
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
            ''' Extension is returned as stored in the column. No dot is added or removed, and no
            ''' letter case is changed here.
            ''' </summary>
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' IsOffline and FullOffline are read as Integer through GetInteger, not as Boolean.
            ''' Nothing here limits them to 0 or 1, so callers compare whole numbers.
            ''' </summary>
            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            ''' <summary>
            ''' Status is the integer code and StatusName the text from its own column. They are
            ''' read independently, so a caller should not assume this class keeps them consistent.
            ''' </summary>
            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property hasNotes As Boolean
                Get
                    ' hasNotes is a Boolean flag while tasksCount is an integer count. Neither
                    ' value is derived from the other in this class.
                    Return GartaNiaDB.GetBoolean(_hasNotes)
                End Get
            End Property

            Public ReadOnly Property tasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_tasksCount)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    ' Summary and Description are two separate text columns, each returned without
                    ' trimming or length limits applied here.
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Integer holds at most 2,147,483,647, so this property cannot carry a size of 2 GiB
            ''' or more. The agenda item reader reads the FileSize column as Long.
            ''' </summary>
            Public ReadOnly Property FileSize As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileSize)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeName As String
                Get
                    ' DocumentType, DocumentTypeName and DocumentTypeId are three separate columns
                    ' read by three separate helpers. This class does not cross-check them.
                    Return GartaNiaDB.GetString(_DocumentTypeName)
                End Get
            End Property

            Public ReadOnly Property StatusName As String
                Get
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    ' CustomData is handed back as raw text. Any structure inside it has to be
                    ' parsed by the caller, since no parsing happens here.
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Published As Date
                Get
                    ' Published is a plain Date. Date is a value type in Visual Basic, so this
                    ' property can never return Nothing, and every call yields some Date value.
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    ' PublishedBy and PublishedBy_Name follow the id-plus-name pattern of the
                    ' Created and LastEdited columns.
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate As Date
                Get
                    ' CheckOutDate is a plain Date read from its own column, independent of the
                    ' integer in CheckOutTo.
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    ' HasChildDocumentShortCuts and HasChildDocuments are separate Boolean
                    ' columns. One being True says nothing here about the other.
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            ''' <summary>
            ''' This is an Integer here, while the agenda item reader returns HasShortcut as
            ''' Boolean.
            ''' </summary>
            Public ReadOnly Property HasShortcut As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property IsInFavourites As Integer
                Get
                    ' IsInFavourites is read only by this reader. The agenda item list does not
                    ' resolve this column, so its procedure need not return it.
                    Return GartaNiaDB.GetInteger(_IsInFavourites)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    ' IsPublishedOnExternalSite and HasWebPage are both read through GetBoolean,
                    ' so each yields a Boolean whatever the column's storage type, as long as
                    ' GetBoolean accepts it.
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    ' PermissionRootRecordId and PermissionRootTableId are two integers read on
                    ' their own. Combining them into a reference to some row is left to the
                    ' caller.
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    ' PermissionsDisconnected is a Boolean read from the current row, with no link
                    ' made here to the PermissionRoot columns.
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property TemplateVersion As String
                Get
                    ' TemplateVersion is text, unlike MajorVersion and MinorVersion, which are
                    ' integers. No numeric comparison is possible on it without parsing.
                    Return GartaNiaDB.GetString(_TemplateVersion)
                End Get
            End Property

            Public ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            Public ReadOnly Property DocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentDirection)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    ' DocumentTypeId is a separate column from DocumentType, though both are read
                    ' as Integer.
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property LatestActiveVersion_Description As String
                Get
                    ' LatestActiveVersion_Description is text and LatestActiveVersion_Approved a
                    ' Boolean. Both come from the same row, and this class does not derive either
                    ' one.
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId As Integer
                Get
                    ' AgendaItemId is returned as a raw integer. Loading the agenda item itself is
                    ' the job of the other reader in this file, which this property does not call.
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property FileTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    ' Locked describes this row, while ParentFileIsLocked is a separate Boolean
                    ' column. This class never combines the two into one answer.
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property UseAsSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    ' OutlookItemKind is read as a plain Integer, without any conversion to an
                    ' enum as is done for AutomaticDiscardingState.
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property LatestActiveVersion_Approved As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
                End Get
            End Property

            Public ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            Public ReadOnly Property PACReferenceId As Integer
                Get
                    ' PACReferenceId is an integer passed through unchanged, with no lookup behind
                    ' it in this class.
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property ParentFileNumber As String
                Get
                    ' ParentFileNumber is text, like Number, so any leading zeros in it are kept
                    ' as stored.
                    Return GartaNiaDB.GetString(_ParentFileNumber)
                End Get
            End Property

            Public ReadOnly Property ParentFileTitle As String
                Get
                    Return GartaNiaDB.GetString(_ParentFileTitle)
                End Get
            End Property

            Public ReadOnly Property IsInProcessSigning As Boolean
                Get
                    ' IsInProcessSigning is read as Boolean, while the related
                    ' EnvelopesSubStatusesBitSum and CertifiedBySigning are integers.
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    ' This is returned as the raw integer from the column. Any splitting into
                    ' separate statuses is left to the caller.
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' The -1 passed here is the only literal argument given to a reader helper in either
            ''' class. Keep it if the column is moved or renamed.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    ' This is the only integer column read through
                    ' GetIntegerButZeroNotConsiderAsNull, with -1 as the extra argument, instead
                    ' of GetInteger. Do not switch it to GetInteger without checking how callers
                    ' treat the values it returns, because the two helpers take different
                    ' arguments.
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            ''' <summary>
            ''' Under Option Strict On, Integer to an Enum is a narrowing conversion. That is why
            ''' this getter needs an explicit CType and cannot simply return the result of
            ''' GetInteger.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingState As GartaNia.Fundamentals.Enums.DiscardingState
                Get
                    ' CType from Integer to an Enum does not check that the number is a defined
                    ' member. Any integer stored in the column becomes a DiscardingState value, so
                    ' a Select Case over the enum needs a Case Else for numbers the enum does not
                    ' name.
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), GartaNia.Fundamentals.Enums.DiscardingState)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    ' ParentFileIsLocked is read here as a Boolean; the agenda item reader reads
                    ' it the same way.
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            Public ReadOnly Property ReadOnlyExtension As Boolean
                Get
                    ' ReadOnlyExtension is a Boolean column, independent of the Extension text
                    ' column.
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            ''' <summary>
            ''' Reading .Value on a Date? that holds no date throws InvalidOperationException, so
            ''' callers should test HasValue, or use GetValueOrDefault, before taking the date.
            ''' </summary>
            Public ReadOnly Property DateTaken As Date?
                Get
                    ' This is the only date in either reader typed as Date?. It lets callers tell
                    ' a missing DateTaken apart from a real date. Every other Date property here
                    ' returns a plain, non-nullable Date.
                    Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
                End Get
            End Property

            Public ReadOnly Property OneDriveId As String
                Get
                    ' OneDriveId is returned as text. It is independent of OneDrivePublishDate, so
                    ' either one can be filled without the other as far as this class is
                    ' concerned.
                    Return GartaNiaDB.GetString(_OneDriveId)
                End Get
            End Property

            Public ReadOnly Property OneDrivePublishDate As Date
                Get
                    ' This is a plain Date, unlike DateTaken, so a missing value comes back as
                    ' whatever GetDateTime returns rather than Nothing.
                    Return GartaNiaDB.GetDateTime(_OneDrivePublishDate)
                End Get
            End Property

            Public ReadOnly Property GartaNiaLocation As String
                Get
                    ' GartaNiaLocation is text passed through from the row unchanged.
                    Return GartaNiaDB.GetString(_GartaNiaLocation)
                End Get
            End Property

            Public ReadOnly Property MailListId As Integer
                Get
                    ' MailListId is a plain integer with no check here that such a list exists.
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectNumber As String
                Get
                    ' DocumentProjectNumber and DocumentProjectTitle are read the same way as the
                    ' ParentFile pair: two text columns taken from the same row.
                    Return GartaNiaDB.GetString(_DocumentProjectNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectTitle)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingCodeId As Integer
                Get
                    ' AutomaticDiscardingCodeId is the integer and AutomaticDiscardingCodeName the
                    ' text for the same code. They come from two columns and are not checked
                    ' against each other.
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardedDate As Date
                Get
                    ' AutomaticDiscardedDate is a plain Date, so unlike DateTaken it cannot signal
                    ' an absent date as Nothing.
                    Return GartaNiaDB.GetDateTime(_AutomaticDiscardedDate)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingCodeName As String
                Get
                    Return GartaNiaDB.GetString(_AutomaticDiscardingCodeName)
                End Get
            End Property
        End Class

        Partial Private Class OrganizationHierachy_LoadAgendaItemById : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The SqlDataReader is passed straight to the base class. This class holds no other
            ''' reference to it and reads only through GartaNiaDB.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' The constructor body makes no call of its own to GetOrdinal. Until that method
                ' has run, every ordinal field still holds its default of 0.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The same rules apply as in the by-id reader. Each name must exist in the agenda item
            ''' result set, or GetOrdinal throws IndexOutOfRangeException. This list and the one in
            ''' the by-id reader are kept separately, so a column added to one procedure must be
            ''' added here by hand.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' The agenda list asks for a subset of the by-id columns and also requests
                ' Attachments. Columns such as IsInFavourites, CertifiedBySigning and DateTaken
                ' are never requested, so the agenda procedure does not have to return them.
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _parentid = GartaNiaDB.SQLDataReader.GetOrdinal("parentid")
                _parenttype = GartaNiaDB.SQLDataReader.GetOrdinal("parenttype")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _fileId = GartaNiaDB.SQLDataReader.GetOrdinal("fileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                ' The same column name is resolved here as in the by-id reader, but the property
                ' reading it uses GetBoolean instead of GetInteger.
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _hasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("hasNotes")
                _tasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("tasksCount")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                ' The position is found by name exactly as in the by-id list. The difference in
                ' width lies only in the helper the property calls.
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _DocumentTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeName")
                _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                ' HasShortcut is looked up by the same name as in the by-id reader, though its
                ' property here reads it through GetBoolean.
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                ' PermissionRootTableId is resolved before PermissionRootRecordId here, the
                ' reverse of the by-id list. That is harmless, because each lookup is by name.
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                ' After Locked, this list leaves out the by-id list's signing, OneDrive and
                ' discarding columns and goes on to Attachments and ParentFileIsLocked.
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                ' Attachments must also be present in the result set for this lookup to succeed,
                ' since the lookup runs whether or not any property reads the value.
                _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
                ' ParentFileIsLocked is the last lookup here. It is resolved by name, so its place
                ' at the end has no effect on which column it finds.
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub

            ''' <summary>
            ''' As in the by-id reader, each property reads the current row at call time and holds
            ''' nothing between rows.
            ''' </summary>
            Public ReadOnly Property id As Integer
                Get
                    ' This reader's getters use the same helper for each column as the by-id
                    ' reader, except for IsImageFolder, FileSize and HasShortcut.
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            Public ReadOnly Property parentid As Integer
                Get
                    ' parentid and parenttype are again two separate integers, with no check
                    ' against each other.
                    Return GartaNiaDB.GetInteger(_parentid)
                End Get
            End Property

            Public ReadOnly Property parenttype As Integer
                Get
                    Return GartaNiaDB.GetInteger(_parenttype)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    ' Created is a plain Date here as well, so it can never be Nothing.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    ' CreatedBy pairs with CreatedBy_Name as in the by-id reader: an id column and
                    ' a separate name column, read independently.
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    ' CheckOutTo is read as a plain integer, the same way as in the by-id reader.
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property fileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_fileId)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            ''' <summary>
            ''' This is typed Boolean here, while the by-id reader exposes IsImageFolder as Integer.
            ''' Code shared between the two readers must convert one way or the other, not assume
            ''' the same type.
            ''' </summary>
            Public ReadOnly Property IsImageFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property PathToPreview As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property

            Public ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    ' LinkType is an integer read separately from the Link text.
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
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

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsOffline As Integer
                Get
                    ' IsOffline stays an Integer in this reader too, so only the three members
                    ' named in their own comments differ in type between the two readers.
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    ' Status is the integer code. StatusName further down comes from its own
                    ' column and is not derived from it.
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property hasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_hasNotes)
                End Get
            End Property

            Public ReadOnly Property tasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_tasksCount)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Here FileSize is read as Long, which covers sizes above 2,147,483,647. For example,
            ''' a 3,000,000,000-byte file fits. The by-id reader reads the same column name as
            ''' Integer, so code that copies between the two readers must allow for the wider type.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeName As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTypeName)
                End Get
            End Property

            Public ReadOnly Property StatusName As String
                Get
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    ' PublishedBy is the id half of the Published id-and-name pair, read through
                    ' GetInteger.
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    ' HasChildDocumentShortCuts and HasChildDocuments are Booleans here, as in the
                    ' by-id reader.
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            ''' <summary>
            ''' This is typed Boolean here, while the by-id reader exposes HasShortcut as Integer.
            ''' Keep that in mind when mapping both readers onto one model.
            ''' </summary>
            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    ' Each property here uses the position stored for its own column name. A
                    ' property added later needs its field filled in GetOrdinal as well, or it
                    ' reads column 0.
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            ''' <summary>
            ''' These fields hold column positions, not column values. GetOrdinal fills them, and
            ''' each property passes one to GartaNiaDB. An Integer starts at 0, so if a property is
            ''' read before GetOrdinal has run, it reads column 0 instead of its own column.
            ''' </summary>
            Private _id As Integer
            ''' <summary>
            ''' None of these fields has an initializer. In Visual Basic, field initializers run
            ''' after MyBase.New returns, so an initializer added here would overwrite any position
            ''' GetOrdinal had already stored if the base constructor calls it.
            ''' </summary>
            Private _parentid As Integer
            Private _parenttype As Integer
            Private _DisplayName As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _CheckOutTo As Integer
            Private _fileId As Integer
            Private _OUId As Integer
            Private _IsImageFolder As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _ImageSize As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _Number As Integer
            Private _DisplayNamePattern As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Extension As Integer
            Private _IsOffline As Integer
            Private _FullOffline As Integer
            Private _Status As Integer
            Private _hasNotes As Integer
            Private _tasksCount As Integer
            Private _Summary As Integer
            Private _Description As Integer
            ''' <summary>
            ''' _FileSize is an Integer even though the FileSize property returns Long. The field
            ''' holds the column's position, which GetOrdinal returns as Integer, not the size
            ''' value.
            ''' </summary>
            Private _FileSize As Integer
            Private _DocumentTypeName As Integer
            Private _StatusName As Integer
            Private _CustomData As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _CheckOutDate As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _DocumentType As Integer
            Private _HasShortcut As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _HasWebPage As Integer
            ''' <summary>
            ''' The field order here follows the agenda lookup order. Declaration order has no
            ''' effect on which column a field ends up pointing at.
            ''' </summary>
            Private _PermissionRootTableId As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionsDisconnected As Integer
            Private _TemplateVersion As Integer
            Private _IdentityValue As Integer
            Private _ArchivingAction As Integer
            Private _DocumentDirection As Integer
            Private _DocumentTypeId As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _AgendaItemId As Integer
            Private _FileTypeId As Integer
            Private _Locked As Integer
            Private _Attachments As Integer
            ''' <summary>
            ''' ParentFileIsLocked's field is the last one in this list and gets its value from the
            ''' last lookup in this reader's GetOrdinal.
            ''' </summary>
            Private _ParentFileIsLocked As Integer
        End Class
    End Class
End Namespace
