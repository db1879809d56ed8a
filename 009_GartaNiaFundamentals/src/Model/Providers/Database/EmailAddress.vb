' Reads and writes email addresses attached to a parent record, identified by a table id plus a
' record id, through SQL Server stored procedures, overriding the users EmailAddress provider.
' Each load follows one path: a *_DR function opens a connection and returns a reader tied to it,
' a private wrapper class resolves column ordinals, and a FillProperties overload copies each row
' into a Model.Users.EmailAddress. Save and Delete take a log entry id and return a log entry data
' id through a ByRef argument. SaveList combines LoadByParent, Save and Delete, passing one ByRef
' variable to every write so each call receives the value the previous one returned.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
    ''' <summary>
    ''' Holds no connection or reader in fields; every method builds and opens its own SqlConnection
    ''' from the provider's connection string and closes it before returning, except the *_DR
    ''' functions, which hand the open connection over to the returned reader.
    ''' </summary>
    Public Class EmailAddress
        Inherits Providers.Users.EmailAddress


        ''' <summary>
        ''' Forwards the provider to the base class; the class keeps no other construction state.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as this namespace's Provider type, through which every
        ''' method here reads ConnectionString and, in LoadPrimaryByContactId, EmailAddressType.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' Removes one email address by id through EmailAddress_DeleteById; logEntryId is sent as
        ''' input and logEntryDataId is both sent and overwritten with whatever the procedure leaves
        ''' in that parameter.
        ''' </summary>
        Public Overrides Sub Delete(recordId As Integer, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            Dim cn As SqlConnection
            Dim cmd As SqlCommand

            cn = New SqlConnection(DatabaseProvider.ConnectionString)
            cmd = New SqlCommand("EmailAddress_DeleteById", cn)
            cmd.Parameters.Add("@EmailAddressId", SqlDbType.Int).Value = recordId
            cmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            ' AddWithValue infers the Int type from the Integer argument; InputOutput makes the
            ' procedure's value readable once the command has run.
            cmd.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            cmd.CommandType = CommandType.StoredProcedure

            Try
                cn.Open()
                cmd.ExecuteNonQuery()

            Finally
                ' Runs in Finally, so the ByRef argument is refreshed even when Open or
                ' ExecuteNonQuery throws; if the value does not parse, for instance a DBNull whose
                ' ToString is empty, TryParse sets logEntryDataId to 0.
                Integer.TryParse(cmd.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                cn.Close()

            End Try
        End Sub

        ''' <summary>
        ''' Chooses between two procedures: with loadAddressType each address also gets its
        ''' EmailAddressType filled from joined columns, without it only the address row is read.
        ''' SaveList relies on the default False.
        ''' </summary>
        Public Overrides Function LoadByParent(tableId As Enums.TableId, recordId As Integer, Optional loadAddressType As Boolean = False) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            If loadAddressType Then
                Return LoadByParent_WithAddressType(tableId:=tableId, recordId:=recordId)
            Else
                Return LoadByParent_WithoutAddressType(tableId:=tableId, recordId:=recordId)
            End If
        End Function

        ''' <summary>
        ''' Builds the list from EmailAddress_LoadByParentWithEmailType; an empty result gives an
        ''' empty list, never Nothing.
        ''' </summary>
        Private Function LoadByParent_WithAddressType(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            Dim list As New GartaNiaObjectList(Of Model.Users.EmailAddress)

            Dim dr As GetEmailAddressListByParentWithEmailType
            Try
                ' If the _DR call throws, dr is never assigned, which is why the Finally block
                ' checks it against Nothing before closing.
                dr = New GetEmailAddressListByParentWithEmailType(GetEmailAddressListByParentWithEmailType_DR(tableId:=tableId, recordId:=recordId))

                Do While dr.Read
                    Dim objData As New Model.Users.EmailAddress(Me.DatabaseProvider)
                    FillProperties(ObjectData:=objData, dr:=dr)

                    list.Add(objData)
                Loop
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return list
        End Function

        ''' <summary>
        ''' Copies one joined row into ObjectData and builds a fresh EmailAddressType from the
        ''' AddressType_ columns, so each row yields a complete type without a second database call
        ''' per address.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Users.EmailAddress, dr As GetEmailAddressListByParentWithEmailType)
            With ObjectData
                .Address = dr.Email
                .EmailAddressId = dr.EmailAddressId
                .EmailAddressTypeId = dr.EmailTypeId
                .Primary = dr.Primary
                .RecordId = dr.RecordId
                .TableId = dr.TableId
                Dim type As New Model.AddressBook.EmailAddressType(Me.DatabaseProvider)
                With type
                    ' The type id comes from ObjectData, which was set from EmailTypeId a few
                    ' lines above; swapping those assignments would give the type an id of
                    ' whatever ObjectData held before.
                    .EmailAddressTypeId = ObjectData.EmailAddressTypeId
                    .Name = dr.AddressType_Name
                    .OutlookType = dr.AddressType_OutlookType
                    .Locked = dr.AddressType_Locked
                    .ShowOnCompany = dr.AddressType_ShowOnCompany
                    .ShowOnPerson = dr.AddressType_ShowOnPerson
                    .ShowOnUser = dr.AddressType_ShowOnUser
                End With
                .EmailAddressType = type
                .Synced = dr.Synced

            End With

        End Sub

        ''' <summary>
        ''' Returns an open reader over EmailAddress_LoadByParentWithEmailType; the caller owns it
        ''' and must close it to release the connection.
        ''' </summary>
        Public Function GetEmailAddressListByParentWithEmailType_DR(tableId As Integer, recordId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_LoadByParentWithEmailType", cn)

            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cmd.CommandType = CommandType.StoredProcedure

            ' Open sits outside the Try because if it fails there is no open connection to close,
            ' and the exception simply propagates.
            cn.Open()
            Try
                ' CloseConnection ties the connection's lifetime to the reader, so closing the
                ' reader is what closes the connection.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Only reached when ExecuteReader fails after Open succeeded; without this close
                ' the connection would stay open with no reader left to close it.
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Same loop as the WithAddressType variant but over EmailAddress_LoadByParent; the
        ''' resulting objects have no EmailAddressType assigned by this method.
        ''' </summary>
        Private Function LoadByParent_WithoutAddressType(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            Dim list As New GartaNiaObjectList(Of Model.Users.EmailAddress)

            Dim dr As GetEmailAddressListByParent
            Try
                dr = New GetEmailAddressListByParent(GetEmailAddressListByParent_DR(tableId:=tableId, recordId:=recordId))

                Do While dr.Read
                    Dim objData As New Model.Users.EmailAddress(Me.DatabaseProvider)
                    FillProperties(ObjectData:=objData, dr:=dr)

                    list.Add(objData)
                Loop
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return list
        End Function


        ''' <summary>
        ''' Copies the seven address columns into ObjectData and leaves EmailAddressType untouched.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Users.EmailAddress, dr As GetEmailAddressListByParent)
            With ObjectData
                .Address = dr.Email
                .EmailAddressId = dr.EmailAddressId
                .EmailAddressTypeId = dr.EmailTypeId
                .Primary = dr.Primary
                .RecordId = dr.RecordId
                .Synced = dr.Synced
                .TableId = dr.TableId
            End With

        End Sub

        ''' <summary>
        ''' Returns an open reader over EmailAddress_LoadByParent with the same ownership rule as
        ''' the other _DR functions: closing it closes the connection.
        ''' </summary>
        Public Function GetEmailAddressListByParent_DR(tableId As Integer, recordId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_LoadByParent", cn)

            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Inserts or updates one address through EmailAddress_Save and returns the procedure's
        ''' return value, which SaveList treats as the new id when it is positive.
        ''' </summary>
        Public Overrides Function Save(emailAddress As Model.Users.EmailAddress, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
            ' Assigning Nothing to an Integer gives 0, so the function returns 0 when the command
            ' fails before the return value is read or when it does not parse.
            Dim returnId As Integer = Nothing
            Dim cn As SqlConnection
            Dim cmd As SqlCommand

            cn = New SqlConnection(DatabaseProvider.ConnectionString)
            cmd = New SqlCommand("EmailAddress_Save", cn)
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = emailAddress.TableId
            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = emailAddress.RecordId
            cmd.Parameters.Add("@Address", SqlDbType.NVarChar, 255).Value = emailAddress.Address
            cmd.Parameters.Add("@EmailAddressTypeId", SqlDbType.Int).Value = emailAddress.EmailAddressTypeId
            ' Primary and Synced are Boolean properties sent through Int parameters.
            cmd.Parameters.Add("@Primary", SqlDbType.Int).Value = emailAddress.Primary
            cmd.Parameters.Add("@Synced", SqlDbType.Int).Value = emailAddress.Synced
            ' A ReturnValue parameter receives the procedure's RETURN value rather than a result
            ' set column.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            cmd.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            ' The ApplicationName parameter is only added when the model carries a non-empty name;
            ' otherwise it is not sent at all.
            If Not String.IsNullOrEmpty(emailAddress.ApplicationName) Then
                cmd.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = emailAddress.ApplicationName
            End If
            cmd.CommandType = CommandType.StoredProcedure

            Try
                cn.Open()
                cmd.ExecuteNonQuery()

                ' Read only after ExecuteNonQuery succeeded, so returnId stays 0 whenever the
                ' command throws.
                Integer.TryParse(cmd.Parameters("@ReturnId").Value.ToString, returnId)
            Finally
                ' As in Delete, runs even on failure and resets logEntryDataId to 0 when the
                ' parameter value does not parse.
                Integer.TryParse(cmd.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                cn.Close()
            End Try

            Return returnId
        End Function

        ''' <summary>
        ''' Asks EmailAddress_ExistByType whether any address uses the given type, reading the
        ''' answer from the procedure's return value.
        ''' </summary>
        Public Overrides Function ExistByType(emailAddressTypeId As Integer) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_ExistByType", cn)
            cmd.Parameters.Add("@EmailAddressTypeId", SqlDbType.Int).Value = emailAddressTypeId
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            Try
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' The Object return value is converted to Boolean by VB rules, so 0 gives False and
            ' any other integer gives True; this line is not reached if the command threw.
            Dim result As Boolean = cmd.Parameters("@ReturnId").Value
            cn.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Makes the stored addresses of one parent match list: each entry is re-parented and
        ''' saved, new ones receive their id, and previously stored ids that are absent from list
        ''' are deleted.
        ''' </summary>
        Public Overrides Sub SaveList(parentType As TableId, parentId As Integer, list As GartaNiaObjectList(Of Model.Users.EmailAddress), Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            ' Loads the current rows without address types, which is enough because only their ids
            ' are used below.
            Dim savedList As GartaNiaObjectList(Of Model.Users.EmailAddress) = LoadByParent(parentType, parentId)
            If savedList Is Nothing Then
                ' Reached only when savedList is Nothing; each entry is saved without any primary
                ' handling or deletion.
                If Not list Is Nothing Then
                    For Each child In list
                        child.RecordId = parentId
                        child.TableId = parentType
                        Dim result As Integer = Save(child, logEntryId, logEntryDataId)
                        ' Only an entry that had no id (0) takes the returned value, so an entry
                        ' that already had an id keeps it whatever Save returns.
                        If result > 0 And child.EmailAddressId = 0 Then
                            child.EmailAddressId = result
                        End If
                    Next
                End If
            ElseIf list IsNot Nothing Then

                ' Keyed by EmailAddressId; Dictionary.Add throws if the loaded list holds the same
                ' id twice.
                Dim oldList As New System.Collections.Generic.Dictionary(Of Integer, Model.Users.EmailAddress)
                For Each child In savedList
                    oldList.Add(child.EmailAddressId, child)
                Next child

                ' Tracks whether any entry so far has Primary set, so the parent always ends up
                ' with a primary address.
                Dim oneWasPrimary As Boolean = False

                For pos = 0 To list.Count - 1
                    Dim child = list(pos)
                    child.RecordId = parentId
                    child.TableId = parentType

                    oneWasPrimary = oneWasPrimary Or child.Primary
                    ' Forces the last entry to primary when no entry, including the last one
                    ' itself since the Or runs first, is primary. Example: three entries all with
                    ' Primary False make the third primary before it is saved; if the second was
                    ' already primary nothing changes.
                    If pos = list.Count - 1 AndAlso oneWasPrimary = False Then
                        child.Primary = True
                    End If

                    Dim result As Integer = Save(child, logEntryId, logEntryDataId)
                    If result > 0 And child.EmailAddressId = 0 Then
                        child.EmailAddressId = result
                    End If
                    ' Crossing an id off oldList marks it as still wanted; an entry whose id was
                    ' not among the loaded ones is saved but has nothing to cross off.
                    If child.EmailAddressId > 0 AndAlso oldList.ContainsKey(child.EmailAddressId) Then
                        oldList.Remove(child.EmailAddressId)
                    End If

                Next

                ' Whatever remains was stored before but is absent from list. Example: stored ids
                ' 5, 7, 9 and a list holding 5 plus a new entry that gets 12 leave 7 and 9 to
                ' delete. An empty list deletes every stored address.
                For Each key In oldList.Keys
                    Delete(key, logEntryId, logEntryDataId)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Returns the address strings the procedure gives for the function id, keeping only
        ''' non-empty ones that Constants.Web.ValidateEmail accepts.
        ''' </summary>
        Public Overrides Function LoadForUsersWithModulePermission(functionId As Enums.Function) As GartaNiaObjectList(Of String)
            Dim myList As New GartaNiaObjectList(Of String)

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_LoadForUsersWithModulePermission", cn)
            cmd.CommandType = CommandType.StoredProcedure
            ' The enum is passed as its underlying integer value.
            cmd.Parameters.Add("@FunctionId", SqlDbType.Int).Value = CInt(functionId)
            ' Opened through the command's Connection, which is the same cn closed in the Finally
            ' below.
            cmd.Connection.Open()
            Try

                Dim reader As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                Do While reader.Read
                    ' Reads only the first column of each row, by position rather than by name.
                    Dim emailAddress As String = reader.Item(0).ToString
                    Try
                        ' An exception thrown while checking one address is swallowed by the
                        ' surrounding Catch, so that address is skipped and the loop carries on
                        ' with the next row.
                        If Not String.IsNullOrEmpty(emailAddress) AndAlso Constants.Web.ValidateEmail(emailAddress) Then
                            myList.Add(emailAddress)
                        End If
                    Catch ex As Exception

                    End Try
                Loop
            Finally
                cn.Close()
            End Try

            Return myList

        End Function

        ''' <summary>
        ''' Returns the primary address of a contact, filled from the first row of
        ''' EmailAddress_LoadPrimaryByContactId, with its EmailAddressType loaded in a separate
        ''' call.
        ''' </summary>
        Public Overrides Function LoadPrimaryByContactId(recordId As Integer, tableId As TableId) As Model.Users.EmailAddress
            Dim address As New Model.Users.EmailAddress(DatabaseProvider)

            Dim dr As PrimaryByContactId
            Try
                dr = New PrimaryByContactId(LoadPrimaryByContactId_DR(tableId, recordId))
                ' Only the first row is used; any further rows are ignored.
                If dr.Read Then
                    FillProperties(ObjectData:=address, dr:=dr)
                    ' This procedure returns no type columns, so the type is fetched through the
                    ' provider's EmailAddressType.LoadById by the id just copied.
                    address.EmailAddressType = DatabaseProvider.EmailAddressType.LoadById(address.EmailAddressTypeId)
                End If

            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            ' When no row was found this is the freshly constructed, unfilled object, not Nothing,
            ' so callers must judge emptiness from its fields.
            Return address

        End Function

        ''' <summary>
        ''' Same seven-column copy as the other plain overloads, here for the PrimaryByContactId
        ''' wrapper.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Users.EmailAddress, dr As PrimaryByContactId)
            With ObjectData
                .Address = dr.Email
                .EmailAddressId = dr.EmailAddressId
                .EmailAddressTypeId = dr.EmailTypeId
                .Primary = dr.Primary
                .RecordId = dr.RecordId
                .Synced = dr.Synced
                .TableId = dr.TableId
            End With

        End Sub

        ''' <summary>
        ''' Returns an open reader that closes its connection when closed; the arguments are passed
        ''' positionally as table id then record id, matching this signature.
        ''' </summary>
        Public Function LoadPrimaryByContactId_DR(tableId As Integer, recordId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_LoadPrimaryByContactId", cn)

            cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Loads the addresses for every id in userIdList under one table id; an empty result gives
        ''' an empty list.
        ''' </summary>
        Public Overrides Function LoadByIdList(userIdList As String, tableId As TableId) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            Dim addresses As New GartaNiaObjectList(Of Model.Users.EmailAddress)

            Dim dr As GetByIdList
            Try
                dr = New GetByIdList(GetByIdList_DR(userIdList, tableId))


                Do While dr.Read
                    Dim objData As New Model.Users.EmailAddress(DatabaseProvider)
                    FillProperties(ObjectData:=objData, dr:=dr)
                    addresses.Add(objData)
                Loop

            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return addresses

        End Function

        ''' <summary>
        ''' Same seven-column copy, for rows read through GetByIdList.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Users.EmailAddress, dr As GetByIdList)
            With ObjectData
                .Address = dr.Email
                .EmailAddressId = dr.EmailAddressId
                .EmailAddressTypeId = dr.EmailTypeId
                .Primary = dr.Primary
                .RecordId = dr.RecordId
                .Synced = dr.Synced
                .TableId = dr.TableId
            End With

        End Sub

        ''' <summary>
        ''' Returns an open reader over EmailAddress_LoadByIdList, owned by the caller as with the
        ''' other _DR functions.
        ''' </summary>
        Public Function GetByIdList_DR(userIdList As String, tableId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("EmailAddress_LoadByIdList", cn)

            ' The id list travels as a single NVarChar string with no declared size; splitting it
            ' is left to the procedure.
            cmd.Parameters.Add("@UserIdList", SqlDbType.NVarChar).Value = userIdList
            cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Typed view over a reader from EmailAddress_LoadByParentWithEmailType; each property
        ''' reads its column through the ordinal cached in the matching field.
        ''' </summary>
        Private Class GetEmailAddressListByParentWithEmailType
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Every private field here holds a column ordinal, not a value, which is why all are
            ''' Integer.
            ''' </summary>
            Private _EmailAddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            ''' <summary>
            ''' An Integer ordinal for the Email column, even though the Email property returns a
            ''' String.
            ''' </summary>
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer


            '_AddressType_
            Private _AddressType_Name As Integer
            Private _AddressType_OutlookType As Integer
            Private _AddressType_ShowOnCompany As Integer
            Private _AddressType_ShowOnPerson As Integer
            Private _AddressType_ShowOnUser As Integer
            Private _AddressType_Locked As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column name once into its ordinal; SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the result set lacks any of these columns, including the
            ''' AddressType_ ones.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
                _Primary = SQLDataReader.GetOrdinal("Primary")

                '_AddressType_
                _AddressType_Name = SQLDataReader.GetOrdinal("AddressType_Name")
                _AddressType_OutlookType = SQLDataReader.GetOrdinal("AddressType_OutlookType")
                _AddressType_ShowOnCompany = SQLDataReader.GetOrdinal("AddressType_ShowOnCompany")
                _AddressType_ShowOnPerson = SQLDataReader.GetOrdinal("AddressType_ShowOnPerson")
                _AddressType_ShowOnUser = SQLDataReader.GetOrdinal("AddressType_ShowOnUser")
                _AddressType_Locked = SQLDataReader.GetOrdinal("AddressType_Locked")

                _Synced = SQLDataReader.GetOrdinal("Synced")
            End Sub

            ''' <summary>
            ''' Each property passes its cached ordinal to the GartaNiaDB helper for its type, so it
            ''' reads from whichever row the reader currently stands on.
            ''' </summary>
            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property

            '_AddressType_
            Public ReadOnly Property AddressType_Name As String
                Get
                    Return GartaNiaDB.GetString(_AddressType_Name)
                End Get
            End Property

            Public ReadOnly Property AddressType_OutlookType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressType_OutlookType)
                End Get
            End Property

            Public ReadOnly Property AddressType_ShowOnCompany As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AddressType_ShowOnCompany)
                End Get
            End Property

            Public ReadOnly Property AddressType_ShowOnPerson As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AddressType_ShowOnPerson)
                End Get
            End Property

            Public ReadOnly Property AddressType_ShowOnUser As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AddressType_ShowOnUser)
                End Get
            End Property

            Public ReadOnly Property AddressType_Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AddressType_Locked)
                End Get
            End Property

            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed view over a reader from EmailAddress_LoadByParent, exposing the seven address
        ''' columns by cached ordinal.
        ''' </summary>
        Private Class GetEmailAddressListByParent
            Inherits Provider.StoredProcedureWrapperBase

            Private _EmailAddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All seven columns must be present in the procedure's result, or GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
                _Primary = SQLDataReader.GetOrdinal("Primary")
                _Synced = SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Typed view over a reader from EmailAddress_LoadPrimaryByContactId, with the same seven
        ''' columns and ordinal caching as GetEmailAddressListByParent.
        ''' </summary>
        Private Class PrimaryByContactId
            Inherits Provider.StoredProcedureWrapperBase

            Private _EmailAddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the same seven column names; a missing column makes GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
                _Primary = SQLDataReader.GetOrdinal("Primary")
                _Synced = SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property

            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed view over a reader from EmailAddress_LoadByIdList, exposing the same seven columns
        ''' as the other plain wrappers.
        ''' </summary>
        Private Class GetByIdList
            Inherits Provider.StoredProcedureWrapperBase

            Private _EmailAddressId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the seven column ordinals for rows returned by EmailAddress_LoadByIdList.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _EmailAddressId = SQLDataReader.GetOrdinal("EmailAddressId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Email = SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = SQLDataReader.GetOrdinal("EmailTypeId")
                _Primary = SQLDataReader.GetOrdinal("Primary")
                _Synced = SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property EmailAddressId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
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
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property

            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property
        End Class

    End Class

End Namespace
