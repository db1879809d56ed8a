' Maps the columns of several stored-procedure result sets onto typed read-only properties, one
' nested wrapper class per result set inside the database Contact class. Each wrapper derives from
' Provider.StoredProcedureWrapperBase. Its GetOrdinal override looks up each column by name on
' GartaNiaDB.SQLDataReader and keeps that position in an Integer field. Each property then passes
' the stored position to a GartaNiaDB typed reader (GetInteger, GetString, GetDateTime,
' GetBoolean, GetDouble, GetLong) for the row the reader is on. The state they share is the reader
' held by GartaNiaDB: the ordinals must be resolved against the same result set the getters read,
' before any getter runs, and every value changes as that reader moves to another row.
Imports System.Text
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits Providers.AddressBook.Contact

#Region "Stored Procedures"

#Region "Contact_GetDistributionArchiveLocation"

#Region "Contact_GetDistributionArchiveLocation"

    Partial Private Class Contact_GetDistributionArchiveLocation
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Each field below holds a column position in the result set, not a column value, which is
      ''' why all of them are Integer even where the matching property returns String, Date, Double
      ''' or Boolean. Until GetOrdinal assigns them they stay 0. A getter called too early therefore
      ''' reads column 0, whichever column the procedure returns first, under that getter's own
      ''' conversion.
      ''' </summary>
      Private _FileID As Integer
      Private _RefNodeId As Integer
      Private _NodeType As Integer
      Private _OUId As Integer
      Private _RefFileId As Integer
      Private _Year As Integer
      Private _Sequence As Integer
      ''' <summary>
      ''' Integer because it stores a position; the Title property itself reads the column as text
      ''' through GetString.
      ''' </summary>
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
      Private _IsLockedBy As Integer
      Private _CustomData As Integer
      Private _SearchData As Integer
      Private _Description As Integer
      Private _Number As Integer
      Private _Responsible As Integer
      Private _Status As Integer
      Private _StatusChanged As Integer
      Private _StatusChangedBy As Integer
      Private _StatusChangedBy_Name As Integer
      Private _ColumnView As Integer
      Private _DocumentCount As Integer
      Private _IsOffline As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _FullOffline As Integer
      Private _HasShortcut As Integer
      Private _ArchivingAction As Integer
      Private _HasWebPage As Integer
      Private _AutomaticDiscardingCodeId As Integer
      Private _AutomaticDiscardingState As Integer
      Private _TreeNodeFont As Integer
      Private _PermissionRootRecordId As Integer
      Private _PermissionRootTableId As Integer
      Private _PermissionsDisconnected As Integer
      Private _JournalDate As Integer
      Private _FinishDate As Integer
      Private _IdentityType As Integer
      Private _IdentityValue As Integer
      Private _IdentityContactId As Integer
      Private _Localization As Integer
      Private _PublicAccess As Integer
      Private _PACReferenceId As Integer
      Private _HasAgendaFolder As Integer
      Private _CurrencyId As Integer
      Private _Locked As Integer

      ''' <summary>
      ''' Resolves each column name to its position once, so the getters avoid a name lookup on
      ''' every row. SqlDataReader.GetOrdinal tries a case-sensitive match and then a
      ''' case-insensitive one, and throws IndexOutOfRangeException when no column has the name. A
      ''' renamed or dropped column therefore fails here, and each field after the failing line
      ''' keeps 0. The order of these assignments does not matter, since each lookup is by name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        ' Positions count from zero: if the procedure returns FileID as its third column, _FileID
        ' becomes 2.
        _FileID = GartaNiaDB.SQLDataReader.GetOrdinal("FileID")
        _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
        _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
        _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
        _RefFileId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFileId")
        _Year = GartaNiaDB.SQLDataReader.GetOrdinal("Year")
        _Sequence = GartaNiaDB.SQLDataReader.GetOrdinal("Sequence")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
        ' GUID is looked up like every other column, but its getter reads the value through the
        ' reader's Item rather than a GartaNiaDB helper.
        _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _IsLockedBy = GartaNiaDB.SQLDataReader.GetOrdinal("IsLockedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _SearchData = GartaNiaDB.SQLDataReader.GetOrdinal("SearchData")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusChanged = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChanged")
        _StatusChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy")
        _StatusChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("StatusChangedBy_Name")
        _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
        _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
        _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _ArchivingAction = GartaNiaDB.SQLDataReader.GetOrdinal("ArchivingAction")
        _HasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("HasWebPage")
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
        _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
        _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
        _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
        _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
        _JournalDate = GartaNiaDB.SQLDataReader.GetOrdinal("JournalDate")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
        _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
        _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
        _PublicAccess = GartaNiaDB.SQLDataReader.GetOrdinal("PublicAccess")
        _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
        _HasAgendaFolder = GartaNiaDB.SQLDataReader.GetOrdinal("HasAgendaFolder")
        _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
        _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")

      End Sub


      ''' <summary>
      ''' The getters keep no value of their own. Each call passes the stored ordinal to GartaNiaDB,
      ''' so the result depends on where the reader stands at the moment of the call.
      ''' </summary>
      Public ReadOnly Property FileID As Integer
        Get
          ' If the reader is on a row with FileID 10 and then advances to one with 12, two calls
          ' here return 10 and then 12. Copy the value into a local if it is needed after the next
          ' Read.
          Return GartaNiaDB.GetInteger(_FileID)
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
      Public ReadOnly Property OUId As Integer
        Get
          Return GartaNiaDB.GetInteger(_OUId)
        End Get
      End Property
      Public ReadOnly Property RefFileId As Integer
        Get
          Return GartaNiaDB.GetInteger(_RefFileId)
        End Get
      End Property
      Public ReadOnly Property Year As Integer
        Get
          Return GartaNiaDB.GetInteger(_Year)
        End Get
      End Property
      Public ReadOnly Property Sequence As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sequence)
        End Get
      End Property
      Public ReadOnly Property Title As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property
      Public ReadOnly Property Type As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property
      ''' <summary>
      ''' Sort is read as Double through GetDouble, so a fractional key such as 1.5 comes through
      ''' intact, unlike the Integer-typed properties around it.
      ''' </summary>
      Public ReadOnly Property Sort As Double
        Get
          Return GartaNiaDB.GetDouble(_Sort)
        End Get
      End Property
      Public ReadOnly Property GUID As String
        Get
          ' This getter takes the raw object from SQLDataReader.Item and calls ToString on it
          ' instead of using a GartaNiaDB helper. The text is whatever that object's ToString
          ' produces; for a System.Guid it is the hyphenated 36-character form. A database null
          ' arrives here as DBNull.Value rather than through GartaNiaDB's own null handling.
          Return GartaNiaDB.SQLDataReader.Item(_GUID).ToString
        End Get
      End Property
      Public ReadOnly Property Created As Date
        Get
          ' Date-typed properties in this wrapper all go through GetDateTime, so their handling of
          ' a database null is whatever that helper does.
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property
      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property
      ''' <summary>
      ''' CreatedBy and CreatedBy_Name are separate columns read on separate calls. They describe
      ''' the same row only if the reader does not advance between the two reads. The same holds for
      ''' the LastEditedBy and StatusChangedBy pairs.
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
      Public ReadOnly Property IsLockedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsLockedBy)
        End Get
      End Property
      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property
      Public ReadOnly Property SearchData As String
        Get
          Return GartaNiaDB.GetString(_SearchData)
        End Get
      End Property
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property Number As String
        Get
          Return GartaNiaDB.GetString(_Number)
        End Get
      End Property
      Public ReadOnly Property Responsible As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property
      Public ReadOnly Property Status As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property StatusChanged As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusChanged)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_StatusChangedBy)
        End Get
      End Property
      Public ReadOnly Property StatusChangedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_StatusChangedBy_Name)
        End Get
      End Property
      Public ReadOnly Property ColumnView As Integer
        Get
          Return GartaNiaDB.GetInteger(_ColumnView)
        End Get
      End Property
      Public ReadOnly Property DocumentCount As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentCount)
        End Get
      End Property
      ''' <summary>
      ''' IsOffline and FullOffline are read as Integer rather than Boolean, so callers compare them
      ''' against numbers, whereas HasShortcut just below uses GetBoolean.
      ''' </summary>
      Public ReadOnly Property IsOffline As Integer
        Get
          Return GartaNiaDB.GetInteger(_IsOffline)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property
      Public ReadOnly Property FullOffline As Integer
        Get
          Return GartaNiaDB.GetInteger(_FullOffline)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property ArchivingAction As Integer
        Get
          Return GartaNiaDB.GetInteger(_ArchivingAction)
        End Get
      End Property
      Public ReadOnly Property HasWebPage As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasWebPage)
        End Get
      End Property
      Public ReadOnly Property AutomaticDiscardingCodeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property
      Public ReadOnly Property AutomaticDiscardingState As DiscardingState
        Get
          ' CType converts the integer to DiscardingState without a range check. A stored value
          ' that has no named member in the enumeration still comes back, typed as
          ' DiscardingState, so a Select Case over this property needs a Case Else.
          Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), DiscardingState)
        End Get
      End Property
      Public ReadOnly Property TreeNodeFont As String
        Get
          Return GartaNiaDB.GetString(_TreeNodeFont)
        End Get
      End Property
      Public ReadOnly Property PermissionRootRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
        End Get
      End Property
      Public ReadOnly Property PermissionRootTableId As TableId
        Get
          ' Same unchecked cast as AutomaticDiscardingState, here into the TableId enumeration.
          ' The contact wrappers further down expose their TableId column as a plain Integer
          ' instead.
          Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), TableId)
        End Get
      End Property
      Public ReadOnly Property PermissionsDisconnected As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
        End Get
      End Property
      Public ReadOnly Property JournalDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_JournalDate)
        End Get
      End Property
      Public ReadOnly Property FinishDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property
      Public ReadOnly Property IdentityType As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityType)
        End Get
      End Property
      Public ReadOnly Property IdentityValue As String
        Get
          Return GartaNiaDB.GetString(_IdentityValue)
        End Get
      End Property
      Public ReadOnly Property IdentityContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_IdentityContactId)
        End Get
      End Property
      Public ReadOnly Property Localization As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property
      Public ReadOnly Property PublicAccess As Integer
        Get
          Return GartaNiaDB.GetInteger(_PublicAccess)
        End Get
      End Property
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
      Public ReadOnly Property CurrencyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CurrencyId)
        End Get
      End Property
      Public ReadOnly Property Locked As Boolean
        Get
          ' Locked (Boolean) and IsLockedBy (Integer) come from two different columns; this
          ' property reads only the flag.
          Return GartaNiaDB.GetBoolean(_Locked)
        End Get
      End Property

    End Class

#End Region

#End Region

#Region "ContactLoadRecentUsedContacts"

#Region "Contact_LoadNRecentUsedtContacts"

    ''' <summary>
    ''' Wraps the result set read for Contact_LoadRecentUsedContacts. One row exposes the contact's
    ''' own columns together with one group each of phone, e-mail and address columns (id, value and
    ''' type id), plus two validation types. Like its siblings it keeps only ordinals and fetches
    ''' each value from GartaNiaDB at the moment of the call.
    ''' </summary>
    Private Class Contact_LoadRecentUsedContacts
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Column positions again, each 0 until GetOrdinal fills it. For example, DisplayName called
      ''' before that would run GetString on whatever column sits at position 0.
      ''' </summary>
      Private _ContactId As Integer
      Private _TableId As Integer
      Private _DisplayName As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
      Private _UrlAddress As Integer
      Private _ContactTypeId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _CustomData As Integer
      Private _Account As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _PhoneId As Integer
      Private _PhoneNumber As Integer
      Private _PhoneTypeId As Integer
      Private _EmailAddressId As Integer
      Private _Email As Integer
      Private _EmailTypeId As Integer
      Private _AddressId As Integer
      Private _Street As Integer
      Private _ZipCode As Integer
      Private _City As Integer
      Private _Region As Integer
      Private _Country As Integer
      Private _AddressTypeId As Integer
      Private _ValidationType As Integer
      Private _DigitalValidationType As Integer


      ''' <summary>
      ''' GetOrdinal and the getters read from GartaNiaDB.SQLDataReader, not directly from this
      ''' parameter. That reader must be the one passed here, or the positions resolved will belong
      ''' to another result set.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' Only forwards the reader. This class adds no work of its own on construction, so when
        ' the ordinals get resolved is decided by the base class.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The list here belongs to this result set alone and differs from the one in
      ''' ContactLoadBySynchronizeSourceAndId. Adding a column therefore means adding a field, a
      ''' line in this method and a property together. Leaving out the line here leaves the new
      ''' field at 0 and silently reads the first column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        ' The phone, e-mail and address groups each bring an id, a value and a type id. Each
        ' lookup fails on its own if the procedure stops returning that column.
        _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
        _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
        _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
        _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
        _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
        _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
        _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
        _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
        _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
        ' ValidationType and DigitalValidationType are two separate columns, both later read as
        ' Integer.
        _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
        _DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")

      End Sub


      Public ReadOnly Property ContactId As Integer
        Get
          ' Each call re-reads the current row, so a loop that stores ContactId must do so before
          ' calling Read again, or it picks up the next contact's id.
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property
      Public ReadOnly Property TableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property
      Public ReadOnly Property DisplayName As String
        Get
          ' Text columns go through GetString, so DisplayName, FirstName and the other String
          ' properties return whatever that helper yields for a database null.
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property
      Public ReadOnly Property FirstName As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property
      Public ReadOnly Property LastName As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property
      Public ReadOnly Property UrlAddress As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property
      Public ReadOnly Property ContactTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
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
      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property
      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource is read as Integer and SynchronizeIdentifier as String. Read both
          ' before the reader advances, so that the pair comes from the same row.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property
      Public ReadOnly Property PhoneId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property
      Public ReadOnly Property PhoneNumber As String
        Get
          Return GartaNiaDB.GetString(_PhoneNumber)
        End Get
      End Property
      Public ReadOnly Property PhoneTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneTypeId)
        End Get
      End Property
      Public ReadOnly Property EmailAddressId As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailAddressId)
        End Get
      End Property
      Public ReadOnly Property Email As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property
      Public ReadOnly Property EmailTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailTypeId)
        End Get
      End Property
      Public ReadOnly Property AddressId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property
      Public ReadOnly Property Street As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property
      Public ReadOnly Property ZipCode As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property
      Public ReadOnly Property City As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property
      Public ReadOnly Property Region As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property
      Public ReadOnly Property Country As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property
      Public ReadOnly Property AddressTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property
      Public ReadOnly Property ValidationType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ValidationType)
        End Get
      End Property
      Public ReadOnly Property DigitalValidationType As Integer
        Get
          Return GartaNiaDB.GetInteger(_DigitalValidationType)
        End Get
      End Property

    End Class

#End Region

#End Region

#Region "ContactLoadBySynchronizeSource"

#Region "Contact_LoadBySynchronizeSourceAndId"

    ''' <summary>
    ''' Maps the result set loaded by synchronize source and identifier. It covers the same contact,
    ''' phone, e-mail and address columns as the recently used wrapper except DigitalValidationType.
    ''' It adds Position, Disabled, HasShortcut, FirstLetter, ShortcutContactTypeList, HasNotes,
    ''' CVR, CPR, Punit, CPRAccepted, ModificationDate, Localization and Language.
    ''' </summary>
    Private Class ContactLoadBySynchronizeSourceAndId
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Positions only; _Punit in particular is an Integer offset even though the Punit property
      ''' returns Long.
      ''' </summary>
      Private _ContactId As Integer
      Private _TableId As Integer
      Private _DisplayName As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
      Private _UrlAddress As Integer
      Private _ContactTypeId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _CustomData As Integer
      Private _Account As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Position As Integer
      Private _Disabled As Integer
      Private _HasShortcut As Integer
      Private _FirstLetter As Integer
      Private _PhoneId As Integer
      Private _PhoneNumber As Integer
      Private _PhoneTypeId As Integer
      Private _EmailAddressId As Integer
      Private _Email As Integer
      Private _EmailTypeId As Integer
      Private _AddressId As Integer
      Private _Street As Integer
      Private _ZipCode As Integer
      Private _City As Integer
      Private _Region As Integer
      Private _Country As Integer
      Private _AddressTypeId As Integer
      Private _ShortcutContactTypeList As Integer
      Private _HasNotes As Integer
      Private _CVR As Integer
      Private _CPR As Integer
      Private _Punit As Integer
      Private _CPRAccepted As Integer
      Private _ModificationDate As Integer
      Private _Localization As Integer
      Private _Language As Integer
      Private _ValidationType As Integer


      ''' <summary>
      ''' Reads go through GartaNiaDB.SQLDataReader rather than this parameter, so that reader must
      ''' be this one for the ordinals to match.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' Does nothing beyond the base call, so any work on construction, including when
        ' GetOrdinal runs, belongs to StoredProcedureWrapperBase.
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Same name-to-position pass as in the other wrappers, over a longer list. If one name such
      ''' as Language is absent, GetOrdinal throws IndexOutOfRangeException, and that field and each
      ''' later one, ValidationType included, stay at 0.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
        _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
        _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
        _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
        _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
        _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
        _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
        _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
        _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
        _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
        _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
        _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
        _CPRAccepted = GartaNiaDB.SQLDataReader.GetOrdinal("CPRAccepted")
        _ModificationDate = GartaNiaDB.SQLDataReader.GetOrdinal("ModificationDate")
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
        _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
        _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")

      End Sub


      Public ReadOnly Property ContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property
      Public ReadOnly Property TableId As Integer
        Get
          ' TableId is exposed as a plain Integer here, whereas PermissionRootTableId in the
          ' archive-location wrapper is cast to the TableId enumeration.
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property
      Public ReadOnly Property DisplayName As String
        Get
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property
      Public ReadOnly Property FirstName As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property
      Public ReadOnly Property LastName As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property
      Public ReadOnly Property UrlAddress As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property
      Public ReadOnly Property ContactTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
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
      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property
      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property
      ''' <summary>
      ''' Position is a text column read with GetString, not a reader offset like the private
      ''' fields.
      ''' </summary>
      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property
      Public ReadOnly Property Disabled As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property
      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property
      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property
      Public ReadOnly Property PhoneId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property
      Public ReadOnly Property PhoneNumber As String
        Get
          Return GartaNiaDB.GetString(_PhoneNumber)
        End Get
      End Property
      Public ReadOnly Property PhoneTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneTypeId)
        End Get
      End Property
      Public ReadOnly Property EmailAddressId As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailAddressId)
        End Get
      End Property
      Public ReadOnly Property Email As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property
      Public ReadOnly Property EmailTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailTypeId)
        End Get
      End Property
      Public ReadOnly Property AddressId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property
      Public ReadOnly Property Street As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property
      Public ReadOnly Property ZipCode As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property
      Public ReadOnly Property City As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property
      Public ReadOnly Property Region As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property
      Public ReadOnly Property Country As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property
      Public ReadOnly Property AddressTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property
      ''' <summary>
      ''' The list arrives as one String; any structure inside it is left for the caller to split.
      ''' </summary>
      Public ReadOnly Property ShortcutContactTypeList As String
        Get
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property
      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property
      ''' <summary>
      ''' CVR and CPR are read as text through GetString, unlike Punit just below, which is read as
      ''' a number.
      ''' </summary>
      Public ReadOnly Property CVR As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property
      Public ReadOnly Property CPR As String
        Get
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property
      ''' <summary>
      ''' The only Long-typed value in these wrappers, read through GetLong; the position stored for
      ''' it is still an ordinary Integer.
      ''' </summary>
      Public ReadOnly Property Punit As Long
        Get
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property
      Public ReadOnly Property CPRAccepted As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_CPRAccepted)
        End Get
      End Property
      Public ReadOnly Property ModificationDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_ModificationDate)
        End Get
      End Property
      Public ReadOnly Property Localization As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property
      ''' <summary>
      ''' Language is read as Integer while Localization just above is read as String, so the two
      ''' are not interchangeable.
      ''' </summary>
      Public ReadOnly Property Language As Integer
        Get
          Return GartaNiaDB.GetInteger(_Language)
        End Get
      End Property
      Public ReadOnly Property ValidationType As Integer
        Get
          Return GartaNiaDB.GetInteger(_ValidationType)
        End Get
      End Property

    End Class

#End Region

#End Region

#Region "Contact_LoadNextBySynchronizeSource"

    Partial Private Class Contact_LoadNextBySynchronizeSource
      Inherits Provider.StoredProcedureWrapperBase


      ''' <summary>
      ''' Positions for the next-by-source result set. This list includes Disabled,
      ''' ModificationDate, CVR and Punit but no FirstName or LastName, so its ordinals are
      ''' unrelated to the other wrappers' positions even for columns with the same name.
      ''' </summary>
      Private _ContactId As Integer
      Private _TableId As Integer
      Private _DisplayName As Integer
      Private _UrlAddress As Integer
      Private _ContactTypeId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _CustomData As Integer
      Private _Account As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Disabled As Integer
      Private _ModificationDate As Integer
      Private _PhoneId As Integer
      Private _PhoneNumber As Integer
      Private _PhoneTypeId As Integer
      Private _EmailAddressId As Integer
      Private _Email As Integer
      Private _EmailTypeId As Integer
      Private _AddressId As Integer
      Private _Street As Integer
      Private _ZipCode As Integer
      Private _City As Integer
      Private _Region As Integer
      Private _Country As Integer
      Private _AddressTypeId As Integer
      Private _CVR As Integer
      Private _Punit As Integer


      ''' <summary>
      ''' Forwards the reader to StoredProcedureWrapperBase, as the other constructors here do.
      ''' Positions in this class are meaningful only once resolved against the reader this instance
      ''' is built on.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

#End Region

#End Region

  End Class

End Namespace
