' Reads and writes phone types through SQL Server stored procedures, turning result rows into
' `Model.AddressBook.PhoneType` objects and turning objects back into procedure parameters. Each
' load goes the same way: a private `_DR` function opens a connection and returns a reader with
' `CommandBehavior.CloseConnection`. A private wrapper class maps that reader's columns to typed
' properties. A `FillProperties` overload, chosen by the wrapper type, copies one row into a new
' phone type. Name translation depends on the path: `LoadById` never translates, `LoadAll`
' translates on request, and `LoadByTableId` and `LoadPhoneTypeByOutlookAlias` always translate.
' Save, delete and the check methods each open their own connection, run one procedure and, where
' they return something, read the procedure's return value.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.Providers.Database
    Public Class PhoneType
        Inherits Providers.AddressBook.PhoneType

#Region " Add - Save - Delete "
        ''' <summary>
        ''' Passes the provider to the base class, where it is stored; `DatabaseProvider` later
        ''' reads it back from `Me.Provider`.
        ''' </summary>
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base provider back to this namespace's `Provider`, which exposes
        ''' `ConnectionString` and `CurrentUser`. The cast throws if the object was built with a
        ''' provider of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Returns every row of `PhoneType_SelectAll` as a phone type, in the order the procedure
        ''' gives them; with no rows the result is an empty list, not Nothing. With
        ''' `translateLabels` True, label names are resolved in the current user's language.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
            Dim phoneTypeList As New GartaNiaObjectList(Of Model.AddressBook.PhoneType)
            Dim dr As PhoneTypeLoadAll = Nothing
            Try
                ' The `_DR` call opens the connection before the wrapper exists. If it throws,
                ' `dr` stays Nothing and the Finally block has nothing to close.
                dr = New PhoneTypeLoadAll(PhoneTypeLoadAll_DR())
                ' Each row gets its own new phone type instance, so the objects in the list share
                ' no state except the provider.
                Do While (dr.Read())
                    Dim phoneType As New Model.AddressBook.PhoneType(DatabaseProvider)
                    FillProperties(phoneType, dr, translateLabels)
                    phoneTypeList.Add(phoneType)
                Loop
            Finally
                ' Closing the wrapper is the only place the reader, and with it the connection
                ' (opened with `CloseConnection`), is released. This runs whether filling succeeds
                ' or throws.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return phoneTypeList
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches the id. When a row is found, the name is copied as
        ''' stored, without label translation.
        ''' </summary>
        Public Overrides Function LoadById(PhoneTypeId As Integer) As Model.AddressBook.PhoneType
            Dim phoneType As Model.AddressBook.PhoneType = Nothing
            Dim dr As PhoneTypeLoadById = Nothing
            Try
                dr = New PhoneTypeLoadById(PhoneTypeLoadById_DR(PhoneTypeId))
                ' Only the first row is read; any further rows from `PhoneType_SelectById` are
                ' ignored.
                If dr.Read Then
                    phoneType = New Model.AddressBook.PhoneType(DatabaseProvider)
                    FillProperties(phoneType, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return phoneType
        End Function

        ''' <summary>
        ''' Used only by `LoadById`. It copies every column as stored, so a label-style name is
        ''' returned untranslated here but translated by the other load paths.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.PhoneType, ByVal dr As PhoneTypeLoadById)
            ObjectData.PhoneTypeId = dr.TypeId
            ObjectData.Name = dr.Name
            ObjectData.OutlookType = dr.OutlookType
            ObjectData.ShowOnCompany = dr.ShowOnCompany
            ObjectData.ShowOnPerson = dr.ShowOnPerson
            ObjectData.ShowOnUser = dr.ShowOnUser
            ObjectData.Locked = dr.Locked
        End Sub

        ''' <summary>
        ''' Used only by `LoadAll`. The `translateLabels` flag decides whether `Name` goes through
        ''' label lookup or is copied raw; the other fields are always copied raw.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.AddressBook.PhoneType, ByVal dr As PhoneTypeLoadAll, ByVal translateLabels As Boolean)
            With ObjectData
                .PhoneTypeId = dr.TypeId

                'Translate the labels, if needed
                If translateLabels Then
                    'Get wanted language
                    Dim languageId As Integer = 1
                    ' The language falls back to 1 unless there is a provider, a current user, and
                    ' a `Language` value that is a defined member of `Enums.Languages`. For
                    ' example, a user whose `Language` holds a number not in the enum gets
                    ' language 1. The `AndAlso` chain stops at the first failure, so a null
                    ' provider or user never gets dereferenced.
                    If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing _
                        AndAlso [Enum].IsDefined(GetType(Enums.Languages), DatabaseProvider.CurrentUser.Language) Then
                        languageId = DatabaseProvider.CurrentUser.Language
                    End If

                    'Make sure the name is translated, if it is a label
                    .Name = GartaNia.Fundamentals.Label.GetLabelIfIsLabel(dr.Name, languageId)
                Else
                    ' Without translation the stored name is kept as it is, including any label
                    ' form.
                    .Name = dr.Name
                End If

                .OutlookType = dr.OutlookType
                .ShowOnCompany = dr.ShowOnCompany
                .ShowOnPerson = dr.ShowOnPerson
                .ShowOnUser = dr.ShowOnUser
                .Locked = dr.Locked
            End With
        End Sub

        ''' <summary>
        ''' Used by `LoadByTableId`. Unlike the `LoadAll` overload it always translates, using the
        ''' same language fallback to 1.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.AddressBook.PhoneType, dr As PhoneTypeLoadByTableId)
            objectData.PhoneTypeId = dr.TypeId
            With objectData
                'Translate the label
                'Get wanted language
                Dim languageId As Integer = 1
                If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing _
                    AndAlso [Enum].IsDefined(GetType(Enums.Languages), DatabaseProvider.CurrentUser.Language) Then
                    languageId = DatabaseProvider.CurrentUser.Language
                End If

                'Make sure the name is translated, if it is a label
                .Name = GartaNia.Fundamentals.Label.GetLabelIfIsLabel(dr.Name, languageId)
                .OutlookType = dr.OutlookType
                .ShowOnCompany = dr.ShowOnCompany
                .ShowOnPerson = dr.ShowOnPerson
                .ShowOnUser = dr.ShowOnUser
                .Locked = dr.Locked
            End With
        End Sub

        ''' <summary>
        ''' Sends every field of the phone type to `PhoneType_Save` and returns the integer the
        ''' procedure returns. The id passed in is sent unchanged; what the procedure does with a
        ''' given id value is decided in the database.
        ''' </summary>
        Public Overrides Function Save(ByVal phoneType As Model.AddressBook.PhoneType) As Integer
            Using con As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim com As New SqlCommand("PhoneType_Save", con)
                With phoneType
                    com.Parameters.Add("@PhoneTypeId", SqlDbType.Int).Value = .PhoneTypeId
                    com.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
                    com.Parameters.Add("@OutlookType", SqlDbType.Int).Value = .OutlookType
                    com.Parameters.Add("@ShowOnCompany", SqlDbType.Bit).Value = .ShowOnCompany
                    com.Parameters.Add("@ShowOnPerson", SqlDbType.Bit).Value = .ShowOnPerson
                    com.Parameters.Add("@ShowOnUser", SqlDbType.Bit).Value = .ShowOnUser
                    com.Parameters.Add("@Locked", SqlDbType.Bit).Value = .Locked
                End With
                ' A `ReturnValue` parameter receives the procedure's RETURN code, which becomes
                ' this method's result.
                com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
                ' The return-value parameter is already filled once `ExecuteNonQuery` returns, so
                ' closing first still leaves it readable. The `Using` block disposes the
                ' connection again on the way out, including when an exception is thrown.
                con.Close()
                Return CType(com.Parameters.Item("@ReturnId").Value, Integer)
            End Using
        End Function

        ''' <summary>
        ''' Saves the items one by one, each on its own connection and with no shared transaction.
        ''' If one save throws, the items before it remain saved and the rest are skipped. The ids
        ''' returned by `Save` are not collected.
        ''' </summary>
        Public Overrides Sub SaveList(ByVal phoneTypeList As GartaNiaObjectList(Of Model.AddressBook.PhoneType))
            ' `Count` is used as a Boolean, so zero means False. A Nothing or empty list does
            ' nothing.
            If phoneTypeList IsNot Nothing AndAlso phoneTypeList.Count Then
                For Each PhoneType As Model.AddressBook.PhoneType In phoneTypeList
                    Save(PhoneType)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Runs `PhoneType_DeleteById` for the id and returns nothing. Whether the id existed or
        ''' was deleted is not reported back.
        ''' </summary>
        Public Overrides Sub Delete(ByVal phoneTypeId As Integer)
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("PhoneType_DeleteById", con)
            Try
                com.Parameters.Add("@phoneTypeId", SqlDbType.Int).Value = phoneTypeId
                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
            Finally
                ' The connection is closed even when opening it or running the procedure throws.
                con.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Opens the connection and hands back a live reader over `PhoneType_SelectById`. The
        ''' connection stays open until the caller closes the reader, so every caller must close it
        ''' in a Finally block.
        ''' </summary>
        Private Function PhoneTypeLoadById_DR(ByVal PhoneTypeId As Integer) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("PhoneType_SelectById", con)
            With com.Parameters
                .Add("@PhoneTypeId", SqlDbType.Int).Value = PhoneTypeId
            End With
            com.CommandType = CommandType.StoredProcedure
            ' Open sits outside the Try block, so a failed open just propagates; there is no
            ' opened connection to clean up yet.
            con.Open()
            Try
                ' On success, ownership of the connection passes to the reader through
                ' `CloseConnection`. If `ExecuteReader` throws, the Catch closes the connection
                ' and rethrows, so nothing leaks.
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Typed view over a reader from `PhoneType_SelectById`. The three other wrappers below
        ''' have the same columns and members but are separate types, so each one selects its own
        ''' `FillProperties` overload.
        ''' </summary>
        Private Class PhoneTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' These integers hold column positions in the result set, not column values, even
            ''' `_Name`.
            ''' </summary>
            Dim _TypeId As Integer
            Dim _Name As Integer
            Dim _OutlookType As Integer
            Dim _ShowOnCompany As Integer
            Dim _ShowOnPerson As Integer
            Dim _ShowOnUser As Integer
            Dim _Locked As Integer
            ''' <summary>
            ''' Looks up each column position once by name, so the getters can read by index. If the
            ''' procedure leaves out a listed column, `GetOrdinal` throws
            ''' `IndexOutOfRangeException`.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            Public ReadOnly Property TypeId() As Integer
                Get
                    ' Each getter reads the current row at the stored position through the
                    ' `GartaNiaDB` helpers, so it is only meaningful after a successful `Read`.
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property OutlookType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property
            Public ReadOnly Property ShowOnCompany() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property
            Public ReadOnly Property ShowOnPerson() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property
            Public ReadOnly Property ShowOnUser() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property
            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same ownership rules as `PhoneTypeLoadById_DR`, for `PhoneType_SelectAll`, which takes
        ''' no parameters.
        ''' </summary>
        Private Function PhoneTypeLoadAll_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("PhoneType_SelectAll", con)
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Wrapper over a reader from `PhoneType_SelectAll`. Its type is what sends `LoadAll` to
        ''' the `FillProperties` overload with the `translateLabels` flag.
        ''' </summary>
        Private Class PhoneTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _TypeId As Integer
            Dim _Name As Integer
            Dim _OutlookType As Integer
            Dim _ShowOnCompany As Integer
            Dim _ShowOnPerson As Integer
            Dim _ShowOnUser As Integer
            Dim _Locked As Integer
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property OutlookType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property
            Public ReadOnly Property ShowOnCompany() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property
            Public ReadOnly Property ShowOnPerson() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property
            Public ReadOnly Property ShowOnUser() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property
            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Asks `Phone_ExistByType` about phones with this type and turns the procedure's return
        ''' value into the result.
        ''' </summary>
        Public Overrides Function InUse(ByVal phoneTypeId As Integer) As Boolean
            Using con As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim com As New SqlCommand("Phone_ExistByType", con)
                com.Parameters.Add("@PhoneTypeId", SqlDbType.Int).Value = phoneTypeId
                com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
                con.Close()
                ' The integer return value becomes a Boolean: 0 gives False and any other value
                ' gives True.
                Return CType(com.Parameters.Item("@ReturnId").Value, Boolean)
            End Using
        End Function

        ''' <summary>
        ''' Runs `PhoneType_CheckName` with the id and the name and returns its return value as a
        ''' Boolean (0 is False, anything else True). What the procedure counts as a match is
        ''' defined in the database.
        ''' </summary>
        Public Overrides Function CheckName(ByVal phoneTypeId As Integer, ByVal Name As String) As Boolean
            Using con As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim com As New SqlCommand("PhoneType_CheckName", con)
                com.Parameters.Add("@Id", SqlDbType.Int).Value = phoneTypeId
                ' The name is sent as NVarChar(255), while `Save` declares the same field as
                ' NVarChar(50).
                com.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = Name
                com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
                con.Close()
                Return CType(com.Parameters.Item("@ReturnId").Value, Boolean)
            End Using
        End Function

        ''' <summary>
        ''' Runs `PhoneType_CheckOutlookType` with the id, the Outlook type and the bit mask, and
        ''' returns its return value as a Boolean. The enum is sent as its integer value, and the
        ''' bit mask is passed through unchanged.
        ''' </summary>
        Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Model.AddressBook.PhoneType.OutlookPhoneType, ByVal onShowBitMask As Integer) As Boolean
            Using con As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim com As New SqlCommand("PhoneType_CheckOutlookType", con)
                com.Parameters.Add("@Id", SqlDbType.Int).Value = id
                com.Parameters.Add("@OutlookType", SqlDbType.Int).Value = type
                com.Parameters.Add("@OnShowBitMask", SqlDbType.Int).Value = onShowBitMask
                com.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                com.CommandType = CommandType.StoredProcedure
                con.Open()
                com.ExecuteNonQuery()
                con.Close()
                Return CType(com.Parameters.Item("@ReturnId").Value, Boolean)
            End Using
        End Function

        ''' <summary>
        ''' Returns the first phone type that `PhoneType_LoadPhoneTypeByOutlookAlias` gives for this
        ''' Outlook type and table, or Nothing if there is no row. The name is always
        ''' label-translated.
        ''' </summary>
        Public Overrides Function LoadPhoneTypeByOutlookAlias(ByVal outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType, ByVal tableId As Enums.TableId) As Model.AddressBook.PhoneType
            Dim phoneType As Model.AddressBook.PhoneType = Nothing
            Dim dr As PhoneTypeLoadPhoneTypeByOutlookAlias = Nothing
            Try
                dr = New PhoneTypeLoadPhoneTypeByOutlookAlias(PhoneTypeLoadPhoneTypeByOutlookAlias_DR(outlookPhoneType, tableId))
                If dr.Read Then
                    phoneType = New Model.AddressBook.PhoneType(DatabaseProvider)
                    ' The wrapper type picks the overload that always translates the name.
                    FillProperties(phoneType, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return phoneType
        End Function

        ''' <summary>
        ''' Same mapping and language fallback as the `PhoneTypeLoadByTableId` overload; only the
        ''' wrapper type differs.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.AddressBook.PhoneType, dr As PhoneTypeLoadPhoneTypeByOutlookAlias)
            objectData.PhoneTypeId = dr.TypeId
            With objectData
                'Translate the label
                'Get wanted language
                Dim languageId As Integer = 1
                If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing _
                    AndAlso [Enum].IsDefined(GetType(Enums.Languages), DatabaseProvider.CurrentUser.Language) Then
                    languageId = DatabaseProvider.CurrentUser.Language
                End If

                'Make sure the name is translated, if it is a label
                .Name = GartaNia.Fundamentals.Label.GetLabelIfIsLabel(dr.Name, languageId)
                .OutlookType = dr.OutlookType
                .ShowOnCompany = dr.ShowOnCompany
                .ShowOnPerson = dr.ShowOnPerson
                .ShowOnUser = dr.ShowOnUser
                .Locked = dr.Locked
            End With
        End Sub

        ''' <summary>
        ''' Same connection and reader ownership as the other `_DR` functions. Both enum arguments
        ''' are sent as their integer values.
        ''' </summary>
        Private Function PhoneTypeLoadPhoneTypeByOutlookAlias_DR(ByVal outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType, ByVal tableId As Enums.TableId) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("PhoneType_LoadPhoneTypeByOutlookAlias", con)
            With com.Parameters
                .Add("@outlookPhoneType", SqlDbType.Int).Value = outlookPhoneType
                .Add("@TableId", SqlDbType.Int).Value = tableId
            End With
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Wrapper over a reader from `PhoneType_LoadPhoneTypeByOutlookAlias`. Its type is what
        ''' routes `LoadPhoneTypeByOutlookAlias` to its translating `FillProperties` overload.
        ''' </summary>
        Private Class PhoneTypeLoadPhoneTypeByOutlookAlias
            Inherits Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _TypeId As Integer
            Dim _Name As Integer
            Dim _OutlookType As Integer
            Dim _ShowOnCompany As Integer
            Dim _ShowOnPerson As Integer
            Dim _ShowOnUser As Integer
            Dim _Locked As Integer
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub
            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property OutlookType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property
            Public ReadOnly Property ShowOnCompany() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property
            Public ReadOnly Property ShowOnPerson() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property
            Public ReadOnly Property ShowOnUser() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property
            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Returns the phone types that `PhoneType_LoadByTableId` gives for the table, with names
        ''' always translated, sorted by name. With no rows it returns an empty list.
        ''' </summary>
        Public Overrides Function LoadByTableId(ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
            Dim phoneTypeList As New GartaNiaObjectList(Of Model.AddressBook.PhoneType)
            Dim dr As PhoneTypeLoadByTableId = Nothing
            Try
                dr = New PhoneTypeLoadByTableId(PhoneTypeLoadByTableId_DR(tableId))
                Do While (dr.Read())
                    Dim phoneType As New Model.AddressBook.PhoneType(DatabaseProvider)
                    FillProperties(phoneType, dr)
                    phoneTypeList.Add(phoneType)
                Loop
                ' The sort runs after every row has been read and filled, so it orders by the
                ' translated names, not the stored ones. For example, a label that translates to
                ' "Mobile" sorts by "Mobile", not by its stored label text. It still runs inside
                ' the Try block, so the reader is closed even if sorting throws.
                phoneTypeList.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return phoneTypeList
        End Function


        ''' <summary>
        ''' Same ownership rules as the other `_DR` functions; the table enum is sent as its integer
        ''' value.
        ''' </summary>
        Private Function PhoneTypeLoadByTableId_DR(ByVal tableId As Enums.TableId) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlCommand("PhoneType_LoadByTableId", con)
            com.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            com.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Wrapper over a reader from `PhoneType_LoadByTableId`. Its type selects the
        ''' `FillProperties` overload that always translates the name.
        ''' </summary>
        Private Class PhoneTypeLoadByTableId
            Inherits Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _TypeId As Integer
            Dim _Name As Integer
            Dim _OutlookType As Integer
            Dim _ShowOnCompany As Integer
            Dim _ShowOnPerson As Integer
            Dim _ShowOnUser As Integer
            Dim _Locked As Integer
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property OutlookType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property
            Public ReadOnly Property ShowOnCompany() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property
            Public ReadOnly Property ShowOnPerson() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property
            Public ReadOnly Property ShowOnUser() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property
            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
        End Class

#End Region
    End Class
End Namespace
