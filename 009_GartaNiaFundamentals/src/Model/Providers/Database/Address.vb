' Persists addresses to SQL Server through stored procedures, reading and writing the shared
' Users.Address model. Save and Delete each run one procedure and return a log entry data id
' through a ByRef argument, and SaveList passes that id along its whole batch. SaveList brings a
' parent's stored addresses in line with an incoming list: it saves every item, makes sure one is
' primary, and deletes loaded rows whose id no item matches. Loads go through the _DR functions,
' which return a reader that owns its connection; private wrapper classes expose each row as typed
' values, and the FillProperties overloads copy those values onto new Address objects.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient


Namespace Model.Providers.Database

    ''' <summary>
    ''' Database-backed address provider that overrides the user-level Address provider's operations
    ''' with stored-procedure calls.
    ''' </summary>
    Public Class Address
        Inherits GartaNia.Fundamentals.Model.Providers.Users.Address

        ''' <summary>
        ''' The provider is kept by the base class and read back through DatabaseProvider for the
        ''' connection string, schema name and address type lookups.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Casts the inherited Provider to the Provider type that exposes ConnectionString,
        ''' SchemaName and AddressType; if the base holds an object of an incompatible type, CType
        ''' throws InvalidCastException on first use.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
        Public Overrides Sub Delete(ByVal recordId As Integer, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlCommand = New SqlCommand("Address_DeleteById", cn)
            cm.Parameters.Add("@AddressId", SqlDbType.Int).Value = recordId
            cm.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            ' InputOutput lets the procedure both read the caller's current log data id and
            ' replace it.
            cm.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput

            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                ' This runs in Finally, so the ByRef id is refreshed even when the command throws.
                ' If the value cannot be parsed as an integer, TryParse sets logEntryDataId to 0.
                Integer.TryParse(cm.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                cn.Close()
            End Try
        End Sub
        Public Overrides Sub Save(ByVal address As GartaNia.Fundamentals.Model.Users.Address, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlCommand = New SqlCommand("Address_Save", cn)
            cm.Parameters.Add("@Street", SqlDbType.NVarChar).Value = address.Street
            cm.Parameters.Add("@Region", SqlDbType.NVarChar, 50).Value = address.Region
            cm.Parameters.Add("@ZipCode", SqlDbType.NVarChar, 20).Value = address.ZipCode
            cm.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = address.Country
            cm.Parameters.Add("@City", SqlDbType.NVarChar, 50).Value = address.City
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = address.TableId
            cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = address.RecordId
            cm.Parameters.Add("@TypeId", SqlDbType.Int).Value = address.AddressTypeId
            ' The return value parameter is bound so the procedure's result is available on the
            ' command once it has run; Save itself does not read it.
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.Parameters.Add("@Primary", SqlDbType.Int).Value = address.Primary
            cm.Parameters.Add("@Synced", SqlDbType.Int).Value = address.Synced
            cm.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            cm.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            ' @ApplicationName is added only when the address carries a non-empty name, so empty
            ' or Nothing values never reach the procedure as a parameter.
            If Not String.IsNullOrEmpty(address.ApplicationName) Then
                cm.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = address.ApplicationName
            End If
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                ' This is the same write-back as in Delete. Because it sits in Finally, a failed
                ' save still updates the caller's id, falling back to 0 when the value does not
                ' parse.
                Integer.TryParse(cm.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                cn.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Brings a parent's stored addresses in line with list. Each item is stamped with
        ''' parentType and parentId and saved, and stored addresses whose AddressId is not matched
        ''' by a saved item are deleted. If list is Nothing nothing is saved or deleted. If list is
        ''' empty, every stored address for the parent is deleted. The same logEntryDataId variable
        ''' passes through every Save and Delete, so each call sees the value left by the call
        ''' before it.
        ''' </summary>
        Friend Overloads Sub SaveList(ByVal parentType As TableId, ByVal parentId As Integer, ByVal list As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address), Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim addressesInDatabase As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address) = LoadByParent(parentType, parentId)
            ' This branch applies only when the load yields Nothing; it saves every item without
            ' the primary check and without deleting anything.
            If addressesInDatabase Is Nothing Then
                If list IsNot Nothing Then
                    For Each address In list
                        address.RecordId = parentId
                        address.TableId = parentType
                        Save(address, logEntryId, logEntryDataId)
                    Next
                End If
            ElseIf list IsNot Nothing Then
                ' Every stored address starts out as a delete candidate, keyed by AddressId; two
                ' loaded rows with the same AddressId would make Add throw ArgumentException.
                Dim addressesToDelete As Dictionary(Of Integer, GartaNia.Fundamentals.Model.Users.Address) = New Dictionary(Of Integer, GartaNia.Fundamentals.Model.Users.Address)
                For Each address As GartaNia.Fundamentals.Model.Users.Address In addressesInDatabase
                    addressesToDelete.Add(address.AddressId, address)
                Next
                Dim primaryExists As Boolean = False
                For i As Integer = 0 To list.Count - 1
                    Dim address As GartaNia.Fundamentals.Model.Users.Address = list.Item(i)
                    address.RecordId = parentId
                    address.TableId = parentType
                    ' The Or accumulates across the loop. Example with three items and no Primary
                    ' flags: primaryExists stays False until i = 2, the last index, so the third
                    ' address is set primary before it is saved. If the second item is already
                    ' primary, the flag is True by then and nothing changes.
                    primaryExists = primaryExists Or address.Primary
                    If i = list.Count - 1 AndAlso Not primaryExists Then
                        address.Primary = True
                    End If
                    Save(address, logEntryId, logEntryDataId)
                    ' Only positive ids can match a stored row. An address with AddressId 0 is
                    ' saved but removes nothing from the delete set.
                    If address.AddressId > 0 Then
                        If addressesToDelete.ContainsKey(address.AddressId) Then
                            addressesToDelete.Remove(address.AddressId)
                        End If
                    End If
                Next
                ' After the loop, whatever is left was stored for this parent but absent from
                ' list, so each of those rows is deleted.
                For Each addressId As Integer In addressesToDelete.Keys
                    Delete(addressId, logEntryId, logEntryDataId)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns every address stored under the given table and record, each with its AddressType
        ''' resolved by a separate lookup per row. When no row matches, the result is an empty list.
        ''' </summary>
        Public Overrides Function LoadByParent(ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)
            Dim addressList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)
            Dim dr As GetAddressListByParent
            Try
                ' The reader comes from GetAddressListByParent_DR, which opens the connection with
                ' CloseConnection, so closing the wrapper in Finally also releases that
                ' connection.
                dr = New GetAddressListByParent(GetAddressListByParent_DR(tableId, recordId))
                While dr.Read
                    Dim address As New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                    FillProperties(address, dr)
                    ' This lookup runs once for every row returned, after FillProperties has set
                    ' AddressTypeId.
                    address.AddressType = DatabaseProvider.AddressType.LoadById(address.AddressTypeId)
                    addressList.Add(address)
                End While
            Finally
                ' dr is still Nothing if the reader call or the wrapper constructor threw before
                ' assignment, so the check avoids a second exception in Finally.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return addressList
        End Function
        ''' <summary>
        ''' Wraps the Address_SelectByParentId reader and exposes the current row's columns as typed
        ''' properties read by column position.
        ''' </summary>
        Private Class GetAddressListByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each of these fields holds a column position, not a value, which is why even the
            ''' string and boolean columns are declared Integer.
            ''' </summary>
            Private _AddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column name to its position in the result set.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure does not
            ''' return a column with that name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            ''' <summary>
            ''' Each getter reads the current row at the position stored by GetOrdinal, so values
            ''' change on every Read.
            ''' </summary>
            Public ReadOnly Property AddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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


            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            ''' <summary>
            ''' Primary is bracketed because it is a reserved word in Visual Basic; the column value
            ''' is converted to Boolean by GetBoolean.
            ''' </summary>
            Public ReadOnly Property [Primary]() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Synced() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Asks Address_ExistByType whether any address uses the given type, and turns the
        ''' procedure's integer return value into a Boolean: 0 gives False and any other value gives
        ''' True.
        ''' </summary>
        Public Overrides Function ExistByType(ByVal addressTypeId As Integer) As Boolean
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString) 'creo la connessione al DB
            Dim cm As SqlCommand = New SqlCommand("Address_ExistByType", cn) 'creo il comando
            cm.Parameters.Add("@AddressTypeId", SqlDbType.Int).Value = addressTypeId
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
            ' Return value parameters stay readable on the command after the connection is closed,
            ' so this read comes after Finally and before Dispose.
            Dim retValue As Boolean = CType(cm.Parameters("@ReturnId").Value, Boolean)
            cn.Dispose()
            Return retValue
        End Function
        ''' <summary>
        ''' Loads the primary address for a record in a table. Note that the argument order here,
        ''' recordId then tableId, is the reverse of the _DR function's order. When no row is found,
        ''' the caller still gets a new Address whose properties were never filled.
        ''' </summary>
        Public Overrides Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As TableId) As GartaNia.Fundamentals.Model.Users.Address
            Dim address As GartaNia.Fundamentals.Model.Users.Address = New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
            Dim dr As PrimaryByContactId
            Try
                dr = New PrimaryByContactId(LoadPrimaryByContactId_DR(tableId, recordId))
                ' Only the first row is read; any further rows from the procedure are ignored.
                If dr.Read Then
                    FillProperties(address, dr)
                    address.AddressType = DatabaseProvider.AddressType.LoadById(address.AddressTypeId)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return address
        End Function
        ''' <summary>
        ''' Copies the current row onto an Address. The overloads for the other two wrappers are
        ''' identical and differ only in the reader type they accept.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Address, dr As PrimaryByContactId)
            ObjectData.AddressId = dr.AddressId
            ObjectData.AddressTypeId = dr.TypeId
            ObjectData.City = dr.City
            ObjectData.Country = dr.Country
            ObjectData.Region = dr.Region
            ObjectData.Street = dr.Street
            ObjectData.ZipCode = dr.ZipCode
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ' The wrapper's TableId is an Integer and is assigned to the model property as it
            ' stands.
            ObjectData.TableId = dr.TableId
            ObjectData.Synced = dr.Synced
        End Sub

        ''' <summary>
        ''' This overload serves LoadByParent and copies the same eleven columns.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Address, dr As GetAddressListByParent)
            ObjectData.AddressId = dr.AddressId
            ObjectData.AddressTypeId = dr.TypeId
            ObjectData.City = dr.City
            ObjectData.Country = dr.Country
            ObjectData.Region = dr.Region
            ObjectData.Street = dr.Street
            ObjectData.ZipCode = dr.ZipCode
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = dr.TableId
            ObjectData.Synced = dr.Synced
        End Sub
        ''' <summary>
        ''' Opens a connection and returns a reader over Address_SelectByParentId, prefixed with the
        ''' provider's schema name. Because of CloseConnection, closing the reader closes the
        ''' connection, so the caller owns both through the reader.
        ''' </summary>
        Public Function GetAddressListByParent_DR(ByVal tableId As Integer, ByVal recordId As Integer) As SqlDataReader
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString) 'creo la connessione al DB
            Dim cm As SqlCommand = New SqlCommand(DatabaseProvider.SchemaName & "Address_SelectByParentId", cn) 'creo il comando
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Same pattern as GetAddressListByParent_DR, for Address_LoadPrimaryByContactId, with the
        ''' procedure name used without a schema prefix.
        ''' </summary>
        Public Function LoadPrimaryByContactId_DR(ByVal tableId As Integer, ByVal recordId As Integer) As SqlDataReader
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString) 'creo la connessione al DB
            Dim cm As SqlCommand = New SqlCommand("Address_LoadPrimaryByContactId", cn) 'creo il comando
            cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Loads addresses for the ids in userIdList, passed to the procedure as a single string,
        ''' under the given table. Unlike the other loads, it does not resolve AddressType, so only
        ''' AddressTypeId is set on each result.
        ''' </summary>
        Public Overrides Function LoadByIdList(ByVal userIdList As String, ByVal tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)
            Dim addressList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)
            Dim dr As GetByIdList
            Try
                dr = New GetByIdList(GetByIdList_DR(userIdList, tableId))
                While dr.Read
                    Dim address As New GartaNia.Fundamentals.Model.Users.Address(DatabaseProvider)
                    FillProperties(address, dr)
                    addressList.Add(address)
                End While
            Finally
                ' The same guard as LoadByParent: dr stays Nothing when GetByIdList_DR or the
                ' constructor throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return addressList
        End Function
        ''' <summary>
        ''' This overload serves LoadByIdList and maps the same columns as the other two.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Address, dr As GetByIdList)
            ObjectData.AddressId = dr.AddressId
            ObjectData.AddressTypeId = dr.TypeId
            ObjectData.City = dr.City
            ObjectData.Country = dr.Country
            ObjectData.Region = dr.Region
            ObjectData.Street = dr.Street
            ObjectData.ZipCode = dr.ZipCode
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = dr.TableId
            ObjectData.Synced = dr.Synced
        End Sub
        ''' <summary>
        ''' Returns a reader over Address_LoadByUserIdList that closes its connection when it is
        ''' closed. Here ExecuteReader is called without a surrounding Try.
        ''' </summary>
        Public Function GetByIdList_DR(ByVal userIdList As String, ByVal tableId As Integer) As SqlDataReader
            Dim cn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString) 'creo la connessione al DB
            Dim cm As SqlCommand = New SqlCommand("Address_LoadByUserIdList", cn) 'creo il comando
            ' No size is given for this NVarChar parameter, so SqlClient derives it from the
            ' string that is passed.
            cm.Parameters.Add("@UserIdList", SqlDbType.NVarChar).Value = userIdList
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Wrapper for the Address_LoadPrimaryByContactId result. It expects the same eleven
        ''' columns as GetAddressListByParent.
        ''' </summary>
        Private Class PrimaryByContactId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column positions for the current result set, filled by GetOrdinal.
            ''' </summary>
            Private _AddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Maps each expected column name to its position. A missing column makes
            ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            ''' <summary>
            ''' Reads the current row by stored position; values are only meaningful after Read has
            ''' returned True.
            ''' </summary>
            Public ReadOnly Property AddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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


            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            ''' <summary>
            ''' The bracketed name is needed because Primary is a Visual Basic keyword.
            ''' </summary>
            Public ReadOnly Property [Primary]() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Synced() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Wrapper for the Address_LoadByUserIdList result, with the same column set and accessors
        ''' as the other two wrappers.
        ''' </summary>
        Private Class GetByIdList
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Positions of the result columns, declared Integer whatever the column's data type.
            ''' </summary>
            Private _AddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the positions of the eleven columns this wrapper reads. If a name is not in
            ''' the result, SqlDataReader.GetOrdinal throws IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            ''' <summary>
            ''' Each accessor converts the value at its stored position through GartaNiaDB's typed
            ''' getters.
            ''' </summary>
            Public ReadOnly Property AddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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


            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property [Primary]() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            ''' <summary>
            ''' Synced is read as Boolean here even though Save sends it as an Int parameter.
            ''' </summary>
            Public ReadOnly Property Synced() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property

        End Class
    End Class

End Namespace
