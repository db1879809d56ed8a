' Maps the columns of several contact result sets onto typed read-only properties, with one
' private wrapper class for each result-set shape, nested inside the database Contact class. Each
' wrapper derives from Provider.StoredProcedureWrapperBase and overrides GetOrdinal. That override
' looks up every expected column name on GartaNiaDB.SQLDataReader and stores the zero-based index
' in an Integer field. Each property then passes its index to a GartaNiaDB typed getter
' (GetInteger, GetString, GetDateTime, GetBoolean or GetLong). The reader held by GartaNiaDB is
' therefore the shared state: GetOrdinal must have run against the current result set before any
' property is read, and every property returns a value from whatever row is current at that
' moment. The wrappers differ only in the columns they expect: the by-name set, the by-account set
' that adds Disabled, the by-id set that adds shortcut, notes, CVR, CPR and option columns, and
' the standalone set.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.AddressBook.Tools
Imports CommonClasses
Imports CommonEnums
Imports SigningEnums

Namespace Model.Providers.Database

    Partial Class Contact
        Inherits AddressBook.Contact

        Partial Private Class ContactLoadByName
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Resolves each column name the by-name result set must carry into its zero-based
            ''' index and stores it in the matching field. The lookup is by name, so the result set
            ''' may return the columns in any order. For example, if ContactId arrives at position
            ''' 0, _ContactId becomes 0 and every later ContactId read uses column 0.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so
            ''' renaming or dropping any of these 32 columns fails here, before any value is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Until this assignment runs, the field holds the Integer default of 0. A property
                ' read before GetOrdinal would therefore read whatever sits in column 0 of the row
                ' instead of failing.
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                ' Next to the contact columns, each row carries one phone, one email and one
                ' address. These three groups are resolved exactly like the contact columns and
                ' have no lookup path of their own.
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
                ' Audit columns: the creation pair and the last-edit pair each come with a _Name
                ' column, so a user's integer id and that user's name are read from the same row.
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
                ' Apart from Disabled, which ContactLoadByAccount resolves between Position and
                ' FirstLetter, this list matches that wrapper's list name for name.
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
            End Sub

            ''' <summary>
            ''' Every property reads the current row at its cached index. How a NULL cell comes back
            ''' is decided by the GartaNiaDB getter that is called, not in this class.
            ''' </summary>
            Public ReadOnly Property ContactId() As Integer
                Get
                    ' Passes the cached index, not the column name, so each access is an indexed
                    ' read on the current row. The value it returns changes whenever the reader
                    ' moves to another row.
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            ''' <summary>
            ''' DisplayName, FirstName and LastName are three separate String columns. None is built
            ''' from the others in this class.
            ''' </summary>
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

            ''' <summary>
            ''' PhoneId, EmailAddressId and AddressId are Integer ids read with GetInteger. Their
            ''' type ids (PhoneTypeId, EmailTypeId, AddressTypeId) are Integers too, while the phone
            ''' number, email and address parts are Strings.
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

            Public ReadOnly Property AddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property

            ''' <summary>
            ''' Street, ZipCode, City, Region and Country are all typed String. ZipCode is no
            ''' exception: no numeric conversion is applied to it in this wrapper.
            ''' </summary>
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

            Public ReadOnly Property UrlAddress() As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            ''' <summary>
            ''' Returns the raw Integer type id. Unlike Options in ContactLoadById, no enum cast is
            ''' applied.
            ''' </summary>
            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created and LastEdited are the only columns in this class read through GetDateTime.
            ''' Both therefore share whatever handling that getter applies.
            ''' </summary>
            Public ReadOnly Property Created() As System.DateTime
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

            Public ReadOnly Property LastEdited() As System.DateTime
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
            ''' Returned as a single String. Any structure inside the column is not parsed here.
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

            ''' <summary>
            ''' Typed Integer and read with GetInteger, while its companion SynchronizeIdentifier is
            ''' a String. The two are separate columns with independent types.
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
            ''' Position is typed String and goes through GetString. This wrapper does not convert
            ''' it to a number.
            ''' </summary>
            Public ReadOnly Property Position() As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            ''' <summary>
            ''' Arrives from the result set as its own column rather than being derived from
            ''' DisplayName here. The property only returns what GetString yields.
            ''' </summary>
            Public ReadOnly Property FirstLetter() As String
                Get
                    Return GartaNiaDB.GetString(_FirstLetter)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the by-account result set: the same 32 contact, phone, email, address and audit
        ''' columns as ContactLoadByName plus Disabled, giving 33 cached ordinals. Each property
        ''' reads its column from the current row through a GartaNiaDB getter. The fields therefore
        ''' have no meaning until GetOrdinal has run against this result set.
        ''' </summary>
        Private Class ContactLoadByAccount
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field stores a column index, not a column value. All of them are Integer
            ''' whatever the column's type; for example, _Created is an Integer index into a
            ''' DateTime column.
            ''' </summary>
            Private _ContactId As Integer
            Private _TableId As Integer
            Private _DisplayName As Integer
            Private _FirstName As Integer
            Private _LastName As Integer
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
            Private _CustomData As Integer
            Private _Account As Integer
            Private _SynchronizeSource As Integer
            Private _SynchronizeIdentifier As Integer
            Private _Position As Integer
            ''' <summary>
            ''' Index of the Disabled column, the one column this wrapper resolves that
            ''' ContactLoadByName does not.
            ''' </summary>
            Private _Disabled As Integer
            Private _FirstLetter As Integer

            ''' <summary>
            ''' The reader goes straight to the base constructor. This class keeps no reference to
            ''' it and reads through GartaNiaDB.SQLDataReader instead.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Performs the same name-to-index lookup as ContactLoadByName, with Disabled added.
            ''' The order of these statements has no effect on the resulting indexes, because each
            ''' name is looked up independently. A result set that matches the by-name set but lacks
            ''' Disabled therefore throws here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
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
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
            End Sub

            ''' <summary>
            ''' Returns the Integer at _ContactId for the current row. If GetOrdinal has not yet
            ''' filled the index, the read falls on column 0 instead.
            ''' </summary>
            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            ''' <summary>
            ''' ContactId and TableId come as an Integer pair from the same row. Read them while the
            ''' reader stays on that row if they are to describe the same record.
            ''' </summary>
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
            ''' Created and LastEdited both go through GetDateTime, so the two columns get identical
            ''' treatment of their cell values.
            ''' </summary>
            Public ReadOnly Property Created() As System.DateTime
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
            ''' The creator's name is read from the same row as the CreatedBy id, so the id and the
            ''' name cannot belong to different rows.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As System.DateTime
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

            ''' <summary>
            ''' Account is a String column and is returned exactly as GetString yields it.
            ''' </summary>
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
            ''' The only Boolean property of this wrapper, read with GetBoolean from the Disabled
            ''' index resolved in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' Last property of the by-account wrapper. Like the other text columns, it goes
            ''' through GetString.
            ''' </summary>
            Public ReadOnly Property FirstLetter() As String
                Get
                    Return GartaNiaDB.GetString(_FirstLetter)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wraps the by-id result set, the widest shape here with 46 cached ordinals. The order is:
        ''' contact and audit columns, then Disabled, HasShortcut and FirstLetter, then the phone,
        ''' email and address groups, then the extra by-id columns. The wrapper uses five getters,
        ''' adding GetLong for Punit, and casts one Integer to an enum.
        ''' </summary>
        Private Class ContactLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The field order follows the GetOrdinal statements, but neither depends on the column
            ''' order of the result set. Only the names have to match.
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
            ''' <summary>
            ''' Index of ShortcutContactTypeList, which the property returns as the raw String of
            ''' the column. The list is not split or parsed in this class.
            ''' </summary>
            Private _ShortcutContactTypeList As Integer
            Private _HasNotes As Integer
            Private _CVR As Integer
            Private _CPR As Integer
            Private _CPRAccepted As Integer
            Private _ModificationDate As Integer
            Private _Localization As Integer
            Private _Language As Integer
            Private _ValidationType As Integer
            ''' <summary>
            ''' _Punit is the only index in this file read as a 64-bit integer, through GetLong.
            ''' </summary>
            Private _Punit As Integer
            Private _DigitalValidationType As Integer
            Private _Options As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all 46 names. If a by-id result set lacks any of them, such as Options or
            ''' Punit, SqlDataReader.GetOrdinal throws IndexOutOfRangeException here. Adding a
            ''' property therefore needs both a field and a lookup line, and every name in this list
            ''' must be returned by the result set.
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
                ' Disabled and HasShortcut are both Boolean columns read with GetBoolean. They are
                ' resolved between Position and FirstLetter.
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
                ' No other wrapper in this file resolves ShortcutContactTypeList, HasNotes,
                ' CPRAccepted, ModificationDate, Localization, Language, ValidationType, Punit,
                ' DigitalValidationType or Options. CVR and CPR are the exception: the standalone
                ' lookup also resolves them.
                _ShortcutContactTypeList = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutContactTypeList")
                _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                _CPRAccepted = GartaNiaDB.SQLDataReader.GetOrdinal("CPRAccepted")
                _ModificationDate = GartaNiaDB.SQLDataReader.GetOrdinal("ModificationDate")
                _Localization = GartaNiaDB.SQLDataReader.GetOrdinal("Localization")
                _Language = GartaNiaDB.SQLDataReader.GetOrdinal("Language")
                _ValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("ValidationType")
                _Punit = GartaNiaDB.SQLDataReader.GetOrdinal("Punit")
                _DigitalValidationType = GartaNiaDB.SQLDataReader.GetOrdinal("DigitalValidationType")
                _Options = GartaNiaDB.SQLDataReader.GetOrdinal("Options")
            End Sub

            ''' <summary>
            ''' Reads the current row at _ContactId in the same way as the other wrappers. The index
            ''' differs from theirs only if the column positions differ.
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

            Public ReadOnly Property Created() As System.DateTime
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

            Public ReadOnly Property LastEdited() As System.DateTime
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

            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' A Boolean flag read with GetBoolean. The list of shortcut contact types is a
            ''' separate String column, exposed by ShortcutContactTypeList.
            ''' </summary>
            Public ReadOnly Property HasShortcut() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasShortcut)
                End Get
            End Property

            Public ReadOnly Property FirstLetter() As String
                Get
                    Return GartaNiaDB.GetString(_FirstLetter)
                End Get
            End Property

            ''' <summary>
            ''' In this class the phone, email and address properties follow the flags. The
            ''' declaration order has no bearing on which column each one reads, since each uses its
            ''' own cached index.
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

            ''' <summary>
            ''' Returns the whole column as one String. It is not tied to HasShortcut, so each of
            ''' the two values is read independently.
            ''' </summary>
            Public ReadOnly Property ShortcutContactTypeList() As String
                Get
                    Return GartaNiaDB.GetString(_ShortcutContactTypeList)
                End Get
            End Property

            ''' <summary>
            ''' Declared without parentheses, which in Visual Basic is equivalent to HasNotes().
            ''' Reads the HasNotes column as a Boolean.
            ''' </summary>
            Public ReadOnly Property HasNotes As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasNotes)
                End Get
            End Property

            ''' <summary>
            ''' Returned as a String exactly as GetString yields it. This wrapper performs no format
            ''' check or normalization.
            ''' </summary>
            Public ReadOnly Property CVR() As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property

            ''' <summary>
            ''' Like CVR, a raw String from the current row. Its accepted state is a separate
            ''' Boolean column, exposed by CPRAccepted.
            ''' </summary>
            Public ReadOnly Property CPR() As String
                Get
                    Return GartaNiaDB.GetString(_CPR)
                End Get
            End Property

            ''' <summary>
            ''' Has no access modifier. A property declared in a Visual Basic class without one is
            ''' Public, so it is as visible as the other properties.
            ''' </summary>
            ReadOnly Property CPRAccepted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CPRAccepted)
                End Get
            End Property

            ''' <summary>
            ''' Declared as Date, Visual Basic's keyword for System.DateTime. It therefore has the
            ''' same type as Created and LastEdited and uses the same GetDateTime getter.
            ''' </summary>
            Public ReadOnly Property ModificationDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_ModificationDate)
                End Get
            End Property
            ''' <summary>
            ''' A String column separate from Language, which is an Integer. Neither is derived from
            ''' the other here.
            ''' </summary>
            Public ReadOnly Property Localization As String
                Get
                    Return GartaNiaDB.GetString(_Localization)
                End Get
            End Property
            ''' <summary>
            ''' Returned as the raw Integer. Unlike Options below, it is not converted to an enum.
            ''' </summary>
            Public ReadOnly Property Language As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Language)
                End Get
            End Property
            ''' <summary>
            ''' ValidationType and DigitalValidationType are both plain Integers with no enum cast,
            ''' so callers receive the stored number unchanged.
            ''' </summary>
            Public ReadOnly Property ValidationType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ValidationType)
                End Get
            End Property
            ''' <summary>
            ''' Typed Long and read through GetLong, keeping the full 64-bit range of the column.
            ''' </summary>
            Public ReadOnly Property Punit As Long
                Get
                    Return GartaNiaDB.GetLong(_Punit)
                End Get
            End Property
            Public ReadOnly Property DigitalValidationType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DigitalValidationType)
                End Get
            End Property

            ''' <summary>
            ''' In Visual Basic, CType from Integer to an enum does not check that the value names a
            ''' member. Whatever integer the column holds comes back unchanged as an OptionsEnum,
            ''' and an unnamed or combined value is not rejected here.
            ''' </summary>
            Public ReadOnly Property Options As Global.GartaNia.Fundamentals.Model.AddressBook.Contact.OptionsEnum
                Get
                    ' The Global qualifier makes name resolution start at the root namespace, so
                    ' the nested Contact classes in scope here cannot capture the enum's name.
                    Return CType(GartaNiaDB.GetInteger(_Options), Global.GartaNia.Fundamentals.Model.AddressBook.Contact.OptionsEnum)
                End Get
            End Property

        End Class

        Partial Private Class Contact_LoadStandaloneContactsByContactTypeId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Ordinals for the standalone result set. These declarations cover the contact and
            ''' audit indexes that the properties below read.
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
            Private _Account As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves 34 names. Besides the usual columns, these include ContactPersonsCount,
            ''' IsShortcut, the two ShortcutParent ids, one address group, and single Email and
            ''' Mobile columns. The phone and email id and type groups of the other wrappers are
            ''' absent. Every name must be present in the result set or the lookup throws, whichever
            ''' of them a caller ends up reading.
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
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _FirstLetter = GartaNiaDB.SQLDataReader.GetOrdinal("FirstLetter")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _CPR = GartaNiaDB.SQLDataReader.GetOrdinal("CPR")
                ' ContactPersonsCount is resolved only in this lookup; no other wrapper in this
                ' file expects it.
                _ContactPersonsCount = GartaNiaDB.SQLDataReader.GetOrdinal("ContactPersonsCount")
                _IsShortcut = GartaNiaDB.SQLDataReader.GetOrdinal("IsShortcut")
                ' The parent reference is a pair of ids, ShortcutParentContactId and
                ' ShortcutParentTableId. This mirrors how ContactId and TableId come as a pair in
                ' every wrapper here.
                _ShortcutParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentContactId")
                _ShortcutParentTableId = GartaNiaDB.SQLDataReader.GetOrdinal("ShortcutParentTableId")
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
                ' Email and Mobile are single columns here. This lookup has none of the
                ' EmailAddressId, EmailTypeId or phone id and type columns that the other wrappers
                ' resolve.
                _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
                _Mobile = GartaNiaDB.SQLDataReader.GetOrdinal("Mobile")
            End Sub

            ''' <summary>
            ''' Reads the current row through GetInteger like the other wrappers, so ContactId and
            ''' TableId follow the same Integer mapping here.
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
            ''' Read from the row like every other column. The wrapper holds no contact-type value
            ''' of its own.
            ''' </summary>
            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created and LastEdited are read through GetDateTime here as well, so date handling
            ''' is the same in all four wrappers.
            ''' </summary>
            Public ReadOnly Property Created() As System.DateTime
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

            Public ReadOnly Property LastEdited() As System.DateTime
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
            ''' Last property of the standalone wrapper. Account is a String and, like the name and
            ''' URL columns, goes through GetString.
            ''' </summary>
            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

        End Class

    End Class

End Namespace
