' Reads and writes address types in SQL Server through stored procedures, implementing the
' address-book address type provider for the database back end. Each load method gets a
' SqlDataReader from a private *_DR helper, wraps it in a nested reader class that maps column
' names to typed properties, and copies each row into a new Model.AddressBook.AddressType through
' a matching FillProperties overload. Save, Delete and the Check/InUse queries each open their own
' connection, run one command and read the procedure's integer return value. Names are translated
' through Label for the current user's language in some load paths but not in LoadById.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Properties
Imports GartaNia.Fundamentals.Model
Imports GartaNiaDB


Namespace Model.Providers.Database
''' <summary>
''' Database implementation of the address type provider, sharing its provider instance with every
''' object it creates.
''' </summary>
Public Class AddressType
    Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.AddressType

    ''' <summary>
    ''' The provider passed here is cast back to the database provider through DatabaseProvider for
    ''' its connection string and current user.
    ''' </summary>
    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' DirectCast requires the stored provider to be a database Provider instance; any other type
    ''' throws InvalidCastException on first use.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Returns every address type from AddressType_SelectAll; an empty table yields an empty list,
    ''' not Nothing.
    ''' </summary>
    Public Overrides Function LoadAll(translateLabels As Boolean) As GartaNiaObjectList(Of Model.AddressBook.AddressType)
        Dim loadedAddressTypes As New GartaNiaObjectList(Of Model.AddressBook.AddressType)()

        ' Disposing the wrapper at the end of the Using ends the read; the reader was opened with
        ' CloseConnection, so its connection is released with it.
        Using dr As New AddressTypeLoadAll(AddressTypeLoadAll_DR())
            While dr.Read
                ' Each row gets its own object bound to the same database provider.
                Dim loadedAddressType As New Model.AddressBook.AddressType(DatabaseProvider)
                FillProperties(loadedAddressType, dr, translateLabels)
                loadedAddressTypes.Add(loadedAddressType)
            End While
        End Using

        Return loadedAddressTypes
    End Function

    ''' <summary>
    ''' Fills one object from the current LoadAll row; translateLabels decides whether the stored
    ''' name is passed through Label.GetLabel or copied raw.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.AddressBook.AddressType, dr As AddressTypeLoadAll, translateLabels As Boolean)
        With ObjectData
            .AddressTypeId = dr.TypeId
            If translateLabels Then
                ' Language 1 is the fallback whenever there is no provider, no current user, or
                ' the user's language is not a defined Languages value. For example, a user
                ' language of 99 that Languages does not define makes GetLabel run with 1.
                Dim currentLanguage As Integer = 1
                If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing AndAlso [Enum].IsDefined(GetType(Languages), DatabaseProvider.CurrentUser.Language) Then
                    currentLanguage = DatabaseProvider.CurrentUser.Language
                End If
                .Name = Label.GetLabel(dr.Name, currentLanguage)
            Else
                .Name = dr.Name
            End If
            ' CType from Integer to an enum does no range check, so an unknown database value is
            ' stored as is in OutlookType.
            .OutlookType = CType(dr.OutlookType, Model.AddressBook.AddressType.OutlookAddressType)
            .ShowOnCompany = dr.ShowOnCompany
            .ShowOnPerson = dr.ShowOnPerson
            .ShowOnUser = dr.ShowOnUser
            .Locked = dr.Locked

        End With
    End Sub

    ''' <summary>
    ''' Typed view over one row of AddressType_SelectAll, resolving column positions once and
    ''' reading values by position.
    ''' </summary>
    Private Class AddressTypeLoadAll
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up each column by name; SqlDataReader.GetOrdinal throws IndexOutOfRangeException
        ''' if the procedure stops returning one of these columns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _TypeId = SQLDataReader.GetOrdinal("TypeId")
            _Name = SQLDataReader.GetOrdinal("Name")
            _OutlookType = SQLDataReader.GetOrdinal("OutlookType")
            _ShowOnCompany = SQLDataReader.GetOrdinal("ShowOnCompany")
            _ShowOnPerson = SQLDataReader.GetOrdinal("ShowOnPerson")
            _ShowOnUser = SQLDataReader.GetOrdinal("ShowOnUser")
            _Locked = SQLDataReader.GetOrdinal("Locked")

        End Sub

        ''' <summary>
        ''' Cached ordinal positions of the result columns, filled by GetOrdinal and used by the
        ''' property getters.
        ''' </summary>
        Private _TypeId As Integer
        Private _Name As Integer
        Private _OutlookType As Integer
        Private _ShowOnCompany As Integer
        Private _ShowOnPerson As Integer
        Private _ShowOnUser As Integer
        Private _Locked As Integer


        ''' <summary>
        ''' Each getter reads the current row at the cached ordinal, so it is only meaningful after
        ''' Read has returned True.
        ''' </summary>
        Public ReadOnly Property TypeId() As Integer
            Get

                Return GetInteger(_TypeId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get

                Return GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property OutlookType() As Integer
            Get

                Return GetInteger(_OutlookType)
            End Get
        End Property

        Public ReadOnly Property ShowOnCompany() As Boolean
            Get

                Return GetBoolean(_ShowOnCompany)
            End Get
        End Property

        Public ReadOnly Property ShowOnPerson() As Boolean
            Get

                Return GetBoolean(_ShowOnPerson)
            End Get
        End Property

        Public ReadOnly Property ShowOnUser() As Boolean
            Get

                Return GetBoolean(_ShowOnUser)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get

                Return GetBoolean(_Locked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The connection is not in a Using block. CommandBehavior.CloseConnection makes the returned
    ''' reader the connection's only owner, so once the reader is returned the connection closes
    ''' only when that reader is closed.
    ''' </summary>
    Private Function AddressTypeLoadAll_DR() As SqlDataReader

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_SelectAll", gartaNiaConnection)

        dataCommand.CommandType = CommandType.StoredProcedure

        gartaNiaConnection.Open()
        Try
            ' CloseConnection lets the reader close the connection; from here on the caller's
            ' Using on the wrapper is the only thing releasing it.
            Return dataCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' If ExecuteReader fails no reader will own the connection, so it is disposed here
            ' before the exception is rethrown.
            gartaNiaConnection.Dispose()
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Returns the address type with the given id, or Nothing when AddressType_SelectById returns
    ''' no row. The name is copied untranslated.
    ''' </summary>
    Public Overrides Function LoadById(addressTypeId As Integer) As Model.AddressBook.AddressType
        Dim loadedAddressType As Model.AddressBook.AddressType
        ' This Using owns the connection; the helper opens it, and the reader closes it again
        ' through CloseConnection before the Using disposes it.
        Using gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)

            Using dr As New AddressTypeLoadById(AddressTypeLoadById_DR(addressTypeId, gartaNiaConnection))

                ' Only the first row is read; any further rows are ignored.
                If dr.Read() Then
                    loadedAddressType = New Model.AddressBook.AddressType(DatabaseProvider)
                    FillProperties(loadedAddressType, dr)
                End If

            End Using
        End Using
        ' Stays Nothing when no row matched, so callers must check the result.
        Return loadedAddressType
    End Function

    ''' <summary>
    ''' Copies the LoadById row without label translation, unlike the LoadAll and Outlook alias
    ''' paths.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.AddressBook.AddressType, dr As AddressTypeLoadById)
        With ObjectData

            .AddressTypeId = dr.TypeId
            .Name = dr.Name
            .OutlookType = CType(dr.OutlookType, Model.AddressBook.AddressType.OutlookAddressType)
            .ShowOnCompany = dr.ShowOnCompany
            .ShowOnPerson = dr.ShowOnPerson
            .ShowOnUser = dr.ShowOnUser
            .Locked = dr.Locked
        End With
    End Sub

    ''' <summary>
    ''' Same column mapping as the LoadAll wrapper, bound to the AddressType_SelectById result.
    ''' </summary>
    Private Class AddressTypeLoadById
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Column names must match the SelectById result set; a missing one makes GetOrdinal throw.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _TypeId = SQLDataReader.GetOrdinal("TypeId")
            _Name = SQLDataReader.GetOrdinal("Name")
            _OutlookType = SQLDataReader.GetOrdinal("OutlookType")
            _ShowOnCompany = SQLDataReader.GetOrdinal("ShowOnCompany")
            _ShowOnPerson = SQLDataReader.GetOrdinal("ShowOnPerson")
            _ShowOnUser = SQLDataReader.GetOrdinal("ShowOnUser")
            _Locked = SQLDataReader.GetOrdinal("Locked")
        End Sub

        ''' <summary>
        ''' Ordinals of the SelectById columns, set in GetOrdinal.
        ''' </summary>
        Private _TypeId As Integer
        Private _Name As Integer
        Private _OutlookType As Integer
        Private _ShowOnCompany As Integer
        Private _ShowOnPerson As Integer
        Private _ShowOnUser As Integer
        Private _Locked As Integer


        Public ReadOnly Property TypeId() As Integer
            Get
                Return GetInteger(_TypeId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property OutlookType() As Integer
            Get

                Return GetInteger(_OutlookType)
            End Get
        End Property

        Public ReadOnly Property ShowOnCompany() As Boolean
            Get

                Return GetBoolean(_ShowOnCompany)
            End Get
        End Property

        Public ReadOnly Property ShowOnPerson() As Boolean
            Get

                Return GetBoolean(_ShowOnPerson)
            End Get
        End Property

        Public ReadOnly Property ShowOnUser() As Boolean
            Get

                Return GetBoolean(_ShowOnUser)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get

                Return GetBoolean(_Locked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Opens the caller's connection and hands back a reader that closes it when the reader closes;
    ''' the caller keeps ownership of disposal.
    ''' </summary>
    Private Function AddressTypeLoadById_DR(AddressTypeId As Integer, gartaNiaConnection As SqlConnection) As SqlDataReader

        Dim dataCommand As New SqlCommand("AddressType_SelectById", gartaNiaConnection)
        ' The id is sent as an int parameter rather than concatenated into SQL text.
        dataCommand.Parameters.Add("@AddressTypeId", SqlDbType.Int).Value = AddressTypeId

        dataCommand.CommandType = CommandType.StoredProcedure

        gartaNiaConnection.Open()
        Return dataCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends every field of the object to AddressType_Save and returns the procedure's return
    ''' value, read through the ReturnValue parameter.
    ''' </summary>
    Public Overrides Function Save(ByVal addressType As Model.AddressBook.AddressType) As Integer

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_Save", gartaNiaConnection)

        Dim returnId As Integer = 0

        Try
            With addressType
                dataCommand.Parameters.Add("@AddressTypeId", SqlDbType.Int).Value = .AddressTypeId
                ' The name is declared as NVarChar(50), matching the size the name check also
                ' uses.
                dataCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
                dataCommand.Parameters.Add("@OutlookType", SqlDbType.Int).Value = .OutlookType
                dataCommand.Parameters.Add("@ShowOnCompany", SqlDbType.Bit).Value = .ShowOnCompany
                dataCommand.Parameters.Add("@ShowOnPerson", SqlDbType.Bit).Value = .ShowOnPerson
                dataCommand.Parameters.Add("@ShowOnUser", SqlDbType.Bit).Value = .ShowOnUser
                dataCommand.Parameters.Add("@Locked", SqlDbType.Bit).Value = .Locked

                ' A ReturnValue parameter receives the procedure's RETURN code; its value is only
                ' filled after ExecuteNonQuery completes.
                dataCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            End With

            dataCommand.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()
            dataCommand.ExecuteNonQuery()
            ' Read after execution. System.Convert.ToInt32 turns DBNull into an InvalidCastException, not
            ' 0.
            returnId = System.Convert.ToInt32(dataCommand.Parameters("@ReturnId").Value)

        Finally
            ' The connection is closed even when the command throws, and any exception still
            ' propagates to the caller.
            gartaNiaConnection.Close()
        End Try
        Return returnId

    End Function

    ''' <summary>
    ''' Saves each item in order by calling Save once per item; Nothing or an empty list does
    ''' nothing.
    ''' </summary>
    Public Overrides Sub SaveList(addressTypeList As GartaNiaObjectList(Of Model.AddressBook.AddressType))

        If addressTypeList Is Nothing OrElse addressTypeList.Count = 0 Then Exit Sub

        ' Each Save uses its own connection and no transaction is opened here, so if one item
        ' throws, the items before it stay written and the rest are skipped. The returned ids are
        ' discarded.
        For Each addressType As Model.AddressBook.AddressType In addressTypeList
            Save(addressType)
        Next

    End Sub

    ''' <summary>
    ''' Deletes the address type by id, but first asks InUse whether any address uses it.
    ''' </summary>
    Public Overrides Sub Delete(ByVal addressTypeId As Integer)

        ' InUse runs on its own connection and finishes before the delete command is issued on a
        ' new one.
        If InUse(addressTypeId) Then
            ' A used type raises ObjectIsUsed and no delete command is sent.
            Throw New ObjectIsUsed
        End If

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_DeleteById", gartaNiaConnection)

        Try
            dataCommand.Parameters.Add("@addressTypeId", SqlDbType.Int).Value = addressTypeId

            dataCommand.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()
            dataCommand.ExecuteNonQuery()
        Finally
            gartaNiaConnection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Runs AddressType_CheckName for the id and name and turns the procedure's integer return
    ''' value into a Boolean.
    ''' </summary>
    Public Overrides Function CheckName(Id As Integer, Name As String) As Boolean

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_CheckName", gartaNiaConnection)

        dataCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
        dataCommand.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = Name
        ' The procedure's RETURN value arrives through this parameter and is the only result read.
        dataCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        dataCommand.CommandType = CommandType.StoredProcedure
        Try
            gartaNiaConnection.Open()
            dataCommand.ExecuteNonQuery()

        Finally
            ' Closing the connection does not clear the ReturnValue parameter, so it can still be
            ' read below.
            gartaNiaConnection.Close()

        End Try
        ' CBool maps 0 to False and any other integer to True.
        CheckName = CBool(dataCommand.Parameters("@ReturnId").Value)
        gartaNiaConnection.Dispose()

    End Function

    ''' <summary>
    ''' Runs AddressType_CheckOutlookType with the Outlook type, the id and a bit mask, returning
    ''' the procedure's return value as a Boolean.
    ''' </summary>
    Public Overrides Function CheckOutlookType(id As Integer, type As Model.AddressBook.AddressType.OutlookAddressType, onShowBitMask As Integer) As Boolean

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_CheckOutlookType", gartaNiaConnection)

        dataCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
        ' The enum value is passed as its underlying integer.
        dataCommand.Parameters.Add("@OutlookType", SqlDbType.Int).Value = type
        dataCommand.Parameters.Add("@OnShowBitMask", SqlDbType.Int).Value = onShowBitMask
        dataCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        dataCommand.CommandType = CommandType.StoredProcedure
        Try
            gartaNiaConnection.Open()
            dataCommand.ExecuteNonQuery()

        Finally
            gartaNiaConnection.Close()

        End Try
        ' Any nonzero return code becomes True.
        CheckOutlookType = CBool(dataCommand.Parameters("@ReturnId").Value)
        gartaNiaConnection.Dispose()

    End Function

    ''' <summary>
    ''' Asks Address_ExistByType whether any address uses the type; a nonzero return value means in
    ''' use. Delete relies on this before removing a type.
    ''' </summary>
    Public Overrides Function InUse(addressTypeId As Integer) As Boolean

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("Address_ExistByType", gartaNiaConnection)

        dataCommand.Parameters.Add("@AddressTypeId", SqlDbType.Int).Value = addressTypeId
        dataCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        dataCommand.CommandType = CommandType.StoredProcedure
        Try
            gartaNiaConnection.Open()
            dataCommand.ExecuteNonQuery()

        Finally
            gartaNiaConnection.Close()

        End Try
        ' Read after the connection is closed; the ReturnValue parameter keeps the value set
        ' during ExecuteNonQuery.
        InUse = CBool(dataCommand.Parameters("@ReturnId").Value)
        gartaNiaConnection.Dispose()

    End Function

    ''' <summary>
    ''' Returns the address type matching an Outlook address type for the given table, or Nothing if
    ''' no row matches. Only the first row is used.
    ''' </summary>
    Public Overrides Function LoadAddressTypeByOutlookAlias(outlookAddressType As Model.AddressBook.AddressType.OutlookAddressType, tableId As TableId) As Model.AddressBook.AddressType
        Dim loadedAddressType As Model.AddressBook.AddressType
        ' The helper opens its own connection, which closes when this Using disposes the reader
        ' wrapper.
        Using dr As New AddressTypeLoadAddressTypeByOutlookAlias(AddressTypeLoadAddressTypeByOutlookAlias_DR(outlookAddressType, tableId))

            If dr.Read() Then
                loadedAddressType = New Model.AddressBook.AddressType(DatabaseProvider)
                FillProperties(loadedAddressType, dr)
            End If
        End Using
        ' Nothing when the procedure returned no row.
        Return loadedAddressType
    End Function

    ''' <summary>
    ''' Always translates the name, using the same language fallback of 1 as LoadAll when the user
    ''' or their language is not available.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.AddressBook.AddressType, dr As AddressTypeLoadAddressTypeByOutlookAlias)
        With ObjectData
            .AddressTypeId = dr.TypeId
            Dim currentLanguage As Integer = 1
            If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing AndAlso [Enum].IsDefined(GetType(Languages), DatabaseProvider.CurrentUser.Language) Then
                currentLanguage = DatabaseProvider.CurrentUser.Language
            End If
            .Name = Label.GetLabel(dr.Name, currentLanguage)
            .OutlookType = CType(dr.OutlookType, Model.AddressBook.AddressType.OutlookAddressType)
            .ShowOnCompany = dr.ShowOnCompany
            .ShowOnPerson = dr.ShowOnPerson
            .ShowOnUser = dr.ShowOnUser
            .Locked = dr.Locked

        End With
    End Sub

    ''' <summary>
    ''' Column mapping for the AddressType_LoadAddressTypeByOutlookAlias result, identical in shape
    ''' to the other wrappers.
    ''' </summary>
    Private Class AddressTypeLoadAddressTypeByOutlookAlias
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' A renamed or missing column in this procedure's result makes GetOrdinal throw.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _TypeId = SQLDataReader.GetOrdinal("TypeId")
            _Name = SQLDataReader.GetOrdinal("Name")
            _OutlookType = SQLDataReader.GetOrdinal("OutlookType")
            _ShowOnCompany = SQLDataReader.GetOrdinal("ShowOnCompany")
            _ShowOnPerson = SQLDataReader.GetOrdinal("ShowOnPerson")
            _ShowOnUser = SQLDataReader.GetOrdinal("ShowOnUser")
            _Locked = SQLDataReader.GetOrdinal("Locked")
        End Sub

        ''' <summary>
        ''' Ordinals of the Outlook alias result columns.
        ''' </summary>
        Private _TypeId As Integer
        Private _Name As Integer
        Private _OutlookType As Integer
        Private _ShowOnCompany As Integer
        Private _ShowOnPerson As Integer
        Private _ShowOnUser As Integer
        Private _Locked As Integer


        Public ReadOnly Property TypeId() As Integer
            Get
                Return GetInteger(_TypeId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property OutlookType() As Integer
            Get

                Return GetInteger(_OutlookType)
            End Get
        End Property

        Public ReadOnly Property ShowOnCompany() As Boolean
            Get

                Return GetBoolean(_ShowOnCompany)
            End Get
        End Property

        Public ReadOnly Property ShowOnPerson() As Boolean
            Get

                Return GetBoolean(_ShowOnPerson)
            End Get
        End Property

        Public ReadOnly Property ShowOnUser() As Boolean
            Get

                Return GetBoolean(_ShowOnUser)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get

                Return GetBoolean(_Locked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Builds the Outlook alias query with the enum and table id passed as integers, and returns a
    ''' reader that owns its connection.
    ''' </summary>
    Private Function AddressTypeLoadAddressTypeByOutlookAlias_DR(outlookAddressType As Model.AddressBook.AddressType.OutlookAddressType, tableId As TableId) As SqlDataReader

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_LoadAddressTypeByOutlookAlias", gartaNiaConnection)

        dataCommand.Parameters.Add("@outlookAddressType", SqlDbType.Int).Value = outlookAddressType
        dataCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        dataCommand.CommandType = CommandType.StoredProcedure

        gartaNiaConnection.Open()
        Try
            Return dataCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' On failure the connection has no reader owning it, so it is disposed here before
            ' rethrowing.
            gartaNiaConnection.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the address types for a table, with names translated, sorted by name ascending.
    ''' </summary>
    Public Overrides Function LoadByTableId(tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.AddressType)
        Dim loadedAddressTypes As New GartaNiaObjectList(Of Model.AddressBook.AddressType)()

        Using dr As New AddressTypeLoadByTableId(AddressTypeLoadByTableId_DR(tableId))
            While dr.Read
                Dim loadedAddressType As New Model.AddressBook.AddressType(DatabaseProvider)
                FillProperties(loadedAddressType, dr)
                loadedAddressTypes.Add(loadedAddressType)
            End While
            ' The sort runs after translation, so the order follows the translated names, not the
            ' stored ones.
            loadedAddressTypes.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)
        End Using

        Return loadedAddressTypes
    End Function


    ''' <summary>
    ''' Translates the name through the GetLabel overload that takes the provider, not the explicit
    ''' language fallback used by the other translating overloads.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.AddressBook.AddressType, dr As AddressTypeLoadByTableId)
        With ObjectData
            .AddressTypeId = dr.TypeId
            .Name = Label.GetLabel(dr.Name, DatabaseProvider)
            .OutlookType = CType(dr.OutlookType, Model.AddressBook.AddressType.OutlookAddressType)
            .ShowOnCompany = dr.ShowOnCompany
            .ShowOnPerson = dr.ShowOnPerson
            .ShowOnUser = dr.ShowOnUser
            .Locked = dr.Locked

        End With
    End Sub

    ''' <summary>
    ''' Column mapping for the AddressType_LoadByTableId result.
    ''' </summary>
    Private Class AddressTypeLoadByTableId
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Column names must match AddressType_LoadByTableId; a missing one makes GetOrdinal throw.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _TypeId = SQLDataReader.GetOrdinal("TypeId")
            _Name = SQLDataReader.GetOrdinal("Name")
            _OutlookType = SQLDataReader.GetOrdinal("OutlookType")
            _ShowOnCompany = SQLDataReader.GetOrdinal("ShowOnCompany")
            _ShowOnPerson = SQLDataReader.GetOrdinal("ShowOnPerson")
            _ShowOnUser = SQLDataReader.GetOrdinal("ShowOnUser")
            _Locked = SQLDataReader.GetOrdinal("Locked")
        End Sub

        ''' <summary>
        ''' Ordinals of the LoadByTableId result columns, set once in GetOrdinal.
        ''' </summary>
        Private _TypeId As Integer
        Private _Name As Integer
        Private _OutlookType As Integer
        Private _ShowOnCompany As Integer
        Private _ShowOnPerson As Integer
        Private _ShowOnUser As Integer
        Private _Locked As Integer


        Public ReadOnly Property TypeId() As Integer
            Get
                Return GetInteger(_TypeId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property OutlookType() As Integer
            Get

                Return GetInteger(_OutlookType)
            End Get
        End Property

        Public ReadOnly Property ShowOnCompany() As Boolean
            Get

                Return GetBoolean(_ShowOnCompany)
            End Get
        End Property

        Public ReadOnly Property ShowOnPerson() As Boolean
            Get

                Return GetBoolean(_ShowOnPerson)
            End Get
        End Property

        Public ReadOnly Property ShowOnUser() As Boolean
            Get

                Return GetBoolean(_ShowOnUser)
            End Get
        End Property
        Public ReadOnly Property Locked() As Boolean
            Get

                Return GetBoolean(_Locked)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same ownership pattern as the other standalone helpers: the returned reader closes the
    ''' connection through CloseConnection.
    ''' </summary>
    Private Function AddressTypeLoadByTableId_DR(tableId As TableId) As SqlDataReader

        Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim dataCommand As New SqlCommand("AddressType_LoadByTableId", gartaNiaConnection)

        dataCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        dataCommand.CommandType = CommandType.StoredProcedure

        gartaNiaConnection.Open()
        Try
            Return dataCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            ' Disposes the unowned connection when ExecuteReader fails, then rethrows.
            gartaNiaConnection.Dispose()
            Throw
        End Try
    End Function

End Class
End Namespace
