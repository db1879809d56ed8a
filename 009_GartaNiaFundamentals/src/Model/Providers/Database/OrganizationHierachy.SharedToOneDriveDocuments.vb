' Reads document rows from a database reader through a nested wrapper, and fills custom column
' values on search results in parallel. The wrapper first resolves every column name to an ordinal
' in GetOrdinal. It then exposes one read-only typed property per column, which reads the reader's
' current row at that ordinal, so GetOrdinal must run before any property is read and the values
' follow the reader from row to row. SearchResultsCustomPropertiesRunAsync cuts the result list
' into five index ranges and hands each range to ProcessSearchResultsBatchAsync on its own task.
' Each batch walks its range, picks the item's concrete class from its node type, and passes the
' item to FillCustomColumnsProperties together with the shared search settings, column and field
' lists and extractor cache. The five tasks share those arguments and the list, but each batch
' reads only the items in its own range.
Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Stored Procedures"

#Region "GartaNia_Organization_Hierarchy_LoadSharedToOneDriveDocuments"

    Partial Private Class OrganizationHierachy_LoadSharedToOneDriveDocuments
        Inherits Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Looks up each column position once by name, so the getters below read by ordinal instead
        ''' of by name. Every name here has to match a column the procedure returns, and this must
        ''' run before any getter is used.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            ' The lookups run in this order, one per column. If one of them throws because the
            ' reader has no column of that name, the assignments below it do not run, and their
            ' fields keep whatever value they held before.
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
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
            _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
            _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
            _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
            _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
            _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
            _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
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
            _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
            _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
            _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
            _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
            _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
            _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
            _DocumentIsUsedAsLetterMergeSource =
                GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsUsedAsLetterMergeSource")
            _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
            _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
            _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
            _IsPublishedOnExternalSite =
                GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
            _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
            _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
            _PermissionsDisconnected =
                GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
            _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
            _DocumentIsBeingEditedNow =
                GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
            _Length = GartaNiaDB.SQLDataReader.GetOrdinal("Length")
            _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
            _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
            _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
            _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
            ' Visual Basic identifiers are not case-sensitive, so _documentProjectTitle here and
            ' in the DocumentProjectTitle getter name the same field, whatever spelling its
            ' declaration uses.
            _documentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
            _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
            _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
            _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
            _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
            _ShowConfidentialIcon =
                GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
            _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
            _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
            _UseAsSource = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsSource")
            _Viewed = GartaNiaDB.SQLDataReader.GetOrdinal("Viewed")
            _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
            _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            _LatestActiveVersion_Approved =
                GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
            _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
            _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
            _EnvelopesSubStatusesBitSum =
                GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
            _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
            _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
            _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
            _OneDrivePublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("OneDrivePublishDate")
            _ETag = GartaNiaDB.SQLDataReader.GetOrdinal("ETag")
            ' Adding a column to the wrapper takes three matching steps: a field for its ordinal,
            ' a lookup here with the exact column name, and a getter that reads that field with
            ' the helper for its type.
            _GartaNiaLocation = GartaNiaDB.SQLDataReader.GetOrdinal("GartaNiaLocation")
        End Sub

        ''' <summary>
        ''' Each getter reads the current row at the ordinal saved by GetOrdinal. The values
        ''' therefore change as the reader moves to the next row.
        ''' </summary>
        Public ReadOnly Property DocumentId As Integer
            Get
                ' Ids such as this one come back as plain Integer. The value returned for a
                ' database null is decided inside GetInteger, not here.
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property

        Public ReadOnly Property RefNodeId As Integer
            Get
                Return GartaNiaDB.GetInteger(_RefNodeId)
            End Get
        End Property

        ''' <summary>
        ''' NodeType is returned as a raw Integer, while DocumentDirection is cast to its enum by
        ''' its getter. Turning this value into a NodeType member is left to the caller.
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

        ''' <summary>
        ''' CheckOutTo is an Integer, and its date comes from the separate CheckOutDate column. The
        ''' two are read independently, and nothing here checks that they agree.
        ''' </summary>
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

        ''' <summary>
        ''' The _Name columns (CreatedBy_Name, LastEditedBy_Name, PublishedBy_Name) arrive as their
        ''' own strings next to the Integer ids. Reading a name makes no lookup by id.
        ''' </summary>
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

        Public ReadOnly Property Summary As String
            Get
                Return GartaNiaDB.GetString(_Summary)
            End Get
        End Property

        ''' <summary>
        ''' FileId is one of several Integer ids on the row, alongside RefNodeId, DeletedRefNodeId,
        ''' TemplateId and others. Each reads its own column, and none is derived from another.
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
        ''' Published, like Created, LastEdited, DeletedDate, CheckOutDate and OneDrivePublishDate,
        ''' goes through GetDateTime and returns a non-nullable Date. How a null column becomes a
        ''' Date is decided inside that helper.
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

        ''' <summary>
        ''' ImageSize, Length and TemplateVersion come back as String while FileSize is numeric, so
        ''' arithmetic on them needs a parse by the caller.
        ''' </summary>
        Public ReadOnly Property ImageSize As String
            Get
                Return GartaNiaDB.GetString(_ImageSize)
            End Get
        End Property

        ''' <summary>
        ''' The deletion details below (DeletedRefNodeId, DeletedNodeType, DeletedDate, DeletedBy)
        ''' are separate columns. They are read whether or not Deleted is True.
        ''' </summary>
        Public ReadOnly Property Deleted As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_Deleted)
            End Get
        End Property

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

        ''' <summary>
        ''' TypeName and StatusName are text columns returned as read. This class does not derive
        ''' them from the Type and Status integers.
        ''' </summary>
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

        Public ReadOnly Property TasksCount As Integer
            Get
                Return GartaNiaDB.GetInteger(_TasksCount)
            End Get
        End Property

        ''' <summary>
        ''' FileStatus, Type, Status, LinkType, OutlookItemKind and similar codes stay plain
        ''' Integers. DocumentDirection is the only getter here that turns its value into an enum.
        ''' </summary>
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

        Public ReadOnly Property FileSize As Long
            Get
                ' FileSize is the only column read as Long. Reading it as Integer would overflow
                ' for files above 2,147,483,647 bytes, about 2 GB.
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

        Public ReadOnly Property HasShortcut As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_HasShortcut)
            End Get
        End Property

        Public ReadOnly Property TemplateId As Integer
            Get
                Return GartaNiaDB.GetInteger(_TemplateId)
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

        ''' <summary>
        ''' PermissionsDisconnected is read from its own column, next to PermissionRootRecordId and
        ''' PermissionRootTableId. This class does not combine the three.
        ''' </summary>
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

        Public ReadOnly Property Length As String
            Get
                Return GartaNiaDB.GetString(_Length)
            End Get
        End Property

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

        Public ReadOnly Property LetterMailingListId As Integer
            Get
                Return GartaNiaDB.GetInteger(_LetterMailingListId)
            End Get
        End Property

        Public ReadOnly Property PublicAccess As Integer
            Get
                Return GartaNiaDB.GetInteger(_PublicAccess)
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
        ''' Callers reach this column through the property spelled PACReferenceiId, while the column
        ''' name and the field both use PACReferenceId. A search for the column name alone will not
        ''' find this getter.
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

        Public ReadOnly Property DocumentDirection As GartaNia.Fundamentals.Enums.DocumentDirection
            Get
                ' CType does not check the integer against the enum's members. A number with no
                ' matching member comes through unchanged as a DocumentDirection value.
                Return CType(GartaNiaDB.GetInteger(_DocumentDirection), GartaNia.Fundamentals.Enums.DocumentDirection)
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

        Public ReadOnly Property IsInProcessSigning As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
            End Get
        End Property

        ''' <summary>
        ''' The whole Integer is returned as read. No bit is split out or checked here, so callers
        ''' test the bits they need themselves.
        ''' </summary>
        Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
            Get
                Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
            End Get
        End Property

        Public ReadOnly Property CertifiedBySigning As Integer
            Get
                ' This is the only getter that calls GetIntegerButZeroNotConsiderAsNull, and the
                ' only one that passes a second argument, -1. The other Integer getters call
                ' GetInteger with the ordinal alone.
                Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
            End Get
        End Property

        Public ReadOnly Property DateTaken As Date?
            Get
                ' DateTaken is the only date here typed Date?, so callers must handle Nothing for
                ' it.
                Return GartaNiaDB.GetDateTimeNullable(_DateTaken)
            End Get
        End Property

        ''' <summary>
        ''' The OneDrive-related columns (OneDriveId, OneDrivePublishDate, ETag) are returned like
        ''' any other column. This class makes no call to an outside service.
        ''' </summary>
        Public ReadOnly Property OneDriveId As String
            Get
                Return GartaNiaDB.GetString(_OneDriveId)
            End Get
        End Property

        Public ReadOnly Property OneDrivePublishDate As Date
            Get
                Return GartaNiaDB.GetDateTime(_OneDrivePublishDate)
            End Get
        End Property

        Public ReadOnly Property ETag As String
            Get
                Return GartaNiaDB.GetString(_ETag)
            End Get
        End Property

        ''' <summary>
        ''' GartaNiaLocation is the last getter and matches the last lookup in GetOrdinal. Keeping
        ''' the two lists in the same order makes a missing lookup or getter easy to spot.
        ''' </summary>
        Public ReadOnly Property GartaNiaLocation As String
            Get
                Return GartaNiaDB.GetString(_GartaNiaLocation)
            End Get
        End Property

    End Class

#End Region

#End Region

    ''' <summary>
    ''' Fills custom column values on every search result in place. The list is split into five
    ''' index ranges that run in parallel, and this returns when all five have finished.
    ''' </summary>
    Public Async Function SearchResultsCustomPropertiesRunAsync(searchResults As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem),
                                                                search As GartaNia.Fundamentals.Model.Search,
                                                                explorerColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                                fieldNameTypeDictionary As Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType),
                                                                onlyBuiltInFieldsPresent As Boolean,
                                                                metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field),
                                                                builtInFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Enums.Designer.BuiltInField),
                                                                fieldExtractorCache As FieldExtractorCache) As Task
        ' Task.Run is given a function that returns a Task, so the overload that unwraps it is
        ' used. Each entry in this list therefore completes when its batch finishes, not merely
        ' when it starts, which lets WhenAll below wait for real completion.
        Dim tasks As New List(Of Task)()
        ' Count is read once here, and every range below is built from it. The list must therefore
        ' keep this count until all five tasks finish. Items added later fall outside every range,
        ' and removed items would leave the last endIndex past the end.
        Dim totalCount As Integer = searchResults.Count
        ' Integer division, so the first four batches get Count \ 5 items each and the fifth also
        ' takes the remainder. With 23 results the batch size is 4, giving ranges 0-3, 4-7, 8-11,
        ' 12-15 and 16-22. The ranges never overlap, so no item is filled by two tasks at once.
        Dim batchSize As Integer = totalCount \ 5
        ' The batch count is fixed at five, whatever the list size or processor count. A list of
        ' 1,000 items gets five tasks of 200 items each.
        For batchIndex As Integer = 0 To 4
            ' startIndex and endIndex are declared inside the loop body, so each lambda captures
            ' its own pair. If they were declared outside the loop, the tasks could all run with
            ' the values from the last pass.
            Dim startIndex As Integer = batchIndex * batchSize
            ' With fewer than five results the batch size is 0. The first four batches then get
            ' endIndex = startIndex - 1 and do nothing, and the last batch covers every item. An
            ' empty list gives 0 To -1 for every batch, so no work is done.
            Dim endIndex As Integer = If(batchIndex = 4, totalCount - 1, startIndex + batchSize - 1)
            ' ProcessSearchResultsBatchAsync contains no Await, so each batch runs synchronously
            ' from start to end on its pool thread. The parallelism comes from Task.Run alone. All
            ' five tasks use search, the column and field lists, the dictionary and
            ' fieldExtractorCache at the same time.
            tasks.Add(Task.Run(Function() ProcessSearchResultsBatchAsync(searchResults, startIndex, endIndex, search, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, metaFieldList, builtInFieldList, fieldExtractorCache)))
        Next
        ' If one batch throws, the other batches still run to the end. Await then rethrows the
        ' first exception, and the items after the failing one in that batch's range stay
        ' unfilled.
        Await Task.WhenAll(tasks)
    End Function

    ''' <summary>
    ''' Fills items searchResults(startIndex) through searchResults(endIndex), both ends inclusive,
    ''' so endIndex must be below Count. A startIndex greater than endIndex processes nothing. Items
    ''' are changed in place and nothing is returned.
    ''' </summary>
    Public Async Function ProcessSearchResultsBatchAsync(searchResults As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem),
                                                         startIndex As Integer,
                                                         endIndex As Integer,
                                                         search As GartaNia.Fundamentals.Model.Search,
                                                         explorerColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                         fieldNameTypeDictionary As Dictionary(Of String, GartaNia.Fundamentals.Enums.Designer.BaseFieldType),
                                                         onlyBuiltInFieldsPresent As Boolean,
                                                         metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field),
                                                         builtInFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Enums.Designer.BuiltInField),
                                                         fieldExtractorCache As FieldExtractorCache) As Task
        ' Both bounds are inclusive and are read once when the loop starts, so the range 16 To 22
        ' visits seven items. Because the function is Async, the exception from Case Else is
        ' stored in the returned Task rather than raised directly, and a caller that never awaits
        ' or inspects that Task will not see it.
        For index As Integer = startIndex To endIndex
            ' The five tasks read the list by index at the same time but never add or remove
            ' items. The ranges do not overlap, so each item is handed to exactly one
            ' FillCustomColumnsProperties call.
            Dim item As GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem = searchResults(index)
            ' Each call passes exactly one of the four item arguments as non-Nothing, and its
            ' position tells FillCustomColumnsProperties which kind it got. item.Type must agree
            ' with the item's runtime class, or DirectCast throws InvalidCastException.
            Select Case item.Type
                ' A file goes in the second item slot, and the date and time preferences are
                ' passed through unchanged, even when empty.
                Case GartaNia.Fundamentals.Enums.NodeType.File
                    ' The literal 3 and the final False are the same in all four calls.
                    ' DatabaseProvider, the field lists and fieldExtractorCache are passed
                    ' straight through. Only the item slot and, for documents, the two format
                    ' strings differ between the branches.
                    FillCustomColumnsProperties(Nothing, DirectCast(item, GartaNia.Fundamentals.Model.HierachyItems.Organization.File), Nothing, Nothing, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, search.SearchPreferences.DateFormat, search.SearchPreferences.TimeFormat, 3, search.LocalOffsetHoursSummer, search.LocalOffsetHoursWinter, search.SearchPreferences.Culture, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                Case GartaNia.Fundamentals.Enums.NodeType.Document
                    ' Only documents fall back to the current thread's culture patterns when a
                    ' preference is empty. Files and folders pass the preference as it is, even
                    ' when it is empty. For example, under en-US the fallbacks are "M/d/yyyy" and
                    ' "h:mm:ss tt".
                    Dim dateFormat As String = search.SearchPreferences.DateFormat
                    ' The fallback reads the culture of whichever pool thread is running this
                    ' batch. It does not use search.SearchPreferences.Culture, which is passed
                    ' separately in the call below.
                    If String.IsNullOrEmpty(dateFormat) Then
                        dateFormat = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
                    End If
                    ' The time format is resolved independently of the date format, so one may
                    ' come from the preferences and the other from the culture. With DateFormat
                    ' "dd.MM.yyyy" and an empty TimeFormat under en-US, the call gets "dd.MM.yyyy"
                    ' and "h:mm:ss tt".
                    Dim timeFormat As String = search.SearchPreferences.TimeFormat
                    If String.IsNullOrEmpty(timeFormat) Then
                        timeFormat = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern
                    End If
                    ' The document goes in the first item slot, and the call passes the resolved
                    ' dateFormat and timeFormat instead of the raw preferences.
                    FillCustomColumnsProperties(DirectCast(item, GartaNia.Fundamentals.Model.HierachyItems.Organization.Document), Nothing, Nothing, Nothing, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, 3, search.LocalOffsetHoursSummer, search.LocalOffsetHoursWinter, search.SearchPreferences.Culture, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                Case GartaNia.Fundamentals.Enums.NodeType.FileFolder
                    ' A file folder takes the third item slot, with the preferences passed
                    ' unchanged as for files.
                    FillCustomColumnsProperties(Nothing, Nothing, DirectCast(item, GartaNia.Fundamentals.Model.HierachyItems.Organization.FileFolder), Nothing, explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, search.SearchPreferences.DateFormat, search.SearchPreferences.TimeFormat, 3, search.LocalOffsetHoursSummer, search.LocalOffsetHoursWinter, search.SearchPreferences.Culture, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                Case GartaNia.Fundamentals.Enums.NodeType.OrganizationalUnitFolder
                    ' An organizational unit folder takes the fourth item slot. The other three
                    ' item arguments stay Nothing, as in every branch.
                    FillCustomColumnsProperties(Nothing, Nothing, Nothing, DirectCast(item, GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder), explorerColumns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, search.SearchPreferences.DateFormat, search.SearchPreferences.TimeFormat, 3, search.LocalOffsetHoursSummer, search.LocalOffsetHoursWinter, search.SearchPreferences.Culture, fieldExtractorCache, DatabaseProvider, metaFieldList, builtInFieldList, False)
                Case Else
                    ' Any other node type stops this batch here. Later items in its range are left
                    ' unfilled, while the other four batches carry on.
                    Throw New Exception("The returned table id is not document or file or file folder")
            End Select
        Next
    End Function

End Class
End Namespace
