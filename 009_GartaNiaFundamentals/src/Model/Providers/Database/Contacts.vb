' Turns the current row of several stored-procedure results into typed read-only properties
' through wrapper classes nested privately inside Contact. Wrappers with a constructor take a
' SqlDataReader and pass it to the base class, and every wrapper resolves each column name to a
' position in its GetOrdinal override, keeping that position in an Integer field. Each property
' passes its stored position to the matching GartaNiaDB getter, which is GetInteger, GetString,
' GetDateTime or GetBoolean depending on the property type. The wrappers share no fields, but
' within one wrapper GetOrdinal has to run before any property is read: until then every position
' field holds 0 and would point at the first column. The whole file is compiled only when the
' GartaNiaMinimal symbol is not defined.
#If Not GartaNiaMinimal Then
Imports GartaNia.Fundamentals.Model.Fundamentals.Files
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.FileRepository
Imports GartaNia.Fundamentals.Model.Providers.FileRepository.Files
Imports Newtonsoft.Json
Imports System.Diagnostics.CodeAnalysis
Imports GartaNia.Fundamentals.Model.Responses

Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits AddressBook.Contact

#Region "Stored Procedure Wrappers"
    Partial Private Class Contact_LoadAllVendors
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Every property here passes a stored column position to GartaNiaDB rather than holding a
      ''' value of its own. Nothing is cached on the wrapper, so a property returns whatever
      ''' GartaNiaDB yields for that position each time it is read.
      ''' </summary>
      Public ReadOnly Property ContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactId)
        End Get
      End Property
      ''' <summary>
      ''' TableId is read from its own column, separate from ContactId. The two values are never
      ''' combined or derived from each other in this wrapper.
      ''' </summary>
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
      ''' <summary>
      ''' Fed from the column named ContactListId, not ContactTypeId, because GetOrdinal maps it
      ''' that way. Renaming either the column or the property means editing that lookup too.
      ''' </summary>
      Public ReadOnly Property ContactTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property
      ''' <summary>
      ''' Created and LastEdited come through GetDateTime, so callers get a Date rather than a
      ''' string they would have to parse.
      ''' </summary>
      Public ReadOnly Property Created As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property
      ''' <summary>
      ''' CreatedBy is an Integer id and CreatedBy_Name is a separate string column. Nothing here
      ''' looks up one from the other, and LastEditedBy with LastEditedBy_Name work the same way.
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
      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property
      ''' <summary>
      ''' Fed from the column named LetterColumn, whereas the shortcut and CPR wrappers read a
      ''' column named FirstLetter for the same property.
      ''' </summary>
      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property
      ''' <summary>
      ''' Read through GetBoolean, so the column has to be one that GartaNiaDB can return as a
      ''' Boolean.
      ''' </summary>
      Public ReadOnly Property Disabled As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property
      Public ReadOnly Property CVR As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property
      ''' <summary>
      ''' Looks up each column's position once by name and stores it in the matching underscore
      ''' field. Later property reads then index the row by number instead of searching by name on
      ''' every access. These strings are the contract with the stored procedure's result set. If a
      ''' name changes on only one side, that property can no longer find its column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
        _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
        ' This is the one lookup in this wrapper whose column name differs from its property name
        ' apart from FirstLetter: ContactTypeId is filled from ContactListId.
        _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactListId")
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
        ' FirstLetter is filled from LetterColumn. Copying this wrapper's lookups into another
        ' wrapper would carry that name along with it.
        _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("LetterColumn")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
      End Sub
    End Class
    ''' <summary>
    ''' Exposes the same 21 contact properties as the vendor wrapper. Here, though, every column is
    ''' looked up under the property's own name, including ContactTypeId and FirstLetter.
    ''' </summary>
    Private Class Contact_LoadShortcutsByContactTypeId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Only hands the reader to the base constructor. Column positions are resolved later, in the
      ''' GetOrdinal override, not here.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)

      End Sub
      ''' <summary>
      ''' Each getter stores nothing and reads at the position kept in its underscore field, so its
      ''' result depends entirely on what GetOrdinal assigned.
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
      ''' <summary>
      ''' Read from a column actually named ContactTypeId in this result, unlike the vendor wrapper.
      ''' </summary>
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
      ''' <summary>
      ''' SynchronizeSource is an Integer and SynchronizeIdentifier is a string, read from two
      ''' independent columns. Neither is checked against the other here.
      ''' </summary>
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
      Public ReadOnly Property CVR As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' Because each position comes from the column name, the result set's column order decides
      ''' the numbers, not the order of these assignments. For example, if ContactId is the first
      ''' column returned, _ContactId becomes 0; if CVR is the twenty-first, _CVR becomes 20.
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
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
      End Sub
      ''' <summary>
      ''' Each field holds a column position, not a column value. All of them stay 0 until
      ''' GetOrdinal assigns them, and in the meantime every property would read the first column.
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
      Private _CVR As Integer
    End Class
    ''' <summary>
    ''' Has the same 21 properties and the same column names as the contact-type wrapper above. The
    ''' two share no code or fields, so a change to one wrapper's columns does not reach the other.
    ''' </summary>
    Private Class Contact_LoadShortcutsByContactId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Forwards the reader to the base. As in the other wrappers, no column lookup happens in the
      ''' constructor.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)

      End Sub
      ''' <summary>
      ''' Reads at the position that GetOrdinal stored in _ContactId; the remaining properties
      ''' follow the same pattern with their own fields.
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
      ''' <summary>
      ''' Comes through GetDateTime, so the type seen by callers is Date.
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
      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property
      ''' <summary>
      ''' Disabled is the only Boolean in this wrapper, so it is the one property here that uses
      ''' GetBoolean.
      ''' </summary>
      Public ReadOnly Property Disabled As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property
      Public ReadOnly Property CVR As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' Identical name list to the contact-type wrapper. A column name changed in one stored
      ''' procedure has to be changed in the matching wrapper's lookups as well.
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
        _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
      End Sub
      ''' <summary>
      ''' Position fields, one per property, written only by GetOrdinal.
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
      Private _CVR As Integer
    End Class

    ''' <summary>
    ''' Wraps a result with a single column, Cpr, read as a string.
    ''' </summary>
    Private Class GetCpr
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Hands the reader to the base without resolving anything. The single lookup happens in
      ''' GetOrdinal.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)

      End Sub

#Region "Properties"
      Public ReadOnly Property Cpr As String
        Get
          ' Returns the Cpr column as a string through GetString. The wrapper applies no
          ' formatting or checking of its own.
          Return GartaNiaDB.GetString(_Cpr)
        End Get
      End Property
#End Region

      ''' <summary>
      ''' Only the Cpr column is looked up by name. Any other columns in the result set therefore
      ''' have no effect on this wrapper.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Cpr = GartaNiaDB.SQLDataReader.GetOrdinal("Cpr")
      End Sub

      ''' <summary>
      ''' Position of the Cpr column, 0 until GetOrdinal runs.
      ''' </summary>
      Private _Cpr As Integer
    End Class

    ''' <summary>
    ''' The widest wrapper here, with 39 properties. It carries the contact columns plus
    ''' HasShortcut, then phone, email and address columns, a contact-type list, HasNotes, CVR, CPR
    ''' and ModificationDate, all read from the same row.
    ''' </summary>
    Private Class ContactLoadByCPR
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Forwards the reader to the base. All 39 positions are resolved later, in GetOrdinal.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)

      End Sub
#Region "Properties"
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
      ''' <summary>
      ''' Read through GetBoolean, unlike HasNotes further down, which is read as an Integer.
      ''' </summary>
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
      ''' <summary>
      ''' The phone, email and address values sit in the same row as the contact values. Each row
      ''' therefore yields one phone id and number, one email id and address, and one postal address
      ''' id alongside the contact.
      ''' </summary>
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
      ''' <summary>
      ''' PhoneTypeId, EmailTypeId and AddressTypeId are plain Integers. Nothing in this wrapper
      ''' maps them to names.
      ''' </summary>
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
      ''' Street, ZipCode, City, Region and Country are all read as strings, so a zip code keeps any
      ''' leading zeros the column holds.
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
      ''' <summary>
      ''' Returned as one string exactly as GetString yields it. Nothing here splits it into
      ''' separate contact type ids.
      ''' </summary>
      Public ReadOnly Property ShortcutContactTypeList As String
        Get
          Return GartaNiaDB.GetString(_ShortcutContactTypeList)
        End Get
      End Property
      ''' <summary>
      ''' Read through GetInteger, so callers receive a number rather than a Boolean.
      ''' </summary>
      Public ReadOnly Property HasNotes As Integer
        Get
          Return GartaNiaDB.GetInteger(_HasNotes)
        End Get
      End Property
      ''' <summary>
      ''' CVR and CPR come from two separate columns. Both CVR and CPR are present in this result,
      ''' while the shortcut wrappers carry only CVR.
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
      ''' ModificationDate is a separate column from LastEdited. Both are read as Date, and neither
      ''' is derived from the other here.
      ''' </summary>
      Public ReadOnly Property ModificationDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_ModificationDate)
        End Get
      End Property

#End Region

      ''' <summary>
      ''' Resolves all 39 names in one pass, including the phone, email and address columns. Because
      ''' each position comes from its name, reordering these assignments would not change which
      ''' column any property reads.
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
        _ModificationDate = GartaNiaDB.SQLDataReader.GetOrdinal("ModificationDate")

      End Sub

#Region "Private Fields"
      ''' <summary>
      ''' One position per property, 39 in all, each written only by GetOrdinal and read only by its
      ''' matching property.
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
      ''' <summary>
      ''' Position of the HasShortcut column, which is read as a Boolean.
      ''' </summary>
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
      ''' <summary>
      ''' Position of the HasNotes column, which is read as an Integer.
      ''' </summary>
      Private _HasNotes As Integer
      Private _CVR As Integer
      Private _CPR As Integer
      Private _ModificationDate As Integer
#End Region

    End Class

    Partial Private Class Contact_GetDistributionArchiveLocation
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Forwards the reader to the base constructor. This class body declares no properties and no
      ''' ordinal lookups of its own.
      ''' </summary>
      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)

      End Sub

#Region "Private Fields"
#End Region

    End Class

#End Region


  End Class

End Namespace
#End If
