' Maps the columns of several stored-procedure result sets to typed, read-only properties for the
' database-backed most-recently-used provider. Each nested reader inherits
' StoredProcedureWrapperBase, and each overrides GetOrdinal to look up by name every column it
' needs, storing that column's position in a private Integer field. The readers that declare a
' constructor take a SqlDataReader and pass it to the base. A property passes its stored position
' to a GartaNiaDB conversion helper (GetInteger, GetString, GetDateTime, GetLong or GetBoolean)
' when it is read. GetOrdinal therefore has to run before any property is read, because until then
' the position fields keep their default of 0 and would point every getter at the first column.
Imports GartaNia.Fundamentals.CommonEnums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
    Partial Public Class MostRecentlyUsed
        Inherits Providers.MostRecentlyUsed

#Region "Private Class"

        Partial Private Class LoadMRUDocumentsByDocumentFormat
            Inherits Provider.StoredProcedureWrapperBase

#Region "Generated Code"

#Region "Properties"

            ''' <summary>
            ''' Reader for the documents-by-format result. Each property reads one column through
            ''' GartaNiaDB, using the column index that GetOrdinal stored in the underscore field of
            ''' the same name. The getters keep no copy of the value and call GartaNiaDB on every
            ''' read.
            ''' </summary>
            Public ReadOnly Property id() As Integer
                Get
                    ' The argument is the column position that GetOrdinal stored in _id, not a
                    ' column name. The name lookup happens once per reader, and each property read
                    ' is an indexed access. If the stored procedure renames this column,
                    ' GetOrdinal throws IndexOutOfRangeException before any getter runs.
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            Public ReadOnly Property recordid() As Integer
                Get
                    ' Kept apart from id: each getter reads its own column. Both return Integer,
                    ' so swapping the two fields would silently return the other column's number
                    ' without any error.
                    Return GartaNiaDB.GetInteger(_recordid)
                End Get
            End Property

            Public ReadOnly Property MostRecentlyUsedType() As Integer
                Get
                    ' Returned as a plain Integer. No mapping to an enum happens here, so callers
                    ' compare the number themselves.
                    Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
                End Get
            End Property

            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property CheckedOutToUserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckedOutToUserId)
                End Get
            End Property

            Public ReadOnly Property summary() As String
                Get
                    Return GartaNiaDB.GetString(_summary)
                End Get
            End Property

            Public ReadOnly Property LastUsed() As DateTime
                Get
                    ' The field is still an Integer because it holds the column position, not a
                    ' date. GetDateTime converts the value at that position each time LastUsed is
                    ' read.
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion come from two separate columns and are never combined
            ''' here. Building a label such as 3.1 from 3 and 1 is left to the caller.
            ''' </summary>
            Public ReadOnly Property MajorVersion() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' Converted with GetBoolean. The Integer-typed FullOffline further down is converted
            ''' differently even though both names mention offline.
            ''' </summary>
            Public ReadOnly Property IsOffline() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property EncryptContractId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EncryptContractId)
                End Get
            End Property

            Public ReadOnly Property ReadOnlyExtension() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            Public ReadOnly Property TypeName() As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property

            Public ReadOnly Property Link() As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetInteger, unlike IsOffline, which uses GetBoolean. Changing either
            ''' getter's return type also means changing the helper call, otherwise the column would
            ''' be converted with the wrong helper.
            ''' </summary>
            Public ReadOnly Property FullOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            ''' <summary>
            ''' AttachmentCount is its own Integer column, separate from HasAttachment further down.
            ''' Neither getter derives its value from the other.
            ''' </summary>
            Public ReadOnly Property AttachmentCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttachmentCount)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' Status is read from its own column and is distinct from FileStatusId further down.
            ''' This reader does not reconcile the two.
            ''' </summary>
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property FileSize() As Long
                Get
                    ' FileSize is the only Long in this reader and uses GetLong. A size of
                    ' 3,000,000,000 bytes, which is above Integer.MaxValue of 2,147,483,647, still
                    ' comes back intact, whereas an Integer getter could not hold it.
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property DocumentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' HasChildren and the following Boolean columns are each converted with GetBoolean
            ''' from their own position. No getter combines two of them.
            ''' </summary>
            Public ReadOnly Property HasChildren() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildren)
                End Get
            End Property

            Public ReadOnly Property HasDocuments() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasDocuments)
                End Get
            End Property

            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            Public ReadOnly Property HasShortcut() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property FileStatusId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property HasWebPage() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            ''' <summary>
            ''' PACReferenceId and AgendaItemId are returned as raw Integer identifiers, without any
            ''' lookup or validation here.
            ''' </summary>
            Public ReadOnly Property PACReferenceId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            ''' <summary>
            ''' Unlike HasChildren, HasDocuments and the other Has getters, HasAttachment is read
            ''' with GetInteger. Callers therefore receive a number rather than True or False.
            ''' </summary>
            Public ReadOnly Property HasAttachment() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasAttachment)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property SigningRoleTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SigningRoleTypeId)
                End Get
            End Property

            Public ReadOnly Property SkipRequestSigningForm() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SkipRequestSigningForm)
                End Get
            End Property

            Public ReadOnly Property SkipSigningMarkerEditor() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SkipSigningMarkerEditor)
                End Get
            End Property

            Public ReadOnly Property IsInProcessSigning() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            Public ReadOnly Property IsInFavourites() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInFavourites)
                End Get
            End Property

            Public ReadOnly Property EnvelopesSubStatusesBitSum() As Integer
                Get
                    ' The whole column is returned as one Integer. Any splitting into individual
                    ' bits is done by the caller.
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' This is the only getter in these readers that uses
            ''' GetIntegerButZeroNotConsiderAsNull. The column index and -1 are passed to GartaNiaDB,
            ''' so 0 comes back as a value.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning() As Integer
                Get
                    'Special care about a value of "0":
                    'During .load, when_CertifiedBySigning is not available  
                    '(As the SigningEnvelopes record is not usually existing and thus all related columns are 0/null together)
                    'We want it nulled but
                    '"no porvider" spot with gridded DB, here we had badly to decide: convert from DB what is 0 to Null (them "No Provider" spot has effect but DB data would not be trustable)
                    'or "treat it as a value" (then, the trustable DB value gets readable but data may "fall" on  a "No provider" spot with gridded DB
                    'we decided the latter!
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' Locked and ParentFileIsLocked are two independent Boolean columns. A caller that
            ''' needs both states has to read both getters, because neither includes the other.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            Public ReadOnly Property OneDriveId() As String
                Get
                    Return GartaNiaDB.GetString(_OneDriveId)
                End Get
            End Property

            Public ReadOnly Property UseAsSource() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsSource)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

#End Region

#End Region

            ''' <summary>
            ''' Runs the name-to-position lookup for every column this reader exposes. Each
            ''' assignment fills the field that the property of the same name passes to GartaNiaDB.
            ''' SqlDataReader.GetOrdinal tries an exact-case match and then a case-insensitive one,
            ''' and it throws IndexOutOfRangeException for an absent name. One column dropped from
            ''' the result therefore makes the whole call fail. The assignments are independent, so
            ''' their order does not matter. Adding a column needs a position field, a line here and
            ''' a getter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
                _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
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
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
                _HasDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasDocuments")
                ' Wrapped over two lines only for length; it is the same single lookup as the
                ' others.
                _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal(
                    "DocumentIsUsedAsLetterMergeSource")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _SigningRoleTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningRoleTypeId")
                _SkipRequestSigningForm = GartaNiaDB.SQLDataReader.GetOrdinal("SkipRequestSigningForm")
                _SkipSigningMarkerEditor = GartaNiaDB.SQLDataReader.GetOrdinal("SkipSigningMarkerEditor")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                ' The position of CertifiedBySigning is found the same way as every other column.
                ' Its special treatment of 0 lives only in its getter, so this line is unaffected
                ' if that treatment changes.
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
            End Sub

        End Class


        ''' <summary>
        ''' Reader for a six-column usage result. GetOrdinal records where each column sits, and
        ''' each property converts the value at that position through GartaNiaDB whenever it is
        ''' read.
        ''' </summary>
        Private Class LoadByType
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Only hands the SqlDataReader to the base class. It does not call GetOrdinal itself,
            ''' so the position fields stay 0 until that override runs.
            ''' </summary>
            Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each Integer field in this class holds a zero-based column position returned by
            ''' GetOrdinal, never the column's value.
            ''' </summary>
            Private _RecordId As Integer

            Private _UserId As Integer

            Private _MostRecentlyUsedId As Integer

            ''' <summary>
            ''' Declared Integer even though LastUsed returns a DateTime. The field is the column
            ''' position, and GetDateTime performs the conversion when the property is read.
            ''' </summary>
            Private _LastUsed As Integer

            ''' <summary>
            ''' Follows the same pattern as _LastUsed: an Integer position for a text column whose
            ''' value RecordString returns as a String.
            ''' </summary>
            Private _RecordString As Integer

            Private _TimesUsed As Integer


            ''' <summary>
            ''' Fills all six position fields. A stored procedure that stops returning, for example,
            ''' TimesUsed makes this method throw IndexOutOfRangeException, rather than leaving the
            ''' failure to the TimesUsed getter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")

                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")

                _MostRecentlyUsedId = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedId")

                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")

                _RecordString = GartaNiaDB.SQLDataReader.GetOrdinal("RecordString")

                _TimesUsed = GartaNiaDB.SQLDataReader.GetOrdinal("TimesUsed")

            End Sub

            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            ''' <summary>
            ''' MostRecentlyUsedId is read from its own column and is not derived from RecordId or
            ''' UserId, so the three identifiers can all differ on the same row.
            ''' </summary>
            Public ReadOnly Property MostRecentlyUsedId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MostRecentlyUsedId)
                End Get
            End Property

            ''' <summary>
            ''' Converted with GetDateTime at read time. Reading the property twice on one row calls
            ''' GartaNiaDB twice rather than reusing an earlier result.
            ''' </summary>
            Public ReadOnly Property LastUsed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            ''' <summary>
            ''' Returned exactly as stored. This reader neither increments nor recomputes the count.
            ''' </summary>
            Public ReadOnly Property TimesUsed() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TimesUsed)
                End Get
            End Property

            ''' <summary>
            ''' Declared after TimesUsed, while GetOrdinal looks it up before TimesUsed. The order
            ''' of properties and lookups is unrelated, because each property uses only its own
            ''' field.
            ''' </summary>
            Public ReadOnly Property RecordString() As String
                Get
                    Return GartaNiaDB.GetString(_RecordString)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Reader for a four-column result made of a record id, a last-used time, a name and an
        ''' icon id. It follows the same look-up-once, convert-per-read pattern as the other
        ''' readers.
        ''' </summary>
        Private Class LoadFileTypes

            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwards the reader to the base class; no column lookups happen here.
            ''' </summary>
            Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _RecordId As Integer

            Private _LastUsed As Integer

            ''' <summary>
            ''' Column position for Name, whose value the Name property reads as a String.
            ''' </summary>
            Private _Name As Integer

            Private _IconId As Integer


            ''' <summary>
            ''' Looks up all four columns. A result without IconId makes this method throw
            ''' IndexOutOfRangeException, even for callers that only want Name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")

                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")

                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
            End Sub

            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            ''' <summary>
            ''' Converted with GetDateTime; the _LastUsed field itself is only the Integer position.
            ''' </summary>
            Public ReadOnly Property LastUsed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' Returned as an Integer identifier; this reader does not load or resolve any icon.
            ''' </summary>
            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Reader with the same shape as LoadFileTypes minus the icon column. Three positions are
        ''' looked up once and converted on each property read.
        ''' </summary>
        Private Class LoadSearchCriterias

            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Forwards the reader to the base class only.
            ''' </summary>
            Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _RecordId As Integer

            Private _LastUsed As Integer

            Private _Name As Integer


            ''' <summary>
            ''' Three lookups. Because SqlDataReader.GetOrdinal falls back to a case-insensitive
            ''' match, a result column named recordid would still resolve into _RecordId.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")

                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")

                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")

            End Sub

            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property LastUsed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetString on each access. Nothing here trims or validates the text.
            ''' </summary>
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Reader for the templates result. It shares its columns from id through SynchronizeSource
        ''' with the documents-by-format reader. It then adds preview and thumbnail paths,
        ''' publishing columns, a default name format and a creation path, and ends with
        ''' ParentFileIsLocked and AutomaticDiscardingCodeId. There are 39 position fields, 39
        ''' lookups in GetOrdinal and 39 getters, one of each per column.
        ''' </summary>
        Private Class Load_MostRecentlyUsedTemplates
            Inherits Provider.StoredProcedureWrapperBase

#Region "Generated Code"

#Region "Class Members"

            ''' <summary>
            ''' Every field in this block is a column position set by GetOrdinal. All are Integer
            ''' regardless of whether the matching property returns a String, DateTime, Long or
            ''' Boolean.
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
            ''' <summary>
            ''' These two path positions exist only in this reader; the documents-by-format reader
            ''' looks up no such columns.
            ''' </summary>
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _DefaultNameFormat As Integer
            ''' <summary>
            ''' Integer position of the FileSize column. The value itself is read as a Long by the
            ''' FileSize property, so the field type must not be changed to match it.
            ''' </summary>
            Private _FileSize As Integer
            Private _CreationPath As Integer
            Private _ParentFileIsLocked As Integer
            Private _AutomaticDiscardingCodeId As Integer

#End Region

#Region "Constructor"

            ''' <summary>
            ''' Forwards the reader to the base class; GetOrdinal is not called from here.
            ''' </summary>
            Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#End Region

#Region "Properties"

            Public ReadOnly Property id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            Public ReadOnly Property recordid() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_recordid)
                End Get
            End Property

            Public ReadOnly Property MostRecentlyUsedType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
                End Get
            End Property

            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property CheckedOutToUserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckedOutToUserId)
                End Get
            End Property

            Public ReadOnly Property summary() As String
                Get
                    Return GartaNiaDB.GetString(_summary)
                End Get
            End Property

            Public ReadOnly Property LastUsed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property MajorVersion() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            Public ReadOnly Property IsOffline() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property EncryptContractId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EncryptContractId)
                End Get
            End Property

            Public ReadOnly Property ReadOnlyExtension() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            Public ReadOnly Property TypeName() As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property

            Public ReadOnly Property Link() As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property

            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property FullOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property AttachmentCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AttachmentCount)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            ''' <summary>
            ''' Returned as GetString gives it. Nothing here checks that the path exists or combines
            ''' it with a folder.
            ''' </summary>
            Public ReadOnly Property PathToPreview() As String
                Get
                    Return GartaNiaDB.GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail() As String
                Get
                    Return GartaNiaDB.GetString(_PathToThumbnail)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' LastEdited and LastEditedBy come from separate columns, one converted to DateTime
            ''' and one to Integer. This class does not keep them in step.
            ''' </summary>
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            ''' <summary>
            ''' Converted with GetDateTime like Created and LastEdited. PublishedBy below is its
            ''' matching Integer column.
            ''' </summary>
            Public ReadOnly Property Published() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat() As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' Long for the same reason as in the documents-by-format reader: a file of
            ''' 3,000,000,000 bytes exceeds Integer.MaxValue and would not fit an Integer getter.
            ''' </summary>
            Public ReadOnly Property FileSize() As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property CreationPath() As String
                Get
                    Return GartaNiaDB.GetString(_CreationPath)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            ''' <summary>
            ''' Last column of this reader. Like every getter here, it relies on GetOrdinal having
            ''' stored the position of AutomaticDiscardingCodeId.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property

#End Region

#End Region

            ''' <summary>
            ''' Performs the 39 lookups that pair with the fields above. A single missing or renamed
            ''' column makes GetOrdinal throw IndexOutOfRangeException, so the result set has to
            ''' keep every name used here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _recordid = GartaNiaDB.SQLDataReader.GetOrdinal("recordid")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _CheckedOutToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckedOutToUserId")
                _summary = GartaNiaDB.SQLDataReader.GetOrdinal("summary")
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
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _CreationPath = GartaNiaDB.SQLDataReader.GetOrdinal("CreationPath")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
            End Sub

        End Class

        Partial Private Class Load_MostRecentlyMoveFileDocumentFolderLocation
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column positions for the folder-location result, filled by GetOrdinal below.
            ''' Twenty-four are declared, and each has one lookup.
            ''' </summary>
            Private _id As Integer
            ''' <summary>
            ''' Spelled _Recordid, with a lower-case id, unlike _RecordId in LoadByType. The lookup
            ''' name in GetOrdinal uses this spelling, and a differently cased result column would
            ''' still match through the case-insensitive fallback.
            ''' </summary>
            Private _Recordid As Integer
            ''' <summary>
            ''' TableId appears only in this reader, and its getter returns it as an Integer.
            ''' </summary>
            Private _TableId As Integer
            Private _MostRecentlyUsedType As Integer
            Private _DisplayName As Integer
            Private _DisplayNamePattern As Integer
            Private _LastUsed As Integer
            Private _Number As Integer
            Private _FileId As Integer
            Private _Description As Integer
            Private _IsImageFolder As Integer
            Private _IsOffline As Integer
            Private _OfflineState As Integer
            Private _EncryptContractId As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _HasWebPage As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _ParentId As Integer
            ''' <summary>
            ''' This reader looks up ParentNodeType, whereas the documents-by-format reader looks up
            ''' ParentType. The two column names are not interchangeable between the readers.
            ''' </summary>
            Private _ParentNodeType As Integer
            Private _Status As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer

            ''' <summary>
            ''' Hands the reader to the base class and performs no lookups.
            ''' </summary>
            Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up all 24 columns. As in the other readers, any name absent from the result
            ''' raises IndexOutOfRangeException here, before any property is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _id = GartaNiaDB.SQLDataReader.GetOrdinal("id")
                _Recordid = GartaNiaDB.SQLDataReader.GetOrdinal("Recordid")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _MostRecentlyUsedType = GartaNiaDB.SQLDataReader.GetOrdinal("MostRecentlyUsedType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _OfflineState = GartaNiaDB.SQLDataReader.GetOrdinal("OfflineState")
                _EncryptContractId = GartaNiaDB.SQLDataReader.GetOrdinal("EncryptContractId")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentNodeType")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub

            Public ReadOnly Property id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_id)
                End Get
            End Property

            ''' <summary>
            ''' Uses the position stored for the Recordid column. Callers compile against this
            ''' getter's spelling, which differs in case from LoadByType.RecordId.
            ''' </summary>
            Public ReadOnly Property Recordid() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Recordid)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a raw Integer; no table lookup happens here.
            ''' </summary>
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property MostRecentlyUsedType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MostRecentlyUsedType)
                End Get
            End Property

            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' DisplayName and DisplayNamePattern are separate columns. This reader does not apply
            ''' the pattern to build the name.
            ''' </summary>
            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property LastUsed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            ''' <summary>
            ''' Number is read as a String in each reader here, so whatever text the column holds is
            ''' passed through without any numeric conversion.
            ''' </summary>
            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Read with GetInteger even though the name reads like a flag, while IsOffline below
            ''' uses GetBoolean. Changing the return type to Boolean would also require switching
            ''' the helper call to GetBoolean.
            ''' </summary>
            Public ReadOnly Property IsImageFolder() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property IsOffline() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            ''' <summary>
            ''' OfflineState is a separate Integer column alongside the Boolean IsOffline. Neither
            ''' getter derives its value from the other.
            ''' </summary>
            Public ReadOnly Property OfflineState() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OfflineState)
                End Get
            End Property

            Public ReadOnly Property EncryptContractId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EncryptContractId)
                End Get
            End Property

            ''' <summary>
            ''' Boolean like HasChildDocuments and HasWebPage below. The three come from separate
            ''' columns and are read independently.
            ''' </summary>
            Public ReadOnly Property HasChildDocumentShortCuts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property HasWebPage() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' Returned as an Integer from the column position that GetOrdinal stored in
            ''' _PermissionRootRecordId.
            ''' </summary>
            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

        End Class
#End Region

    End Class
End Namespace
