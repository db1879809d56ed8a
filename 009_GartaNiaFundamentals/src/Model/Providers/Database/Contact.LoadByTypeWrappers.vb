' Defines private reader wrappers inside the database Contact provider, one per stored-procedure
' result shape, that turn rows of a SqlDataReader into typed, named values. Each constructor
' passes its SqlDataReader to Provider.StoredProcedureWrapperBase. Each GetOrdinal override
' resolves every column name it needs to a position and keeps only that integer. Each read-only
' property passes its stored position to GartaNiaDB.GetInteger, GetString, GetBoolean or
' GetDateTime, so a value is fetched on every call and never kept in the wrapper. The positions
' must be filled before any property is read, because an unfilled Integer field is zero and would
' read the first column.
Imports System.Data
Imports GartaNia.Fundamentals.Meta
Imports GartaNia.Fundamentals.Meta.Collection
Imports CommonEnums
Imports GartaNia.Fundamentals.Model.Providers.AddressBook


Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Contact

#Region "mapping property aliases"
    Partial Private Class Contact_LoadStandaloneContactsByContactTypeId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds the position of a column in this procedure's result set, not the column's
      ''' value. The properties below pass that position to GartaNiaDB to read the value. A position
      ''' is only valid for the result set it was taken from, so these fields cannot be reused for
      ''' another procedure's reader.
      ''' </summary>
      Private _SynchronizeSource As Integer, _SynchronizeIdentifier As Integer, _Position As Integer, _FirstLetter As Integer, _Disabled As Integer, _CVR As Integer,
        _CPR As Integer, _ContactPersonsCount As Integer, _IsShortcut As Integer, _ShortcutParentContactId As Integer, _ShortcutParentTableId As Integer, _AddressId As Integer, _Street As Integer,
        _ZipCode As Integer, _City As Integer, _Region As Integer, _Country As Integer, _AddressTypeId As Integer, _Email As Integer, _Mobile As Integer

      ''' <summary>
      ''' Nothing is cached here. Each call asks GartaNiaDB again with the stored position, so the
      ''' result depends on GartaNiaDB's state at the moment of the call, not on when the wrapper
      ''' was built.
      ''' </summary>
      Public ReadOnly Property SynchronizeSource() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      ''' <summary>
      ''' The synchronize pair is read with two different types: SynchronizeSource goes through
      ''' GetInteger and this identifier goes through GetString. A change to either column's
      ''' database type has to be matched in the getter that reads it.
      ''' </summary>
      Public ReadOnly Property SynchronizeIdentifier() As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      ''' <summary>
      ''' Position comes back as a String, not a number, so any ordering a caller builds on it
      ''' compares text. For example, "10" sorts before "9" under a plain string comparison.
      ''' </summary>
      Public ReadOnly Property Position() As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      ''' <summary>
      ''' Returned exactly as GartaNiaDB.GetString gives it. This wrapper does not trim the value or
      ''' change its case, so grouping by first letter depends on how the procedure fills the
      ''' column.
      ''' </summary>
      Public ReadOnly Property FirstLetter() As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      ''' <summary>
      ''' Read through GetBoolean, so the column must hold a value GartaNiaDB can turn into a
      ''' Boolean for this position.
      ''' </summary>
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      ''' <summary>
      ''' Kept as text. Whatever characters the column stores reach callers without numeric
      ''' conversion by this wrapper.
      ''' </summary>
      Public ReadOnly Property CVR() As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' Like CVR, read as a String with no parsing or validation in this class.
      ''' </summary>
      Public ReadOnly Property CPR() As String
        Get
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property

      ''' <summary>
      ''' A count delivered by the procedure in each row. The wrapper does not count contact persons
      ''' itself, so the number is only as current as the result set.
      ''' </summary>
      Public ReadOnly Property ContactPersonsCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactPersonsCount)
        End Get
      End Property

      ''' <summary>
      ''' Read on its own, separate from ShortcutParentContactId and ShortcutParentTableId. This
      ''' wrapper does not check that the three values agree, so any rule linking them is the
      ''' caller's to apply.
      ''' </summary>
      Public ReadOnly Property IsShortcut() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsShortcut)
        End Get
      End Property

      ''' <summary>
      ''' An Integer read at its own position. It is returned whether IsShortcut is true or false,
      ''' so the caller decides when it is meaningful.
      ''' </summary>
      Public ReadOnly Property ShortcutParentContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentContactId)
        End Get
      End Property

      Public ReadOnly Property ShortcutParentTableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentTableId)
        End Get
      End Property

      ''' <summary>
      ''' The address, e-mail and mobile columns come in the same row as the contact columns. Each
      ''' row therefore gives one value per column for each of these, read at the moment the
      ''' property is called.
      ''' </summary>
      Public ReadOnly Property AddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street() As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode() As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City() As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region() As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country() As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property

      ''' <summary>
      ''' An integer type code returned as stored. The wrapper does not map it to any enumeration.
      ''' </summary>
      Public ReadOnly Property AddressTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property

      ''' <summary>
      ''' One e-mail string per row. This wrapper has no e-mail type column alongside it.
      ''' </summary>
      Public ReadOnly Property Email() As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property

      ''' <summary>
      ''' The last column this wrapper exposes. Like the other strings, its value is whatever
      ''' GartaNiaDB.GetString returns for the stored position.
      ''' </summary>
      Public ReadOnly Property Mobile() As String
        Get
          Return GartaNiaDB.GetString(_Mobile)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps a result set that puts contact, audit, phone, e-mail and address columns together in
    ''' each row. The wrapper does no grouping, so each row is read as it stands and any merging by
    ''' ContactId is done by the caller.
    ''' </summary>
    Private Class ContactLoadByContactTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Private _ContactId As Integer, _TableId As Integer, _DisplayName As Integer, _FirstName As Integer,
        _LastName As Integer, _UrlAddress As Integer, _ContactTypeId As Integer, _Created As Integer,
        _CreatedBy As Integer, _CreatedBy_Name As Integer, _LastEdited As Integer, _LastEditedBy As Integer,
        _LastEditedBy_Name As Integer, _CustomData As Integer, _Account As Integer, _SynchronizeSource As Integer,
        _SynchronizeIdentifier As Integer, _Position As Integer, _FirstLetter As Integer, _Disabled As Integer,
        _CVR As Integer, _PhoneId As Integer, _PhoneNumber As Integer, _PhoneTypeId As Integer, _EmailAddressId As Integer,
        _Email As Integer, _EmailTypeId As Integer, _AddressId As Integer, _Street As Integer, _ZipCode As Integer,
        _City As Integer, _Region As Integer, _Country As Integer, _AddressTypeId As Integer,
        _ContactPersonsCount As Integer, _ParentId As Integer, _IsPrimary As Integer, _HasPermission As Integer

      ''' <summary>
      ''' The constructor adds nothing of its own. The reader goes to StoredProcedureWrapperBase,
      ''' and the 38 position fields stay zero until GetOrdinal has run.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up each of the 38 names on GartaNiaDB.SQLDataReader, which must be the reader for
      ''' this procedure's result. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a
      ''' name it cannot find, so a renamed or dropped column fails here rather than in a property.
      ''' For example, if the procedure selects ContactId, TableId and DisplayName first, the three
      ''' fields become 0, 1 and 2. If DisplayName moves to the front, it becomes 0 and no change is
      ''' needed here.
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
        ' The order of these assignments has no effect on the result. Each field gets the position
        ' of its column in the reader, however far down the list it appears.
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
        ' The phone and e-mail columns are each resolved by name like the others, so every one of
        ' these six names must exist in the result set even when a row has no phone or e-mail.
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
        ' The final four names must also be present, or the GetOrdinal call for that name throws
        ' and the rest of the positions are not filled.
        _ContactPersonsCount = GartaNiaDB.SQLDataReader.GetOrdinal("ContactPersonsCount")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
        _HasPermission = GartaNiaDB.SQLDataReader.GetOrdinal("HasPermission")
      End Sub


      ''' <summary>
      ''' Read through GetInteger at the position resolved for "ContactId". The property name and
      ''' the column name are the same, which keeps each getter paired with its own field.
      ''' </summary>
      Public ReadOnly Property ContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property

      Public ReadOnly Property FirstName() As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName() As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property

      Public ReadOnly Property UrlAddress() As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Returned as a DateTime from GetDateTime. Any time-zone handling is left to the caller,
      ''' since the wrapper does no conversion.
      ''' </summary>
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

      ''' <summary>
      ''' Two separate columns: CreatedBy gives the integer and this gives a name string. The
      ''' wrapper does not look either one up from the other.
      ''' </summary>
      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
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
      ''' Returned as one raw string. Parsing its contents is left to the caller.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Account() As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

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

      Public ReadOnly Property Position() As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      Public ReadOnly Property FirstLetter() As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      ''' <summary>
      ''' Uses the same GetBoolean path as the other Boolean columns.
      ''' </summary>
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property CVR() As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' The phone id, number and type each come from their own position, so a caller that needs a
      ''' whole phone entry reads all three properties on the same row.
      ''' </summary>
      Public ReadOnly Property PhoneId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property

      Public ReadOnly Property PhoneNumber() As String
        Get
          Return GartaNiaDB.GetString(_PhoneNumber)
        End Get
      End Property

      Public ReadOnly Property PhoneTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Paired with Email and EmailTypeId on the same row, in the same way as the phone columns.
      ''' </summary>
      Public ReadOnly Property EmailAddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailAddressId)
        End Get
      End Property

      Public ReadOnly Property Email() As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property

      Public ReadOnly Property EmailTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailTypeId)
        End Get
      End Property

      Public ReadOnly Property AddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street() As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode() As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City() As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region() As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country() As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property

      Public ReadOnly Property AddressTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property

      Public ReadOnly Property ContactPersonsCount() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactPersonsCount)
        End Get
      End Property

      ''' <summary>
      ''' An Integer read as stored. The wrapper does not check that it refers to another contact in
      ''' the result.
      ''' </summary>
      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      ''' <summary>
      ''' Read through GetBoolean. It is one flag per row, and the wrapper does not enforce a single
      ''' true value across rows.
      ''' </summary>
      Public ReadOnly Property IsPrimary() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimary)
        End Get
      End Property

      ''' <summary>
      ''' Read as an Integer, not a Boolean, so callers compare its numeric value instead of testing
      ''' it as a flag.
      ''' </summary>
      Public ReadOnly Property HasPermission() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasPermission)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps a result set whose rows combine a part record (PartRecordId, FormFieldId, field name
    ''' and label, localization) with a full set of contact columns. This lets a caller build a
    ''' contact part and its form-field metadata from one row.
    ''' </summary>
    Private Class ContactLoadPartsByParent
      Inherits Provider.StoredProcedureWrapperBase

      Private _PartRecordId As Integer, _FormFieldId As Integer, _AddressFormatType As Integer, _AddressTypeId As Integer, _ContactId As Integer, _TableId As Integer,
        _DisplayName As Integer, _FirstName As Integer, _LastName As Integer, _UrlAddress As Integer, _ContactListId As Integer, _Created As Integer,
        _CreatedBy As Integer, _CreatedBy_Name As Integer, _LastEdited As Integer, _LastEditedBy As Integer, _LastEditedBy_Name As Integer,
        _Account As Integer, _SynchronizeSource As Integer, _SynchronizeIdentifier As Integer, _Position As Integer, _CleanName As Integer, _FirstLetter As Integer,
        _Disabled As Integer, _FieldName As Integer, _FieldLabel As Integer, _ShortcutContactTypeList As Integer, _Localization As Integer, _CustomData As Integer

      ''' <summary>
      ''' Same pattern as the other wrappers. The base type gets the reader, and the 29 position
      ''' fields stay zero until GetOrdinal has run.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 29 names, and every one must exist in the result set. The first unknown name
      ''' makes SqlDataReader.GetOrdinal throw, which leaves the later fields at zero.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _PartRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PartRecordId")
        _FormFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("FormFieldId")
        _AddressFormatType = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatType")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        ' ContactListId replaces the ContactTypeId column that the other contact wrappers resolve,
        ' so code moved between wrappers needs its property names checked.
        _ContactListId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactListId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        ' CleanName and FieldName/FieldLabel belong to this result shape. They are resolved
        ' alongside the usual contact columns in one pass.
        _CleanName = GartaNiaDB.SQLDataReader.GetOrdinal("CleanName")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _FieldName = GartaNiaDB.SQLDataReader.GetOrdinal("FieldName")
        _FieldLabel = GartaNiaDB.SQLDataReader.GetOrdinal("FieldLabel")
        _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      ''' <summary>
      ''' The id of the part record itself, separate from ContactId further down, which identifies
      ''' the contact on the same row.
      ''' </summary>
      Public ReadOnly Property PartRecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PartRecordId)
        End Get
      End Property
      Public ReadOnly Property FormFieldId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormFieldId)
        End Get
      End Property
      ''' <summary>
      ''' Returned as a raw integer. No mapping to an enumeration happens in this wrapper.
      ''' </summary>
      Public ReadOnly Property AddressFormatType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressFormatType)
        End Get
      End Property
      Public ReadOnly Property AddressTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property
      Public ReadOnly Property ContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property
      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property
      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property
      Public ReadOnly Property FirstName() As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property
      Public ReadOnly Property LastName() As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property
      Public ReadOnly Property UrlAddress() As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property
      ''' <summary>
      ''' Read with GetInteger at the position resolved for "ContactListId".
      ''' </summary>
      Public ReadOnly Property ContactListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactListId)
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
      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property
      Public ReadOnly Property LastEdited() As DateTime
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
      Public ReadOnly Property Account() As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property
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
      Public ReadOnly Property Position() As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property
      ''' <summary>
      ''' A separate column from DisplayName. The wrapper derives neither one from the other, so the
      ''' two can differ.
      ''' </summary>
      Public ReadOnly Property CleanName() As String
        Get
          Return GartaNiaDB.GetString(_CleanName)
        End Get
      End Property
      Public ReadOnly Property FirstLetter() As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property
      ''' <summary>
      ''' FieldName and FieldLabel are two independent strings. The wrapper does not fall back from
      ''' one to the other when a value is empty.
      ''' </summary>
      Public ReadOnly Property FieldName() As String
        Get
          Return GartaNiaDB.GetString(_FieldName)
        End Get
      End Property
      Public ReadOnly Property FieldLabel() As String
        Get
          Return GartaNiaDB.GetString(_FieldLabel)
        End Get
      End Property
      ''' <summary>
      ''' The list comes back as a single string. Splitting it into contact types is left to the
      ''' caller, and an empty or null column reaches the caller as whatever GartaNiaDB.GetString
      ''' returns for it.
      ''' </summary>
      Public ReadOnly Property ShortcutContactTypeList() As String
        Get
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property
      ''' <summary>
      ''' Returned as one string. Interpreting any localization content is left to the caller.
      ''' </summary>
      Public ReadOnly Property Localization() As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property
      ''' <summary>
      ''' The last of the 29 positions filled by GetOrdinal, read as a raw string like CustomData in
      ''' the other wrappers.
      ''' </summary>
      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Wraps a result set with contact, phone, e-mail, address and audit columns. Unlike
    ''' ContactLoadByContactTypeId, it has no Disabled, CVR, ContactPersonsCount, ParentId,
    ''' IsPrimary or HasPermission columns, so code written against that wrapper cannot read those
    ''' values here.
    ''' </summary>
    Private Class ContactLoadByContactTypeId_LastEdited
      Inherits Provider.StoredProcedureWrapperBase

      Private _ContactId As Integer, _TableId As Integer, _DisplayName As Integer, _FirstName As Integer,
        _LastName As Integer, _PhoneId As Integer, _PhoneNumber As Integer, _PhoneTypeId As Integer,
        _EmailAddressId As Integer, _Email As Integer, _EmailTypeId As Integer, _AddressId As Integer,
        _Street As Integer, _ZipCode As Integer, _City As Integer, _Region As Integer,
        _Country As Integer, _AddressTypeId As Integer, _UrlAddress As Integer, _ContactTypeId As Integer,
        _Created As Integer, _CreatedBy As Integer, _CreatedBy_Name As Integer, _LastEdited As Integer,
        _LastEditedBy As Integer, _LastEditedBy_Name As Integer, _CustomData As Integer, _Account As Integer,
        _SynchronizeSource As Integer, _SynchronizeIdentifier As Integer, _Position As Integer, _FirstLetter As Integer

      ''' <summary>
      ''' The reader goes to the base type. The 32 position fields stay zero until GetOrdinal fills
      ''' them.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 32 names in an order that differs from the field declarations. This is harmless,
      ''' because each position comes from the column name and not from where the assignment stands.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        ' The phone, e-mail and address names come before UrlAddress here. The reader still
        ' reports each name's real position, so this order places no requirement on the procedure.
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
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        ' The column that gives this wrapper its name is resolved like any other. This wrapper
        ' does not sort or filter by it.
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
      End Sub


      ''' <summary>
      ''' Same GetInteger read as the other ContactId properties, but at the position resolved by
      ''' this wrapper's own GetOrdinal. That position is valid only for this procedure's reader.
      ''' </summary>
      Public ReadOnly Property ContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property

      Public ReadOnly Property FirstName() As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName() As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property

      Public ReadOnly Property UrlAddress() As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property

      ''' <summary>
      ''' The phone columns are read one at a time from their own positions. A caller reads PhoneId,
      ''' PhoneNumber and PhoneTypeId together on one row to get one phone entry.
      ''' </summary>
      Public ReadOnly Property PhoneId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property

      Public ReadOnly Property PhoneNumber() As String
        Get
          Return GartaNiaDB.GetString(_PhoneNumber)
        End Get
      End Property

      Public ReadOnly Property PhoneTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneTypeId)
        End Get
      End Property

      Public ReadOnly Property EmailAddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailAddressId)
        End Get
      End Property

      Public ReadOnly Property Email() As String
        Get
          Return GartaNiaDB.GetString(_Email)
        End Get
      End Property

      Public ReadOnly Property EmailTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailTypeId)
        End Get
      End Property

      ''' <summary>
      ''' The address columns follow the same pattern: six separate positions, each read on demand.
      ''' </summary>
      Public ReadOnly Property AddressId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressId)
        End Get
      End Property

      Public ReadOnly Property Street() As String
        Get
          Return GartaNiaDB.GetString(_Street)
        End Get
      End Property

      Public ReadOnly Property ZipCode() As String
        Get
          Return GartaNiaDB.GetString(_ZipCode)
        End Get
      End Property

      Public ReadOnly Property City() As String
        Get
          Return GartaNiaDB.GetString(_City)
        End Get
      End Property

      Public ReadOnly Property Region() As String
        Get
          Return GartaNiaDB.GetString(_Region)
        End Get
      End Property

      Public ReadOnly Property Country() As String
        Get
          Return GartaNiaDB.GetString(_Country)
        End Get
      End Property

      Public ReadOnly Property AddressTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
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

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' Returned through GetDateTime with no conversion. Comparing these values across rows is
      ''' left to the caller.
      ''' </summary>
      Public ReadOnly Property LastEdited() As DateTime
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

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Account() As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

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

      Public ReadOnly Property Position() As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      ''' <summary>
      ''' The last position this wrapper fills, read as a plain string.
      ''' </summary>
      Public ReadOnly Property FirstLetter() As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

    End Class

    Partial Private Class Contact_LoadPrimaryCompanyByPersonId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The 27 position fields are filled only by GetOrdinal further down, which comes after the
      ''' properties in this class. The order of declaration within the class has no effect on when
      ''' the fields are set.
      ''' </summary>
      Private _ContactId As Integer, _TableId As Integer, _DisplayName As Integer, _FirstName As Integer, _LastName As Integer, _UrlAddress As Integer, _ContactTypeId As Integer,
        _Created As Integer, _CreatedBy As Integer, _CreatedBy_Name As Integer, _LastEdited As Integer, _LastEditedBy As Integer, _LastEditedBy_Name As Integer, _Account As Integer,
        _SynchronizeSource As Integer, _SynchronizeIdentifier As Integer, _CleanName As Integer, _FirstLetter As Integer, _Disabled As Integer, _CustomData As Integer,
        _AddressId As Integer, _Street As Integer, _ZipCode As Integer, _City As Integer, _Region As Integer, _Country As Integer, _AddressTypeId As Integer

      ''' <summary>
      ''' Reads at the position stored in _ContactId, which stays zero until GetOrdinal has run for
      ''' this wrapper.
      ''' </summary>
      Public ReadOnly Property ContactId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property DisplayName() As String
        Get
          Return GartaNiaDB.GetString(_DisplayName)
        End Get
      End Property

      Public ReadOnly Property FirstName() As String
        Get
          Return GartaNiaDB.GetString(_FirstName)
        End Get
      End Property

      Public ReadOnly Property LastName() As String
        Get
          Return GartaNiaDB.GetString(_LastName)
        End Get
      End Property

      Public ReadOnly Property UrlAddress() As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
        End Get
      End Property

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      ''' <summary>
      ''' A DateTime from GetDateTime, read at the position resolved for "Created".
      ''' </summary>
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

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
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

      Public ReadOnly Property Account() As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

      ''' <summary>
      ''' The integer half of the synchronize pair. The string half follows in
      ''' SynchronizeIdentifier.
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
      ''' Passes the reader to StoredProcedureWrapperBase in the same way as the other wrappers.
      ''' </summary>
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      ''' <summary>
      ''' Resolves 27 names, and every one must exist in the result set or SqlDataReader.GetOrdinal
      ''' throws. This includes the address columns and CleanName, FirstLetter, Disabled and
      ''' CustomData, which are looked up here as well.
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
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _CleanName = GartaNiaDB.SQLDataReader.GetOrdinal("CleanName")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        ' The seven address names are resolved in the same pass. A procedure that leaves out any
        ' of them fails at this point, not later.
        _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
        _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
        _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
        _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
        _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
        _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
      End Sub
    End Class

#End Region

  End Class
End Namespace
