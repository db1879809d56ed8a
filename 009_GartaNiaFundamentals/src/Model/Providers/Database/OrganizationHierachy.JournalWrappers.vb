' Turns rows from journal and search stored procedure results into typed, read-only values. Each
' nested wrapper derives from StoredProcedureWrapperBase and works over GartaNiaDB.SQLDataReader.
' Its GetOrdinal override looks up each needed column by name and stores that position in an
' Integer field. Each property then reads the reader's current row at that stored position through
' a typed GartaNiaDB getter. No property takes a row argument, so values follow the caller's
' position in the reader. A renamed or dropped column fails when GetOrdinal runs, not on a later
' property read.
Imports GartaNia.Fundamentals.CommonClasses
Imports Microsoft.Data.SqlClient
Imports System.Security
Imports System.Text
Imports GartaNia.Fundamentals.BackgroundTasks
Imports GartaNia.Fundamentals.SearchProviders
Imports GartaNia.Fundamentals.Model.Provider
Imports GartaNia.Fundamentals.WAL
Imports GartaNia.Fundamentals.Integration
Imports GartaNia.Fundamentals.CommonClasses.SessionInformation

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Fundamentals.Model.Providers.OrganizationHierachy

#Region "Stored Procedure Wrappers"

#Region "Journals"

        Partial Private Class SelectDocumentsByJournalId
            Inherits Provider.StoredProcedureWrapperBase

#Region "Predefined methods"

            ''' <summary>
            ''' ATTENTION: This method is called from the constructor 
            ''' and therefore only local variables should be initialized.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Resolves each column name to its position once, so each later property read is a
                ' lookup by position instead of a name search on every row.
                ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is not in
                ' the result set. Every name listed here must therefore be returned by the
                ' procedure, even if no caller reads that property.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                ' The order of these assignments does not matter, because each looks its column up
                ' by name. The procedure may reorder its result columns freely, but a renamed
                ' column has to be renamed in the matching string here as well.
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                ' The id and the _Name column are looked up separately for creator, editor and
                ' publisher, so the name text comes with the row. Both must stay in the result
                ' set, because each has its own GetOrdinal call.
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _hasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("hasNotes")
                _tasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("tasksCount")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
            End Sub

#End Region

            ''' <summary>
            ''' Like every property in these wrappers, this passes only the stored ordinal. It
            ''' returns the value from whichever row the reader is on at the time of the call, so it
            ''' is only meaningful once the caller's Read has moved the reader onto a row.
            ''' </summary>
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Reads the raw value through the reader's indexer and converts it with ToString
            ''' instead of GartaNiaDB.GetString. The result therefore does not depend on the column
            ''' being a text type, and a uniqueidentifier value comes back in its standard
            ''' hyphenated text form.
            ''' </summary>
            Public ReadOnly Property GUID() As String
                Get
                    Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GartaNiaDB.GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is returned as it stands in the row. This wrapper does not filter deleted
            ''' rows, so callers that must skip them have to test this flag themselves.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created, LastEdited and Published return a plain Date, so they cannot express an
            ''' absent value the way DateTaken's Date? can. Whatever a null column turns into is
            ''' decided inside GetDateTime.
            ''' </summary>
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Bracketed because Type is a Visual Basic keyword. The brackets affect only the
            ''' property name, and the column is still looked up as plain "Type" in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property [Type]() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary() As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' ReadOnlyExtension is a Boolean read from its own column, not a check computed from
            ''' Extension. The two are independent columns with separate ordinals.
            ''' </summary>
            Public ReadOnly Property ReadOnlyExtension() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ReadOnlyExtension)
                End Get
            End Property

            Public ReadOnly Property Published() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are separate integer columns read independently.
            ''' Nothing in this wrapper combines them, so building a version text from the pair is
            ''' up to the caller.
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

            ''' <summary>
            ''' Returned as Integer rather than Boolean, as is FullOffline below, so callers compare
            ''' it numerically. Changing it to Boolean would change the getter used and every
            ''' caller's comparison.
            ''' </summary>
            Public ReadOnly Property IsOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property FileStatus() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property

            ''' <summary>
            ''' The lower-case names hasNotes and tasksCount mirror their column names. Only the
            ''' string passed to GetOrdinal has to match the result set, so the property names could
            ''' change without touching the procedure.
            ''' </summary>
            Public ReadOnly Property hasNotes() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_hasNotes)
                End Get
            End Property

            Public ReadOnly Property tasksCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_tasksCount)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Read through GetLong into a Long, so values beyond Integer.MaxValue (2,147,483,647)
            ''' fit. The neighbouring integer columns, read with GetInteger, do not have that range.
            ''' </summary>
            Public ReadOnly Property FileSize() As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Public ReadOnly Property OutlookItemKind() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookItemKind)
                End Get
            End Property

            Public ReadOnly Property HasShortcut() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property AgendaItemId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property IsInProcessSigning() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            ''' <summary>
            ''' Returned as one Integer. The wrapper does not split the combined value into its
            ''' parts, so any test of individual bits happens in the code that reads this property.
            ''' </summary>
            Public ReadOnly Property EnvelopesSubStatusesBitSum() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' Unlike the other integer columns in this class, this goes through
            ''' GetIntegerButZeroNotConsiderAsNull with -1 as a second argument. Its results for
            ''' zero or null columns need not match what GetInteger gives for the same value.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning() As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            Public ReadOnly Property ParentFileIsLocked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            ''' <summary>
            ''' The only nullable date in this class. The Date? type lets an absent value be
            ''' Nothing, so callers must check HasValue before reading Value, or that access throws
            ''' InvalidOperationException.
            ''' </summary>
            Public ReadOnly Property DateTaken() As Date?
                Get
                    Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
                End Get
            End Property

            Public ReadOnly Property HasAttachment() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            Public ReadOnly Property IsPublishedOnExternalSite() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps another journal result set with its own ordinal fields, constructor and
        ''' properties. It shares column names such as RefNodeId, GUID and Status with the document
        ''' wrapper only by name, and each is resolved against this wrapper's own reader.
        ''' </summary>
        Private Class SelectFilesByJournalId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Hands the reader straight to the base class, where GetOrdinal runs. Each ordinal
            ''' field below is therefore filled before this constructor returns and before any
            ''' property can be read.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#Region "Predefined methods"

            ''' <summary>
            ''' Each field holds a column position, not a value, which is why all are Integer even
            ''' for text, date and Double columns. An unassigned field stays 0, and 0 is a valid
            ''' ordinal, so a field skipped in GetOrdinal would silently read the first column
            ''' instead of failing.
            ''' </summary>
            Private _FileID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _OUId As Integer
            Private _RefFileId As Integer
            Private _Title As Integer
            Private _Type As Integer
            Private _Sort As Integer
            Private _GUID As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Description As Integer
            Private _TypeName As Integer
            Private _Number As Integer
            Private _Status As Integer
            Private _SynchronizeSource As Integer
            Private _SynchronizeIdentifier As Integer
            Private _DisplayNamePattern As Integer
            Private _IsOffline As Integer
            Private _FullOffline As Integer
            Private _hasNotes As Integer
            Private _tasksCount As Integer
            Private _HasShortcut As Integer
            Private _HasWebPage As Integer
            Private _Locked As Integer

            ''' <summary>
            ''' ATTENTION: This method is called from the constructor 
            ''' and therefore only local variables should be initialized.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' This class looks up "FileID" where the document wrapper uses "FileId".
                ' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive
                ' one, so either spelling resolves against a column named either way.
                _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                ' TypeName is looked up as its own column next to Type, so the row carries both an
                ' integer type and a text value. They are read independently and are not checked
                ' against each other.
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _hasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("hasNotes")
                _tasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("tasksCount")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

#End Region

            ''' <summary>
            ''' Returns the row's FileID through GetInteger. RefFileId and OUId are separate integer
            ''' columns, and none of the three is checked against the others here.
            ''' </summary>
            Public ReadOnly Property FileID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property OUId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property RefFileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefFileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property [Type]() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            ''' <summary>
            ''' Read as Double through GetDouble, so a value such as 1.4 keeps its fraction. Code
            ''' that orders rows by it must compare doubles; converting with CInt would turn 1.4 and
            ''' 1.0 into the same value, 1.
            ''' </summary>
            Public ReadOnly Property Sort() As Double
                Get
                    Return GartaNiaDB.GetDouble(_Sort)
                End Get
            End Property

            ''' <summary>
            ''' No null check is made before ToString, so a null column gives the text of
            ''' DBNull.Value rather than Nothing. Callers testing for an absent GUID cannot compare
            ''' the result against Nothing.
            ''' </summary>
            Public ReadOnly Property GUID() As String
                Get
                    Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property TypeName() As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Status is a plain Integer column, returned without any mapping. Its numeric meaning
            ''' is not interpreted anywhere in this wrapper.
            ''' </summary>
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeSource is read as Integer, while SynchronizeIdentifier below is read as
            ''' text. The pair goes through different getters, and each depends only on its own
            ''' ordinal.
            ''' </summary>
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            ''' <summary>
            ''' Returns the pattern text as stored. Nothing here applies it to Title, Number or any
            ''' other column of the row.
            ''' </summary>
            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            Public ReadOnly Property IsOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property hasNotes() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_hasNotes)
                End Get
            End Property

            Public ReadOnly Property tasksCount() As Integer
                Get
                    ' tasksCount is an Integer taken straight from the row, not computed from any
                    ' other column in this wrapper.
                    Return GartaNiaDB.GetInteger(_tasksCount)
                End Get
            End Property

            Public ReadOnly Property HasShortcut() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            ''' <summary>
            ''' HasWebPage exists in this wrapper but not in the document wrapper, so code shared
            ''' between the two result types cannot rely on it.
            ''' </summary>
            Public ReadOnly Property HasWebPage() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Reads a six-column result set. GetOrdinal resolves exactly the six names below, and each
        ''' property reads one of them from the reader's current row.
        ''' </summary>
        Private Class SelectJournalItemsNyJournalId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Follows the same pattern as the file wrapper: the base constructor runs GetOrdinal,
            ''' so the six ordinal fields are set before any property read.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#Region "Predefined methods"

            ''' <summary>
            ''' These six fields are the only state in the class, and each holds a column position.
            ''' Adding a column therefore takes a field, a lookup in GetOrdinal and a property
            ''' together.
            ''' </summary>
            Private _Alias As Integer
            Private _JournalId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Allowed As Integer
            Private _HasChildren As Integer

            ''' <summary>
            ''' ATTENTION: This method is called from the constructor 
            ''' and therefore only local variables should be initialized.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' The column name string is "Alias" without brackets. Brackets are only needed
                ' where Alias is used as an identifier, as in the property below.
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _JournalId = GartaNiaDB.SQLDataReader.GetOrdinal("JournalId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
            End Sub

#End Region

#Region "Properties"

            ''' <summary>
            ''' Bracketed because Alias is a Visual Basic keyword. Callers reach it through member
            ''' access as .Alias or by writing [Alias].
            ''' </summary>
            Public ReadOnly Property [Alias]() As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property

            Public ReadOnly Property JournalId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_JournalId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Allowed is read as Boolean while HasChildren below is read as Integer, so the two
            ''' columns need different tests in callers.
            ''' </summary>
            Public ReadOnly Property Allowed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Allowed)
                End Get
            End Property

            ''' <summary>
            ''' Returned as Integer despite the Has prefix, so callers test it numerically. Treating
            ''' it as Boolean would need a conversion where it is used.
            ''' </summary>
            Public ReadOnly Property HasChildren() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasChildren)
                End Get
            End Property

#End Region

        End Class

#End Region

#Region "Search"

        Partial Private Class PerformSearch_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the reader to the base constructor, which is where the base class runs
            ''' GetOrdinal for this wrapper.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#Region "Predefined methods"

            ''' <summary>
            ''' Each of these fields stores the position of one search-result column. As in the
            ''' other wrappers, they start at 0, which is a valid ordinal, so each must be assigned
            ''' before its column is read.
            ''' </summary>
            Private _recordid As Integer
            Private _tableid As Integer
            Private _parentid As Integer
            Private _DisplayName As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedBy_Name As Integer
            Private _CheckOutTo As Integer
            Private _Number As Integer
            Private _DisplayNamePattern As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Extension As Integer
            Private _IsOffline As Integer
            Private _OfflineState As Integer
            ''' <summary>
            ''' _FileId and _FileFileId further down are distinct slots for two differently named
            ''' columns. They must not be merged, even though their names look alike.
            ''' </summary>
            Private _FileId As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _NodeType As Integer
            Private _hasNotes As Integer
            Private _tasksCount As Integer
            Private _summary As Integer
            Private _Description As Integer
            Private _IsImageFolder As Integer
            Private _score As Integer
            Private _fileSize As Integer
            Private _customData As Integer
            ''' <summary>
            ''' _status, _FileStatus, _DocumentStatus and _StatusFile are four separate slots, each
            ''' for its own column. All are Integer positions, so swapping two of them would read
            ''' the wrong column without any error.
            ''' </summary>
            Private _status As Integer
            Private _documentTypeName As Integer
            Private _published As Integer
            Private _publishedBy As Integer
            Private _publishedBy_Name As Integer
            Private _checkOutDate As Integer
            Private _FileTypeName As Integer
            Private _TypeId As Integer
            Private _FileStatus As Integer
            Private _FileFileId As Integer
            Private _FileTitle As Integer
            Private _FileNumber As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _HasChildFolders As Integer
            Private _DocumentStatus As Integer
            Private _DocumentType As Integer
            Private _LetterMergeShortCuts As Integer
            Private _OutlookItemKind As Integer
            Private _HasShortcut As Integer
            Private _IsInFavourites As Integer
            Private _HasWebPage As Integer
            Private _ArchivingAction As Integer
            Private _DocumentProjectNumber As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _DocumentProjectTitle As Integer
            Private _TemplateVersion As Integer
            Private _StatusFile As Integer
            Private _ReadOnlyExtension As Integer
            Private _Attachments As Integer
            Private _Identity As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _DocumentIsBeingEditedNow As Integer
            Private _Discussed As Integer
            Private _PublicAccess As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _DocumentDirection As Integer
            Private _PACReferenceId As Integer
            Private _Locked As Integer
            Private _LatestActiveVersion_Approved As Integer
            Private _HasAttachment As Integer
            Private _ParentFileNumber As Integer
            Private _ParentFileTitle As Integer
            Private _IsInProcessSigning As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _ParentFileIsLocked As Integer
            Private _AgendaItemId As Integer
            Private _DateTaken As Integer
            ''' <summary>
            ''' _Deleted is a separate position from _DeletedDate, _DeletedBy and _DeletedBy_Name,
            ''' so each of these columns is read on its own.
            ''' </summary>
            Private _Deleted As Integer
            Private _AutomaticDiscardingState As Integer
            Private _AutomaticDiscardingCodeId As Integer
            Private _AutomaticDiscardingCodeName As Integer
            Private _AutomaticDiscardedDate As Integer
            Private _UseAsSource As Integer
#End Region

        End Class
#End Region

#End Region

    End Class
End Namespace
