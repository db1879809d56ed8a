' Maps rows from stored-procedure result sets onto typed read-only properties: hierarchy items for
' a contact, document shortcuts under a parent, and templates found by title and root. Each nested
' class inherits Provider.StoredProcedureWrapperBase and overrides GetOrdinal. That method turns
' each expected column name into a position and keeps it in an Integer field. Each property passes
' its position to a typed getter on GartaNiaDB, so the value comes from the row the reader is on
' when the property is read. GetOrdinal must have run before any property is used, and all
' properties of one item should be read before the reader moves on.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers.Database.SqlServer.Core

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

        ''' <summary>
        ''' Typed view over the rows returned for a contact's hierarchy items. Each underscore field
        ''' holds a column ordinal, not a value. Every property call fetches through GartaNiaDB with
        ''' that ordinal, so it reflects whatever row the reader is on at that moment. Nothing is
        ''' cached from one row to the next.
        ''' </summary>
        Private Class OrganizationHierarchy_LoadHierarchyItemsForContact
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Every field in this block is an Integer because it holds a column position,
            ''' including those whose property returns a String, DateTime, Boolean or Long. Only
            ''' GetOrdinal assigns them.
            ''' </summary>
            Private _Id As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _DisplayName As Integer
            Private _Created As Integer
            Private _CreatedBy_Id As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy_Id As Integer
            Private _LastEditedBy_Name As Integer
            Private _Summary As Integer
            Private _TypeName As Integer
            Private _TableId As Integer
            Private _Number As Integer
            Private _DisplayNamePattern As Integer
            Private _HasNotes As Integer
            Private _TasksCount As Integer
            Private _OfflineStatus As Integer
            Private _Status As Integer
            Private _StatusName As Integer
            Private _CustomData As Integer
            Private _FileTypeId As Integer
            Private _Extension As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _FileId As Integer
            Private _Description As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _HasShortcut As Integer
            Private _CheckOutTo As Integer
            Private _LINK As Integer
            Private _LinkType As Integer
            Private _DocumentType As Integer
            Private _FileSize As Integer
            Private _CheckOutDate As Integer
            Private _HasWebPage As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _IdentityValue As Integer
            Private _FinishDate As Integer
            Private _PublicAccess As Integer
            Private _AgendaItemId As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _DocumentDirection As Integer
            Private _Locked As Integer
            Private _LatestActiveVersion_Approved As Integer
            Private _HasAttachment As Integer
            Private _IsInProcessSigning As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _ParentFileIsLocked As Integer
            Private _FileTypeIconId As Integer
            Private _FileStatusIconId As Integer

            ''' <summary>
            ''' The reader goes straight to the base class. Nothing in this class opens, advances or
            ''' disposes it.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                ' This hands the reader on and does nothing else. No column position is resolved
                ' here, so every ordinal field holds the Integer default of 0 until GetOrdinal
                ' assigns it.
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Columns are found by name, so the procedure may reorder them freely. Every name
            ''' below must still be in its result set: a renamed or dropped column makes its lookup
            ''' fail for the whole reader, even if nothing ever reads that property. Adding a column
            ''' means adding the field, a line here and a property, all spelled as the procedure
            ''' returns the column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal tries an exact match first, then a case-insensitive
                ' one, and throws IndexOutOfRangeException if neither finds the name. A throw
                ' stops the method at that lookup. The fields after it keep their earlier value,
                ' which is 0 on a new object, so their properties would read the result set's
                ' first column instead of their own.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy_Id = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Id")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy_Id = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Id")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _DisplayNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayNamePattern")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
                _OfflineStatus = GartaNiaDB.SQLDataReader.GetOrdinal("OfflineStatus")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _FileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeId")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _LINK = GartaNiaDB.SQLDataReader.GetOrdinal("LINK")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
                _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
                _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
                _LatestActiveVersion_Description = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Description")
                _DocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentDirection")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _LatestActiveVersion_Approved = GartaNiaDB.SQLDataReader.GetOrdinal("LatestActiveVersion_Approved")
                _HasAttachment = GartaNiaDB.SQLDataReader.GetOrdinal("HasAttachment")
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
                _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
                _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
            End Sub

            ''' <summary>
            ''' Id reads the column at position _Id. The field starts at 0, so reading this before
            ''' GetOrdinal has run would return the reader's first column. After GetOrdinal, it
            ''' reads "Id" wherever the procedure places it.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            ''' <summary>
            ''' ParentId and ParentType come from separate columns of the current row. Read both
            ''' before the reader advances, or the pair will describe two different rows.
            ''' </summary>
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

            ''' <summary>
            ''' What an empty or NULL DisplayName yields, Nothing or an empty string, is decided by
            ''' GartaNiaDB.GetString. Code that compares names should allow for either.
            ''' </summary>
            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' Created and LastEdited are read from separate columns. This reader does not check
            ''' whether LastEdited falls before or after Created; it passes on whatever the row
            ''' holds.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy_Name comes from its own column and is not looked up from CreatedBy_Id. The
            ''' two agree only as far as the procedure returns them consistently.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy_Id)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' LastEditedBy_Id and LastEditedBy_Name are paired in the same way as the CreatedBy
            ''' columns. They have two positions and no lookup between them.
            ''' </summary>
            Public ReadOnly Property LastEditedBy_Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy_Id)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Summary is returned as the text GetString gives back. This class does not shorten,
            ''' trim or format it.
            ''' </summary>
            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property TypeName As String
                Get
                    Return GartaNiaDB.GetString(_TypeName)
                End Get
            End Property

            ''' <summary>
            ''' TableId is an Integer read straight from "TableId". This class does not compare it
            ''' with ParentType or map it to anything else.
            ''' </summary>
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            ''' <summary>
            ''' Number is typed String, not Integer, so it must be compared as text. Any numeric
            ''' ordering is left to the caller.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' No pattern is applied here. DisplayNamePattern is returned as stored, and
            ''' DisplayName is a separate column, so this class computes neither from the other.
            ''' </summary>
            Public ReadOnly Property DisplayNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DisplayNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' HasNotes is typed Integer, while HasShortcut, HasWebPage and HasAttachment are
            ''' Booleans. Callers get a number here, not True or False.
            ''' </summary>
            Public ReadOnly Property HasNotes As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HasNotes)
                End Get
            End Property

            ''' <summary>
            ''' TasksCount is read with GetInteger, so it is limited to the Integer range, at most
            ''' 2,147,483,647. FileSize further down uses GetLong for the larger range.
            ''' </summary>
            Public ReadOnly Property TasksCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TasksCount)
                End Get
            End Property

            ''' <summary>
            ''' OfflineStatus is returned as an Integer code, not a Boolean. This class gives none
            ''' of its values a meaning.
            ''' </summary>
            Public ReadOnly Property OfflineStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OfflineStatus)
                End Get
            End Property

            ''' <summary>
            ''' Status and StatusName are separate columns. The name is not derived from the number
            ''' here, so both are only as consistent as the procedure's output.
            ''' </summary>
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
            ''' CustomData is returned as a raw string. Nothing here parses or validates its
            ''' contents, so any structure inside it is handled by the caller.
            ''' </summary>
            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' FileTypeId and FileTypeIconId are read from separate columns. This class does not
            ''' derive the icon from the type.
            ''' </summary>
            Public ReadOnly Property FileTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Extension is returned exactly as GetString gives it. This class adds or strips
            ''' nothing, such as a leading dot or a change of case.
            ''' </summary>
            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' MajorVersion and MinorVersion are separate Integers. To order versions, compare
            ''' MajorVersion first, then MinorVersion. As numbers, version 2.10 comes after 2.9,
            ''' because 10 &gt; 9. As the text "2.10" against "2.9", it would sort first.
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
            ''' FileId comes from its own column and is a different value from Id. This class treats
            ''' the two as unrelated.
            ''' </summary>
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Published, CheckOutDate and FinishDate are non-nullable DateTime properties, so an
            ''' empty column cannot reach callers as a null reference. What such a row yields is
            ''' decided by GartaNiaDB.GetDateTime.
            ''' </summary>
            Public ReadOnly Property Published As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            ''' <summary>
            ''' This reader returns only the publisher's Integer id. Unlike the template reader, it
            ''' resolves no PublishedBy_Name column.
            ''' </summary>
            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property HasShortcut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            ''' <summary>
            ''' CheckOutTo is an Integer read as is, and this reader does not check it against
            ''' CheckOutDate. What a row that is not checked out returns is decided by
            ''' GartaNiaDB.GetInteger.
            ''' </summary>
            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            ''' <summary>
            ''' The column is looked up as "LINK" here and as "Link" in the template reader.
            ''' GetOrdinal falls back to a case-insensitive match, so either spelling finds the
            ''' column.
            ''' </summary>
            Public ReadOnly Property LINK As String
                Get
                    Return GartaNiaDB.GetString(_LINK)
                End Get
            End Property

            ''' <summary>
            ''' LinkType is an Integer separate from LINK. Nothing here checks that the two agree,
            ''' so a row may carry a LinkType with an empty LINK.
            ''' </summary>
            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            Public ReadOnly Property DocumentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentType)
                End Get
            End Property

            ''' <summary>
            ''' FileSize is read as Long, so values above Integer.MaxValue (2,147,483,647) fit. For
            ''' example, 3,000,000,000 would overflow an Integer but comes back intact here. Keep
            ''' the Long type and GetLong together if this property is copied.
            ''' </summary>
            Public ReadOnly Property FileSize As Long
                Get
                    Return GartaNiaDB.GetLong(_FileSize)
                End Get
            End Property

            Public ReadOnly Property CheckOutDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' HasWebPage is read with GetBoolean, so callers get True or False. How a NULL column
            ''' maps is decided by GartaNiaDB.GetBoolean.
            ''' </summary>
            Public ReadOnly Property HasWebPage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasWebPage)
                End Get
            End Property

            ''' <summary>
            ''' IsPublishedOnExternalSite is a Boolean from its own column. It is read independently
            ''' of Published and PublishedBy, and this class infers neither from the other.
            ''' </summary>
            Public ReadOnly Property IsPublishedOnExternalSite As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublishedOnExternalSite)
                End Get
            End Property

            ''' <summary>
            ''' IdentityValue is read with GetString, so comparing or ordering it works on text. For
            ''' example, "10" sorts before "9" in an ordinal string sort.
            ''' </summary>
            Public ReadOnly Property IdentityValue As String
                Get
                    Return GartaNiaDB.GetString(_IdentityValue)
                End Get
            End Property

            Public ReadOnly Property FinishDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_FinishDate)
                End Get
            End Property

            ''' <summary>
            ''' PublicAccess is an Integer, not a Boolean. A caller testing it must compare against
            ''' the numbers the procedure returns.
            ''' </summary>
            Public ReadOnly Property PublicAccess As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublicAccess)
                End Get
            End Property

            ''' <summary>
            ''' AgendaItemId is an Integer id taken as returned. The shortcut reader resolves the
            ''' same column name, so both readers expose it with one spelling.
            ''' </summary>
            Public ReadOnly Property AgendaItemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaItemId)
                End Get
            End Property

            ''' <summary>
            ''' LatestActiveVersion_Description is a separate column from Description. One row can
            ''' carry different text in each, and this class does not merge them.
            ''' </summary>
            Public ReadOnly Property LatestActiveVersion_Description As String
                Get
                    Return GartaNiaDB.GetString(_LatestActiveVersion_Description)
                End Get
            End Property

            ''' <summary>
            ''' The Integer from GetInteger is narrowed to Enums.DocumentDirection implicitly. This
            ''' compiles only while Option Strict is Off for this file. The conversion does not
            ''' check the value, so an integer that matches no member of the enum passes through
            ''' unchanged and is not rejected.
            ''' </summary>
            Public ReadOnly Property DocumentDirection As Enums.DocumentDirection
                Get
                    Return GartaNiaDB.GetInteger(_DocumentDirection)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' Locked and LatestActiveVersion_Approved are independent Booleans. This reader does
            ''' not combine them with each other or with Status.
            ''' </summary>
            Public ReadOnly Property LatestActiveVersion_Approved As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_LatestActiveVersion_Approved)
                End Get
            End Property

            ''' <summary>
            ''' HasAttachment is a Boolean. The shortcut reader resolves separately named
            ''' "Attachments" and "ShortCutAttachments" columns, so do not take one for another when
            ''' moving code between readers.
            ''' </summary>
            Public ReadOnly Property HasAttachment As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachment)
                End Get
            End Property

            ''' <summary>
            ''' IsInProcessSigning, EnvelopesSubStatusesBitSum and CertifiedBySigning are three
            ''' separate columns. Each is read on its own, and none is computed from the others
            ''' here.
            ''' </summary>
            Public ReadOnly Property IsInProcessSigning As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsInProcessSigning)
                End Get
            End Property

            ''' <summary>
            ''' The value comes back as a single Integer. Splitting it into parts is left to the
            ''' caller.
            ''' </summary>
            Public ReadOnly Property EnvelopesSubStatusesBitSum As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EnvelopesSubStatusesBitSum)
                End Get
            End Property

            ''' <summary>
            ''' This is the one column in this reader read through
            ''' GetIntegerButZeroNotConsiderAsNull with -1 as second argument, instead of
            ''' GetInteger. It is an Integer, not a Boolean like the signing flags next to it, so
            ''' callers must not treat it as yes/no. Keep this call as it is when copying the
            ''' pattern from a neighbouring property.
            ''' </summary>
            Public ReadOnly Property CertifiedBySigning As Integer
                Get
                    Return GartaNiaDB.GetIntegerButZeroNotConsiderAsNull(_CertifiedBySigning, -1)
                End Get
            End Property

            ''' <summary>
            ''' ParentFileIsLocked is read from its own column, separate from Locked. This reader
            ''' does not combine the two.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property

            ''' <summary>
            ''' FileTypeIconId and FileStatusIconId come from two separate columns, so one row
            ''' carries both a type icon id and a status icon id.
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

        Partial Private Class OrganizationHierachy_LoadDocumentShortCutsByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Typed view over shortcut rows under a parent. As in the reader above, each field is
            ''' a column ordinal set once in GetOrdinal, and each row carries both ShortCut-prefixed
            ''' columns and plain node columns.
            ''' </summary>
            Private _DocumentId As Integer
            Private _ShortCutRefNodeId As Integer
            Private _ShortCutNodeType As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Title As Integer
            Private _Description As Integer
            Private _CheckOutTo As Integer
            Private _Extension As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Summary As Integer
            Private _Attachments As Integer
            Private _FileId As Integer
            Private _Number As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            ''' <summary>
            ''' This field holds the position of "ReadOnlyExtension". The template reader reads the
            ''' column of that name with GetBoolean.
            ''' </summary>
            Private _ReadOnlyExtension As Integer
            Private _TypeName As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _DocumentTypeId As Integer
            Private _FileStatus As Integer
            Private _MailListId As Integer
            Private _CheckOutDate As Integer
            Private _IsOffline As Integer
            Private _FullOffline As Integer
            Private _HasNotes As Integer
            Private _TasksCount As Integer
            ''' <summary>
            ''' This field resolves the column named "Type". That column is distinct from
            ''' "NodeType", "ShortCutType" and "TypeName", so the four fields hold four different
            ''' positions.
            ''' </summary>
            Private _Type As Integer
            Private _Status As Integer
            Private _ShortCutType As Integer
            Private _ShortCutAttachments As Integer
            Private _ShortCutAttachmentsToShortCut As Integer
            Private _ShortCutId As Integer
            Private _OutlookItemKind As Integer
            Private _StatusName As Integer
            Private _CustomData As Integer
            Private _FileSize As Integer
            Private _IsInFavourites As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _TemplateVersion As Integer
            Private _DocumentIsBeingEditedNow As Integer
            Private _Discussed As Integer
            Private _DocumentProjectNumber As Integer
            Private _DocumentProjectTitle As Integer
            Private _ArchivingAction As Integer
            Private _EmailGroupName As Integer
            Private _ShowIconInGreyTone As Integer
            Private _ShowConfidentialIcon As Integer
            Private _AgendaItemId As Integer
            Private _UseAsSource As Integer
            Private _Viewed As Integer
            Private _LatestActiveVersion_Description As Integer
            Private _DocumentDirection As Integer
            ''' <summary>
            ''' This field holds the position of "SortingKey". The class sorts nothing itself; rows
            ''' arrive in the order the procedure returns them.
            ''' </summary>
            Private _SortingKey As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer
            Private _LatestActiveVersion_Approved As Integer
            Private _HasAttachment As Integer
            Private _IsInProcessSigning As Integer
            Private _EnvelopesSubStatusesBitSum As Integer
            Private _CertifiedBySigning As Integer
            Private _DateTaken As Integer
            Private _OneDriveId As Integer

            ''' <summary>
            ''' As above, the reader is only handed to the base class. This class neither opens nor
            ''' closes it.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column names here differ from the hierarchy-items reader for similar data. This
            ''' reader uses CreatedBy and LastEditedBy where that one uses CreatedBy_Id and
            ''' LastEditedBy_Id, and DocumentTypeId where that one uses DocumentType. A line copied
            ''' between the readers may look up a column this procedure does not return. Every name
            ''' listed is resolved whether or not a property below reads it, so each must exist in
            ''' the result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' This method resolves 75 column names, one per ordinal field. A missing name
                ' throws at its lookup and leaves the fields after it unset. A failure here points
                ' to a name the procedure no longer returns, not to the order of these lines.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _ShortCutRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutRefNodeId")
                _ShortCutNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutNodeType")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Attachments = GartaNiaDB.SQLDataReader.GetOrdinal("Attachments")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _TasksCount = GartaNiaDB.SQLDataReader.GetOrdinal("TasksCount")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _ShortCutType = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutType")
                _ShortCutAttachments = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachments")
                _ShortCutAttachmentsToShortCut = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutAttachmentsToShortCut")
                _ShortCutId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortCutId")
                _OutlookItemKind = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookItemKind")
                _StatusName = GartaNiaDB.SQLDataReader.GetOrdinal("StatusName")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _FileSize = GartaNiaDB.SQLDataReader.GetOrdinal("FileSize")
                _IsInFavourites = GartaNiaDB.SQLDataReader.GetOrdinal("IsInFavourites")
                _IsPublishedOnExternalSite = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublishedOnExternalSite")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _TemplateVersion = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateVersion")
                _DocumentIsBeingEditedNow = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentIsBeingEditedNow")
                _Discussed = GartaNiaDB.SQLDataReader.GetOrdinal("Discussed")
                _DocumentProjectNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectNumber")
                _DocumentProjectTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProjectTitle")
                _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
                _EmailGroupName = GartaNiaDB.SQLDataReader.GetOrdinal("EmailGroupName")
                _ShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("ShowIconInGreyTone")
                _ShowConfidentialIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ShowConfidentialIcon")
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
                _IsInProcessSigning = GartaNiaDB.SQLDataReader.GetOrdinal("IsInProcessSigning")
                _EnvelopesSubStatusesBitSum = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopesSubStatusesBitSum")
                _CertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("CertifiedBySigning")
                _DateTaken = GartaNiaDB.SQLDataReader.GetOrdinal("DateTaken")
                _OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
            End Sub

            ''' <summary>
            ''' DocumentId reads from "DocumentId", not "Id" as the other two readers do. A property
            ''' moved between readers must change the column name as well as the field.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' ShortCutRefNodeId and ShortCutNodeType come from the ShortCut-prefixed columns, not
            ''' from RefNodeId and NodeType. The two pairs have separate ordinals and must not be
            ''' swapped.
            ''' </summary>
            Public ReadOnly Property ShortCutRefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutRefNodeId)
                End Get
            End Property

            ''' <summary>
            ''' Take ShortCutRefNodeId and ShortCutNodeType before the reader advances. Both read
            ''' the current row, so reading them across a Read call mixes two shortcuts.
            ''' </summary>
            Public ReadOnly Property ShortCutNodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShortCutNodeType)
                End Get
            End Property
        End Class

        Partial Private Class OrganizationHierachy_LoadTemplatesByTitleAndRoot
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Maps template rows exactly as the procedure returns them. Nothing in this reader
            ''' filters on Deleted: a row with Deleted set comes through like any other, and callers
            ''' that want only live templates must check it themselves.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' The order of these lines does not matter, since each ordinal is looked up by
                ' name. Each name must still be returned by the procedure.
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                ' This reader resolves "Title", while the hierarchy-items reader exposes a
                ' "DisplayName" column instead. Each reader uses the names its own procedure
                ' returns.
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
                ' The Deleted property reads "Deleted" as a Boolean. The four Deleted-prefixed
                ' columns after it are resolved and readable on every row, whether or not the flag
                ' is set.
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _DeletedRefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedRefNodeId")
                _DeletedNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedNodeType")
                _DeletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = GartaNiaDB.SQLDataReader.GetOrdinal("DeletedBy")
                ' This field resolves the same column name as the shortcut reader. Here the
                ' property reads it with GetBoolean.
                _ReadOnlyExtension = GartaNiaDB.SQLDataReader.GetOrdinal("ReadOnlyExtension")
                _TypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TypeName")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _CheckOutDate = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutDate")
                ' "TemplatePath" is resolved only by this reader in this file. Like every other
                ' name here, it must be in the result set or the method throws.
                _TemplatePath = GartaNiaDB.SQLDataReader.GetOrdinal("TemplatePath")
            End Sub

            ''' <summary>
            ''' Id is the template's own key, taken from "Id". RefNodeId and DeletedRefNodeId are
            ''' different columns with their own positions.
            ''' </summary>
            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' Title is returned as stored through GetString. No DisplayNamePattern or other
            ''' formatting is applied to it in this reader.
            ''' </summary>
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

            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy is an Integer from column "CreatedBy". CreatedBy_Name is read from its own
            ''' column, not looked up from this id.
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

            Public ReadOnly Property LastEdited As DateTime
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

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' Number is a String here too. "10" and "9" compare as text, so an ordinal sort puts
            ''' "10" first.
            ''' </summary>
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

            Public ReadOnly Property Published As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            ''' <summary>
            ''' PublishedBy_Name is read from its own column next to PublishedBy. This class does
            ''' not check that the name belongs to that id.
            ''' </summary>
            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is read on every row like any other column. Skipping deleted templates means
            ''' testing this flag per row.
            ''' </summary>
            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            ''' <summary>
            ''' DeletedRefNodeId and DeletedNodeType are columns separate from RefNodeId and
            ''' NodeType. They have their own ordinals, so reading one pair never yields the other.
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
            ''' DeletedDate is a non-nullable DateTime like the other dates. What a row that was
            ''' never deleted yields is decided by GartaNiaDB.GetDateTime.
            ''' </summary>
            Public ReadOnly Property DeletedDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property

            ''' <summary>
            ''' DeletedBy is an Integer read on every row. For a template that was never deleted,
            ''' the value returned is decided by GartaNiaDB.GetInteger.
            ''' </summary>
            Public ReadOnly Property DeletedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property

            ''' <summary>
            ''' ReadOnlyExtension is a Boolean here, read with GetBoolean. It holds a flag, not a
            ''' file extension string like Extension.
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
            ''' Link is looked up as "Link", where the hierarchy-items reader uses "LINK". The
            ''' case-insensitive fallback of GetOrdinal resolves either.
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
            ''' DocumentTypeId is an Integer read as returned. This class does not check it against
            ''' TypeName.
            ''' </summary>
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' MailListId is read from "MailListId" as an Integer. The shortcut reader resolves the
            ''' same column name.
            ''' </summary>
            Public ReadOnly Property MailListId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property

            ''' <summary>
            ''' CheckOutDate is read independently of CheckOutTo. Neither property checks the other.
            ''' </summary>
            Public ReadOnly Property CheckOutDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_CheckOutDate)
                End Get
            End Property

            ''' <summary>
            ''' TemplatePath is returned as the stored string. This class neither combines it with
            ''' Extension nor checks that the path exists.
            ''' </summary>
            Public ReadOnly Property TemplatePath As String
                Get
                    Return GartaNiaDB.GetString(_TemplatePath)
                End Get
            End Property
        End Class
    End Class
End Namespace
