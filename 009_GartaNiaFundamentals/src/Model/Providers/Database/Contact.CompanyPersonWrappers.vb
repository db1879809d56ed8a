' Typed, read-only row views over the result sets of the Contact_LoadPrimaryCompanyByPersonId,
' ContactLoadCompaniesByPersonId, ContactLoadPersonsByCompanyId and ContactSearch stored
' procedures, nested privately inside Contact. The wrappers inherit StoredProcedureWrapperBase.
' Where a constructor is shown, it takes a Microsoft.Data.SqlClient SqlDataReader and hands it to
' the base, and a GetOrdinal override looks up each known column by name. That override stores
' each column's index in a private Integer field. Each property then passes its stored index to
' the GartaNiaDB getter that matches the property's declared type, so names are resolved once and
' later reads go by index. GetOrdinal has to run before any property is read: until then every
' field is 0, so every property would point at the first column of the result.
Imports System.Data.Common
Imports GartaNia.Fundamentals.Model.Bases
Imports GartaNia.Fundamentals.Model.Common
Imports GartaNia.Fundamentals.Model.Entities
#If NETFRAMEWORK Then
Imports GartaNia.Fundamentals.My.NETFramework
#End If
#If netstandard Then
Imports GartaNia.Fundamentals.My.NETCore
#End If
Imports GartaNia.Fundamentals.Model.Provider
Imports GartaNia.Fundamentals.Model.Provider.GartaNiaDB

Namespace Model.Providers.Database
  Partial Public Class Contact
    Inherits AddressBook.Contact

#Region "Inner classes"

#Region "StoredProcedureWrapper for [Contact_LoadPrimaryCompanyByPersonId]"

    Partial Private Class Contact_LoadPrimaryCompanyByPersonId
      Inherits Provider.StoredProcedureWrapperBase


#Region "Accessors"

      ''' <summary>
      ''' None of these accessors stores a value in this class. Each one passes its ordinal to
      ''' GartaNiaDB every time it is called.
      ''' </summary>
      Public ReadOnly Property CleanName As String
        Get
          ' CleanName is one of eight String accessors in this class, with FirstLetter, CustomData
          ' and the five address text columns Street, ZipCode, City, Region and Country. The only
          ' non-string accessors here are Disabled, AddressId and AddressTypeId, and each uses the
          ' GartaNiaDB getter that matches its declared type.
          Return GartaNiaDB.GetString(_CleanName)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled is the only Boolean accessor in this class and goes through GetBoolean rather
          ' than GetString or GetInteger. If the SQL type of that column changes, this call has to
          ' change with it.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          ' CustomData is returned as a String, as in the companies and persons wrappers further
          ' down. It is not parsed here, so any structure inside the value is left to whoever
          ' reads the property.
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property AddressId As Integer
        Get
          ' AddressId and AddressTypeId are the two Integer accessors in this class. They bracket
          ' the five text accessors of the address, and all seven read by index through GartaNiaDB
          ' at the moment of the call.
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

#End Region

    End Class

#End Region

#Region "StoredProcedureWrapper for [ContactLoadCompaniesByPersonId]"

    ''' <summary>
    ''' Typed row view over the ContactLoadCompaniesByPersonId result. Fields hold column ordinals,
    ''' and each property passes its ordinal to GartaNiaDB and returns the result in the type the
    ''' property declares.
    ''' </summary>
    Private Class ContactLoadCompaniesByPersonId
      Inherits Provider.StoredProcedureWrapperBase

      ' Auto generated
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' This is the only constructor shape shown. It accepts just the Microsoft.Data.SqlClient
        ' SqlDataReader, so a reader from another ADO.NET provider will not compile against it.
        ' The class is Private, so only code inside Contact can create one.
        MyBase.New(dataReader)
      End Sub

      ' Auto generated
      Protected Overrides Sub GetOrdinal()
        ' SQLDataReader.GetOrdinal here is the reader's own name lookup, not a recursive call to
        ' this override. It turns a column name into its zero-based index; for example, if
        ' ContactId is the first column of the result, _ContactId becomes 0. A name the result set
        ' lacks makes the reader throw IndexOutOfRangeException, so a column removed or renamed in
        ' the procedure fails here rather than at a later property read.
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        ' These assignments do not have to follow the column order of the result, because each
        ' lookup goes by name. DisplayName lands in _DisplayName wherever the procedure places it,
        ' so reordering the SELECT list needs no change here.
        _DisplayName = SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        _UrlAddress = SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        ' The audit columns come in pairs, an Integer user id and a String name for both the
        ' creating and the last-editing user. Both columns of each pair must be present in the
        ' result, or the lookup throws.
        _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _CustomData = SQLDataReader.GetOrdinal("CustomData")
        _Account = SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")

        ' The second block adds the clean name, first letter and disabled flag, then one phone,
        ' one e-mail and one address column set, then HasNotes, IsPrimaryCompany and the position
        ' pair. The blank line only separates the blocks visually; both blocks are resolved in
        ' this single call.
        _CleanName = SQLDataReader.GetOrdinal("CleanName")
        _FirstLetter = SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")
        _PhoneTypeId = SQLDataReader.GetOrdinal("PhoneTypeId")
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
        ' The address columns from AddressId to AddressTypeId are the same seven that
        ' Contact_LoadPrimaryCompanyByPersonId exposes. A rename in one procedure's result
        ' therefore usually has to be repeated in several wrappers.
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = SQLDataReader.GetOrdinal("AddressTypeId")
        _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
        ' IsPrimaryCompany is specific to this wrapper. ContactLoadPersonsByCompanyId asks for
        ' IsPrimaryPerson and ContactSearch asks for IsPrimary instead, so the three procedures
        ' cannot share one wrapper even though most column names coincide.
        _IsPrimaryCompany = SQLDataReader.GetOrdinal("IsPrimaryCompany")
        _ContactPositionId = SQLDataReader.GetOrdinal("ContactPositionId")
        _Position = SQLDataReader.GetOrdinal("Position")

      End Sub

      ''' <summary>
      ''' Each field holds a zero-based column index, not a column value. Integer fields start at 0,
      ''' so any field that GetOrdinal did not assign would silently read the first column instead
      ''' of failing.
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
      Private _SynchronizeSource As Integer ' Synchronisation fra
      Private _SynchronizeIdentifier As Integer ' Synchronisation identifier

      ''' <summary>
      ''' The fields in this block pair one to one with the second block of GetOrdinal assignments.
      ''' Adding a column means adding a field here, an assignment in GetOrdinal and a property
      ''' below, all under the same name.
      ''' </summary>
      Private _CleanName As Integer
      Private _FirstLetter As Integer
      Private _Disabled As Integer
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
      Private _HasNotes As Integer
      Private _IsPrimaryCompany As Integer
      Private _ContactPositionId As Integer
      Private _Position As Integer

      ''' <summary>
      ''' No getter in this class keeps a value between calls. Reading a property twice therefore
      ''' makes two GartaNiaDB calls with the same index.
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
      ''' Created and LastEdited are the only Date properties in this class and are read through
      ''' GetDateTime. The users behind them are exposed separately, as Integer ids and as String
      ''' names.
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

      ''' <summary>
      ''' Account is read through GetString even though the columns around it are Integer ids. If
      ''' the procedure's column type changes, this getter and the Account getters in the other two
      ''' wrappers have to change together.
      ''' </summary>
      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

      ' Synchronisation fra
      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource is read as an Integer while SynchronizeIdentifier is read as a
          ' String. If either column's type changes in the procedure, the matching GartaNiaDB call
          ' must change with it.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      ' Synchronisation identifier
      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

      Public ReadOnly Property CleanName As String
        Get
          Return GartaNiaDB.GetString(_CleanName)
        End Get
      End Property

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      Public ReadOnly Property Disabled As Boolean
        Get
          ' Disabled, HasNotes and IsPrimaryCompany are the three Boolean properties of this
          ' class, and all three go through GetBoolean.
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property PhoneId As Integer
        Get
          ' Each row carries exactly one phone, one e-mail and one address column set. Each set is
          ' exposed as an Integer id, a String value and an Integer type id.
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

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property IsPrimaryCompany As Boolean
        Get
          ' The flag is not computed here. The wrapper reports whatever GetBoolean returns for the
          ' IsPrimaryCompany column of the current result.
          Return GartaNiaDB.GetBoolean(_IsPrimaryCompany)
        End Get
      End Property

      Public ReadOnly Property ContactPositionId As Integer
        Get
          ' ContactPositionId and Position form an id and text pair like the phone and e-mail
          ' sets, read as Integer and String respectively.
          Return GartaNiaDB.GetInteger(_ContactPositionId)
        End Get
      End Property

      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

    End Class

#End Region

    '''<exclude/>
#Region "StoredProcedureWrapper for [ContactLoadPersonsByCompanyId]"

    ''' <summary>
    ''' Row view for ContactLoadPersonsByCompanyId. It has the same shape as the companies wrapper,
    ''' but it differs in the primary flag it reads and in the extra CPR column.
    ''' </summary>
    Private Class ContactLoadPersonsByCompanyId
      Inherits Provider.StoredProcedureWrapperBase

      ' Auto generated
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' This constructor is identical to the other wrappers' constructors. What sets the
        ' wrappers apart is only which columns GetOrdinal asks for and how each property types the
        ' value.
        MyBase.New(dataReader)
      End Sub

      ' Auto generated
      Protected Overrides Sub GetOrdinal()
        ' This resolves the same shared columns as ContactLoadCompaniesByPersonId, but UrlAddress
        ' is looked up in the second block here. Because lookups go by name, that placement has no
        ' effect on the index it receives.
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _DisplayName = SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _CustomData = SQLDataReader.GetOrdinal("CustomData")
        _Account = SQLDataReader.GetOrdinal("Account")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")

        _CleanName = SQLDataReader.GetOrdinal("CleanName")
        _FirstLetter = SQLDataReader.GetOrdinal("FirstLetter")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _UrlAddress = SQLDataReader.GetOrdinal("UrlAddress")
        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")
        _PhoneTypeId = SQLDataReader.GetOrdinal("PhoneTypeId")
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = SQLDataReader.GetOrdinal("AddressTypeId")
        _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
        ' IsPrimaryPerson takes the place of IsPrimaryCompany from the companies wrapper. CPR is
        ' an extra column that only this wrapper and ContactSearch ask for.
        _IsPrimaryPerson = SQLDataReader.GetOrdinal("IsPrimaryPerson")
        _ContactPositionId = SQLDataReader.GetOrdinal("ContactPositionId")
        _Position = SQLDataReader.GetOrdinal("Position")
        _CPR = SQLDataReader.GetOrdinal("CPR")

      End Sub

      ''' <summary>
      ''' This class uses the same one-index-per-column layout as the companies wrapper, with
      ''' _IsPrimaryPerson and _CPR in place of _IsPrimaryCompany.
      ''' </summary>
      Private _ContactId As Integer
      Private _TableId As Integer
      Private _DisplayName As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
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

      Private _CleanName As Integer
      Private _FirstLetter As Integer
      Private _Disabled As Integer
      Private _UrlAddress As Integer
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
      Private _HasNotes As Integer
      Private _IsPrimaryPerson As Integer
      Private _ContactPositionId As Integer
      Private _Position As Integer
      Private _CPR As Integer

      ''' <summary>
      ''' The getters mirror the companies wrapper one for one, except IsPrimaryPerson and CPR. A
      ''' type change in a shared column has to be made in both classes and in ContactSearch.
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

      Public ReadOnly Property ContactTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Created and LastEdited are again the only Date values here. The other audit properties are
      ''' the Integer user ids and their String names.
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

      Public ReadOnly Property CleanName As String
        Get
          Return GartaNiaDB.GetString(_CleanName)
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

      ''' <summary>
      ''' UrlAddress sits among the second-block getters here, while the companies wrapper lists it
      ''' with the first block. That order has no effect, since each getter uses its own stored
      ''' index.
      ''' </summary>
      Public ReadOnly Property UrlAddress As String
        Get
          Return GartaNiaDB.GetString(_UrlAddress)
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

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      ''' <summary>
      ''' This is the only primary flag this wrapper exposes. Code that handles both wrappers must
      ''' read IsPrimaryPerson here and IsPrimaryCompany in the other class.
      ''' </summary>
      Public ReadOnly Property IsPrimaryPerson As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimaryPerson)
        End Get
      End Property

      Public ReadOnly Property ContactPositionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ContactPositionId)
        End Get
      End Property

      Public ReadOnly Property Position As String
        Get
          Return GartaNiaDB.GetString(_Position)
        End Get
      End Property

      ''' <summary>
      ''' CPR is read as a String through GetString and passed on with no formatting or check in
      ''' this class.
      ''' </summary>
      Public ReadOnly Property CPR As String
        Get
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property

    End Class

#End Region

#Region "StoredProcedureWrapper for [ContactSearch]"

    Partial Private Class ContactSearch
      Inherits Provider.StoredProcedureWrapperBase

      ' Auto generated
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        ' This constructor is the same as the other wrappers' constructors. The search wrapper
        ' differs only in the columns it resolves and exposes.
        MyBase.New(dataReader)
      End Sub

      ' Auto generated
      Protected Overrides Sub GetOrdinal()
        ' ContactSearch resolves the widest set of columns in this file: the contact columns,
        ' ParentContactId, the phone, e-mail and address sets, the audit columns, a block of
        ' search-result columns from score to rank, and a second block of flags and identifiers.
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _DisplayName = SQLDataReader.GetOrdinal("DisplayName")
        _FirstName = SQLDataReader.GetOrdinal("FirstName")
        _LastName = SQLDataReader.GetOrdinal("LastName")
        ' ParentContactId is requested only by this wrapper and is exposed as an Integer.
        _ParentContactId = SQLDataReader.GetOrdinal("ParentContactId")
        _PhoneId = SQLDataReader.GetOrdinal("PhoneId")
        _PhoneNumber = SQLDataReader.GetOrdinal("PhoneNumber")
        _PhoneTypeId = SQLDataReader.GetOrdinal("PhoneTypeId")
        _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
        _Email = SQLDataReader.GetOrdinal("Email")
        _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
        _AddressId = SQLDataReader.GetOrdinal("AddressId")
        _Street = SQLDataReader.GetOrdinal("Street")
        _ZipCode = SQLDataReader.GetOrdinal("ZipCode")
        _City = SQLDataReader.GetOrdinal("City")
        _Region = SQLDataReader.GetOrdinal("Region")
        _Country = SQLDataReader.GetOrdinal("Country")
        _AddressTypeId = SQLDataReader.GetOrdinal("AddressTypeId")
        _UrlAddress = SQLDataReader.GetOrdinal("UrlAddress")
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _Account = SQLDataReader.GetOrdinal("Account")
        ' The names from score to rank are lowercase. SqlDataReader.GetOrdinal tries a
        ' case-sensitive match first and then a case-insensitive one, so a difference in casing
        ' still resolves, though an exact match avoids the second search.
        _score = SQLDataReader.GetOrdinal("score")
        _words = SQLDataReader.GetOrdinal("words")
        _results = SQLDataReader.GetOrdinal("results")
        _exectime = SQLDataReader.GetOrdinal("exectime")
        _fileName = SQLDataReader.GetOrdinal("fileName")
        _title = SQLDataReader.GetOrdinal("title")
        _garbId = SQLDataReader.GetOrdinal("garbId")
        _type = SQLDataReader.GetOrdinal("type")
        _docId = SQLDataReader.GetOrdinal("docId")
        _hitDetails = SQLDataReader.GetOrdinal("hitDetails")
        _userField = SQLDataReader.GetOrdinal("userField")
        _rank = SQLDataReader.GetOrdinal("rank")
        _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
        _SynchronizeIdentifier = SQLDataReader.GetOrdinal("SynchronizeIdentifier")

        ' Every name in this second block must exist in the search result as well. A single
        ' missing one makes the reader throw and leaves no index resolved for the names after it.
        _IsPrimary = SQLDataReader.GetOrdinal("IsPrimary")
        _HasNotes = SQLDataReader.GetOrdinal("HasNotes")
        _IsShortcut = SQLDataReader.GetOrdinal("IsShortcut")
        _ShortcutParentTableId = SQLDataReader.GetOrdinal("ShortcutParentTableId")
        _ShortcutParentContactId = SQLDataReader.GetOrdinal("ShortcutParentContactId")
        _Position = SQLDataReader.GetOrdinal("Position")
        _Disabled = SQLDataReader.GetOrdinal("Disabled")
        _FirstLetter = SQLDataReader.GetOrdinal("FirstLetter")
        _CVR = SQLDataReader.GetOrdinal("CVR")
        _CPR = SQLDataReader.GetOrdinal("CPR")
        _CustomData = SQLDataReader.GetOrdinal("CustomData")
        _Punit = SQLDataReader.GetOrdinal("Punit")
        _HasChildren = SQLDataReader.GetOrdinal("HasChildren")
      End Sub

      ''' <summary>
      ''' These fields hold column indexes only; the properties below pass them to GartaNiaDB on
      ''' every read.
      ''' </summary>
      Private _ContactId As Integer
      Private _TableId As Integer
      Private _DisplayName As Integer
      Private _FirstName As Integer
      Private _LastName As Integer
      Private _ParentContactId As Integer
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
      Private _UrlAddress As Integer
      Private _ContactTypeId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _Account As Integer
      ''' <summary>
      ''' _score through _rank index the search-result columns. Like every field here, they hold
      ''' positions, and the values are fetched only when the matching property is read.
      ''' </summary>
      Private _score As Integer
      Private _words As Integer
      Private _results As Integer
      Private _exectime As Integer
      Private _fileName As Integer
      Private _title As Integer
      Private _garbId As Integer
      Private _type As Integer
      Private _docId As Integer
      Private _hitDetails As Integer
      Private _userField As Integer
      Private _rank As Integer
      Private _SynchronizeSource As Integer
      Private _SynchronizeIdentifier As Integer

      ' Autogenererede propertier fra stored procedure
      Private _IsPrimary As Integer
      Private _HasNotes As Integer
      Private _IsShortcut As Integer
      Private _ShortcutParentTableId As Integer
      Private _ShortcutParentContactId As Integer
      Private _Position As Integer
      Private _Disabled As Integer
      Private _FirstLetter As Integer
      Private _CVR As Integer
      Private _CPR As Integer
      Private _CustomData As Integer
      Private _Punit As Integer
      Private _HasChildren As Integer
      ''' <summary>
      ''' Each getter calls the GartaNiaDB method that matches its declared type. The types listed
      ''' in this class therefore decide how every column of the search result is interpreted.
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

      ''' <summary>
      ''' ParentContactId is read as an Integer, like ShortcutParentTableId and
      ''' ShortcutParentContactId further down.
      ''' </summary>
      Public ReadOnly Property ParentContactId As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentContactId)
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

      Public ReadOnly Property Account As String
        Get
          Return GartaNiaDB.GetString(_Account)
        End Get
      End Property

      ''' <summary>
      ''' score and exectime are the only Double properties in this file, both read through
      ''' GetDouble. results and rank, the other numeric search columns, are Integers.
      ''' </summary>
      Public ReadOnly Property score As Double
        Get
          Return GartaNiaDB.GetDouble(_score)
        End Get
      End Property

      ''' <summary>
      ''' words is returned as a String, exactly as GetString yields it. The wrapper does not split
      ''' or trim it.
      ''' </summary>
      Public ReadOnly Property words As String
        Get
          Return GartaNiaDB.GetString(_words)
        End Get
      End Property

      Public ReadOnly Property results As Integer
        Get
          Return GartaNiaDB.GetInteger(_results)
        End Get
      End Property

      Public ReadOnly Property exectime As Double
        Get
          Return GartaNiaDB.GetDouble(_exectime)
        End Get
      End Property

      Public ReadOnly Property fileName As String
        Get
          Return GartaNiaDB.GetString(_fileName)
        End Get
      End Property

      Public ReadOnly Property title As String
        Get
          Return GartaNiaDB.GetString(_title)
        End Get
      End Property

      ''' <summary>
      ''' garbId and docId are read as Strings, unlike the Integer ids of the contact columns. They
      ''' cannot be compared with ContactId without a conversion.
      ''' </summary>
      Public ReadOnly Property garbId As String
        Get
          Return GartaNiaDB.GetString(_garbId)
        End Get
      End Property

      Public ReadOnly Property type As String
        Get
          Return GartaNiaDB.GetString(_type)
        End Get
      End Property

      Public ReadOnly Property docId As String
        Get
          Return GartaNiaDB.GetString(_docId)
        End Get
      End Property

      Public ReadOnly Property hitDetails As String
        Get
          Return GartaNiaDB.GetString(_hitDetails)
        End Get
      End Property

      Public ReadOnly Property userField As String
        Get
          Return GartaNiaDB.GetString(_userField)
        End Get
      End Property

      ''' <summary>
      ''' rank is an Integer column separate from the Double score. The wrapper neither derives one
      ''' from the other nor sorts by either.
      ''' </summary>
      Public ReadOnly Property rank As Integer
        Get
          Return GartaNiaDB.GetInteger(_rank)
        End Get
      End Property

      Public ReadOnly Property SynchronizeSource As Integer
        Get
          ' SynchronizeSource and SynchronizeIdentifier keep the same Integer and String split as
          ' in the other two wrappers. A type change must be made in all three.
          Return GartaNiaDB.GetInteger(_SynchronizeSource)
        End Get
      End Property

      Public ReadOnly Property SynchronizeIdentifier As String
        Get
          Return GartaNiaDB.GetString(_SynchronizeIdentifier)
        End Get
      End Property

#Region "Autogenererede propertier fra sp"

      ''' <summary>
      ''' IsPrimary, HasNotes, IsShortcut and Disabled are the Boolean properties of the second
      ''' block, each read through GetBoolean.
      ''' </summary>
      Public ReadOnly Property IsPrimary As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrimary)
        End Get
      End Property

      Public ReadOnly Property HasNotes As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      ''' <summary>
      ''' IsShortcut comes with ShortcutParentTableId and ShortcutParentContactId, two Integer ids
      ''' read the same way. Nothing here checks whether those ids are set when IsShortcut is False.
      ''' </summary>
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

      ''' <summary>
      ''' Position is a String here, as in the companies and persons wrappers. This class resolves
      ''' no ContactPositionId column to go with it.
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

      Public ReadOnly Property FirstLetter As String
        Get
          Return GartaNiaDB.GetString(_FirstLetter)
        End Get
      End Property

      ''' <summary>
      ''' CVR is read as a String, so leading zeros or separators in the column reach the caller
      ''' unchanged by this class.
      ''' </summary>
      Public ReadOnly Property CVR As String
        Get
          Return GartaNiaDB.GetString(_CVR)
        End Get
      End Property

      ''' <summary>
      ''' CPR is the last property in the class. Like every getter here, it makes a fresh GartaNiaDB
      ''' call on each read with the index that GetOrdinal stored.
      ''' </summary>
      Public ReadOnly Property CPR As String
        Get
          Return GartaNiaDB.GetString(_CPR)
        End Get
      End Property

#End Region

    End Class

#End Region

#End Region

  End Class
End Namespace
