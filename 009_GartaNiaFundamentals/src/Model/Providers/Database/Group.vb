' Loads, saves and deletes user groups for the database-backed provider by calling SQL Server
' stored procedures and mapping their rows onto Users.Group objects. Every loader follows one
' path: a private _DR helper opens a connection and returns a reader that owns it, a nested
' wrapper class resolves the result's column positions, and a FillProperties overload chosen by
' that wrapper's type copies each row into a new Group. A Finally then closes the wrapper. Write
' and check methods each open their own connection for one procedure and read any return or output
' value once it has run. Calls share no connection or transaction; the only shared state is the
' provider handed to the constructor.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	''' <summary>
	''' Database implementation of the users group provider. It overrides the base operations and
	''' adds synchronization helpers (flag resets, old-relation cleanup, lookups by Sid or name)
	''' that exist only on this class, so callers must hold this concrete type to reach them.
	''' </summary>
	Public Class Group
		Inherits Providers.Users.Group

		''' <summary>
		''' Hands the provider to the base class, which exposes it as Me.Provider; DatabaseProvider
		''' recovers the concrete type from there for connection strings, user ids and new Group
		''' instances.
		''' </summary>
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Casts the base provider back to this namespace's Provider on every access. The cast
		''' matches the type the constructor accepts, and it gives each method ConnectionString,
		''' UserId and CurrentUser.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Runs the search procedure with a record id string, query text and optional parent group,
		''' and returns one Group per row filled from the eleven columns the search result carries.
		''' The default parentGroupId of -1 is sent to the procedure unchanged, and the procedure
		''' decides how to read it. An empty result gives an empty list, not Nothing.
		''' </summary>
		Public Overrides Function SearchUsingSearchService(recordString As String, searchString As String, Optional parentGroupId As Integer = -1) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim foundIds As New GartaNiaObjectList(Of Integer)
			Dim dr As UserGroupSearchUsingSearchService
			Try
				' The reader is wrapped before the first Read. If the procedure's result lacks any
				' column the wrapper looks up, that lookup throws and is caught below like any SQL
				' error.
				dr = New UserGroupSearchUsingSearchService(Me.UserGroupSearchUsingSearchService_DR(recordString, searchString, parentGroupId))

				' Each Read moves to the next row, and a new Group is built for every row, so the
				' list holds independent objects rather than one reused instance.
				Do While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					myObjectList.Add(ObjectData)
				Loop
			Catch ex As Exception
				' Rethrows any failure, SQL or column lookup, as a plain Exception that carries
				' only the original message. Callers therefore cannot catch SqlException from this
				' method, and the original exception type and stack are not attached.
				Throw New Exception(ex.Message)
			Finally
				' dr is still Nothing when the reader could not be obtained or wrapped. When dr
				' exists, closing it is what releases the connection, because the reader was
				' opened with CloseConnection.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Builds and opens the reader for SearchUsingSearchService. The connection is created here
		''' but not closed on success; ownership passes to the returned reader. Every _DR helper
		''' below repeats this open-then-execute shape.
		''' </summary>
		Private Function UserGroupSearchUsingSearchService_DR(recordIdString As String, stringToSearch As String, Optional ByVal parentGroupId As Integer = -1) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("DtSearchService_SearchUserGroup", cn)
			cm.Parameters.Add("@RecordIdString", SqlDbType.NVarChar).Value = recordIdString
			cm.Parameters.Add("@Query", SqlDbType.NVarChar).Value = stringToSearch
			cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentGroupId
			cm.CommandType = CommandType.StoredProcedure
			' Open sits outside the Try. If it throws, there is nothing open to close, and the
			' exception goes straight to the caller.
			cn.Open()
			Try
				' CloseConnection ties the connection's lifetime to the reader, so one Close by
				' the caller releases both. If ExecuteReader throws, there is no reader to do
				' that, which is why the Catch closes the connection itself before rethrowing.
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Copies a search row onto a Group. The search result has no organizational unit,
		''' security, mail, department or manager columns, so those properties keep whatever a newly
		''' constructed Group holds.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As UserGroupSearchUsingSearchService)
			ObjectData.Description = dr.Description
			' Disabled arrives as an integer and CBool maps it: 0 becomes False, and any other
			' value, for example 1 or -1, becomes True.
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.GroupId
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			' SynchronizeSource is a plain integer in the row and is cast straight to the enum. VB
			' does not check that the number is a named member, so an unlisted value such as 99 is
			' stored as it is rather than rejected.
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			' The Local column feeds GroupType. Save writes GroupType back as @local through CInt,
			' so the two stay consistent as long as GroupTypes keeps its numeric values.
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)
		End Sub

		''' <summary>
		''' Always throws NotImplementedException. On this provider, searches go only through
		''' SearchUsingSearchService, and any call to SearchLike fails at once.
		''' </summary>
		Public Overrides Function SearchLike(searchString As String, Optional parentGroupId As Integer = -1) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Throw New NotImplementedException("Method SearchLike Of Model.Users.Group should not be used on DB Provider")
		End Function

		''' <summary>
		''' Returns the groups the indexing procedure reports, each carrying only id, deleted state,
		''' name, description, email and notes. There is no Catch here, so SQL errors and missing
		''' columns reach the caller unchanged, while the Finally still closes the reader.
		''' </summary>
		Public Overrides Function LoadGroupsNeedsIndexing() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As GroupLoadNeedIndexing
			Try
				dr = New GroupLoadNeedIndexing(Me.GroupLoadNeedIndexing_DR)
				Do While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					' Resolves to the GroupLoadNeedIndexing overload. It is the only filler that
					' sets Deleted, and the only one that leaves Disabled, Sid and the sync fields
					' untouched.
					Me.FillProperties(ObjectData, dr)
					myObjectList.Add(ObjectData)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Returns every row of Group_SelectAll as a fully filled Group, including the
		''' organizational unit, security, mail, department and manager columns. The order is
		''' whatever the procedure returns, and an empty result yields an empty list.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As UserGroupLoadAll
			Try
				dr = New UserGroupLoadAll(Me.UserGroupLoadAll_DR)
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					myObjectList.Add(myObject)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Loads the groups named in groupIdList. The list is one string passed to the procedure
		''' without parsing, so its format is whatever Group_LoadByIdList expects. Rows have the
		''' same shape as LoadAll's but go through LoadByIdListWrapper.
		''' </summary>
		Public Overrides Function LoadByIdList(groupIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As LoadByIdListWrapper
			Try
				dr = New LoadByIdListWrapper(Me.LoadByIdList_DR(groupIdList))
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					myObjectList.Add(myObject)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Same flow as LoadByIdList with a different procedure; Group_LoadWithChildrenByIdList
		''' decides which rows come back. Duplicate ids in the result are not filtered here.
		''' </summary>
		Public Overrides Function LoadWithChildrenByIdList(groupIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As LoadByIdListWrapper
			Try
				dr = New LoadByIdListWrapper(Me.LoadWithChildrenByIdList_DR(groupIdList))
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					myObjectList.Add(myObject)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Returns the group with the given id, or Nothing when the procedure returns no row, so
		''' callers must check for Nothing.
		''' </summary>
		Public Overrides Function LoadById(groupId As Integer) As GartaNia.Fundamentals.Model.Users.Group
			Dim ObjectData As GartaNia.Fundamentals.Model.Users.Group = Nothing
			Dim dr As SelectById
			Dim reader As SqlClient.SqlDataReader = Nothing

			Try
				' The raw reader is kept in its own variable so that the Finally can still close
				' it, and with it the connection, if building the wrapper throws before dr is
				' assigned.
				reader = Me.SelectById_DR(groupId)
				dr = New SelectById(reader)
				' Only the first row is read; any further rows are dropped when the reader closes.
				If dr.Read() Then
					ObjectData = New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
				End If
			Finally
				' Closing the wrapper closes the reader, and the ElseIf covers the case where a
				' reader exists but no wrapper was built. When SelectById_DR itself threw, both
				' are Nothing and that helper has already closed its connection.
				If dr IsNot Nothing Then
					dr.Close()
				ElseIf reader IsNot Nothing Then
					reader.Close()
				End If
			End Try

			Return ObjectData
		End Function

		''' <summary>
		''' Reads the first row of Group_SelectAllUsersGroup through the SelectById wrapper, so that
		''' procedure must return the same sixteen columns as Group_SelectById, including Id.
		''' Returns Nothing when there is no row.
		''' </summary>
		Public Overrides Function LoadAllUsersGroup() As GartaNia.Fundamentals.Model.Users.Group
			Dim ObjectData As GartaNia.Fundamentals.Model.Users.Group = Nothing
			Dim dr As SelectById

			Try
				dr = New SelectById(Me.SelectAllUsersGroup_DR())
				If dr.Read() Then
					ObjectData = New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return ObjectData
		End Function

		''' <summary>
		''' Full filler used by LoadById and LoadAllUsersGroup: it sets all sixteen columns,
		''' including the membership-type flags and the department manager id.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As SelectById)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			' This result names the key column Id, while the search, by-user and department
			' results name it GroupId. Each wrapper exposes its own name, so fillers for different
			' wrappers read the key through different properties.
			ObjectData.GroupId = dr.Id
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			' These flags already come from the wrapper as Booleans, unlike Disabled, so no CBool
			' is needed. DepartmentManager is an integer id copied to DepartmentManagerId.
			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
			ObjectData.DepartmentGroup = dr.DepartmentGroup
			ObjectData.DepartmentManagerId = dr.DepartmentManager
		End Sub

		''' <summary>
		''' Same mapping, column for column, as the SelectById overload, here for the
		''' Group_SelectAll result used by LoadAll.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As UserGroupLoadAll)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.Id
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
			ObjectData.DepartmentGroup = dr.DepartmentGroup
			ObjectData.DepartmentManagerId = dr.DepartmentManager
		End Sub

		''' <summary>
		''' Same full sixteen-column mapping, used for the rows of both id-list loaders.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As LoadByIdListWrapper)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.Id
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
			ObjectData.DepartmentGroup = dr.DepartmentGroup
			ObjectData.DepartmentManagerId = dr.DepartmentManager
		End Sub

		''' <summary>
		''' Partial filler for indexing rows that sets only six properties. objectData is passed
		''' ByRef but never reassigned, so the caller keeps the same object and the effect equals
		''' ByVal.
		''' </summary>
		Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.Users.Group, dr As GroupLoadNeedIndexing)
			With objectData
				.GroupId = dr.RecordId
				' Deleted is read from the row as a Boolean. No other filler in this class sets
				' it, so groups from other loaders keep the Deleted value a new Group starts with.
				.Deleted = dr.Deleted
				.Name = dr.Name
				.Description = dr.Description
				.Email = dr.Email
				.Notes = dr.Notes
			End With
		End Sub

		''' <summary>
		''' Returns the groups the procedure lists for a user, fully filled. An unknown user id, or
		''' a user with no groups, gives an empty list. Rows are not deduplicated here, unlike in
		''' the department loaders.
		''' </summary>
		Public Overrides Function LoadGroupsByUserId(userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As SelectByUserId

			Try
				dr = New SelectByUserId(Me.SelectByUserId_DR(userId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					myObjectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return myObjectList
		End Function

		''' <summary>
		''' Full filler for the by-user row shape, whose key column is GroupId.
		''' LoadGroupsByUserIdWithParents reuses it, so both procedures must return the same sixteen
		''' columns.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As SelectByUserId)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.GroupId
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
			ObjectData.DepartmentGroup = dr.DepartmentGroup
			ObjectData.DepartmentManagerId = dr.DepartmentManager
		End Sub

		''' <summary>
		''' Inserts or updates a group through Group_Save and returns the id from the procedure's
		''' return value. When parentId is positive and the save returned a positive id, it then
		''' links the group under that parent.
		''' </summary>
		Public Overrides Function Save(group As GartaNia.Fundamentals.Model.Users.Group, parentId As Integer, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
			Dim returnId As Integer
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_Save", cn)
			Try
				' The group's current GroupId is sent as @Id; the id to use afterwards is the one
				' the procedure returns, not this input.
				cm.Parameters.Add("@Id", SqlDbType.Int).Value = group.GroupId
				' Text parameters have explicit sizes (100, 1000, 255, 500). SqlClient cuts an
				' input value longer than its declared size rather than raising an error, so a
				' 120-character name is stored as its first 100 characters.
				cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = group.Name
				cm.Parameters.Add("@Description", SqlDbType.NVarChar, 1000).Value = group.Description
				cm.Parameters.Add("@Notes", SqlDbType.NText).Value = group.Notes
				cm.Parameters.Add("@EMail", SqlDbType.NVarChar, 255).Value = group.Email
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = group.SynchronizeSource
				cm.Parameters.Add("@SynchronizeFlag", SqlDbType.Int).Value = group.SynchronizeFlag
				cm.Parameters.Add("@Sid", SqlDbType.NVarChar, 255).Value = group.Sid
				cm.Parameters.Add("@DistinguishedName", SqlDbType.NVarChar, 500).Value = group.DistinguishedName
				' Disabled is sent as a Bit, while reads return it as an integer column that the
				' fillers convert with CBool.
				cm.Parameters.Add("@Disabled", SqlDbType.Bit).Value = group.Disabled
				cm.Parameters.Add("@local", SqlDbType.Int).Value = CInt(group.GroupType)
				cm.Parameters.Add("@OrganizationalUnit", SqlDbType.Bit).Value = group.OrganizationalUnit
				cm.Parameters.Add("@SecurityGroup", SqlDbType.Bit).Value = group.SecurityGroup
				cm.Parameters.Add("@MailGroup", SqlDbType.Bit).Value = group.MailGroup
				cm.Parameters.Add("@DepartmentGroup", SqlDbType.Bit).Value = group.DepartmentGroup
				cm.Parameters.Add("@DepartmentManager", SqlDbType.Int).Value = group.DepartmentManagerId
				' @UserId comes from the provider's UserId, not from CurrentUser.UserId as in
				' AddUser and RemoveUser; the two come from different provider members.
				cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
				' @ApplicationName is added only when the value is non-empty. For a null or empty
				' name the parameter is left out, and the procedure receives no value for it.
				If Not String.IsNullOrEmpty(group.ApplicationName) Then
					cm.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = group.ApplicationName
				End If

				' Declared as ReturnValue, so it receives the integer from the procedure's RETURN
				' statement rather than a result set or output parameter. The name given here does
				' not need to match anything in the procedure.
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				' The connection closes whether or not the procedure succeeded. The return value
				' is already in the parameter once ExecuteNonQuery finishes, so reading it after
				' Close works.
				cn.Close()
			End Try
			' If the procedure failed, the exception has already left through the Finally, and
			' this line never runs.
			returnId = CInt(cm.Parameters("@ReturnId").Value)
			' Example: parentId 7 with a returned id of 42 calls InsertRelation(7, 42), while
			' parentId 0 or -1, or a returned id of 0, skips the link. The link runs on a second
			' connection after the first has closed, so if it fails the group stays saved and the
			' caller gets the exception instead of the id.
			If parentId > 0 AndAlso returnId > 0 Then
				Me.InsertRelation(parentId, returnId)
			End If
			Return returnId
		End Function

		''' <summary>
		''' Updates only the membership-type flags and the department manager of the group
		''' identified by GroupId, and returns the procedure's return value. Name, description and
		''' sync fields are not sent.
		''' </summary>
		Public Overrides Function SaveBelongingToGroups(group As GartaNia.Fundamentals.Model.Users.Group) As Integer
			Dim returnId As Integer
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_SaveBelongingToGroups", cn)
			Try
				cm.Parameters.Add("@Id", SqlDbType.Int).Value = group.GroupId
				cm.Parameters.Add("@OrganizationalUnit", SqlDbType.Bit).Value = group.OrganizationalUnit
				cm.Parameters.Add("@SecurityGroup", SqlDbType.Bit).Value = group.SecurityGroup
				cm.Parameters.Add("@MailGroup", SqlDbType.Bit).Value = group.MailGroup
				cm.Parameters.Add("@DepartmentGroup", SqlDbType.Bit).Value = group.DepartmentGroup
				cm.Parameters.Add("@DepartmentManager", SqlDbType.Int).Value = group.DepartmentManagerId
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			' Read after Close, since the return value is filled once the command completes; a
			' failed command never reaches this line.
			returnId = CInt(cm.Parameters("@ReturnId").Value)
			Return returnId
		End Function

		''' <summary>
		''' Links childId under parentId through GroupGroupRelation_Insert. Save calls it after a
		''' positive return id, and callers may also use it directly.
		''' </summary>
		Public Overrides Sub InsertRelation(parentId As Integer, childId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			' CommandTimeout is 10 * 60 = 600 seconds, or ten minutes, far above SqlClient's
			' 30-second default, so a slow relation insert can run that long before the client
			' gives up.
			Dim cm As New SqlClient.SqlCommand("GroupGroupRelation_Insert", cn) With {.CommandTimeout = 10 * 60}
			Try
				cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
				cm.Parameters.Add("@ChildId", SqlDbType.Int).Value = childId
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

		End Sub
		''' <summary>
		''' Removes the parent-child link through GroupGroupRelation_Delete with the default command
		''' timeout. Nothing is returned, so the caller cannot tell whether a link existed.
		''' </summary>
		Public Overrides Sub DeleteRelation(parentId As Integer, childId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("GroupGroupRelation_Delete", cn)
			Try
				cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
				cm.Parameters.Add("@ChildId", SqlDbType.Int).Value = childId
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

		End Sub

		''' <summary>
		''' The connection is opened here and the reader comes back still open. Once the reader is
		''' returned, the connection is released only when the caller closes that reader.
		''' </summary>
		Private Function SelectById_DR(groupId As Integer) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_SelectById", cn)
			' The group id goes in as @Id. An id with no matching row still returns a reader,
			' which LoadById sees as an empty result.
			cm.Parameters.Add("@Id", SqlDbType.Int).Value = groupId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Opens the reader for the single group that LoadAllUsersGroup reads; the procedure takes
		''' no parameters.
		''' </summary>
		Private Function SelectAllUsersGroup_DR() As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_SelectAllUsersGroup", cn)
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		Private Function SelectByUserId_DR(ByVal UserId As Integer) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_SelectByUserId", cn)
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reader for LoadAll over Group_SelectAll, with no parameters.
		''' </summary>
		Private Function UserGroupLoadAll_DR() As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_SelectAll", cn)
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Sends the id list as an NVarChar with no declared size, so SqlClient sizes the parameter
		''' from the value and a long list is not cut.
		''' </summary>
		Private Function LoadByIdList_DR(groupIdList As String) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadByIdList", cn)
			cm.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = groupIdList
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Same as LoadByIdList_DR except for the procedure name.
		''' </summary>
		Private Function LoadWithChildrenByIdList_DR(groupIdList As String) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadWithChildrenByIdList", cn)
			cm.Parameters.Add("@IdList", SqlDbType.NVarChar).Value = groupIdList
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Reader for the indexing procedure. Dim As New here behaves the same as the = New form
		''' used elsewhere.
		''' </summary>
		Private Function GroupLoadNeedIndexing_DR() As SqlClient.SqlDataReader
			Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("dtSearch_NeedsIndexingGroups", cn)
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Returns the rows of Group_LoadAllEntraId as fully filled Groups, through a wrapper with
		''' the same sixteen columns and Id key as LoadAll.
		''' </summary>
		Public Overrides Function EntraIdLoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As EntraIdGroupLoadAll
			Try
				dr = New EntraIdGroupLoadAll(Me.EntraIdLoadAll_DR)
				Do While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					myObjectList.Add(ObjectData)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		''' <summary>
		''' Same sixteen-column mapping as the SelectById overload, for the Entra ID result.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As EntraIdGroupLoadAll)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.Id
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
			ObjectData.DepartmentGroup = dr.DepartmentGroup
			ObjectData.DepartmentManagerId = dr.DepartmentManager
		End Sub

		''' <summary>
		''' Reader for EntraIdLoadAll, with no parameters.
		''' </summary>
		Private Function EntraIdLoadAll_DR() As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadAllEntraId", cn)
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Asks Group_CheckUserIsMemberGoupOrSubGroup whether the user belongs to the group or one
		''' of its subgroups. The answer comes back in an output parameter, not the return value.
		''' SQL errors propagate as exceptions; False is never used to signal failure.
		''' </summary>
		Public Overrides Function CheckUserIsMemberGoupOrSubGroup(userId As Integer, groupId As Integer) As Boolean
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_CheckUserIsMemberGoupOrSubGroup", cn)
			Dim returnResult As Boolean = False
			Try
				cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				' Int output parameter that the procedure must set, because CBool of DBNull.Value
				' throws InvalidCastException rather than giving False.
				cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.Output
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
				' Read inside the Try, before Close. 0 maps to False, and any nonzero value, such
				' as 1, maps to True.
				returnResult = CBool(cm.Parameters("@ReturnResult").Value)
			Finally
				cn.Close()
				' Dispose after Close also releases the connection object; most other methods here
				' only call Close.
				cn.Dispose()
			End Try
			Return returnResult

		End Function

		''' <summary>
		''' Works like the single-group check, but groupIds is one NVarChar string. The procedure
		''' decides how the list is split and whether any or all of the groups must match.
		''' </summary>
		Public Overrides Function CheckUserIsGroupsMember(userId As Integer, groupIds As String) As Boolean
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_CheckUserIsGroupsMember", cn)
			Dim returnResult As Boolean = False
			Try
				cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
				cm.Parameters.Add("@GroupIds", SqlDbType.NVarChar).Value = groupIds
				cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.Output
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
				returnResult = CBool(cm.Parameters("@ReturnResult").Value)
			Finally
				cn.Close()
				cn.Dispose()
			End Try
			Return returnResult
		End Function

		''' <summary>
		''' Adds the user to the group through User_AddToGroup and credits the change to the
		''' provider's CurrentUser. Returns True whenever the procedure completes; failures come out
		''' as exceptions, never as False.
		''' </summary>
		Public Overrides Function AddUser(groupId As Integer, userId As Integer) As Boolean
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("User_AddToGroup", cn) With {.CommandType = CommandType.StoredProcedure}
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
			cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
			' The acting user comes from CurrentUser.UserId, as in RemoveUser, not from the
			' provider's UserId that Save and Delete use.
			cm.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			Return True
		End Function

		''' <summary>
		''' Removes the user from the group through User_RemoveFromGroup, with the same acting-user
		''' parameter as AddUser. It returns nothing, so success simply means no exception was
		''' thrown.
		''' </summary>
		Public Overrides Sub RemoveUser(groupId As Integer, userId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("User_RemoveFromGroup", cn) With {.CommandType = CommandType.StoredProcedure}
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
			cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
			cm.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Deletes the group through Group_DeleteById and passes the provider's UserId as the
		''' acting user. The procedure decides what else is removed along with the group.
		''' </summary>
		Public Overrides Sub Delete(groupId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_DeleteById", cn)

			cm.Parameters.Add("@Id", SqlDbType.Int).Value = groupId
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Returns the procedure's return code cast to Enums.UseStatus. The code is read after
		''' Close, since a ReturnValue parameter is filled once ExecuteNonQuery returns.
		''' </summary>
		Public Overrides Function InUse(groupId As Integer) As Enums.UseStatus
			Dim responseCode As Integer
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_InUse", cn)

			Try
				cm.Parameters.Add("@groupId", SqlDbType.Int).Value = groupId
				cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			responseCode = CInt(cm.Parameters("@ReturnResult").Value)
			' The cast does not check the value: a return code with no matching UseStatus member
			' still converts and reaches the caller as an unnamed enum value.
			Return CType(responseCode, Enums.UseStatus)
		End Function

		''' <summary>
		''' Runs Group_CheckName with a group id and a name and returns the return value as a
		''' Boolean: 0 gives False, and any other value gives True. The procedure defines what True
		''' means; this method does not interpret it.
		''' </summary>
		Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_CheckName", cn)
			cm.Parameters.Add("@Id", SqlDbType.Int).Value = id
			cm.Parameters.Add("@name", SqlDbType.NVarChar, 100).Value = name
			cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			Dim returnValue As Boolean
			' Read after Close and before Dispose. Dispose runs only on the success path, because
			' an exception leaves through the Finally first.
			returnValue = CBool(cm.Parameters("@ReturnId").Value)
			cn.Dispose()
			Return returnValue
		End Function

		''' <summary>
		''' Collects one email string per row for the group's users, keeping only non-empty
		''' addresses that pass ValidateEmail. Order follows the procedure's rows, duplicates are
		''' kept, and a group with no valid addresses gives an empty list.
		''' </summary>
		Public Overrides Function LoadLoadAllUsersPrimaryEmails(groupId As Integer) As GartaNiaObjectList(Of String)
			Dim myObjectList As New GartaNiaObjectList(Of String)
			Dim dr As LoadAllUsersPrimaryEmailsId
			Try
				dr = New LoadAllUsersPrimaryEmailsId(Me.LoadAllUsersPrimaryEmailsId_DR(groupId))
				Do While dr.Read
					Dim email As String = dr.Email
					' IsNullOrEmpty runs first, and AndAlso short-circuits, so ValidateEmail is
					' only called with a non-empty string. A null or empty value and a value that
					' fails validation are both skipped; a valid address is added.
					If Not String.IsNullOrEmpty(email) AndAlso GartaNia.Fundamentals.Constants.Web.ValidateEmail(email) Then
						myObjectList.Add(email)
					End If
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try

			Return myObjectList
		End Function

		Private Function LoadAllUsersPrimaryEmailsId_DR(groupId As Integer) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadAllUsersPrimaryEmails", cn)
			cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Runs Group_ResetSynchronizeFlag for one synchronization source, sending the enum as its
		''' integer value. Like every method here, it uses its own connection, so a sync run made of
		''' several of these calls is not one transaction, and earlier steps stay applied if a later
		''' call fails.
		''' </summary>
		Public Sub ResetSynchronizeFlag(ByVal SynchronizeSource As Enums.SynchronizeSource)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_ResetSynchronizeFlag", cn)
			Try
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = CInt(SynchronizeSource)
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Runs Group_DisableNotSynchronized for one source on its own connection. Only the source
		''' is passed, so the procedure decides from stored data, such as the SynchronizeFlag values
		''' that Save writes, which groups it disables.
		''' </summary>
		Public Sub DisableNotSynchronized(ByVal SynchronizeSource As Enums.SynchronizeSource)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_DisableNotSynchronized", cn)
			Try
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = CInt(SynchronizeSource)
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Looks up a group id by Sid within one synchronization source and returns the procedure's
		''' return value. The procedure sets the value returned when nothing matches, so callers
		''' must know that convention before treating the result as an id.
		''' </summary>
		Public Function GetGroupIdBySid(ByVal sid As String, ByVal synchronizeSource As Enums.SynchronizeSource) As Integer
			Dim returnId As Integer
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_GetIdBySid", cn)
			Try
				cm.Parameters.Add("@Sid", SqlDbType.NVarChar, 100).Value = sid
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = CInt(synchronizeSource)
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			returnId = CInt(cm.Parameters("@ReturnId").Value)
			Return returnId
		End Function

		''' <summary>
		''' Same return-value lookup by name alone, with no source filter. A name longer than 100
		''' characters is cut to the declared size before the lookup.
		''' </summary>
		Public Function GetGroupIdByName(name As String) As Integer
			Dim returnId As Integer
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_GetIdByName", cn)
			Try
				cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			returnId = CInt(cm.Parameters("@ReturnId").Value)
			Return returnId
		End Function

		''' <summary>
		''' Returns a new Group bound to this provider without touching the database; nothing is
		''' stored until Save is called.
		''' </summary>
		Public Function CreateEmptyGroup() As GartaNia.Fundamentals.Model.Users.Group
			Return New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
		End Function

		''' <summary>
		''' Runs GroupUserRelation_ResetSynchronizeFlag for one group and source. Each relation
		''' maintenance method below sends one command on its own connection and returns nothing.
		''' </summary>
		Public Sub ResetGroupUserSynchronizeFlagByGroup(groupId As Integer, SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("GroupUserRelation_ResetSynchronizeFlag", cn)
			Try
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = CInt(SynchronizeSource)
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Runs GroupUserRelation_DeleteOldRelations for one group and source; the procedure
		''' determines which relations count as old.
		''' </summary>
		Public Sub DeleteOldGroupUserRelations(groupId As Integer, SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("GroupUserRelation_DeleteOldRelations", cn)
			Try
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				cm.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = CInt(SynchronizeSource)
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Group-to-group counterpart of DeleteOldGroupUserRelations, keyed by group id only, with
		''' no synchronization source.
		''' </summary>
		Public Sub DeleteOldGroupGroupRelations(groupId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("GroupGroupRelation_DeleteOldRelations", cn)
			Try
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Group-to-group counterpart of ResetGroupUserSynchronizeFlag, also without a source
		''' parameter.
		''' </summary>
		Public Sub ResetGroupGroupSynchronizeFlag(groupId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("GroupGroupRelation_ResetSynchronizeFlag", cn)
			Try
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		Public Sub AddADSyncUser(groupId As Integer, userId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("User_AddToGroup", cn)
			Try
				cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
				cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
				cm.Parameters.Add("@SynchronizeFlag", SqlDbType.Int).Value = 1
				cm.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = -1
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Runs Group_RemoveADGroup for the group id, with no acting-user parameter, unlike Delete.
		''' </summary>
		Public Overrides Sub RemoveADGroup(groupId As Integer)
			Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_RemoveADGroup", cn)
			cm.Parameters.Add("@Id", SqlDbType.Int).Value = groupId
			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()
				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Loads groups for the provider's own UserId rather than a parameter, through the
		''' organizational-unit wrapper, which has no department or manager columns.
		''' </summary>
		Public Overrides Function LoadOrganizationalUnitsForCurrentUser() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As Group_LoadOrganizationalUnitsForCurrentUser
			Try
				dr = New Group_LoadOrganizationalUnitsForCurrentUser(Me.Group_LoadOrganizationalUnitsForCurrentUser_DR())
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					myObjectList.Add(myObject)
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return myObjectList
		End Function

		''' <summary>
		''' Fourteen-column filler: DepartmentGroup and DepartmentManagerId are not set and keep the
		''' values a new Group starts with.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As Group_LoadOrganizationalUnitsForCurrentUser)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.GroupId
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
		End Sub

		Private Function Group_LoadOrganizationalUnitsForCurrentUser_DR() As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadOrganizationalUnitsForUser", cn)
			' The user id comes from the provider, so the result depends on the user the provider
			' was set up for, not on any argument.
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Loads department groups for a user and drops repeated GroupIds, keeping the first row
		''' seen for each id.
		''' </summary>
		Public Overrides Function LoadDepartmentGroupsByUserId(userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As Group_LoadDepartmentGroupsByUserId
			Try
				dr = New Group_LoadDepartmentGroupsByUserId(Me.Group_LoadDepartmentGroupsByUserId_DR(userId))
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					' Scans the list built so far for every row, so the work grows with the square
					' of the row count. Example: rows with GroupId 5, 8, 5 give a list of 5 then
					' 8; the third row is filled and then discarded.
					If myObjectList.Where(Function(o) o.GroupId = myObject.GroupId).Count = 0 Then
						myObjectList.Add(myObject)
					End If
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return myObjectList
		End Function

		''' <summary>
		''' Same fourteen columns as the organizational-unit filler; the department flag and manager
		''' id stay unset.
		''' </summary>
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Group, ByVal dr As Group_LoadDepartmentGroupsByUserId)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.GroupId
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
		End Sub

		Private Function Group_LoadDepartmentGroupsByUserId_DR(userId As Integer) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadDepartmentGroupsByUserId", cn)
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Loads every department group, with the same first-wins deduplication by GroupId as
		''' LoadDepartmentGroupsByUserId.
		''' </summary>
		Public Overrides Function LoadAllDepartmentGroups() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As Group_LoadAllDepartmentGroups
			Try
				dr = New Group_LoadAllDepartmentGroups(Me.Group_LoadAllDepartmentGroups_DR())
				Do While dr.Read
					Dim myObject As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(myObject, dr)
					If myObjectList.Where(Function(o) o.GroupId = myObject.GroupId).Count = 0 Then
						myObjectList.Add(myObject)
					End If
				Loop
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return myObjectList
		End Function

		''' <summary>
		''' Fourteen-column filler for the all-departments result.
		''' </summary>
		Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Users.Group, dr As Group_LoadAllDepartmentGroups)
			ObjectData.Description = dr.Description
			ObjectData.Disabled = CBool(dr.Disabled)
			ObjectData.DistinguishedName = dr.DistinguishedName
			ObjectData.Email = dr.Email
			ObjectData.GroupId = dr.GroupId
			ObjectData.Name = dr.Name
			ObjectData.Notes = dr.Notes
			ObjectData.Sid = dr.Sid
			ObjectData.SynchronizeFlag = dr.SynchronizeFlag
			ObjectData.SynchronizeSource = CType(dr.SynchronizeSource, Enums.SynchronizeSource)
			ObjectData.GroupType = CType(dr.Local, GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

			ObjectData.OrganizationalUnit = dr.OrganizationalUnit
			ObjectData.SecurityGroup = dr.SecurityGroup
			ObjectData.MailGroup = dr.MailGroup
		End Sub

		Private Function Group_LoadAllDepartmentGroups_DR() As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadAllDepartmentGroups", cn)
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Loads a user's groups through Group_LoadByUserIdWithParents, reusing the SelectByUserId
		''' wrapper and filler. No deduplication is applied, so a group the procedure returns twice
		''' appears twice.
		''' </summary>
		Public Overrides Function LoadGroupsByUserIdWithParents(userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim myObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
			Dim dr As SelectByUserId
			Try
				dr = New SelectByUserId(Me.LoadGroupsByUserIdWithParents_DR(userId))
				While dr.Read
					Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Group(Me.DatabaseProvider)
					Me.FillProperties(ObjectData, dr)
					myObjectList.Add(ObjectData)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return myObjectList
		End Function

		Private Function LoadGroupsByUserIdWithParents_DR(ByVal UserId As Integer) As SqlClient.SqlDataReader
			Dim cn = New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
			Dim cm As New SqlClient.SqlCommand("Group_LoadByUserIdWithParents", cn)
			cm.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Typed view over a search result row. Each Private field holds a column position, not a
		''' value, and each property reads the reader's current row at that position, so properties
		''' only give row data after a successful Read.
		''' </summary>
		Private Class UserGroupSearchUsingSearchService
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Description As Integer
			Private _Disabled As Integer
			Private _DistinguishedName As Integer
			Private _Email As Integer
			Private _GroupId As Integer
			Private _Name As Integer
			Private _Notes As Integer
			Private _Sid As Integer
			Private _SynchronizeFlag As Integer
			Private _SynchronizeSource As Integer
			Private _Local As Integer

			''' <summary>
			''' Resolves each column name to its position once per reader. SqlDataReader.GetOrdinal
			''' throws IndexOutOfRangeException for a missing name, so renaming a column in the
			''' procedure breaks the load. The getters depend on these positions being set before
			''' they run.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Description = SQLDataReader.GetOrdinal("Description")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_Email = SQLDataReader.GetOrdinal("Email")
				_GroupId = SQLDataReader.GetOrdinal("GroupId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Local = SQLDataReader.GetOrdinal("Local")
			End Sub

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			''' <summary>
			''' Disabled is exposed as Integer, not Boolean; the fillers convert it with CBool.
			''' </summary>
			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property GroupId() As Integer
				Get
					Return GetInteger(_GroupId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

		End Class

		''' <summary>
		''' Wrapper for single-group rows from Group_SelectById and Group_SelectAllUsersGroup:
		''' sixteen columns, with the key named Id.
		''' </summary>
		Private Class SelectById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Id As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Notes As Integer
			Private _Email As Integer
			Private _SynchronizeSource As Integer
			Private _Sid As Integer
			Private _DistinguishedName As Integer
			Private _SynchronizeFlag As Integer
			Private _Disabled As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer
			Private _DepartmentGroup As Integer
			Private _DepartmentManager As Integer

			''' <summary>
			''' Positions are looked up by name, so the column order in the result does not matter,
			''' but the names must match exactly what both procedures return.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Email = SQLDataReader.GetOrdinal("Email")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
				_DepartmentGroup = SQLDataReader.GetOrdinal("DepartmentGroup")
				_DepartmentManager = SQLDataReader.GetOrdinal("DepartmentManager")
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

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			''' <summary>
			''' The membership-type flags are read through GetBoolean and reach the fillers already
			''' as Boolean, unlike Disabled, which is read as an integer.
			''' </summary>
			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentGroup() As Boolean
				Get
					Return GetBoolean(_DepartmentGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentManager() As Integer
				Get
					Return GetInteger(_DepartmentManager)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for both by-user procedures: the same sixteen columns as SelectById, but with
		''' the key column named GroupId.
		''' </summary>
		Private Class SelectByUserId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Description As Integer
			Private _Disabled As Integer
			Private _DistinguishedName As Integer
			Private _Email As Integer
			Private _GroupId As Integer
			Private _Name As Integer
			Private _Notes As Integer
			Private _Sid As Integer
			Private _SynchronizeFlag As Integer
			Private _SynchronizeSource As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer
			Private _DepartmentGroup As Integer
			Private _DepartmentManager As Integer

			Protected Overrides Sub GetOrdinal()
				_Description = SQLDataReader.GetOrdinal("Description")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_Email = SQLDataReader.GetOrdinal("Email")
				' The key is looked up as GroupId here, so a procedure that returns Id instead
				' fails this lookup.
				_GroupId = SQLDataReader.GetOrdinal("GroupId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
				_DepartmentGroup = SQLDataReader.GetOrdinal("DepartmentGroup")
				_DepartmentManager = SQLDataReader.GetOrdinal("DepartmentManager")
			End Sub

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property GroupId() As Integer
				Get
					Return GetInteger(_GroupId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentGroup() As Boolean
				Get
					Return GetBoolean(_DepartmentGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentManager() As Integer
				Get
					Return GetInteger(_DepartmentManager)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for Group_SelectAll. Its columns match SelectById exactly, which is why the two
		''' fillers are identical.
		''' </summary>
		Private Class UserGroupLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Id As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Notes As Integer
			Private _Email As Integer
			Private _SynchronizeSource As Integer
			Private _Sid As Integer
			Private _DistinguishedName As Integer
			Private _SynchronizeFlag As Integer
			Private _Disabled As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer
			Private _DepartmentGroup As Integer
			Private _DepartmentManager As Integer

			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Email = SQLDataReader.GetOrdinal("Email")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
				_DepartmentGroup = SQLDataReader.GetOrdinal("DepartmentGroup")
				_DepartmentManager = SQLDataReader.GetOrdinal("DepartmentManager")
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

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentGroup() As Boolean
				Get
					Return GetBoolean(_DepartmentGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentManager() As Integer
				Get
					Return GetInteger(_DepartmentManager)
				End Get
			End Property
		End Class

		''' <summary>
		''' Shared wrapper for both id-list procedures, with the SelectById column set; both
		''' procedures must return all sixteen columns.
		''' </summary>
		Private Class LoadByIdListWrapper
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Id As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Notes As Integer
			Private _Email As Integer
			Private _SynchronizeSource As Integer
			Private _Sid As Integer
			Private _DistinguishedName As Integer
			Private _SynchronizeFlag As Integer
			Private _Disabled As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer
			Private _DepartmentGroup As Integer
			Private _DepartmentManager As Integer

			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Email = SQLDataReader.GetOrdinal("Email")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
				_DepartmentGroup = SQLDataReader.GetOrdinal("DepartmentGroup")
				_DepartmentManager = SQLDataReader.GetOrdinal("DepartmentManager")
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

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentGroup() As Boolean
				Get
					Return GetBoolean(_DepartmentGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentManager() As Integer
				Get
					Return GetInteger(_DepartmentManager)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for indexing rows: six columns, with the key named RecordId and a Deleted flag
		''' that no other result here carries.
		''' </summary>
		Private Class GroupLoadNeedIndexing
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _RecordId As Integer
			Private _Deleted As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Email As Integer
			Private _Notes As Integer

			Protected Overrides Sub GetOrdinal()
				' RecordId is the indexing result's name for the group key; the matching filler
				' copies it into GroupId.
				_RecordId = SQLDataReader.GetOrdinal("RecordId")
				_Deleted = SQLDataReader.GetOrdinal("Deleted")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Email = SQLDataReader.GetOrdinal("Email")
				_Notes = SQLDataReader.GetOrdinal("Notes")
			End Sub

			Public ReadOnly Property RecordId() As Integer
				Get
					Return GetInteger(_RecordId)
				End Get
			End Property

			''' <summary>
			''' Deleted is read as Boolean, while the other wrappers read their status column,
			''' Disabled, as an integer.
			''' </summary>
			Public ReadOnly Property Deleted() As Boolean
				Get
					Return GetBoolean(_Deleted)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property
		End Class

		''' <summary>
		''' Wrapper for the Entra ID group list, with the sixteen-column set and Id key of
		''' SelectById.
		''' </summary>
		Private Class EntraIdGroupLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Id As Integer
			Private _Name As Integer
			Private _Description As Integer
			Private _Notes As Integer
			Private _Email As Integer
			Private _SynchronizeSource As Integer
			Private _Sid As Integer
			Private _DistinguishedName As Integer
			Private _SynchronizeFlag As Integer
			Private _Disabled As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer
			Private _DepartmentGroup As Integer
			Private _DepartmentManager As Integer

			Protected Overrides Sub GetOrdinal()
				_Id = SQLDataReader.GetOrdinal("Id")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Description = SQLDataReader.GetOrdinal("Description")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Email = SQLDataReader.GetOrdinal("Email")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
				_DepartmentGroup = SQLDataReader.GetOrdinal("DepartmentGroup")
				_DepartmentManager = SQLDataReader.GetOrdinal("DepartmentManager")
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

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentGroup() As Boolean
				Get
					Return GetBoolean(_DepartmentGroup)
				End Get
			End Property

			Public ReadOnly Property DepartmentManager() As Integer
				Get
					Return GetInteger(_DepartmentManager)
				End Get
			End Property
		End Class

		''' <summary>
		''' Single-column wrapper that exposes Email for the primary-email list.
		''' </summary>
		Private Class LoadAllUsersPrimaryEmailsId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Email As Integer

			Protected Overrides Sub GetOrdinal()
				_Email = SQLDataReader.GetOrdinal("Email")
			End Sub

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property
		End Class

		''' <summary>
		''' Fourteen-column wrapper for the organizational-unit result. It holds no DepartmentGroup
		''' or DepartmentManager positions, so those values cannot be read through it.
		''' </summary>
		Private Class Group_LoadOrganizationalUnitsForCurrentUser
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Description As Integer
			Private _Disabled As Integer
			Private _DistinguishedName As Integer
			Private _Email As Integer
			Private _GroupId As Integer
			Private _Name As Integer
			Private _Notes As Integer
			Private _Sid As Integer
			Private _SynchronizeFlag As Integer
			Private _SynchronizeSource As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer

			Protected Overrides Sub GetOrdinal()
				_Description = SQLDataReader.GetOrdinal("Description")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_Email = SQLDataReader.GetOrdinal("Email")
				_GroupId = SQLDataReader.GetOrdinal("GroupId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
			End Sub

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property GroupId() As Integer
				Get
					Return GetInteger(_GroupId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property
		End Class

		''' <summary>
		''' Fourteen-column wrapper for department groups by user, with the same column set and
		''' GroupId key as the organizational-unit wrapper.
		''' </summary>
		Private Class Group_LoadDepartmentGroupsByUserId
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Description As Integer
			Private _Disabled As Integer
			Private _DistinguishedName As Integer
			Private _Email As Integer
			Private _GroupId As Integer
			Private _Name As Integer
			Private _Notes As Integer
			Private _Sid As Integer
			Private _SynchronizeFlag As Integer
			Private _SynchronizeSource As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer

			Protected Overrides Sub GetOrdinal()
				_Description = SQLDataReader.GetOrdinal("Description")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_Email = SQLDataReader.GetOrdinal("Email")
				_GroupId = SQLDataReader.GetOrdinal("GroupId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
			End Sub

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property GroupId() As Integer
				Get
					Return GetInteger(_GroupId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property
		End Class

		''' <summary>
		''' Same fourteen columns and GroupId key, for the all-departments procedure.
		''' </summary>
		Private Class Group_LoadAllDepartmentGroups
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Private _Description As Integer
			Private _Disabled As Integer
			Private _DistinguishedName As Integer
			Private _Email As Integer
			Private _GroupId As Integer
			Private _Name As Integer
			Private _Notes As Integer
			Private _Sid As Integer
			Private _SynchronizeFlag As Integer
			Private _SynchronizeSource As Integer
			Private _Local As Integer
			Private _OrganizationalUnit As Integer
			Private _SecurityGroup As Integer
			Private _MailGroup As Integer

			Protected Overrides Sub GetOrdinal()
				_Description = SQLDataReader.GetOrdinal("Description")
				_Disabled = SQLDataReader.GetOrdinal("Disabled")
				_DistinguishedName = SQLDataReader.GetOrdinal("DistinguishedName")
				_Email = SQLDataReader.GetOrdinal("Email")
				_GroupId = SQLDataReader.GetOrdinal("GroupId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_Notes = SQLDataReader.GetOrdinal("Notes")
				_Sid = SQLDataReader.GetOrdinal("Sid")
				_SynchronizeFlag = SQLDataReader.GetOrdinal("SynchronizeFlag")
				_SynchronizeSource = SQLDataReader.GetOrdinal("SynchronizeSource")
				_Local = SQLDataReader.GetOrdinal("Local")
				_OrganizationalUnit = SQLDataReader.GetOrdinal("OrganizationalUnit")
				_SecurityGroup = SQLDataReader.GetOrdinal("SecurityGroup")
				_MailGroup = SQLDataReader.GetOrdinal("MailGroup")
			End Sub

			Public ReadOnly Property Description() As String
				Get
					Return GetString(_Description)
				End Get
			End Property

			Public ReadOnly Property Disabled() As Integer
				Get
					Return GetInteger(_Disabled)
				End Get
			End Property

			Public ReadOnly Property DistinguishedName() As String
				Get
					Return GetString(_DistinguishedName)
				End Get
			End Property

			Public ReadOnly Property Email() As String
				Get
					Return GetString(_Email)
				End Get
			End Property

			Public ReadOnly Property GroupId() As Integer
				Get
					Return GetInteger(_GroupId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property Notes() As String
				Get
					Return GetString(_Notes)
				End Get
			End Property

			Public ReadOnly Property Sid() As String
				Get
					Return GetString(_Sid)
				End Get
			End Property

			Public ReadOnly Property SynchronizeFlag() As Integer
				Get
					Return GetInteger(_SynchronizeFlag)
				End Get
			End Property

			Public ReadOnly Property SynchronizeSource() As Integer
				Get
					Return GetInteger(_SynchronizeSource)
				End Get
			End Property

			Public ReadOnly Property Local() As Integer
				Get
					Return GetInteger(_Local)
				End Get
			End Property

			Public ReadOnly Property OrganizationalUnit() As Boolean
				Get
					Return GetBoolean(_OrganizationalUnit)
				End Get
			End Property

			Public ReadOnly Property SecurityGroup() As Boolean
				Get
					Return GetBoolean(_SecurityGroup)
				End Get
			End Property

			Public ReadOnly Property MailGroup() As Boolean
				Get
					Return GetBoolean(_MailGroup)
				End Get
			End Property
		End Class
	End Class
End Namespace
