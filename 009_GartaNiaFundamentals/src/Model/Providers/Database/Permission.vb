' Maps the permission operations of the provider layer onto SQL Server stored procedures. Each
' public method opens its own SqlConnection from the Database.Provider, runs one procedure, and
' then returns nothing, a set of permission models or a node. Reads go through private _DR helpers
' that return a reader opened with CommandBehavior.CloseConnection. A nested
' StoredProcedureWrapperBase subclass resolves that reader's column ordinals, and FillProperties
' overloads, chosen by model type and reader type, copy the columns across. Writes pick their
' procedure by testing the permission's runtime type, organizational types first. User id -1 skips
' the database and gets a table built from the Function enum.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Users.Group
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed implementation of Providers.Permission. It keeps no state of its own: the
    ''' connection strings and the acting user id are read from the provider on every call, so
    ''' nothing here has to be reset between calls.
    ''' </summary>
    Public Class Permission
        Inherits Providers.Permission

        ''' <summary>
        ''' The provider is handed to the base class, which exposes it as Provider; DatabaseProvider
        ''' casts it back to reach the SQL-specific members.
        ''' </summary>
        Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' DirectCast works here because the only constructor accepts a Database.Provider; it would
        ''' throw InvalidCastException if Provider held any other type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return DirectCast(Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Functions that are denied when a permission table is built for user id -1; every other
        ''' Function value is granted in that case. A new ArrayList is built on each call, so a
        ''' caller that changes the list affects only its own copy. The entries are boxed Function
        ''' values, which matters for the Contains test in the loaders.
        ''' </summary>
        Private Function GetRestrictedFunctions() As System.Collections.ArrayList
            Return New Collections.ArrayList From {
            GartaNia.Fundamentals.Enums.Function.Document_View,
            GartaNia.Fundamentals.Enums.Function.Document_Create,
            GartaNia.Fundamentals.Enums.Function.Document_Move,
            GartaNia.Fundamentals.Enums.Function.Document_Delete,
            GartaNia.Fundamentals.Enums.Function.Document_DeleteCreated,
            GartaNia.Fundamentals.Enums.Function.Document_UndoCheckOutOfAnotherUser,
            GartaNia.Fundamentals.Enums.Function.Document_CheckOut,
            GartaNia.Fundamentals.Enums.Function.Document_VersionOverwriteOwnMinor,
            GartaNia.Fundamentals.Enums.Function.Document_VersionOverwriteOtherMinor,
            GartaNia.Fundamentals.Enums.Function.Document_VersionOverwriteOwnMajor,
            GartaNia.Fundamentals.Enums.Function.Document_VersionOverwriteOtherMajor,
            GartaNia.Fundamentals.Enums.Function.Document_VersionRollBack,
            GartaNia.Fundamentals.Enums.Function.Document_VersionDraft,
            GartaNia.Fundamentals.Enums.Function.Document_VersionPublish,
            GartaNia.Fundamentals.Enums.Function.Document_VersionUnpublish,
            GartaNia.Fundamentals.Enums.Function.Document_ShowOthersUnpublishedDocuments,
            GartaNia.Fundamentals.Enums.Function.Document_SaveDocument,
            GartaNia.Fundamentals.Enums.Function.Template_Edit,
            GartaNia.Fundamentals.Enums.Function.Template_Delete,
            GartaNia.Fundamentals.Enums.Function.Template_Create,
            GartaNia.Fundamentals.Enums.Function.Template_View,
            GartaNia.Fundamentals.Enums.Function.Template_Move
        }
        End Function


        ''' <summary>
        ''' Builds the function permission table for a user on one node through
        ''' Permission_GetFunctionsForNode. For a real user id, only functions returned by the
        ''' procedure get an entry, each mapped to True, and functions the procedure omits have no
        ''' key at all. For user id -1 the table instead holds every Function value, with the
        ''' members of GetRestrictedFunctions set to False, so callers see a key for every function.
        ''' </summary>
        Public Overrides Function LoadPermissionForNode(tableId As TableId, recordId As Integer, UserId As Integer) As PermissionHashTable
            Dim permissionTable As New PermissionHashTable()

            ' -1 is the only user id handled without a database call; any other value, including
            ' 0, goes to the stored procedure.
            If UserId <> -1 Then
                Dim dr As PermissionLoadForNode = Nothing
                Try
                    ' The _DR helper opens the connection and returns a reader with
                    ' CloseConnection, so the connection stays open until the wrapper is closed in
                    ' the Finally block. dr starts as Nothing so that the Finally block can tell
                    ' whether a wrapper was ever created.
                    dr = New PermissionLoadForNode(PermissionLoadForNode_DR(tableId, recordId, UserId))
                    While dr.Read
                        ' Each row's FunctionId becomes a key mapped to True; the row carries no
                        ' allow flag, so presence in the result is the grant.
                        permissionTable.Add(dr.FunctionId, True)
                    End While
                Finally
                    ' Runs even when Read or Add throws, releasing the reader and, through
                    ' CloseConnection, the connection opened by the helper.
                    If dr IsNot Nothing Then dr.Close()
                End Try
            Else
                Dim restrictedFunctions As Collections.ArrayList = GetRestrictedFunctions()
                ' Enum.GetValues yields each Function member, converted here to Integer so that it
                ' has the same key type that dr.FunctionId supplies in the other branch.
                For Each functionCode As Integer In System.Enum.GetValues(GetType(Enums.[Function]))
                    ' The value is cast back to Function before Contains because
                    ' ArrayList.Contains compares boxed values with Equals, and a boxed Integer
                    ' never equals a boxed Function. For example, Document_View is found and
                    ' stored as False, while a Function member missing from the list is stored as
                    ' True.
                    If restrictedFunctions.Contains(CType(functionCode, Enums.[Function])) Then
                        permissionTable.Add(functionCode, False)
                    Else
                        permissionTable.Add(functionCode, True)
                    End If
                Next
            End If

            Return permissionTable
        End Function

        Public Overrides Function LoadPermission(tableId As TableId, recordId As Integer, UserId As Integer) As PermissionHashTable
            Dim permissionTable As New PermissionHashTable()

            If UserId <> -1 Then
                Dim dr As PermissionLoad = Nothing
                Try
                    ' Passing False for isRoot is the only difference from LoadPermissionOnRoot;
                    ' both share LoadPermission_DR and the PermissionLoad wrapper.
                    dr = New PermissionLoad(LoadPermission_DR(tableId, recordId, UserId, False))
                    While dr.Read
                        permissionTable.Add(dr.FunctionId, True)
                    End While
                Finally
                    If dr IsNot Nothing Then dr.Close()
                End Try
            Else
                Dim restrictedFunctions As Collections.ArrayList = GetRestrictedFunctions()
                For Each functionCode As Integer In System.Enum.GetValues(GetType(Enums.[Function]))
                    If restrictedFunctions.Contains(CType(functionCode, Enums.[Function])) Then
                        permissionTable.Add(functionCode, False)
                    Else
                        permissionTable.Add(functionCode, True)
                    End If
                Next
            End If

            Return permissionTable
        End Function

        Public Overrides Function LoadPermissionOnRoot(tableId As TableId, recordId As Integer, userId As Integer) As PermissionHashTable
            Dim permissionTable As New PermissionHashTable()

            If userId <> -1 Then
                Dim dr As PermissionLoad = Nothing
                Try
                    dr = New PermissionLoad(LoadPermission_DR(tableId, recordId, userId, True))
                    While dr.Read
                        permissionTable.Add(dr.FunctionId, True)
                    End While
                Finally
                    If dr IsNot Nothing Then dr.Close()
                End Try
            Else
                Dim restrictedFunctions As Collections.ArrayList = GetRestrictedFunctions()
                For Each functionCode As Integer In System.Enum.GetValues(GetType(Enums.[Function]))
                    If restrictedFunctions.Contains(CType(functionCode, Enums.[Function])) Then
                        permissionTable.Add(functionCode, False)
                    Else
                        permissionTable.Add(functionCode, True)
                    End If
                Next
            End If

            Return permissionTable
        End Function

        Public Overrides Sub Save(permission As Model.Permission.Permission)
            Dim connectionString As String
            ' Only OrganizationalGroupPermission uses ConnectionStringWithDecupleTimeOut.
            ' OrganizationalUserPermission uses the plain string, even though it later gets the
            ' same 600-second command timeout.
            If TypeOf permission Is OrganizationalGroupPermission Then
                connectionString = DatabaseProvider.ConnectionStringWithDecupleTimeOut
            Else
                connectionString = DatabaseProvider.ConnectionString
            End If

            Dim connection As New SqlClient.SqlConnection(connectionString)
            Dim command As SqlClient.SqlCommand = Nothing
            Try
                ' The TypeOf chain is order-sensitive: the first matching branch wins, so a
                ' subclass of a type listed earlier is saved by that earlier branch. Place any new
                ' type at the right point in the chain.
                If TypeOf permission Is OrganizationalGroupPermission Then
                    Dim groupPermission As OrganizationalGroupPermission = DirectCast(permission, OrganizationalGroupPermission)
                    ' Organizational inserts use the _Organizational procedures, whose parameters
                    ' are named @ObjectTableId and @ObjectRecordId rather than the @TableId and
                    ' @RecordId used by the other branches.
                    command = New SqlClient.SqlCommand("Permission_Group_Insert_Organizational", connection)
                    If TypeOf permission Is OrganizationalGroupPermission Then
                        command.CommandTimeout = 600
                    End If
                    command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = groupPermission.ObjectTableId
                    command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = groupPermission.ObjectId
                    command.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupPermission.GroupId
                    command.Parameters.Add("@RoleId", SqlDbType.Int).Value = groupPermission.RoleId
                    ' @CreatedBy is the provider's acting user, not a value from the permission
                    ' model, so any creator already set on the model is not sent.
                    command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ElseIf TypeOf permission Is OrganizationalUserPermission Then
                    Dim userPermission As OrganizationalUserPermission = DirectCast(permission, OrganizationalUserPermission)
                    command = New SqlClient.SqlCommand("Permission_User_Insert_Organizational", connection)
                    command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = userPermission.ObjectTableId
                    command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = userPermission.ObjectId
                    command.Parameters.Add("@UserId", SqlDbType.Int).Value = userPermission.UserId
                    command.Parameters.Add("@RoleId", SqlDbType.Int).Value = userPermission.RoleId
                    command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ElseIf TypeOf permission Is AdministrativeGroupPermission Then
                    ' Administrative group permissions share Permission_Group_Insert with
                    ' allowable ones; they differ only in the fixed target below.
                    command = New SqlClient.SqlCommand("Permission_Group_Insert", connection)
                    With DirectCast(permission, AdministrativeGroupPermission)
                        ' The target is fixed to TableId.Administration and record 1 for every
                        ' administrative permission, so no table or record id is read from the
                        ' model.
                        command.Parameters.Add("@TableId", SqlDbType.Int).Value = Enums.TableId.Administration
                        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = 1
                        command.Parameters.Add("@GroupId", SqlDbType.Int).Value = .GroupId
                        command.Parameters.Add("@RoleId", SqlDbType.Int).Value = .RoleId
                        command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    End With
                ElseIf TypeOf permission Is AdministrativeUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Insert", connection)
                    With DirectCast(permission, AdministrativeUserPermission)
                        command.Parameters.Add("@TableId", SqlDbType.Int).Value = Enums.TableId.Administration
                        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = 1
                        command.Parameters.Add("@UserId", SqlDbType.Int).Value = .UserId
                        command.Parameters.Add("@RoleId", SqlDbType.Int).Value = .RoleId
                        command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    End With
                ElseIf TypeOf permission Is AllowableGroupPermission Then
                    ' Allowable permissions carry their own TableId and RecordId, which go
                    ' straight into the shared insert procedures.
                    command = New SqlClient.SqlCommand("Permission_Group_Insert", connection)
                    With DirectCast(permission, AllowableGroupPermission)
                        command.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
                        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = .RecordId
                        command.Parameters.Add("@GroupId", SqlDbType.Int).Value = .GroupId
                        command.Parameters.Add("@RoleId", SqlDbType.Int).Value = .RoleId
                        command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    End With
                ElseIf TypeOf permission Is AllowableUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Insert", connection)
                    With DirectCast(permission, AllowableUserPermission)
                        command.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
                        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = .RecordId
                        command.Parameters.Add("@UserId", SqlDbType.Int).Value = .UserId
                        command.Parameters.Add("@RoleId", SqlDbType.Int).Value = .RoleId
                        command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    End With
                End If

                ' command is still Nothing when the permission matched none of the six branches.
                ' The Finally block then closes a connection that was never opened, which
                ' SqlConnection allows.
                If command IsNot Nothing Then
                    ' This test covers both organizational subclasses, so
                    ' OrganizationalUserPermission also gets the 600-second timeout here; for the
                    ' group subclass it repeats the value set inside its branch. CommandTimeout is
                    ' measured in seconds.
                    If TypeOf permission Is OrganizationalPermission Then
                        command.CommandTimeout = 600
                    End If
                    command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    ' Without CommandType.StoredProcedure the name passed to SqlCommand would be
                    ' sent as command text and the named parameters would not bind as procedure
                    ' arguments.
                    command.CommandType = CommandType.StoredProcedure
                    ' The connection is opened only once a command exists, so it is held for no
                    ' more than the single ExecuteNonQuery.
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                ' Closing in Finally releases the connection even when ExecuteNonQuery throws; the
                ' exception itself still reaches the caller.
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Deletes a permission by its PermissionId, using the procedure that matches its runtime
        ''' type. It mirrors Save's type chain and its choice of connection string. The deleting
        ''' user is the provider's UserId, and a permission of an unlisted type is ignored.
        ''' </summary>
        Public Overrides Sub Delete(permission As Model.Permission.Permission)
            Dim connectionString As String
            If TypeOf permission Is OrganizationalGroupPermission Then
                connectionString = DatabaseProvider.ConnectionStringWithDecupleTimeOut
            Else
                connectionString = DatabaseProvider.ConnectionString
            End If

            Dim connection As New SqlClient.SqlConnection(connectionString)
            Dim command As SqlClient.SqlCommand = Nothing
            Try
                If TypeOf permission Is OrganizationalGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Delete_Organizational", connection)
                ElseIf TypeOf permission Is OrganizationalUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Delete_Organizational", connection)
                ElseIf TypeOf permission Is AdministrativeGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Delete", connection)
                ElseIf TypeOf permission Is AdministrativeUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Delete", connection)
                ElseIf TypeOf permission Is AllowableGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Delete", connection)
                ElseIf TypeOf permission Is AllowableUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Delete", connection)
                End If

                If command IsNot Nothing Then
                    ' Organizational procedures take the id as @PermissionId and get a 600-second
                    ' timeout; administrative and allowable ones take it as @Id. Administrative
                    ' and allowable types share Permission_Group_Delete and
                    ' Permission_User_Delete, so for them only the group-or-user split matters.
                    If TypeOf permission Is OrganizationalPermission Then
                        command.CommandTimeout = 600
                        command.Parameters.Add("@PermissionId", SqlDbType.Int).Value = permission.PermissionId
                    Else
                        command.Parameters.Add("@Id", SqlDbType.Int).Value = permission.PermissionId
                    End If
                    command.Parameters.Add("@DeletedBy", SqlDbType.Int).Value = DatabaseProvider.UserId

                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                connection.Close()
            End Try
        End Sub

        Public Overrides Sub Disallow(organizationalPermission As OrganizationalPermission)
            ' Uses ConnectionStringWithDecupleTimeOut together with a 600-second command timeout,
            ' unlike the allowable overload.
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Try
                Dim command As SqlClient.SqlCommand
                ' IsGroupPermission picks between the group and user procedures. Since command is
                ' assigned on both paths, the Nothing test below always passes.
                If organizationalPermission.IsGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Allow_Organizational", connection)
                Else
                    command = New SqlClient.SqlCommand("Permission_User_Allow_Organizational", connection)
                End If

                If command IsNot Nothing Then
                    command.CommandTimeout = 600
                    command.Parameters.Add("@PermissionId", SqlDbType.Int).Value = organizationalPermission.PermissionId
                    command.Parameters.Add("@ChangedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = organizationalPermission.ObjectTableId
                    command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = organizationalPermission.ObjectId
                    ' SqlDbType.Bit sends False as 0; this single value is what separates Disallow
                    ' from Allow.
                    command.Parameters.Add("@Allow", SqlDbType.Bit).Value = False

                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                connection.Close()
            End Try
        End Sub


        Public Overrides Sub Allow(organizationalPermission As OrganizationalPermission)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Try
                Dim command As SqlClient.SqlCommand
                If organizationalPermission.IsGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Allow_Organizational", connection)
                Else
                    command = New SqlClient.SqlCommand("Permission_User_Allow_Organizational", connection)
                End If

                If command IsNot Nothing Then
                    command.CommandTimeout = 600
                    command.Parameters.Add("@PermissionId", SqlDbType.Int).Value = organizationalPermission.PermissionId
                    command.Parameters.Add("@ChangedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = organizationalPermission.ObjectTableId
                    command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = organizationalPermission.ObjectId
                    command.Parameters.Add("@Allow", SqlDbType.Bit).Value = True

                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                connection.Close()
            End Try
        End Sub


        Public Overrides Sub Allow(allowablePermission As AllowablePermission)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlClient.SqlCommand = Nothing
            Try
                ' User is tested before group. If the object is neither subclass, command stays
                ' Nothing and no call is made.
                If TypeOf allowablePermission Is AllowableUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Allow", connection)
                ElseIf TypeOf allowablePermission Is AllowableGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Allow", connection)
                End If

                If command IsNot Nothing Then
                    command.Parameters.Add("@Id", SqlDbType.Int).Value = allowablePermission.PermissionId
                    command.Parameters.Add("@ChangedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    command.Parameters.Add("@Allow", SqlDbType.Bit).Value = True

                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                connection.Close()
            End Try
        End Sub

        Public Overrides Sub Disallow(allowablePermission As AllowablePermission)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlClient.SqlCommand = Nothing
            Try
                If TypeOf allowablePermission Is AllowableUserPermission Then
                    command = New SqlClient.SqlCommand("Permission_User_Allow", connection)
                ElseIf TypeOf allowablePermission Is AllowableGroupPermission Then
                    command = New SqlClient.SqlCommand("Permission_Group_Allow", connection)
                End If

                If command IsNot Nothing Then
                    command.Parameters.Add("@Id", SqlDbType.Int).Value = allowablePermission.PermissionId
                    command.Parameters.Add("@ChangedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    command.Parameters.Add("@Allow", SqlDbType.Bit).Value = False

                    command.CommandType = CommandType.StoredProcedure
                    connection.Open()
                    command.ExecuteNonQuery()
                End If
            Finally
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Loads one group permission by id through Permission_Group_GetById and returns it as an
        ''' OrganizationalGroupPermission, whatever the row's TableId. It returns Nothing when the
        ''' procedure yields no row; only the first row is read.
        ''' </summary>
        Public Overrides Function LoadGroupPermissionById(permissionId As Integer) As Model.Permission.Permission
            Dim loadedPermission As OrganizationalPermission = Nothing
            Dim dr As PermissionGroupLoadById = Nothing
            Try
                dr = New PermissionGroupLoadById(PermissionGroupLoadById_DR(permissionId))
                If dr.Read Then
                    ' Create takes role, record id, table id and group id in that order, whereas
                    ' the allowable Create calls elsewhere take table id before record id.
                    loadedPermission = OrganizationalGroupPermission.Create(Provider, dr.RoleId, dr.RecordId, dr.TableId, dr.GroupId)
                    ' PermissionId comes from the argument, because the GetById reader exposes no
                    ' Id column.
                    loadedPermission.PermissionId = permissionId

                    ' Resolves to the OrganizationalPermission and PermissionGroupLoadById
                    ' overload. That overload sets Allowed, InheritedFromId and RoleId, then looks
                    ' up the creator's display name.
                    FillProperties(loadedPermission, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return loadedPermission
        End Function

        ''' <summary>
        ''' Loads one user permission by id through Permission_User_GetById. It returns Nothing when
        ''' no row comes back; otherwise it builds an OrganizationalUserPermission from the first
        ''' row.
        ''' </summary>
        Public Overrides Function LoadUserPermissionById(permissionId As Integer) As Model.Permission.Permission
            Dim loadedPermission As OrganizationalPermission = Nothing
            Dim dr As PermissionUserLoadById = Nothing
            Try
                dr = New PermissionUserLoadById(PermissionUserLoadById_DR(permissionId))
                If dr.Read Then
                    ' Built through the constructor and property setters rather than a Create
                    ' factory, unlike the group loader; the values set here are the same ones the
                    ' group loader passes to Create.
                    loadedPermission = New OrganizationalUserPermission(Provider, dr.UserId)
                    loadedPermission.RoleId = dr.RoleId
                    loadedPermission.ObjectId = dr.RecordId
                    loadedPermission.ObjectTableId = dr.TableId
                    loadedPermission.PermissionId = permissionId

                    ' The user overload copies Allowed, InheritedFromId and RoleId but, unlike the
                    ' group overload, performs no creator lookup. CreatedBy_Name and
                    ' CreatedBy_DisplayName are therefore left as the constructor set them.
                    FillProperties(loadedPermission, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return loadedPermission
        End Function

        ''' <summary>
        ''' Lists the permissions on one record, as seen for the given user, via Permission_GetList.
        ''' Each row becomes an organizational or an allowable permission, of group or user kind,
        ''' depending on the row's PermissionType and on whether tableId is one of 1, 2, 3, 4, 5 or
        ''' 21. Any exception inside the Try is caught and discarded, so the caller receives
        ''' whatever rows were collected before it, possibly an empty list.
        ''' </summary>
        Public Overrides Function LoadByUserTableAndRecordId(tableId As Integer, recordId As Integer, userId As Integer) As GartaNiaObjectList(Of Model.Permission.Permission)
            Dim permissionItem As Model.Permission.Permission = Nothing
            Dim dr As PermissionLoadByNodeIdAndType = Nothing
            Dim result As New GartaNiaObjectList(Of Model.Permission.Permission)
            Try
                ' tableId arrives as Integer and is converted implicitly to the TableId parameter
                ' of the helper.
                dr = New PermissionLoadByNodeIdAndType(PermissionLoadByNodeIdAndType_DR(tableId, recordId, userId))
                While dr.Read    'Berechtigung auf ou
                    Select Case dr.PermissionType
                        Case PermissionType.Group
                            ' The listed table ids select organizational permission types, and
                            ' every other id selects allowable ones. For example, tableId 3 yields
                            ' OrganizationalGroupPermission and tableId 7 yields
                            ' AllowableGroupPermission. The organizational Create takes recordId
                            ' before tableId, while the allowable Create takes tableId before
                            ' recordId, so the arguments appear swapped between the branches; keep
                            ' that order when editing.
                            Select Case tableId
                                Case 1, 2, 3, 4, 5, 21
                                    permissionItem = OrganizationalGroupPermission.Create(Provider, dr.RoleId, recordId, tableId, dr.GroupId)
                                Case Else
                                    permissionItem = AllowableGroupPermission.Create(Provider, dr.RoleId, tableId, recordId, dr.GroupId)
                            End Select

                        Case PermissionType.User
                            Select Case tableId
                                Case 1, 2, 3, 4, 5, 21
                                    permissionItem = OrganizationalUserPermission.Create(Provider, dr.RoleId, recordId, tableId, dr.UserId)
                                Case Else
                                    permissionItem = AllowableUserPermission.Create(Provider, dr.RoleId, tableId, recordId, dr.UserId)
                            End Select
                    End Select

                    ' Both allowable casts resolve to the FillProperties overload taking
                    ' AllowablePermission and PermissionLoadByNodeIdAndType. The organizational
                    ' cast resolves to the OrganizationalPermission overload, which also sets
                    ' InheritedFromId and translates every InheritedName.
                    If TypeOf permissionItem Is OrganizationalPermission Then
                        FillProperties(DirectCast(permissionItem, OrganizationalPermission), dr)
                    ElseIf TypeOf permissionItem Is AllowableGroupPermission Then
                        FillProperties(DirectCast(permissionItem, AllowableGroupPermission), dr)
                    ElseIf TypeOf permissionItem Is AllowableUserPermission Then
                        FillProperties(DirectCast(permissionItem, AllowableUserPermission), dr)
                    End If

                    ' The UI-related properties are set only on models that implement these
                    ' interfaces, so the same row can populate different properties depending on
                    ' the type chosen above.
                    If TypeOf permissionItem Is IShowPermissionOnUI Then
                        DirectCast(permissionItem, IShowPermissionOnUI).DisabledGroupOrUser = dr.DisabledGroupOrUser
                    End If
                    If TypeOf permissionItem Is IShowUserPermissionOnUI Then
                        ' UserType and UserAccessRelation come from the row as plain integers. A
                        ' value not defined in the target enum is skipped, leaving the model's
                        ' property at whatever value it already had.
                        If [Enum].IsDefined(GetType(UserType), dr.UserType) Then
                            DirectCast(permissionItem, IShowUserPermissionOnUI).UserType = dr.UserType
                        End If
                        If [Enum].IsDefined(GetType(UserAccessRelation), dr.UserAccessRelation) Then
                            DirectCast(permissionItem, IShowUserPermissionOnUI).AccessRelation = dr.UserAccessRelation
                        End If
                        DirectCast(permissionItem, IShowUserPermissionOnUI).IsUserHidden = dr.IsUserHidden
                        ' Only SynchronizeSource values above 1 count as synchronized: 0 or 1 give
                        ' False, 2 or more give True. Group models receive the raw
                        ' SynchronizeSource instead.
                        DirectCast(permissionItem, IShowUserPermissionOnUI).IsSynchronizedUser = dr.SynchronizeSource > 1
                    End If

                    ' IsLocal receives the integer isLocal column as read; Visual Basic converts
                    ' it implicitly to whatever type the property has.
                    If TypeOf permissionItem Is IShowGroupPermissionOnUI Then
                        DirectCast(permissionItem, IShowGroupPermissionOnUI).IsLocal = dr.isLocal
                    End If

                    If TypeOf permissionItem Is IShowGroupPermissionOnUI Then
                        DirectCast(permissionItem, IShowGroupPermissionOnUI).SynchronizeSource = dr.SynchronizeSource
                    End If

                    ' permissionItem is added once per row, after all of its properties have been
                    ' set.
                    result.Add(permissionItem)
                End While
            Catch ex As Exception

            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Load permissions of the current user only!!
        ''' </summary>
        Public Overrides Function LoadByNodeIdAndType(nodeId As Integer, nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Permission.Permission)
            Dim permissionItem As Model.Permission.Permission = Nothing
            Dim dr As PermissionLoadByNodeIdAndType = Nothing
            ' The node type is turned into a table id first, so that the
            ' organizational-or-allowable decision below uses the same id list as
            ' LoadByUserTableAndRecordId.
            Dim nodeTableId As Enums.TableId = Enums.Convert.NodeTypeToTableId(nodeType, True)
            Dim result As New GartaNiaObjectList(Of Model.Permission.Permission)
            ' Exceptions raised while opening or reading are caught and dropped, so an error
            ' yields a partial or empty list rather than an exception.
            Try
                ' The user id is always Provider.UserId, which is why this overload describes only
                ' the acting user's view. Use LoadByUserTableAndRecordId to pass any other user
                ' explicitly.
                dr = New PermissionLoadByNodeIdAndType(PermissionLoadByNodeIdAndType_DR(nodeTableId, nodeId, Provider.UserId))

                ' The row handling matches LoadByUserTableAndRecordId, with nodeId and nodeTableId
                ' in place of recordId and tableId. A change to one loop normally needs the same
                ' change in the other.
                While dr.Read    'Berechtigung auf ou
                    Select Case dr.PermissionType
                        Case PermissionType.Group
                            ' Organizational Create takes nodeId before nodeTableId; allowable
                            ' Create takes them the other way round.
                            Select Case nodeTableId
                                Case 1, 2, 3, 4, 5, 21
                                    permissionItem = OrganizationalGroupPermission.Create(Provider, dr.RoleId, nodeId, nodeTableId, dr.GroupId)
                                Case Else
                                    permissionItem = AllowableGroupPermission.Create(Provider, dr.RoleId, nodeTableId, nodeId, dr.GroupId)
                            End Select

                        Case PermissionType.User
                            Select Case nodeTableId
                                Case 1, 2, 3, 4, 5, 21
                                    permissionItem = OrganizationalUserPermission.Create(Provider, dr.RoleId, nodeId, nodeTableId, dr.UserId)
                                Case Else
                                    permissionItem = AllowableUserPermission.Create(Provider, dr.RoleId, nodeTableId, nodeId, dr.UserId)
                            End Select
                    End Select

                    If TypeOf permissionItem Is OrganizationalPermission Then
                        FillProperties(DirectCast(permissionItem, OrganizationalPermission), dr)
                    ElseIf TypeOf permissionItem Is AllowableGroupPermission Then
                        FillProperties(DirectCast(permissionItem, AllowableGroupPermission), dr)
                    ElseIf TypeOf permissionItem Is AllowableUserPermission Then
                        FillProperties(DirectCast(permissionItem, AllowableUserPermission), dr)
                    End If

                    If TypeOf permissionItem Is IShowPermissionOnUI Then
                        DirectCast(permissionItem, IShowPermissionOnUI).DisabledGroupOrUser = dr.DisabledGroupOrUser
                    End If

                    If TypeOf permissionItem Is IShowUserPermissionOnUI Then
                        If [Enum].IsDefined(GetType(UserType), dr.UserType) Then
                            DirectCast(permissionItem, IShowUserPermissionOnUI).UserType = dr.UserType
                        End If
                        If [Enum].IsDefined(GetType(UserAccessRelation), dr.UserAccessRelation) Then
                            DirectCast(permissionItem, IShowUserPermissionOnUI).AccessRelation = dr.UserAccessRelation
                        End If
                        DirectCast(permissionItem, IShowUserPermissionOnUI).IsUserHidden = dr.IsUserHidden
                        DirectCast(permissionItem, IShowUserPermissionOnUI).IsSynchronizedUser = dr.SynchronizeSource > 1
                    End If

                    If TypeOf permissionItem Is IShowGroupPermissionOnUI Then
                        DirectCast(permissionItem, IShowGroupPermissionOnUI).IsLocal = dr.isLocal
                    End If

                    If TypeOf permissionItem Is IShowGroupPermissionOnUI Then
                        DirectCast(permissionItem, IShowGroupPermissionOnUI).SynchronizeSource = dr.SynchronizeSource
                    End If

                    result.Add(permissionItem)
                End While
            Catch ex As Exception

            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Copies creation data and the allow flag from a user GetById row onto an allowable user
        ''' permission, then looks up the creator. CreatedBy_Name is reset to empty before it is
        ''' handed to the lookup.
        ''' </summary>
        Private Sub FillProperties(ObjectData As AllowableUserPermission, dr As PermissionUserLoadById)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Allowed = dr.Allow
            ObjectData.CreatedBy_Name = String.Empty

            Dim cUserInformation As GartaNia.Fundamentals.Model.Users.UserInformation
            ' The creator is looked up by id through UserInformation.LoadById. The display name is
            ' copied only when a user is found, so a missing creator leaves CreatedBy_DisplayName
            ' unchanged.
            cUserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, ObjectData.CreatedBy_Name)
            If cUserInformation IsNot Nothing Then ObjectData.CreatedBy_DisplayName = cUserInformation.DisplayName
        End Sub

        ''' <summary>
        ''' Group counterpart of the overload above; here Allowed is derived from the integer Allow
        ''' column.
        ''' </summary>
        Private Sub FillProperties(ObjectData As AllowableGroupPermission, dr As PermissionGroupLoadById)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ' The group GetById wrapper exposes Allow as Integer, so it is compared with 1: a
            ' value of 1 gives True, and 0 or any other value gives False. The user wrapper reads
            ' the same column with GetBoolean.
            ObjectData.Allowed = dr.Allow = 1
            ObjectData.CreatedBy_Name = String.Empty
            ' Expects LoadById to return a user for dr.CreatedBy, because DisplayName is read from
            ' its result directly.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, ObjectData.CreatedBy_Name).DisplayName
        End Sub

        ''' <summary>
        ''' Fills an allowable permission from a Permission_GetList row. It copies identity,
        ''' creation data, the allow and explicit flags, the inheritance details, the holder's name
        ''' and the role name, then the creator's display name.
        ''' </summary>
        Private Sub FillProperties(ObjectData As AllowablePermission, dr As PermissionLoadByNodeIdAndType)
            ObjectData.PermissionId = dr.Id
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Allowed = dr.Allow
            ObjectData.Explicit = dr.Explicit
            ObjectData.IsInherited = dr.IsInherited
            ObjectData.InheritedName = dr.InheritedName
            ObjectData.InheritedType = dr.InheritedType
            ' Only inherited type 22 with one of these three names has its InheritedName passed
            ' through Label.GetLabel; any other inherited name is shown as stored. The
            ' organizational overload translates every name instead.
            If ObjectData.InheritedType = 22 AndAlso (ObjectData.InheritedName = "@General_Global" OrElse ObjectData.InheritedName = "@General_MailTemplates" OrElse ObjectData.InheritedName = "@General_ReportTemplates") Then
                ObjectData.InheritedName = GartaNia.Fundamentals.Label.GetLabel(ObjectData.InheritedName, DatabaseProvider)
            End If
            ObjectData.Name = dr.Name
            ObjectData.RoleName = dr.RoleName
            ObjectData.CreatedBy_Name = String.Empty
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, ObjectData.CreatedBy_Name).DisplayName
        End Sub

        ''' <summary>
        ''' Used by LoadGroupPermissionById. It sets Allowed from the integer Allow column (1 gives
        ''' True), then the inheritance source and the role, then resolves the creator's display
        ''' name. Created and CreatedBy are not copied.
        ''' </summary>
        Private Sub FillProperties(ObjectData As OrganizationalPermission, dr As PermissionGroupLoadById)
            ObjectData.Allowed = dr.Allow = 1
            ObjectData.InheritedFromId = dr.InheritedId
            ObjectData.RoleId = dr.RoleId
            ObjectData.CreatedBy_Name = String.Empty
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, ObjectData.CreatedBy_Name).DisplayName
        End Sub

        ''' <summary>
        ''' Used by LoadUserPermissionById; it copies only Allowed, InheritedFromId and RoleId.
        ''' Creation data and creator names are left unfilled.
        ''' </summary>
        Private Sub FillProperties(ObjectData As OrganizationalPermission, dr As PermissionUserLoadById)
            ObjectData.Allowed = dr.Allow
            ObjectData.InheritedFromId = dr.InheritedId
            ObjectData.RoleId = dr.RoleId
        End Sub

        ''' <summary>
        ''' Organizational counterpart of the Permission_GetList overload; in addition to the shared
        ''' fields, it copies InheritedFromId.
        ''' </summary>
        Private Sub FillProperties(ObjectData As OrganizationalPermission, dr As PermissionLoadByNodeIdAndType)
            ObjectData.PermissionId = dr.Id
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Allowed = dr.Allow
            ObjectData.Explicit = dr.Explicit
            ObjectData.IsInherited = dr.IsInherited
            ObjectData.InheritedFromId = dr.InheritedFromId
            ' Every InheritedName goes through Label.GetLabel here, whereas the allowable overload
            ' translates only three specific names.
            ObjectData.InheritedName = GartaNia.Fundamentals.Label.GetLabel(dr.InheritedName, DatabaseProvider)
            ObjectData.InheritedType = dr.InheritedType
            ObjectData.Name = dr.Name
            ObjectData.RoleName = dr.RoleName
            ObjectData.CreatedBy_Name = String.Empty

            Dim cUserInformation As GartaNia.Fundamentals.Model.Users.UserInformation
            cUserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, ObjectData.CreatedBy_Name)
            ' Guarded like the user GetById overload: the display name stays unchanged when no
            ' user is found.
            If cUserInformation IsNot Nothing Then ObjectData.CreatedBy_DisplayName = cUserInformation.DisplayName
        End Sub

        Private Function PermissionGroupLoadById_DR(roleId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_Group_GetById", connection)

            command.Parameters.Add("@Id", SqlDbType.Int).Value = roleId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            ' With CloseConnection, the connection opened here closes when the returned reader
            ' closes. The helper never closes it itself, so every caller must close the wrapper.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' User counterpart that runs Permission_User_GetById; again the permission id arrives in
        ''' roleId.
        ''' </summary>
        Private Function PermissionUserLoadById_DR(roleId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_User_GetById", connection)

            command.Parameters.Add("@Id", SqlDbType.Int).Value = roleId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Shared by LoadPermission and LoadPermissionOnRoot. tableId is sent as its integer value
        ''' and isRoot as a bit, the only input that differs between the two callers.
        ''' </summary>
        Private Function LoadPermission_DR(tableId As TableId, recordId As Integer, UserId As Integer, isRoot As Boolean) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_GetFunctions", connection)

            command.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            command.Parameters.Add("@isRoot", SqlDbType.Bit).Value = isRoot
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Private Function PermissionLoadForNode_DR(tableId As TableId, recordId As Integer, UserId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_GetFunctionsForNode", connection)

            command.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Backs both list loaders. The result must contain every column that
        ''' PermissionLoadByNodeIdAndType resolves, or the ordinal lookup throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Private Function PermissionLoadByNodeIdAndType_DR(tableId As TableId, recordId As Integer, userId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_GetList", connection)

            command.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
            command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        'Get user roles as permissions table from ou
        Public Overrides Function GetUserRoles(userId As Integer) As GartaNiaObjectList(Of Model.Permission.Permission)
            ' Lists the roles held by a user through Permission_GetUserRoles, as
            ' AllowableUserPermission objects. Every item gets the table id derived from NodeType,
            ' record id 0, the user's id, and the user's UserName as its Name; the role data comes
            ' from the row. Exceptions inside the Try are swallowed, so a failure returns the
            ' items gathered so far.
            Dim dr As GetUserRolesLoad = Nothing
            Dim nodeTyp As NodeType = NodeType       'Here: ou or ordn
            Dim nodeTableId As Enums.TableId = Enums.Convert.NodeTypeToTableId(nodeTyp, True)

            ' The user is loaded once, before the loop, so every row shares the same UserName.
            Dim cUser As GartaNia.Fundamentals.Model.Users.User = GartaNia.Fundamentals.Model.Users.User.LoadById(Provider, userId, False, False)
            Dim result As New GartaNiaObjectList(Of Model.Permission.Permission)

            Try
                dr = New GetUserRolesLoad(GetUserRoles_DR(userId))
                While dr.Read
                    Dim objData As AllowableUserPermission
                    ' Create receives the row's PermissionId in the position the other callers use
                    ' for the role; FillProperties then sets RoleId and PermissionId from the
                    ' row's own columns.
                    objData = AllowableUserPermission.Create(Provider, dr.PermissionId, nodeTableId, 0, userId)
                    FillProperties(objData, dr)
                    ' UserId and Name are set after FillProperties, from the method's inputs
                    ' rather than from the row.
                    objData.UserId = userId
                    objData.Name = cUser.UserName
                    result.Add(objData)
                End While
            Catch ex As Exception

            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Maps a Permission_GetUserRoles row. Allowed is set to True for every row, because the
        ''' row carries no allow column. CreatedBy_DisplayName receives the row's UserName column,
        ''' and NestedFromGroup receives the PermissionFromGroup flag.
        ''' </summary>
        Private Sub FillProperties(ObjectData As AllowableUserPermission, dr As GetUserRolesLoad)
            ObjectData.Created = dr.Created
            ObjectData.RoleName = dr.Name
            ObjectData.PermissionId = dr.PermissionId
            ObjectData.Allowed = True
            ObjectData.CreatedBy_DisplayName = dr.UserName
            ObjectData.NestedFromGroup = dr.PermissionFromGroup
            ObjectData.RoleId = dr.RoleId
        End Sub

        Private Function GetUserRoles_DR(UserId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_GetUserRoles", connection)

            command.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Asks Permission_IsObjectDisconnected about one object and returns the procedure's return
        ''' value as a Boolean.
        ''' </summary>
        Public Overrides Function IsObjectDisconnected(objectId As Integer, objectTableId As TableId) As Boolean
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_IsObjectDisconnected", connection)

            command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = CInt(objectTableId)
            command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = objectId
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()

            ' The return value is read after the connection is closed, which works because the
            ' parameter keeps its value on the command. CBool turns 0 into False and any other
            ' integer, for example 1, into True.
            Dim isDisconnected As Boolean = CBool(command.Parameters("@ReturnId").Value)
            connection.Dispose()
            Return isDisconnected
        End Function

        ''' <summary>
        ''' Calls Permission_Disconnect for the object on behalf of the provider's user. It uses the
        ''' decuple-timeout connection string and a 600-second command timeout, like the
        ''' organizational writes.
        ''' </summary>
        Public Overrides Sub Disconnect(objectId As Integer, objectTableId As TableId)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim command As New SqlClient.SqlCommand("Permission_Disconnect", connection) With {.CommandTimeout = 600}

            command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = CInt(objectTableId)
            command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = objectId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
            connection.Dispose()
        End Sub

        ''' <summary>
        ''' Counterpart of Disconnect through Permission_Connect; it uses the plain connection
        ''' string and the default command timeout.
        ''' </summary>
        Public Overrides Sub Connect(objectId As Integer, objectTableId As TableId)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("Permission_Connect", connection)

            command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = CInt(objectTableId)
            command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = objectId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
            connection.Dispose()
        End Sub

        ''' <summary>
        ''' Calls Permission_Unroot with the same parameters and the same extended timeouts as
        ''' Disconnect.
        ''' </summary>
        Public Overrides Sub Unroot(objectId As Integer, objectTableId As TableId)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim command As New SqlClient.SqlCommand("Permission_Unroot", connection) With {.CommandTimeout = 600}

            command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = CInt(objectTableId)
            command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = objectId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
            connection.Dispose()
        End Sub

        ''' <summary>
        ''' Loads the node that acts as an object's permission root through
        ''' GartaNiaObject_LoadPermissionRoot and returns a NodeBase subclass chosen by the row's
        ''' NodeType. Each row builds a fresh node, so with several rows only the last one is
        ''' returned; with no rows the result is Nothing.
        ''' </summary>
        Public Overrides Function LoadPermissionRootForObject(objectId As Integer, objectTableId As TableId) As Model.Nodes.NodeBase
            Dim node As Model.Nodes.NodeBase = Nothing
            Dim dr As LoadPermissionRoot = Nothing
            Try
                dr = New LoadPermissionRoot(LoadPermissionRoot_DR(objectId, objectTableId))
                While dr.Read
                    ' NodeType arrives as an integer and is cast to the enum. Two of the branches
                    ' below match literal values instead of named members.
                    Dim objectNodeType As NodeType = CType(dr.NodeType, NodeType)
                    Select Case objectNodeType
                        Case NodeType.File
                            node = New Model.Nodes.File(DatabaseProvider)
                            Dim fileNode As Model.Nodes.File = DirectCast(node, Model.Nodes.File)
                            fileNode.FileTypeId = dr.TypeId
                            fileNode.Status = dr.Status
                            fileNode.DisplayNamePattern = dr.DisplayNamePattern
                            fileNode.Title = dr.Name
                            fileNode.Number = dr.Number
                            fileNode.FileId = dr.FileId
                        Case NodeType.FileFolder
                            node = New Model.Nodes.FileFolder(DatabaseProvider)
                            Dim fileFolderNode As Model.Nodes.FileFolder = DirectCast(node, Model.Nodes.FileFolder)
                            ' In Visual Basic, CInt of a Boolean gives -1 for True and 0 for
                            ' False, so FolderType receives the FolderTypes value -1 or 0.
                            fileFolderNode.FolderType = CType(CInt(dr.IsImageFolder), Model.FileFolder.FolderTypes)
                            fileFolderNode.FileId = dr.FileId
                            fileFolderNode.FileStatusId = dr.Status
                            fileFolderNode.HasChildDocuments = dr.HasDocumentsOrDocumentShortCuts
                        Case NodeType.OU
                            node = New Model.Nodes.OU(DatabaseProvider)
                        Case NodeType.OUFolder
                            node = New Model.Nodes.OUFolder(DatabaseProvider)
                            DirectCast(node, Model.Nodes.OUFolder).OUID = dr.OUId
                        Case 104
                            node = New Model.Nodes.FormFolder(DatabaseProvider)
                            Dim formFolderNode As Model.Nodes.FormFolder = DirectCast(node, Model.Nodes.FormFolder)
                            formFolderNode.FileId = dr.FileId
                            formFolderNode.FileStatusId = dr.Status
                        Case NodeType.Document
                            node = New Model.Nodes.Document(DatabaseProvider)
                            Dim documentNode As Model.Nodes.Document = DirectCast(node, Model.Nodes.Document)
                            documentNode.Extension = dr.Extension
                            documentNode.FileId = dr.FileId
                            documentNode.Status = dr.Status
                        Case 40
                            node = New Model.Nodes.FileTypeFolder(DatabaseProvider)
                    End Select

                    ' These common properties are set after the Select for every node type,
                    ' overwriting any per-type value of the same name.
                    node.Id = dr.Id
                    If objectNodeType = NodeType.File Then
                        ' File nodes get a name composed by OUItemNameFormatter.GetFileName from
                        ' the name and number, with an empty third argument; all other types use
                        ' the raw Name column.
                        node.Name = Model.HierachyItems.Organization.OUItemNameFormatter.GetFileName(dr.Name, dr.Number, "")
                    Else
                        node.Name = dr.Name
                    End If
                    node.Parent = dr.RefNodeId
                    ' The parent's type is cast from the integer RefNodeType column in the same
                    ' way as NodeType.
                    node.ParentNodeType = CType(dr.RefNodeType, NodeType)
                    node.ToolTip = ""
                    node.Description = dr.Description
                End While
            Finally
                dr.Close()
            End Try
            Return node
        End Function

        ''' <summary>
        ''' Backs LoadPermissionRootForObject; its result must include every column that the
        ''' LoadPermissionRoot wrapper resolves.
        ''' </summary>
        Private Function LoadPermissionRoot_DR(objectId As Integer, objectTableId As TableId) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("GartaNiaObject_LoadPermissionRoot", connection)

            command.Parameters.Add("@ObjectTableId", SqlDbType.Int).Value = CInt(objectTableId)
            command.Parameters.Add("@ObjectRecordId", SqlDbType.Int).Value = objectId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view of a Permission_Group_GetById row. Its Integer fields hold column ordinals,
        ''' not column values, and each property reads the current row at its ordinal.
        ''' </summary>
        Private Class PermissionGroupLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _GroupId As Integer
            Dim _RoleId As Integer
            Dim _TableId As Integer
            Dim _RecordId As Integer
            Dim _Allow As Integer
            Dim _Created As Integer
            Dim _CreatedBy As Integer
            Dim _InheritedId As Integer

            ''' <summary>
            ''' Positions are resolved by column name, so the procedure may reorder its columns, but
            ''' every name listed must be present. A missing name makes SqlDataReader.GetOrdinal
            ''' throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _GroupId = SQLDataReader.GetOrdinal("GroupId")
                _RoleId = SQLDataReader.GetOrdinal("RoleId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Allow = SQLDataReader.GetOrdinal("Allow")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _InheritedId = SQLDataReader.GetOrdinal("InheritedId")
            End Sub

            Public ReadOnly Property GroupId As Integer
                Get
                    Return GetInteger(_GroupId)
                End Get
            End Property

            Public ReadOnly Property RoleId As Integer
                Get
                    Return GetInteger(_RoleId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GetInteger(_RecordId)
                End Get
            End Property

            ''' <summary>
            ''' Allow is exposed as Integer here, which is why the group FillProperties overloads
            ''' compare it with 1.
            ''' </summary>
            Public ReadOnly Property Allow As Integer
                Get
                    Return GetInteger(_Allow)
                End Get
            End Property

            ''' <summary>
            ''' _Created is declared Integer, like every field here, because it stores an ordinal;
            ''' the DateTime comes from GetDateTime.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property InheritedId As Integer
                Get
                    Return GetInteger(_InheritedId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a Permission_User_GetById row. It uses the same ordinal scheme as the
        ''' group wrapper, with UserId in place of GroupId.
        ''' </summary>
        Private Class PermissionUserLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Dim _UserId As Integer
            Dim _RoleId As Integer
            Dim _TableId As Integer
            Dim _RecordId As Integer
            Dim _Allow As Integer
            Dim _Created As Integer
            Dim _CreatedBy As Integer
            Dim _InheritedId As Integer

            Protected Overrides Sub GetOrdinal()
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _RoleId = SQLDataReader.GetOrdinal("RoleId")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")
                _Allow = SQLDataReader.GetOrdinal("Allow")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _InheritedId = SQLDataReader.GetOrdinal("InheritedId")
            End Sub

            Public ReadOnly Property UserId As Integer
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property RoleId As Integer
                Get
                    Return GetInteger(_RoleId)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GetInteger(_RecordId)
                End Get
            End Property

            ''' <summary>
            ''' Unlike the group wrapper, this one reads Allow with GetBoolean, so callers assign it
            ''' to Allowed directly.
            ''' </summary>
            Public ReadOnly Property Allow As Boolean
                Get
                    Return GetBoolean(_Allow)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property InheritedId As Integer
                Get
                    Return GetInteger(_InheritedId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reader over Permission_GetFunctions exposing only the FunctionId column, which
        ''' LoadPermission and LoadPermissionOnRoot use as table keys.
        ''' </summary>
        Private Class PermissionLoad
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _FunctionId As Integer
            Protected Overrides Sub GetOrdinal()
                _FunctionId = SQLDataReader.GetOrdinal("FunctionId")
            End Sub
            Public ReadOnly Property FunctionId() As Integer
                Get
                    Return GetInteger(_FunctionId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same shape as PermissionLoad, over Permission_GetFunctionsForNode; the two are separate
        ''' types although their code matches.
        ''' </summary>
        Private Class PermissionLoadForNode
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _FunctionId As Integer
            Protected Overrides Sub GetOrdinal()
                _FunctionId = SQLDataReader.GetOrdinal("FunctionId")
            End Sub
            Public ReadOnly Property FunctionId() As Integer
                Get
                    Return GetInteger(_FunctionId)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a Permission_GetList row, shared by LoadByUserTableAndRecordId and
        ''' LoadByNodeIdAndType. It serves both group and user rows, so GroupId and UserId ordinals
        ''' are both resolved.
        ''' </summary>
        Private Class PermissionLoadByNodeIdAndType
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _Id As Integer
            Dim _Created As Integer
            Dim _CreatedBy As Integer
            Dim _Allow As Integer
            Dim _Explicit As Integer
            Dim _GroupId As Integer
            Dim _UserId As Integer
            Dim _Name As Integer
            Dim _RoleId As Integer
            Dim _RoleName As Integer
            Dim _IsInherited As Integer
            Dim _InheritedFromId As Integer
            Dim _InheritedName As Integer
            Dim _InheritedType As Integer
            Dim _PermissionType As Integer
            Dim _DisabledGroupOrUser As Integer
            Dim _IsUserHidden As Integer
            Dim _UserType As Integer
            Dim _IsLocal As Integer
            Dim _SynchronizeSource As Integer
            Dim _UserAccessRelation As Integer
            ''' <summary>
            ''' InheritedFromId is resolved last, after the UI columns; because the lookups go by
            ''' name, this order has no effect.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Allow = SQLDataReader.GetOrdinal("Allow")
                _Explicit = SQLDataReader.GetOrdinal("Explicit")
                _GroupId = SQLDataReader.GetOrdinal("GroupId")
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _RoleId = SQLDataReader.GetOrdinal("RoleId")
                _RoleName = SQLDataReader.GetOrdinal("RoleName")
                _IsInherited = SQLDataReader.GetOrdinal("IsInherited")
                _InheritedName = SQLDataReader.GetOrdinal("InheritedName")
                _InheritedType = SQLDataReader.GetOrdinal("InheritedType")
                _PermissionType = SQLDataReader.GetOrdinal("PermissionType")
                _DisabledGroupOrUser = SQLDataReader.GetOrdinal("DisabledGroupOrUser")
                _IsUserHidden = SQLDataReader.GetOrdinal("IsUserHidden")
                _UserType = SQLDataReader.GetOrdinal("UserType")
                _IsLocal = SQLDataReader.GetOrdinal("IsLocal")
                _SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
                _UserAccessRelation = SQLDataReader.GetOrdinal("UserAccessRelation")
                _InheritedFromId = SQLDataReader.GetOrdinal("InheritedFromId")
            End Sub
            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property Allow() As Boolean
                Get
                    Return GetBoolean(_Allow)
                End Get
            End Property
            Public ReadOnly Property Explicit() As Boolean
                Get
                    Return GetBoolean(_Explicit)
                End Get
            End Property
            Public ReadOnly Property GroupId() As Integer
                Get
                    Return GetInteger(_GroupId)
                End Get
            End Property
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property RoleId() As Integer
                Get
                    Return GetInteger(_RoleId)
                End Get
            End Property
            Public ReadOnly Property RoleName() As String
                Get
                    Return GetString(_RoleName)
                End Get
            End Property
            Public ReadOnly Property IsInherited() As Boolean
                Get
                    Return GetBoolean(_IsInherited)
                End Get
            End Property
            Public ReadOnly Property InheritedFromId() As Integer
                Get
                    Return GetInteger(_InheritedFromId)
                End Get
            End Property
            Public ReadOnly Property InheritedName() As String
                Get
                    Return GetString(_InheritedName)
                End Get
            End Property
            Public ReadOnly Property InheritedType() As Integer
                Get
                    Return GetInteger(_InheritedType)
                End Get
            End Property
            ''' <summary>
            ''' Returned as Integer and compared by the loaders with the Group and User members of
            ''' the PermissionType enum.
            ''' </summary>
            Public ReadOnly Property PermissionType() As Integer
                Get
                    Return GetInteger(_PermissionType)
                End Get
            End Property
            Public ReadOnly Property DisabledGroupOrUser() As Boolean
                Get
                    Return GetBoolean(_DisabledGroupOrUser)
                End Get
            End Property
            Public ReadOnly Property IsUserHidden() As Boolean
                Get
                    Return GetBoolean(_IsUserHidden)
                End Get
            End Property
            Public ReadOnly Property UserType() As Integer
                Get
                    Return GetInteger(_UserType)
                End Get
            End Property
            ''' <summary>
            ''' The lower-case isLocal returns the raw Integer, which the loaders assign to IsLocal
            ''' on group UI models.
            ''' </summary>
            Public ReadOnly Property isLocal() As Integer
                Get
                    Return GetInteger(_IsLocal)
                End Get
            End Property
            ''' <summary>
            ''' Feeds two things: the raw value for group models and the greater-than-1 test for
            ''' user models.
            ''' </summary>
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GetInteger(_SynchronizeSource)
                End Get
            End Property
            Public ReadOnly Property UserAccessRelation() As Integer
                Get
                    Return GetInteger(_UserAccessRelation)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of a Permission_GetUserRoles row, used only by GetUserRoles.
        ''' </summary>
        Private Class GetUserRolesLoad
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Dim _PermissionId As Integer
            Dim _Name As Integer
            Dim _Created As Integer
            Dim _UserName As Integer
            Dim _PermissionFromGroup As Integer
            Dim _RoleId As Integer
            Protected Overrides Sub GetOrdinal()
                ' The property named PermissionId reads the column named Id.
                _PermissionId = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Created = SQLDataReader.GetOrdinal("Created")
                _UserName = SQLDataReader.GetOrdinal("UserName")
                _PermissionFromGroup = SQLDataReader.GetOrdinal("PermissionFromGroup")
                _RoleId = SQLDataReader.GetOrdinal("RoleId")
            End Sub
            Public ReadOnly Property PermissionId() As Integer
                Get
                    Return GetInteger(_PermissionId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property UserName() As String
                Get
                    Return GetString(_UserName)
                End Get
            End Property
            ''' <summary>
            ''' Becomes NestedFromGroup on the model built by GetUserRoles.
            ''' </summary>
            Public ReadOnly Property PermissionFromGroup() As Boolean
                Get
                    Return GetBoolean(_PermissionFromGroup)
                End Get
            End Property
            Public ReadOnly Property RoleId() As Integer
                Get
                    Return GetInteger(_RoleId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' This wraps GartaNiaObject_LoadPermissionRoot. An ordinal is looked up for every column
        ''' listed, so the procedure must return all eighteen, including those that no property of
        ''' this method reads.
        ''' </summary>
        Private Class LoadPermissionRoot
            Inherits Database.Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Each field stores the position that GetOrdinal found for the column of the same
            ''' name.
            ''' </summary>
            Dim _Id As Integer
            Dim _Name As Integer
            Dim _NodeType As Integer
            Dim _RefNodeId As Integer
            Dim _RefNodeType As Integer
            Dim _IsImageFolder As Integer
            Dim _Extension As Integer
            Dim _FileId As Integer
            Dim _OUId As Integer
            Dim _Number As Integer
            Dim _TypeId As Integer
            Dim _DisplayNamePattern As Integer
            Dim _Status As Integer
            Dim _Description As Integer
            Dim _HasDocumentsOrDocumentShortCuts As Integer
            Dim _PermissionRootRecordId As Integer
            Dim _PermissionRootTableId As Integer
            Dim _PermissionsDisconnected As Integer

            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _RefNodeType = SQLDataReader.GetOrdinal("RefNodeType")
                _IsImageFolder = SQLDataReader.GetOrdinal("IsImageFolder")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _OUId = SQLDataReader.GetOrdinal("OUId")
                _Number = SQLDataReader.GetOrdinal("Number")
                _TypeId = SQLDataReader.GetOrdinal("TypeId")
                _DisplayNamePattern = SQLDataReader.GetOrdinal("DisplayNamePattern")
                _Status = SQLDataReader.GetOrdinal("Status")
                _Description = SQLDataReader.GetOrdinal("Description")
                _HasDocumentsOrDocumentShortCuts = SQLDataReader.GetOrdinal("HasDocumentsOrDocumentShortCuts")
                _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
            End Sub
            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property
            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property
            Public ReadOnly Property RefNodeType() As Integer
                Get
                    Return GetInteger(_RefNodeType)
                End Get
            End Property
            Public ReadOnly Property IsImageFolder() As Boolean
                Get
                    Return GetBoolean(_IsImageFolder)
                End Get
            End Property
            Public ReadOnly Property Extension() As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property OUId() As Integer
                Get
                    Return GetInteger(_OUId)
                End Get
            End Property
            ''' <summary>
            ''' Number is a String, passed to OUItemNameFormatter.GetFileName together with Name for
            ''' file nodes and also copied to the file node's Number.
            ''' </summary>
            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property
            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property DisplayNamePattern() As String
                Get
                    Return GetString(_DisplayNamePattern)
                End Get
            End Property
            Public ReadOnly Property Status() As Integer
                Get
                    Return GetInteger(_Status)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property HasDocumentsOrDocumentShortCuts() As Boolean
                Get
                    Return GetBoolean(_HasDocumentsOrDocumentShortCuts)
                End Get
            End Property
            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GetInteger(_PermissionRootRecordId)
                End Get
            End Property
            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GetInteger(_PermissionRootTableId)
                End Get
            End Property
            Public ReadOnly Property PermissionsDisconnected() As Boolean
                Get
                    Return GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

        End Class

    End Class
End Namespace
