' Maps stored-procedure result sets about contacts onto typed, read-only properties for the
' database Contact class. Each nested wrapper passes the SqlDataReader it is given to
' StoredProcedureWrapperBase. Its GetOrdinal override looks up each column it needs by name and
' stores that position in an Int32 field. Its properties hand the stored position to a GartaNiaDB
' helper (GetString, GetInteger, GetLong, GetBoolean or GetDateTime) to read the value. The
' ordinal fields are the only state a wrapper holds, and they are 0 until GetOrdinal assigns them,
' so GetOrdinal has to run before any property is read. The wrappers differ mainly in which column
' names they require and expose.
Imports System.Text
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports ErrorObjectClass
Imports CommonEnumClass
Imports System.Data
Imports System.Drawing
Imports GartaNia.Fundamentals.Model.Providers.AddressBook.Contact

Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits AddressBook.Contact

    Partial Private Class ContactSearch
      Inherits Provider.StoredProcedureWrapperBase

      'Calculated fields

      ''' <summary>
      ''' The GartaNiaDB helper chosen for each property decides the type: String for CustomData,
      ''' Long for Punit, Boolean for HasChildren. If a column's SQL type changes, the helper called
      ''' here has to change with it.
      ''' </summary>
      Public ReadOnly Property CustomData As String
        Get
          ' The position comes from _CustomData. If that field was never assigned it still holds
          ' 0, and this getter would read the first column of the row instead of CustomData, with
          ' no error.
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property Punit As Long
        Get
          ' Long is 64 bits wide, so a Punit larger than Int32.MaxValue (2,147,483,647), for
          ' example 3,000,000,000, comes back intact; an Int32 property could not carry it.
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property

      Public ReadOnly Property HasChildren As Boolean
        Get
          ' CustomData, Punit and HasChildren follow the same ordinal-and-helper pattern as the
          ' wrappers below. The ordinal fields they use must hold valid column positions of the
          ' ContactSearch result set, or these getters read the wrong column.
          Return GartaNiaDB.GetBoolean(_HasChildren)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps the result set of the explorer children query. Each Int32 field below is a column
    ''' position. Each property turns that position into a typed value through GartaNiaDB.
    ''' </summary>
    Private Class ContactLoadChildrenForExplorer
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds the zero-based position of the column whose name matches the field name
      ''' without its leading underscore; for example, _CreatedBy_Name holds the position of
      ''' "CreatedBy_Name". Every field starts at 0 and keeps that value until GetOrdinal assigns
      ''' it.
      ''' </summary>
      Private _ContactId As Int32
      Private _TableId As Int32
      Private _DisplayName As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UrlAddress As Int32
      Private _ContactTypeId As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _Disabled As Int32
      Private _FirstLetter As Int32
      Private _HasShortcut As Int32
      Private _Position As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeIdentifier As Int32
      Private _Account As Int32
      Private _PhoneId As Int32
      Private _PhoneNumber As Int32
      Private _PhoneTypeId As Int32
      Private _EmailAddressId As Int32
      Private _Email As Int32
      Private _EmailTypeId As Int32
      Private _AddressId As Int32
      Private _Street As Int32
      Private _ZipCode As Int32
      Private _City As Int32
      Private _Region As Int32
      Private _Country As Int32
      Private _AddressTypeId As Int32
      ''' <summary>
      ''' ContactLoadFiltered has the same HasNotes, IsPrimary and shortcut positions as this
      ''' wrapper. The wrapper for the primary person by company has IsPrimary but no HasNotes,
      ''' IsShortcut or shortcut-parent columns.
      ''' </summary>
      Private _HasNotes As Int32
      Private _IsPrimary As Int32
      Private _ParentContactId As Int32
      Private _IsShortcut As Int32
      Private _ShortcutParentTableId As Int32
      Private _ShortcutParentContactId As Int32
      Private _CustomData As Int32
      ''' <summary>
      ''' _CPR is declared and resolved before _CVR, while the properties list CVR first. The order
      ''' does not matter, because each position is looked up by name.
      ''' </summary>
      Private _CPR As Int32
      Private _CVR As Int32
      Private _Punit As Int32
      Private _HasChildren As Int32

      ''' <summary>
      ''' The reader is handed to the base type unchanged. The properties below read through
      ''' GartaNiaDB, not through this argument.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up each column name once against GartaNiaDB.SQLDataReader, so later property reads
      ''' use a stored position instead of a name lookup on every row. Because the lookup is by
      ''' name, the procedure may return its columns in any order, but the names must match.
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name the result set lacks.
      ''' Every name listed here must therefore be returned, even one that no caller reads.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' SqlDataReader.GetOrdinal tries an exact match first and then a case-insensitive one. A
        ' result column named "contactid" would still resolve here, but one renamed to "Id" would
        ' throw.
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        ' CreatedBy_Name and LastEditedBy_Name are columns of their own, apart from the CreatedBy
        ' and LastEditedBy ids. Each pair is resolved and read independently, and the wrapper
        ' never checks an id against its name.
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
        ' The phone, email and address positions each point at one set of columns, so each row
        ' exposes at most one phone, one email and one address through this wrapper.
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
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
        _ParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentContactId")
        _IsShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortcut")
        _ShortcutParentTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentTableId")
        _ShortcutParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentContactId")
        ' CustomData, Punit and HasChildren are resolved here under the same names that the
        ' ContactSearch getters above read, and they are read with the same helpers: GetString,
        ' GetLong and GetBoolean.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
        _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
        ' Adding a column needs three matching edits: a field above, a lookup here and a property
        ' below. If the lookup is left out, the field stays at 0 and the property silently reads
        ' the first column of the row.
        _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")

      End Sub

      ''' <summary>
      ''' Every property calls GartaNiaDB with its stored ordinal on each access; nothing is cached
      ''' in this wrapper. Reading the same property twice therefore asks GartaNiaDB twice.
      ''' </summary>
      Public ReadOnly Property ContactId As Int32
        Get
          ' ContactId is declared as Int32, while CreatedBy and others use Integer. In Visual
          ' Basic both are System.Int32, so values move between them without conversion.
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property DisplayName As String
        Get
          ' DisplayName, FirstName and LastName are three separate columns. The wrapper reads each
          ' one as stored and does not build one from the others.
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

      Public ReadOnly Property ContactTypeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          ' Date is the Visual Basic name for System.DateTime. Created and LastEdited come from
          ' separate positions, and the wrapper does not check that LastEdited is at or after
          ' Created.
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

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled, HasShortcut, HasNotes, IsPrimary, IsShortcut and HasChildren are the Boolean
          ' flags of this wrapper, and each is read through GetBoolean.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          ' FirstLetter is a column the procedure returns. The wrapper does not derive it from
          ' DisplayName or LastName, so the two can disagree if the query computes it differently.
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property Position As String
        Get
          ' Position is a String, so a caller that compares positions compares text, where "10"
          ' sorts before "9".
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource is an Integer and SynchronizeIdentifier is a String. They are
          ' separate columns, read independently and never combined here.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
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
          ' Because ZipCode is read as a String, a value such as "0800" keeps its leading zero;
          ' converting it to a number would give 800.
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

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property IsPrimary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimary)
        End Get
      End Property

      Public ReadOnly Property ParentContactId As Integer
        Get
          ' ParentContactId, ShortcutParentTableId and ShortcutParentContactId are plain Integer
          ' values. The wrapper does not check that they refer to existing rows.
          Return GartaNiaDB.GetInteger(_ParentContactId)
        End Get
      End Property

      Public ReadOnly Property IsShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsShortcut)
        End Get
      End Property

      Public ReadOnly Property ShortcutParentTableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentTableId)
        End Get
      End Property

      Public ReadOnly Property ShortcutParentContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentContactId)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property CVR As String
        Get
          ' CVR and CPR are read as strings, so their characters pass through unchanged, including
          ' any leading zeros that a numeric type would drop.
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      Public ReadOnly Property CPR As String
        Get
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property

      Public ReadOnly Property Punit As Long
        Get
          ' Punit is the only Long in this wrapper and is read with GetLong; every other numeric
          ' column goes through GetInteger.
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property

      Public ReadOnly Property HasChildren As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildren)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Resolves and exposes the same 44 column names with the same helpers as
    ''' ContactLoadChildrenForExplorer, so the filtered query and the explorer children query must
    ''' return the same column names. If a column is added to one wrapper and not the other, their
    ''' property sets no longer match, and code that treats the two rows alike has to change too.
    ''' </summary>
    Private Class ContactLoadFiltered
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds the position of the column whose name it carries without the underscore,
      ''' and it stays 0 until GetOrdinal assigns it.
      ''' </summary>
      Private _ContactId As Int32
      Private _TableId As Int32
      Private _DisplayName As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UrlAddress As Int32
      Private _ContactTypeId As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _Disabled As Int32
      Private _FirstLetter As Int32
      Private _HasShortcut As Int32
      Private _Position As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeIdentifier As Int32
      Private _Account As Int32
      Private _PhoneId As Int32
      Private _PhoneNumber As Int32
      Private _PhoneTypeId As Int32
      Private _EmailAddressId As Int32
      Private _Email As Int32
      Private _EmailTypeId As Int32
      Private _AddressId As Int32
      Private _Street As Int32
      Private _ZipCode As Int32
      Private _City As Int32
      Private _Region As Int32
      Private _Country As Int32
      Private _AddressTypeId As Int32
      Private _HasNotes As Int32
      Private _IsPrimary As Int32
      Private _ParentContactId As Int32
      Private _IsShortcut As Int32
      Private _ShortcutParentTableId As Int32
      Private _ShortcutParentContactId As Int32
      Private _CustomData As Int32
      Private _CPR As Int32
      Private _CVR As Int32
      Private _Punit As Int32
      Private _HasChildren As Int32

      ''' <summary>
      ''' The reader argument goes straight to the base constructor, which Visual Basic requires as
      ''' the first statement. This wrapper keeps no reference of its own to the argument.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up positions on GartaNiaDB.SQLDataReader rather than on the constructor's argument.
      ''' The stored positions are correct only while that reader holds the filtered result set.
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
        ' A missing name stops GetOrdinal at that line with IndexOutOfRangeException, and the
        ' fields after it keep 0. A caller that caught the exception and carried on would then
        ' read column 0 through every one of those properties.
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _HasShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("HasShortcut")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
        _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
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
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
        _ParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentContactId")
        _IsShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortcut")
        _ShortcutParentTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentTableId")
        _ShortcutParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentContactId")
        ' CPR and CVR are required in this result set, unlike the primary-person wrapper, which
        ' resolves neither of them.
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
        _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
        _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")

      End Sub

      Public ReadOnly Property ContactId As Int32
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId As Int32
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

      Public ReadOnly Property ContactTypeId As Int32
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          ' Created and LastEdited are read from separate positions with GetDateTime. Nothing here
          ' checks that LastEdited is later than Created.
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

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled is returned for every row. This wrapper skips no disabled contacts, so any
          ' filtering on this flag happens in the query or in the caller.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property HasShortcut As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasShortcut)
        End Get
      End Property

      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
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

      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

      Public ReadOnly Property PhoneId As Integer
        Get
          Return GartaNiaDB.GetInteger(_PhoneId)
        End Get
      End Property

      ''' <summary>
      ''' PhoneNumber is returned with no formatting applied, so "12 34 56 78" and "12345678" stay
      ''' two distinct values.
      ''' </summary>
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

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property IsPrimary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimary)
        End Get
      End Property

      Public ReadOnly Property ParentContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentContactId)
        End Get
      End Property

      Public ReadOnly Property IsShortcut As Boolean
        Get
          ' IsShortcut and HasShortcut are separate columns, each read through its own position.
          ' The wrapper does not relate one to the other.
          Return GartaNiaDB.GetBoolean(_IsShortcut)
        End Get
      End Property

      Public ReadOnly Property ShortcutParentTableId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentTableId)
        End Get
      End Property

      Public ReadOnly Property ShortcutParentContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutParentContactId)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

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

      Public ReadOnly Property Punit As Long
        Get
          ' GetLong matches the Long return type. Changing Punit to Integer would also need
          ' GetInteger and would lose every value above 2,147,483,647.
          Return GartaNiaDB.GetLong(_Punit)
        End Get
      End Property

      Public ReadOnly Property HasChildren As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasChildren)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Reads 34 columns: the contact, audit, phone, email and address columns plus IsPrimary. It
    ''' has no HasShortcut, HasNotes, parent, shortcut, CPR, CVR, Punit or HasChildren columns, so
    ''' its procedure does not have to return them. Those values cannot be read from this result
    ''' through this wrapper.
    ''' </summary>
    Private Class Contact_LoadPrimaryPersonByCompanyId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Fields here follow a different order from the other wrappers, with CustomData and Account
      ''' right after the audit columns. That order is free because each position is found by name.
      ''' </summary>
      Private _ContactId As Int32
      Private _TableId As Int32
      Private _DisplayName As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UrlAddress As Int32
      Private _ContactTypeId As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _CustomData As Int32
      Private _Account As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeIdentifier As Int32
      Private _Position As Int32
      Private _FirstLetter As Int32
      Private _Disabled As Int32
      Private _IsPrimary As Int32
      Private _PhoneId As Int32
      Private _PhoneNumber As Int32
      Private _PhoneTypeId As Int32
      Private _EmailAddressId As Int32
      Private _Email As Int32
      Private _EmailTypeId As Int32
      Private _AddressId As Int32
      Private _Street As Int32
      Private _ZipCode As Int32
      Private _City As Int32
      Private _Region As Int32
      Private _Country As Int32
      Private _AddressTypeId As Int32

      ''' <summary>
      ''' The reader is handed to the base type unchanged. The properties read through GartaNiaDB.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 34 names against GartaNiaDB.SQLDataReader. Any extra columns the procedure
      ''' returns are ignored, because only the names listed here are looked up.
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
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        ' IsPrimary and Disabled are the only Boolean flags this wrapper resolves.
        _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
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
      End Sub

      Public ReadOnly Property ContactId As Int32
        Get
          ' ContactId is the first property, but its stored position need not be 0; it is wherever
          ' the procedure places the ContactId column.
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property TableId As Int32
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

      Public ReadOnly Property ContactTypeId As Int32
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
          ' CustomData is a plain String, and any structure inside it is left to the caller to
          ' parse.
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

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property IsPrimary As Boolean
        Get
          ' IsPrimary is returned exactly as the row holds it. The wrapper does not check that
          ' only one row has it set.
          Return GartaNiaDB.GetBoolean(_IsPrimary)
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

      ''' <summary>
      ''' Street, ZipCode, City, Region and Country are five independent strings. The wrapper does
      ''' not assemble them into a single address text.
      ''' </summary>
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
    End Class

    Partial Private Class Contact_LoadListByIds
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Holds 39 column positions, each 0 until assigned. This set differs from the other
      ''' wrappers: it includes ShortcutContactTypeList, HasShortcut, HasNotes, CVR, CPR and Punit,
      ''' but has no IsPrimary, ParentContactId, IsShortcut, shortcut-parent or HasChildren
      ''' position.
      ''' </summary>
      Private _ContactId As Int32
      Private _TableId As Int32
      Private _DisplayName As Int32
      Private _FirstName As Int32
      Private _LastName As Int32
      Private _UrlAddress As Int32
      Private _ContactTypeId As Int32
      Private _Created As Int32
      Private _CreatedBy As Int32
      Private _CreatedBy_Name As Int32
      Private _LastEdited As Int32
      Private _LastEditedBy As Int32
      Private _LastEditedBy_Name As Int32
      Private _CustomData As Int32
      Private _Account As Int32
      Private _SynchronizeSource As Int32
      Private _SynchronizeIdentifier As Int32
      Private _Position As Int32
      Private _Disabled As Int32
      Private _HasShortcut As Int32
      Private _FirstLetter As Int32
      Private _PhoneId As Int32
      Private _PhoneNumber As Int32
      Private _PhoneTypeId As Int32
      Private _EmailAddressId As Int32
      Private _Email As Int32
      Private _EmailTypeId As Int32
      Private _AddressId As Int32
      Private _Street As Int32
      Private _ZipCode As Int32
      Private _City As Int32
      Private _Region As Int32
      Private _Country As Int32
      Private _AddressTypeId As Int32
      ''' <summary>
      ''' _ShortcutContactTypeList appears in no other wrapper in this file. As an ordinal it
      ''' records only where that column sits, whatever the column holds.
      ''' </summary>
      Private _ShortcutContactTypeList As Int32
      Private _HasNotes As Int32
      Private _CVR As Int32
      Private _CPR As Int32
      ''' <summary>
      ''' Like every ordinal here, _Punit is an Int32 position. The type of the value it points at
      ''' is decided by the GartaNiaDB helper used to read it, which elsewhere is GetLong.
      ''' </summary>
      Private _Punit As Int32

      ''' <summary>
      ''' As in the other wrappers, the constructor only forwards the reader to
      ''' StoredProcedureWrapperBase, and the fields above keep 0 until they are assigned.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

    End Class

  End Class

End Namespace
