' Maps the rows of several contact-loading stored procedures onto typed, read-only properties,
' with one private wrapper class per result-set layout nested in the database Contact class. A
' wrapper is built over a SqlDataReader that goes to StoredProcedureWrapperBase, and its
' GetOrdinal override turns each expected column name into a position held in an Integer field.
' Properties pass that position to a typed getter on GartaNiaDB, such as GetInteger, GetString,
' GetDateTime, GetBoolean or GetLong, so they return the value from whatever row the reader is on
' when they are read. GetOrdinal has to run against the result set before any property is read,
' because until then each position field holds 0. The layouts share most column names and differ
' in which extra groups they carry: phones, e-mails, addresses, CVR, CPR, Punit, or the parent
' link of child contacts.
Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits AddressBook.Contact


#Region "Stored Procedure Wrapper Classes"

    Partial Private Class Contact_LoadListByIds
      Inherits Provider.StoredProcedureWrapperBase

#Region "Shared Ordinals"

#End Region

      ''' <summary>
      ''' Resolves every column name to its index once per result set, so each property below reads
      ''' by position instead of searching by name on every row. SqlDataReader.GetOrdinal throws
      ''' IndexOutOfRangeException when a name is absent. Every column listed here must therefore be
      ''' returned by the stored procedure, even if no caller ever reads the matching property.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Example: if the procedure returns ContactId as its first column and TableId as its
        ' second, these two lines store 0 and 1. SqlDataReader.GetOrdinal tries a case-sensitive
        ' match first and then falls back to a case-insensitive one, so a column returned as
        ' contactid still resolves here.
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        ' ContactTypeId is later read through GetInteger, so the position stored here must point
        ' at a column that getter can read as an integer. Resolving a name checks only that the
        ' column exists, not its type, so a type mismatch shows up only when the property is read.
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        ' Created and LastEdited are the only columns in this wrapper read as DateTime.
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        ' CreatedBy and CreatedBy_Name resolve to two separate positions. A result set that
        ' returns only one of them fails at the missing name during this method, not later when a
        ' property is read.
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        ' LastEdited pairs with Created, and both positions feed GetDateTime. The two editor
        ' columns that follow mirror CreatedBy and CreatedBy_Name in type and in layout.
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        ' CustomData is resolved here even though this wrapper only passes it through. If the
        ' procedure stops returning the column, this line throws, and every lookup after it in
        ' this method never runs, which leaves those fields at 0.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        ' SynchronizeSource and SynchronizeIdentifier resolve to two positions. The properties
        ' return the first as Integer and the second as String, so the procedure's columns must
        ' suit those two getters.
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        ' The phone, e-mail and address groups start here. Each group is an id, one or more value
        ' columns and a type id. All of these columns must exist in the result set, even when a
        ' particular row has no phone, e-mail or address to show.
        _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
        ' PhoneTypeId closes the phone group. Like ContactTypeId, EmailTypeId and AddressTypeId,
        ' its property returns a bare Integer, with no mapping to a named type.
        _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
        ' The e-mail columns follow the same id, value and type pattern as the phone columns
        ' above.
        _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
        ' The seven address lookups, AddressId through AddressTypeId, match the seven address
        ' properties below one for one.
        _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
        _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
        _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
        _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
        _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
        _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
        ' ShortcutContactTypeList, HasNotes, CVR, CPR and Punit close the list. Of these, CPR is
        ' the one column ContactLoadByCVR does not look up, so only this wrapper needs the
        ' procedure to return it.
        _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
        _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
        ' Punit is looked up last, but order here does not matter. Each ordinal is found by name,
        ' so the procedure may return the columns in any order.
        _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
      End Sub

      ''' <summary>
      ''' The ordinal picks only the column. The row is whichever one the underlying reader is
      ''' currently on, so values from two reads come from the same record only if no Read happened
      ''' between them.
      ''' </summary>
      Public ReadOnly Property ContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          ' TableId is read on its own and returned as an Integer. Nothing here relates it to
          ' ContactId.
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property DisplayName As String
        Get
          ' DisplayName, FirstName and LastName are three independent columns, and none is built
          ' from the others in this wrapper. A row can therefore carry a DisplayName that differs
          ' from FirstName and LastName joined together.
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
          ' ContactTypeId comes back as a bare Integer. Any meaning attached to its values is
          ' applied outside this wrapper.
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          ' Returned as DateTime from GetDateTime. The property adds no conversion of its own.
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' The name comes from its own column in the result set and is not looked up from CreatedBy
      ''' here. The two values agree only as far as the procedure returns them together.
      ''' </summary>
      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          ' LastEdited uses the same GetDateTime call as Created, and both come back as DateTime.
          ' A caller can compare them directly, for instance LastEdited > Created, to see whether
          ' the row changed after it was created.
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      ''' <summary>
      ''' Like CreatedBy_Name, this is a separate column returned by the procedure, not derived from
      ''' LastEditedBy.
      ''' </summary>
      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' CustomData is passed through as one string. Its structure is not interpreted here.
      ''' </summary>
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
          ' SynchronizeSource is returned as an Integer code. This wrapper maps no names onto its
          ' values.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      ''' <summary>
      ''' SynchronizeIdentifier is text, while SynchronizeSource above it is an Integer. The two are
      ''' read from separate columns.
      ''' </summary>
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      ''' <summary>
      ''' Position is read as text, not as a numeric index.
      ''' </summary>
      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled, and HasShortcut below it, return a plain Boolean from GetBoolean. The type
          ' leaves no third value for an unknown state.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      ''' <summary>
      ''' FirstLetter is a column of its own and is not computed here from DisplayName, FirstName or
      ''' LastName.
      ''' </summary>
      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      ''' <summary>
      ''' Phone, e-mail and address are single sets of columns on the contact row, so one row
      ''' carries at most one phone, one e-mail and one address.
      ''' </summary>
      Public ReadOnly Property PhoneId As Integer
        Get
          ' PhoneId is an Integer like the other ids. PhoneNumber below is text, so any spaces or
          ' a leading plus sign stored in the number reach the caller as they are.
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
          ' Email is returned as GetString gives it. The property itself does no validation and no
          ' case folding.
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
          ' ZipCode is read as String rather than as a number, so leading zeros in the stored text
          ' are not lost. For example, text 0800 stays four characters instead of becoming 800.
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
          ' Region and Country are read as separate String columns. Nothing here checks that they
          ' agree with City or ZipCode.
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
      ''' Returned as one raw string. Any splitting into separate contact types happens outside this
      ''' wrapper.
      ''' </summary>
      Public ReadOnly Property ShortcutContactTypeList As String
        Get
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property

      ''' <summary>
      ''' In this wrapper HasNotes is read through GetBoolean.
      ''' </summary>
      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property CVR As String
        Get
          ' CVR is text, so a value stored with leading zeros, such as 01234567, comes back with
          ' all eight characters.
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      Public ReadOnly Property CPR As String
        Get
          ' CPR is also text. ContactLoadByCVR exposes CVR but has no CPR property at all.
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property

      ''' <summary>
      ''' Punit is the only value in this wrapper read through GetLong. All the id columns above go
      ''' through GetInteger.
      ''' </summary>
      Public ReadOnly Property Punit As Long
        Get
          ' Reading through GetLong lets Punit go beyond the Integer limit of 2,147,483,647. For
          ' example, 3,000,000,000 fits in this property but would overflow an Integer.
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Maps a narrower result set with contact details and audit data only. It has no HasShortcut,
    ''' phone, e-mail, address, shortcut list, notes, CVR, CPR or Punit columns, so those values
    ''' cannot be read through this class.
    ''' </summary>
    Private Class Contact_LoadReferenced
      Inherits Provider.StoredProcedureWrapperBase

#Region "Shared Ordinals"
      ''' <summary>
      ''' Same naming pattern as the list reader. Each field is an ordinal, filled by GetOrdinal
      ''' below and 0 until then.
      ''' </summary>
      Private _ContactId As Integer
      ''' <summary>
      ''' There is one field per column looked up in GetOrdinal, twenty fields for twenty lookups,
      ''' and each property below reads exactly one of them.
      ''' </summary>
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
      ''' <summary>
      ''' _FirstLetter comes before _Disabled here, the reverse of the list reader. Declaration
      ''' order has no effect on which column either field points to.
      ''' </summary>
      Private _FirstLetter As Integer
      Private _Disabled As Integer

#End Region

      ''' <summary>
      ''' The constructor only forwards the reader to StoredProcedureWrapperBase. No column position
      ''' is resolved here, so the properties are usable only once GetOrdinal has filled the fields.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' This wrapper looks up fewer columns than the list and CVR readers. A result set that
      ''' carries extra columns still maps here, but each name below must be present.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Example: for a result set whose first three columns are ContactId, TableId and
        ' DisplayName in that order, _ContactId becomes 0, _TableId 1 and _DisplayName 2. A
        ' reordered result set gives other numbers but the same mapping by name.
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        ' Created follows ContactTypeId as in the list reader. This wrapper keeps the same audit
        ' columns, Created through LastEditedBy_Name.
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        ' CustomData is still required in this narrower result set. A procedure feeding this
        ' wrapper must return it even if no caller reads the CustomData property.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        ' Disabled is the last of twenty lookups. After this method finishes, each field declared
        ' in the Shared Ordinals region holds a resolved position.
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
      End Sub

      Public ReadOnly Property ContactId As Integer
        Get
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

      Public ReadOnly Property Created As DateTime
        Get
          ' Created and LastEdited are also the DateTime values in this wrapper. The other
          ' properties are Integer or String, apart from Disabled, which is Boolean.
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
          ' SynchronizeSource stays an Integer and SynchronizeIdentifier a String here as well,
          ' the same split as in the list reader.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled is the only Boolean value this wrapper returns, and it matches the last
          ' lookup in GetOrdinal.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Expects the same columns as Contact_LoadListByIds except CPR, which is neither looked up nor
    ''' exposed here.
    ''' </summary>
    Private Class ContactLoadByCVR
      Inherits Provider.StoredProcedureWrapperBase

#Region "Shared Ordinals"
      ''' <summary>
      ''' Ordinals for the CVR result set. There is no CPR field, matching the columns looked up
      ''' below.
      ''' </summary>
      Private _ContactId As Integer
      ''' <summary>
      ''' There are thirty-eight ordinal fields, one for each lookup in GetOrdinal. The set equals
      ''' the list reader's columns minus CPR.
      ''' </summary>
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
      Private _Punit As Integer

#End Region

      ''' <summary>
      ''' As in the other wrappers, the reader is handed to the base class, and no positions are
      ''' resolved until GetOrdinal runs.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' CPR is not resolved here. A procedure that drops that column still maps through this
      ''' wrapper, but adding a CPR property would also need a lookup in this method.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' The names and order below match the list reader's lookups line for line, except that CPR
        ' is skipped between CVR and Punit.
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
        ' The phone lookups start here. The CVR result set carries the same single phone, e-mail
        ' and address columns per row as the list result set.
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
        ' Punit is resolved right after CVR, with nothing between them. The list reader resolves
        ' CPR between those two.
        _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
      End Sub

      ''' <summary>
      ''' As in the other wrappers, this reads the current row of the reader through the ordinal
      ''' resolved in GetOrdinal.
      ''' </summary>
      Public ReadOnly Property ContactId As Integer
        Get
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

      Public ReadOnly Property Created As DateTime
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
          ' HasShortcut is a Boolean here, as in the list reader, while HasNotes further down is
          ' not.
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
          ' The address group matches the list reader's: AddressId and AddressTypeId as Integer,
          ' and the five text parts as String.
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

      Public ReadOnly Property ShortcutContactTypeList As String
        Get
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property

      ''' <summary>
      ''' HasNotes is returned as an Integer from GetInteger here, while Contact_LoadListByIds
      ''' returns the same column as a Boolean through GetBoolean. Code that handles rows from both
      ''' wrappers has to convert between the two types itself.
      ''' </summary>
      Public ReadOnly Property HasNotes As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property CVR As String
        Get
          ' Read as String, the same as CVR in the list reader.
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' Read through GetLong, the same as in Contact_LoadListByIds. Both wrappers expose Punit as
      ''' Long.
      ''' </summary>
      Public ReadOnly Property Punit As Long
        Get
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Maps child contact rows. Compared with the list reader, it has no CustomData, phone or
    ''' e-mail columns and adds ParentContactId, IsPrimary, Localization and Language.
    ''' </summary>
    Private Class Contact_LoadChildContactsByParentIds
      Inherits Provider.StoredProcedureWrapperBase

#Region "Shared Ordinals"
      ''' <summary>
      ''' Ordinals for the child contact result set. ParentContactId and IsPrimary are the fields
      ''' that link a row to its parent.
      ''' </summary>
      Private _ContactId As Integer
      ''' <summary>
      ''' There are thirty-two ordinal fields, one per lookup in GetOrdinal. Besides the columns the
      ''' class leaves out, there are no HasNotes, CVR, CPR or Punit fields either.
      ''' </summary>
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
      Private _Account As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer
      Private _Position As Integer
      Private _Disabled As Integer
      Private _HasShortcut As Integer
      Private _FirstLetter As Integer
      Private _AddressId As Integer
      Private _Street As Integer
      Private _ZipCode As Integer
      Private _City As Integer
      Private _Region As Integer
      Private _Country As Integer
      Private _AddressTypeId As Integer
      Private _ParentContactId As Integer
      Private _IsPrimary As Integer
      Private _ShortcutContactTypeList As Integer
      Private _Localization As Integer
      Private _Language As Integer

#End Region

      ''' <summary>
      ''' The constructor forwards the reader to the base class only. GetOrdinal must run before any
      ''' property is read.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' ParentContactId, IsPrimary, Localization and Language are looked up only in this wrapper.
      ''' A procedure feeding it must return them alongside the shared contact and address columns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' With thirty-two lookups, a result set laid out in exactly the order below would give
        ' _ContactId 0 and _Language 31. Any other layout gives other numbers but the same mapping
        ' by name.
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
        ' No CustomData lookup sits between LastEditedBy_Name and Account, so a child procedure
        ' may omit CustomData. If it returns that column anyway, the column is simply ignored.
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        ' Only the address group is resolved for child rows. Any phone or e-mail columns the
        ' procedure returns are ignored.
        _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
        _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
        _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
        _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
        _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
        _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
        ' ParentContactId and IsPrimary are required in every result set read through this
        ' wrapper. If either name is missing, this call throws, and the lookups after it never
        ' run.
        _ParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentContactId")
        _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
        _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
        ' Localization and Language are the last two lookups. Like the others, they must exist in
        ' the result set even if a caller reads neither property.
        _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
        _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
      End Sub

      ''' <summary>
      ''' The child's own contact id. The id of the contact it belongs to is ParentContactId.
      ''' </summary>
      Public ReadOnly Property ContactId As Integer
        Get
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

      Public ReadOnly Property Created As DateTime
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
          ' HasShortcut is kept for child rows too and is read through GetBoolean, as in the list
          ' and CVR wrappers.
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      ''' <summary>
      ''' Only one address per child row. There are no phone or e-mail columns in this result set.
      ''' </summary>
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
          ' AddressTypeId is the last address property. ParentContactId and IsPrimary below are
          ' what set this wrapper apart.
          Return GartaNiaDB.GetInteger(_AddressTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Each row carries its own parent id, so callers can tie a child to its parent by this value
      ''' rather than by where the row appears in the result.
      ''' </summary>
      Public ReadOnly Property ParentContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentContactId)
        End Get
      End Property

      ''' <summary>
      ''' Read through GetBoolean, like Disabled and HasShortcut.
      ''' </summary>
      Public ReadOnly Property IsPrimary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimary)
        End Get
      End Property

      Public ReadOnly Property ShortcutContactTypeList As String
        Get
          ' ShortcutContactTypeList is raw text here too. This wrapper does no splitting.
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property

      ''' <summary>
      ''' Read as a plain string. Any parsing of its contents is left to the caller.
      ''' </summary>
      Public ReadOnly Property Localization As String
        Get
          Return GartaNiaDB.GetString(_Localization)
        End Get
      End Property

      ''' <summary>
      ''' Language is read as an Integer, while Localization beside it is read as a String.
      ''' </summary>
      Public ReadOnly Property Language As Integer
        Get
          Return GartaNiaDB.GetInteger(_Language)
        End Get
      End Property

    End Class

    Partial Private Class Contact_LoadAllVendors
      Inherits Provider.StoredProcedureWrapperBase


#Region "Shared Ordinals"
      ''' <summary>
      ''' There are twenty-one ordinal fields: the same twenty names as in Contact_LoadReferenced,
      ''' plus _CVR. Each starts at 0, the Integer default, which is also a valid column index, so a
      ''' read through one of them before it is assigned would address the first column instead of
      ''' failing.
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
      Private _FirstLetter As Integer
      Private _Disabled As Integer
      ''' <summary>
      ''' _CVR is the one field this wrapper adds over Contact_LoadReferenced. Where the other
      ''' wrappers expose CVR, they read that column as text.
      ''' </summary>
      Private _CVR As Integer
#End Region

      ''' <summary>
      ''' The constructor forwards the reader unchanged to StoredProcedureWrapperBase. Filling the
      ''' ordinal fields is left to GetOrdinal.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

#End Region

  End Class
End Namespace
