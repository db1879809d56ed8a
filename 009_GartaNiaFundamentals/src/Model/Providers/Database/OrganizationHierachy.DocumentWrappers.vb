' Wraps the rows returned by two stored-procedure loads of a parent's contents: one set of
' shortcut rows and one set of document rows. Each wrapper is a private nested class of the
' database-backed OrganizationHierachy provider and inherits StoredProcedureWrapperBase, which
' receives the SqlDataReader through the constructor. In the document-row wrapper, GetOrdinal
' turns each column name into a position held in an Integer field. Each typed property passes such
' a position to the GartaNiaDB helper that matches its return type and returns the result without
' storing it. Ordinals must be resolved before any property is read, and every property depends on
' its column name being present in the result set.
Imports GartaNia.CPRIntegration
Imports GartaNia.Fundamentals.Enums.EnumHelper
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.PeriodicActions.PeriodicLetters

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

        Partial Private Class OrganizationHierachy_LoadDocumentShortCutsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each property of this shortcut row reads one column through GartaNiaDB using a stored
            ''' ordinal. No getter caches its result, so every access repeats the read. Copy a value
            ''' into a local when it is used several times.
            ''' </summary>
            Public ReadOnly Property RefNodeId As Integer
                Get
                    ' The getter holds no value of its own: it passes the stored ordinal to
                    ' GartaNiaDB.GetInteger and returns what comes back. Integer is a value type,
                    ' so a database null can never reach callers as Nothing; it arrives as
                    ' whatever number GetInteger produces for it.
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            ''' <summary>
            ''' NodeType is a raw Integer, not an enum, so nothing here limits it to a known set of
            ''' values; any comparison against specific numbers is left to the caller.
            ''' </summary>
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' Title and Description come from two different columns, so an empty Title is never
            ''' filled in from Description here, and the reverse is also true.
            ''' </summary>
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' CheckOutTo and CheckOutDate are separate columns read by different helpers,
            ''' GetInteger and GetDateTime. Nothing here ties one to the other, so code that decides
            ''' whether a row is checked out must choose which of the two it relies on.
            ''' </summary>
            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            ''' <summary>
            ''' The getter does no trimming or case change itself and passes on whatever GetString
            ''' returns. Comparisons against an extension should therefore state their own case
            ''' rule, for example String.Equals with StringComparison.OrdinalIgnoreCase.
            ''' </summary>
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' Created, LastEdited, Published and CheckOutDate all go through GetDateTime and
            ''' return a plain Date. They can be compared with each other directly, for example
            ''' LastEdited &gt;= Created, once callers have handled whatever GetDateTime yields for
            ''' a null.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy is an Integer and CreatedBy_Name a String, each read from its own column.
            ''' Neither getter looks one up from the other, so dropping or renaming either column
            ''' affects only its own property.
            ''' </summary>
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Because this returns a plain Date, LastEdited = Nothing compares against the default
            ''' Date value, not against a database null. A test for a missing edit date has to use
            ''' the value GetDateTime gives for null.
            ''' </summary>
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

            ''' <summary>
            ''' Like CreatedBy_Name, this name is text taken straight from its own column. Code that
            ''' displays it should handle both a Nothing and an empty result from GetString;
            ''' String.IsNullOrEmpty covers either case.
            ''' </summary>
            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Summary is returned exactly as GetString gives it, so any length limit or trimming
            ''' for display has to happen in the caller.
            ''' </summary>
            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Attachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property

            ''' <summary>
            ''' FileId, RefNodeId and ShortCutId all share the Integer type, so the compiler cannot
            ''' catch one being passed where another is expected. A mix-up shows up only as wrong
            ''' matches at run time.
            ''' </summary>
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' Number is read as a String, so sorting by it orders text, not values. Under an
            ''' ordinal comparison "10" sorts before "9".
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Compare together with MinorVersion as numbers, major first. As text, "2.10" would
            ''' sort before "2.9" even though it is the later version.
            ''' </summary>
            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            ''' <summary>
            ''' MinorVersion is read independently of MajorVersion, and nothing here combines them.
            ''' A display string such as MajorVersion &amp; "." &amp; MinorVersion, giving "2.9", is
            ''' built by the caller.
            ''' </summary>
            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' ReadOnlyExtension is a Boolean read through GetBoolean from a column separate from
            ''' the Extension text. This class does not derive one from the other.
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

            ''' <summary>
            ''' Link is text and LinkType an Integer from a separate column. Any rule about which
            ''' LinkType values make Link meaningful is not enforced here.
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
            ''' Like the other plain Date properties, this cannot hold a null. A missing date
            ''' reaches callers as whatever GartaNiaDB.GetDateTime maps it to.
            ''' </summary>
            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            ''' <summary>
            ''' PublishedBy relates to Published and PublishedBy_Name the same way CreatedBy relates
            ''' to Created and CreatedBy_Name. All three are separate columns with their own getters
            ''' and are read independently.
            ''' </summary>
            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' DocumentTypeId, FileStatus, Type and Status are all returned as raw Integers with no
            ''' enum conversion, unlike DocumentDirection. Callers compare them against values they
            ''' define themselves.
            ''' </summary>
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' FileStatus and Status are two different Integer columns. Neither getter reads the
            ''' other, so code must not treat them as interchangeable.
            ''' </summary>
            Public ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property MailListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' IsOffline is a Boolean, while FullOffline below is an Integer. With Option Strict
            ''' Off, If FullOffline Then still compiles and treats any nonzero number as True, so
            ''' test FullOffline against explicit values instead.
            ''' </summary>
            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            ''' <summary>
            ''' HasNotes is a Boolean flag, separate from the TasksCount Integer further down.
            ''' Neither value is derived from the other here.
            ''' </summary>
            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            Public ReadOnly Property TasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TasksCount)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            ''' <summary>
            ''' Status and StatusName are read from separate columns. StatusName is not looked up
            ''' from Status in this class, so the two agree only as far as the query returns them
            ''' that way.
            ''' </summary>
            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' ShortCutType is read on shortcut rows. The document rows' GetOrdinal resolves no
            ''' ShortCutType column, so code that handles both row kinds cannot take this value from
            ''' a document row.
            ''' </summary>
            Public ReadOnly Property ShortCutType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutType)
                End Get
            End Property

            Public ReadOnly Property ShortCutAttachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property

            ''' <summary>
            ''' Separate from ShortCutAttachments. The two counts come from different columns, and
            ''' one must not be used in place of the other.
            ''' </summary>
            Public ReadOnly Property ShortCutAttachmentsToShortCut As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachmentsToShortCut)
                End Get
            End Property

            ''' <summary>
            ''' A shortcut row has its own ShortCutId next to FileId and RefNodeId. Keep the three
            ''' apart when matching shortcut rows against document rows.
            ''' </summary>
            Public ReadOnly Property ShortCutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutId)
                End Get
            End Property

            ''' <summary>
            ''' OutlookItemKind is a raw Integer on both row kinds. No enum is applied to it here,
            ''' so its values are interpreted by callers.
            ''' </summary>
            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property StatusName As String
                Get
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property

            ''' <summary>
            ''' To this class, CustomData is opaque text: GetString returns it and no parsing
            ''' happens here. Any structure inside it is the caller's concern, including handling
            ''' text that does not match the expected structure.
            ''' </summary>
            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' Long for the same reason as FileSize on document rows. Values above 2,147,483,647,
            ''' such as 3,221,225,472 for a 3 GiB file, would overflow an Integer.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            ''' <summary>
            ''' IsInFavourites and the flags that follow each map one column to one Boolean through
            ''' GetBoolean. Boolean is a value type, so a database null reaches callers as whatever
            ''' GetBoolean returns for it, never as Nothing.
            ''' </summary>
            Public ReadOnly Property IsInFavourites As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInFavourites)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            ''' <summary>
            ''' PermissionRootRecordId and PermissionRootTableId are separate Integers. Because
            ''' neither getter caches, read both while the same row is current; reading one,
            ''' advancing, then reading the other would pair values from two rows.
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
            ''' PermissionsDisconnected is a Boolean from its own column. Nothing here combines it
            ''' with the two permission-root Integers above.
            ''' </summary>
            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            ''' <summary>
            ''' TemplateVersion is a single String, not split into two Integers the way MajorVersion
            ''' and MinorVersion are. Comparing two template versions numerically therefore needs
            ''' parsing first, with a fallback for text that does not parse.
            ''' </summary>
            Public ReadOnly Property TemplateVersion As String
                Get
                    Return GartaNiaDB.GetString(_TemplateVersion)
                End Get
            End Property

            ''' <summary>
            ''' The value is whatever the query put in this column for the row. Reading the property
            ''' again later on the same row does not query the database again, so it can be stale by
            ''' the time it is used.
            ''' </summary>
            Public ReadOnly Property DocumentIsBeingEditedNow As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
                End Get
            End Property

            Public ReadOnly Property Discussed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Discussed)
                End Get
            End Property

            ''' <summary>
            ''' DocumentProjectNumber is kept as text, like DocumentProjectTitle below. A caller
            ''' that wants numeric order must parse it.
            ''' </summary>
            Public ReadOnly Property DocumentProjectNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectTitle)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            ''' <summary>
            ''' EmailGroupName is plain text from its own column. Nothing in this class links it to
            ''' MailListId.
            ''' </summary>
            Public ReadOnly Property EmailGroupName As String
                Get
                    Return GartaNiaDB.GetString(_EmailGroupName)
                End Get
            End Property

            ''' <summary>
            ''' ShowIconInGreyTone and ShowConfidentialIcon are independent Booleans from two
            ''' columns. Nothing stops both being True on the same row, so display code must decide
            ''' how to combine them.
            ''' </summary>
            Public ReadOnly Property ShowIconInGreyTone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
                End Get
            End Property

            Public ReadOnly Property ShowConfidentialIcon As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
                End Get
            End Property

            ''' <summary>
            ''' AgendaItemId is returned as an Integer. A row with no agenda item still yields a
            ''' number, because Integer cannot be Nothing.
            ''' </summary>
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
            ''' Reading Viewed only reads a column; the getter changes nothing. Accessing it does
            ''' not mark the row as viewed.
            ''' </summary>
            Public ReadOnly Property Viewed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Viewed)
                End Get
            End Property

            ''' <summary>
            ''' This description belongs to its own column and is distinct from the row's
            ''' Description property. Each getter reads a different ordinal.
            ''' </summary>
            Public ReadOnly Property LatestActiveVersion_Description As String
                Get
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property

            ''' <summary>
            ''' Same implicit Integer-to-DocumentDirection conversion as in the document rows: it
            ''' depends on Option Strict being Off, and undefined numbers are passed through without
            ''' a check.
            ''' </summary>
            Public ReadOnly Property DocumentDirection As GartaNia.Fundamentals.Enums.DocumentDirection
                Get
                    Return GartaNiaDB.GetInteger(_DocumentDirection)
                End Get
            End Property

            ''' <summary>
            ''' SortingKey is a String, so its order depends on the comparison the caller picks.
            ''' String.CompareOrdinal and a culture-aware comparison can put the same keys in
            ''' different orders.
            ''' </summary>
            Public ReadOnly Property SortingKey As String
                Get
                    Return GartaNiaDB.GetString(_SortingKey)
                End Get
            End Property

            ''' <summary>
            ''' Locked and ParentFileIsLocked come from two columns, and nothing here makes one
            ''' imply the other. A caller that blocks edits because of a lock must check both.
            ''' </summary>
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

            ''' <summary>
            ''' LatestActiveVersion_Approved, MajorVersion and MinorVersion are separate columns.
            ''' This class does not check that they refer to the same version.
            ''' </summary>
            Public ReadOnly Property LatestActiveVersion_Approved As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
                End Get
            End Property

            ''' <summary>
            ''' HasAttachment is a Boolean from its own column. The getter does not compute it from
            ''' the Integer Attachments, so the two are not guaranteed to match, for example when
            ''' HasAttachment is False while Attachments is 2.
            ''' </summary>
            Public ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            ''' <summary>
            ''' IsInProcessSigning, EnvelopesSubStatusesBitSum and CertifiedBySigning are three
            ''' columns read by three different helpers: GetBoolean, GetInteger and
            ''' GetIntegerButZeroNotConsiderAsNull.
            ''' </summary>
            Public ReadOnly Property IsInProcessSigning As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            ''' <summary>
            ''' This value is returned as a single Integer. The class does not split it into parts;
            ''' any decomposition is done by callers.
            ''' </summary>
            Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    ' Unlike every other integer column in these rows, this one goes through
                    ' GetIntegerButZeroNotConsiderAsNull with -1 as the second argument. Swapping
                    ' it for GetInteger could change what callers receive for this column, so keep
                    ' the separate helper and its argument when editing this getter.
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            Public ReadOnly Property DateTaken As DateTime?
                Get
                    ' The only date property here typed DateTime?, so callers must handle Nothing.
                    ' Every other date property returns a plain Date, a value type that cannot
                    ' carry a null. Code that treats all dates on this row alike has to unwrap
                    ' this one first.
                    Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
                End Get
            End Property

            ''' <summary>
            ''' OneDriveId is plain text from its own column and is returned without any format
            ''' check.
            ''' </summary>
            Public ReadOnly Property OneDriveId As String
                Get
                    Return GartaNiaDB.GetString(_OneDriveId)
                End Get
            End Property
        End Class

        Partial Private Class OrganizationHierachy_LoadDocumentsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds a column ordinal, not a column value. That is why all of them are
            ''' Integer even where the matching property returns String, Date, Boolean or Long. They
            ''' start at 0 until GetOrdinal assigns them, so a getter called before that would pass
            ''' ordinal 0 to GartaNiaDB.
            ''' </summary>
            Private _DocumentId As Integer
            ''' <summary>
            ''' The fields are declared in the same order as the assignments in GetOrdinal, which
            ''' makes it easy to check that each field has exactly one assignment. The declaration
            ''' order has no effect on the ordinals themselves.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Title As Integer
            Private _CheckOutTo As Integer
            Private _Extension As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _NearestOUName As Integer
            Private _Summary As Integer
            Private _Attachments As Integer
            Private _FileId As Integer
            Private _Number As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _IsOffline As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _ImageSize As Integer
            Private _Deleted As Integer
            Private _DeletedRefNodeId As Integer
            Private _DeletedNodeType As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _ReadOnlyExtension As Integer
            Private _TypeName As Integer
            Private _HasNotes As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _DocumentTypeId As Integer
            Private _IsEncripted As Integer
            Private _EncriptContractName As Integer
            Private _TasksCount As Integer
            Private _FullOffline As Integer
            Private _FileStatus As Integer
            Private _Description As Integer
            Private _MailListId As Integer
            Private _CheckOutDate As Integer
            Private _FileSize As Integer
            Private _Type As Integer
            Private _Status As Integer
            Private _StatusName As Integer
            Private _ShortCutAttachments As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _OutlookItemKind As Integer
            Private _CustomData As Integer
            Private _HasShortcut As Integer
            Private _IsInFavourites As Integer
            Private _TemplateId As Integer
            Private _PathToSlideShow As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _TemplateVersion As Integer
            Private _DocumentIsBeingEditedNow As Integer
            Private _Length As Integer
            Private _IdentityValue As Integer
            Private _IdentityType As Integer
            Private _Discussed As Integer
            Private _DocumentProjectNumber As Integer
            ''' <summary>
            ''' Visual Basic identifiers are case-insensitive, so this is the same name as
            ''' _DocumentProjectTitle. Declaring a second field spelled that way in this class would
            ''' be a duplicate declaration, and the DocumentProjectTitle property reads this field.
            ''' </summary>
            Private _documentProjectTitle As Integer
            Private _ArchivingAction As Integer
            Private _LetterMailingListId As Integer
            Private _PublicAccess As Integer
            Private _EmailGroupName As Integer
            Private _ShowIconInGreyTone As Integer
            Private _ShowConfidentialIcon As Integer
            Private _PACReferenceId As Integer
            Private _AgendaItemId As Integer
            Private _UseAsSource As Integer
            Private _Viewed As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _DocumentDirection As Integer
            Private _SortingKey As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer
            Private _LatestActiveVersion_Approved As Integer
            Private _HasAttachment As Integer
            ''' <summary>
            ''' _HasAttachments differs from _HasAttachment only by a trailing s. Each is filled
            ''' from its own column name in GetOrdinal, so the two must not be swapped when a
            ''' property for either is added.
            ''' </summary>
            Private _HasAttachments As Integer
            Private _IsInProcessSigning As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _DateTaken As Integer
            Private _OneDriveId As Integer
            Private _AutomaticDiscardingState As Integer

            ''' <summary>
            ''' The reader is handed straight to the base class, and this class keeps no reference
            ''' of its own. Ordinals and values are both read through GartaNiaDB, so the reader
            ''' passed in here is the one those calls are expected to use.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                ' A Visual Basic constructor must call MyBase.New as its first statement. Nothing
                ' in this class can therefore run before the base class has received the reader.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column position once, by name, so the getters below can read by index
            ''' instead of repeating a name lookup on each access. Each name here must be a column
            ''' in the query's result set. SqlDataReader.GetOrdinal throws IndexOutOfRangeException
            ''' for an unknown name, so removing or renaming a column in the query breaks this
            ''' method for every row. That holds for any name listed here, whether or not a property
            ''' reads the field it fills.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Each assignment depends only on its own column name, never on position. Columns
                ' can therefore be reordered or added in the query without editing the other
                ' lines. A new column needs both a field and a line here before any property can
                ' read it.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                ' GetOrdinal returns a zero-based position. If DocumentId is the first column of
                ' the result set, _DocumentId becomes 0, and each following name gets its own
                ' position whatever its place in this list.
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _NearestOUName = GartaNiaDB.SQLDataReader.GetOrdinal("NearestOUName")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _PathToPreview = GartaNiaDB.SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = GartaNiaDB.SQLDataReader.GetOrdinal("PathToThumbnail")
                ' ImageSize is resolved here like any other column. The choice to expose it,
                ' Length and IdentityValue as Strings is made in their getters, not in this
                ' lookup.
                _ImageSize = GartaNiaDB.SQLDataReader.GetOrdinal("ImageSize")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
                _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
                _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                ' The string "IsEncripted" must match the column name the query returns. Changing
                ' its spelling here alone would make GetOrdinal throw on every load, while
                ' renaming the field would not affect the lookup.
                _IsEncripted = GartaNiaDB.SQLDataReader.GetOrdinal("IsEncripted")
                _EncriptContractName = GartaNiaDB.SQLDataReader.GetOrdinal("EncriptContractName")
                _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
                _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
                _DocumentIsUsedAsLetterMergeSource = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _PathToSlideShow = GartaNiaDB.SQLDataReader.GetOrdinal("PathToSlideShow")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
                _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
                _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
                _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
                ' The field uses a lower-case d, but GetOrdinal only sees the string
                ' "DocumentProjectTitle". SqlDataReader.GetOrdinal tries an exact-case match first
                ' and falls back to a case-insensitive one.
                _documentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
                _EmailGroupName = GartaNiaDB.SQLDataReader.GetOrdinal("EmailGroupName")
                _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
                _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
                _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
                _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _SortingKey = GartaNiaDB.SQLDataReader.GetOrdinal("SortingKey")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _HasAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachments")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
            End Sub

            ''' <summary>
            ''' Only document rows expose DocumentId. Shortcut rows carry ShortCutId and RefNodeId
            ''' instead, so code shared between the two row types cannot rely on this property.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' None of these getters caches. Every property access calls GartaNiaDB again with the
            ''' stored ordinal, so copy a value into a local before a loop that uses it many times.
            ''' </summary>
            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            ''' <summary>
            ''' NodeType is an Integer here, just as on shortcut rows. Code that handles both row
            ''' kinds can compare it the same way.
            ''' </summary>
            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' Created on document rows and on shortcut rows both come from GetDateTime as a plain
            ''' Date. Values from the two row kinds can be merged into one sorted list without
            ''' conversion.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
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

            ''' <summary>
            ''' NearestOUName is a String read straight through GetString. Nothing here builds,
            ''' shortens or validates the name.
            ''' </summary>
            Public ReadOnly Property NearestOUName As String
                Get
                    Return GartaNiaDB.GetString(_NearestOUName)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Attachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Attachments)
                End Get
            End Property

            ''' <summary>
            ''' FileId and DocumentId are read from different columns. Code that merges document
            ''' rows with shortcut rows can key on FileId but should not assume FileId equals
            ''' DocumentId.
            ''' </summary>
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Major and minor versions are separate integers. Compare them as numbers, major
            ''' first, then minor. Joined into text, "2.10" sorts before "2.9", while numerically
            ''' (2, 10) follows (2, 9).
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
            ''' Date is a value type, so this never returns a null reference. How a database null
            ''' appears here depends on GartaNiaDB.GetDateTime, and callers testing for a missing
            ''' date must use that mapping rather than comparing with Nothing.
            ''' </summary>
            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IsOffline As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOffline)
                End Get
            End Property

            ''' <summary>
            ''' PathToPreview, PathToThumbnail and PathToSlideShow are each plain text. This class
            ''' does not check that a path exists or is well formed, so file access built on them
            ''' must handle a missing file.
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
            ''' String, so any numeric use requires parsing, and callers must handle values that do
            ''' not parse.
            ''' </summary>
            Public ReadOnly Property ImageSize As String
                Get
                    Return GartaNiaDB.GetString(_ImageSize)
                End Get
            End Property

            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            ''' <summary>
            ''' Like DeletedDate, DeletedRefNodeId, DeletedNodeType and DeletedBy are value types
            ''' that always yield a number. A zero or any other value here does not by itself show
            ''' whether the row was deleted.
            ''' </summary>
            Public ReadOnly Property DeletedRefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedRefNodeId)
                End Get
            End Property

            Public ReadOnly Property DeletedNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedNodeType)
                End Get
            End Property

            ''' <summary>
            ''' Plain Date, like Published, so a row with no deletion date still yields a Date
            ''' value. Test Deleted first rather than inferring deletion from this value.
            ''' </summary>
            Public ReadOnly Property DeletedDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property

            Public ReadOnly Property DeletedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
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

            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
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

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' IsEncripted is a Boolean and EncriptContractName a String from separate columns. The
            ''' getter does not check that a name is present when the flag is True.
            ''' </summary>
            Public ReadOnly Property IsEncripted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsEncripted)
                End Get
            End Property

            Public ReadOnly Property EncriptContractName As String
                Get
                    Return GartaNiaDB.GetString(_EncriptContractName)
                End Get
            End Property

            Public ReadOnly Property TasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TasksCount)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property MailListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' Long rather than Integer because a size above Integer.MaxValue (2,147,483,647) still
            ''' has to fit. A 3 GiB file is 3,221,225,472 bytes, which fits in Long but would
            ''' overflow Integer. Narrowing this property, or any local that receives it, to Integer
            ''' would fail on such files.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property StatusName As String
                Get
                    Return GartaNiaDB.GetString(_StatusName)
                End Get
            End Property

            ''' <summary>
            ''' Document rows also carry ShortCutAttachments next to Attachments. Keep the two
            ''' counts separate when totalling, so that a sum over both does not count the same
            ''' column twice.
            ''' </summary>
            Public ReadOnly Property ShortCutAttachments As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutAttachments)
                End Get
            End Property

            ''' <summary>
            ''' DocumentIsUsedAsLetterMergeSource is distinct from UseAsSource further down, which
            ''' reads another column. The two flags are not derived from each other here.
            ''' </summary>
            Public ReadOnly Property DocumentIsUsedAsLetterMergeSource As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsUsedAsLetterMergeSource)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' HasShortcut is only a Boolean. GetOrdinal resolves no ShortCutId or ShortCutType
            ''' column for document rows, so the shortcut itself cannot be identified from a
            ''' document row.
            ''' </summary>
            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property IsInFavourites As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInFavourites)
                End Get
            End Property

            ''' <summary>
            ''' TemplateId is an Integer and TemplateVersion a String, read from separate columns. A
            ''' caller that needs both should read them while the same row is current.
            ''' </summary>
            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property PathToSlideShow As String
                Get
                    Return GartaNiaDB.GetString(_PathToSlideShow)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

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

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property TemplateVersion As String
                Get
                    Return GartaNiaDB.GetString(_TemplateVersion)
                End Get
            End Property

            Public ReadOnly Property DocumentIsBeingEditedNow As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentIsBeingEditedNow)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as String, not as a number. Callers that need arithmetic must parse it and
            ''' handle text that is empty or not numeric.
            ''' </summary>
            Public ReadOnly Property Length As String
                Get
                    Return GartaNiaDB.GetString(_Length)
                End Get
            End Property

            ''' <summary>
            ''' IdentityValue is text and IdentityType an Integer, each from its own column.
            ''' Interpreting IdentityValue according to IdentityType is left to callers.
            ''' </summary>
            Public ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property IdentityType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IdentityType)
                End Get
            End Property

            Public ReadOnly Property Discussed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Discussed)
                End Get
            End Property

            Public ReadOnly Property DocumentProjectNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentProjectNumber)
                End Get
            End Property

            ''' <summary>
            ''' Reads the field spelled _documentProjectTitle. Because Visual Basic ignores case,
            ''' that is one field whichever casing is used in code.
            ''' </summary>
            Public ReadOnly Property DocumentProjectTitle As String
                Get
                    Return GartaNiaDB.GetString(_documentProjectTitle)
                End Get
            End Property

            Public ReadOnly Property ArchivingAction As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ArchivingAction)
                End Get
            End Property

            ''' <summary>
            ''' LetterMailingListId is distinct from MailListId earlier in this class. Each getter
            ''' reads its own column, and neither value is derived from the other.
            ''' </summary>
            Public ReadOnly Property LetterMailingListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LetterMailingListId)
                End Get
            End Property

            ''' <summary>
            ''' PublicAccess is an Integer, not a Boolean. Under Option Strict Off, If PublicAccess
            ''' Then would treat any nonzero number as True, so compare it with explicit values
            ''' instead.
            ''' </summary>
            Public ReadOnly Property PublicAccess As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublicAccess)
                End Get
            End Property

            Public ReadOnly Property EmailGroupName As String
                Get
                    Return GartaNiaDB.GetString(_EmailGroupName)
                End Get
            End Property

            Public ReadOnly Property ShowIconInGreyTone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowIconInGreyTone)
                End Get
            End Property

            Public ReadOnly Property ShowConfidentialIcon As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowConfidentialIcon)
                End Get
            End Property

            ''' <summary>
            ''' The property is spelled PACReferenceiId, with an i before Id, while the field and
            ''' the column name passed to GetOrdinal are PACReferenceId. Callers must use the
            ''' property spelling, and a search for the column name will not find this property.
            ''' </summary>
            Public ReadOnly Property PACReferenceiId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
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

            Public ReadOnly Property Viewed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Viewed)
                End Get
            End Property

            Public ReadOnly Property LatestActiveVersion_Description As String
                Get
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property

            ''' <summary>
            ''' The Integer returned by GetInteger is converted to DocumentDirection implicitly,
            ''' which compiles only while Option Strict is Off for this file. The conversion does
            ''' not check that the value is a defined member. A number with no matching
            ''' DocumentDirection member reaches callers unchanged, so a Select Case over this
            ''' property needs a Case Else.
            ''' </summary>
            Public ReadOnly Property DocumentDirection As GartaNia.Fundamentals.Enums.DocumentDirection
                Get
                    ' For example, a stored 7 with no DocumentDirection member of that value still
                    ' returns CType(7, DocumentDirection), and
                    ' [Enum].IsDefined(GetType(DocumentDirection), value) is False for it. That
                    ' check can separate undefined values before a Select Case.
                    Return GartaNiaDB.GetInteger(_DocumentDirection)
                End Get
            End Property

            Public ReadOnly Property SortingKey As String
                Get
                    Return GartaNiaDB.GetString(_SortingKey)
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
        End Class
    End Class
End Namespace
