' Forwards each group operation to a remote service. Each method builds a fresh Provider.Request,
' adds its arguments as named parameters and passes it to WebServiceProvider.Execute with the job
' for that operation. Replies arrive as text. List loads rebuild group lists from XML through the
' provider's Group member, single loads read one XML element, and checks and saves convert the
' text to Boolean, Integer or UseStatus. The class holds no fields of its own, so calls are
' independent and need no set order.
Namespace Model.Providers.WebService
	''' <summary>
	''' Web-service implementation of the group provider, covering lookup, membership, hierarchy
	''' relations and departments. Each method runs one numbered job.
	''' </summary>
	Public Class Group
		Inherits Providers.Users.Group

#Region " Constructors "

		''' <summary>
		''' The provider goes to the base class, and WebServiceProvider later reads it back through
		''' MyBase.Provider, so every request runs through the instance given here.
		''' </summary>
		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		''' <summary>
		''' DirectCast throws InvalidCastException if the base provider is not a web-service
		''' Provider.
		''' </summary>
		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				' The cast is not cached, so the type is checked again each time a method reaches
				' Execute.
				Return DirectCast(MyBase.Provider, Provider)
			End Get
		End Property

#End Region

#Region " Methods "

		''' <summary>
		''' Returns groups whose text matches searchString. The matching rule and the meaning of
		''' parentGroupId are decided by the server job, not here.
		''' </summary>
		Public Overrides Function SearchLike(ByVal searchString As String, Optional ByVal parentGroupId As Integer = -1) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			' The search text is sent as given, so Nothing or an empty string reaches the server
			' unchanged.
			_Request.Parameters.Add("searchString", searchString)
			' The default -1 is sent to the server unchanged.
			_Request.Parameters.Add("parentGroupId", parentGroupId)

			' The job value picks the server operation, so the parameter names added above must be
			' the ones that job reads.
			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_SearchLike, _Request)

			' A null reply gives Nothing, not an empty list. The same holds for every
			' list-returning load in this class.
			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			' The whole reply text is parsed as a list. The provider's Group member is cast to
			' ProviderBase(Of Group) so parsed groups are bound to it, and the cast throws if that
			' member is not of that type.
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Sends a request with no parameters, so which groups count as all is up to the server.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_Model_LoadAll, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Loads one group by id. A null reply, for example for an id the server does not return,
		''' gives Nothing rather than an exception.
		''' </summary>
		Public Overrides Function LoadById(ByVal groupId As Integer) As Model.Users.Group
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_Model_LoadById, _Request)

			' Past this check the reply must hold an element that Group.FromXml can read.
			If _Response.ServerReturnedNull = True Then Return Nothing
			' The reply is read as a single group element.
			Return Model.Users.Group.FromXml(Me.Provider, _Response.ToXmlElement)
		End Function

		''' <summary>
		''' No parameters are sent, so the server alone chooses which group is returned as the
		''' all-users group.
		''' </summary>
		Public Overrides Function LoadAllUsersGroup() As Model.Users.Group
			Dim _Request As New Provider.Request

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadAllUsersGroup, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Return Model.Users.Group.FromXml(Me.Provider, _Response.ToXmlElement)
		End Function

		''' <summary>
		''' Builds the request the same way as LoadWithChildrenByIdList, and only the job differs.
		''' </summary>
		Public Overrides Function LoadByIdList(groupIdList As String) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			' The id list is passed through as one string with no splitting or checking here.
			_Request.Parameters.Add("groupIdList", groupIdList)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_Model_LoadByIdList, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Sends the same id string as LoadByIdList. Whether child groups are included is up to the
		''' server job, since nothing here expands the hierarchy.
		''' </summary>
		Public Overrides Function LoadWithChildrenByIdList(groupIdList As String) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupIdList", groupIdList)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_Model_LoadWithChildrenByIdList, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Returns the groups the server links to the user. A user with no groups may come back as
		''' Nothing or as an empty list, depending on the reply.
		''' </summary>
		Public Overrides Function LoadGroupsByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("userId", userId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_Model_LoadGroupsByUserId, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Sends both ids, and the server walks the group and its sub-groups. This method adds no
		''' hierarchy logic of its own.
		''' </summary>
		Public Overrides Function CheckUserIsMemberGoupOrSubGroup(ByVal userId As Integer, ByVal groupId As Integer) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("userId", userId)
			_Request.Parameters.Add("groupId", groupId)

			' The reply is read as text on the next line, so the server must answer in a form
			' Boolean conversion accepts.
			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_CheckUserIsMemberGoupOrSubGroup, _Request)

			' Nothing converted to Boolean is False, so a null reply reads as not a member.
			' Otherwise the text must convert to Boolean.
			If _Response.ServerReturnedNull = True Then Return Nothing Else Return _Response.ToString
		End Function

		''' <summary>
		''' The group ids go as one string, like the id lists in the load methods, so their format
		''' is whatever the server job expects.
		''' </summary>
		Public Overrides Function CheckUserIsGroupsMember(ByVal userId As Integer, ByVal groupIds As String) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("userId", userId)
			_Request.Parameters.Add("groupIds", groupIds)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_CheckUserIsGroupsMember, _Request)

			' As above, a null reply reads as False.
			If _Response.ServerReturnedNull = True Then Return Nothing Else Return _Response.ToString
		End Function

		''' <summary>
		''' Serialises the whole group with ToXmlString and returns the server's integer reply.
		''' Apart from the checks, this is the only method here that sends an enum.
		''' </summary>
		Public Overrides Function Save(ByVal group As Model.Users.Group, ByVal parentId As Integer, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
			Dim _Request As New Provider.Request

			' group must not be Nothing, because ToXmlString is called on it before any request is
			' made.
			_Request.Parameters.Add("group", group.ToXmlString)
			_Request.Parameters.Add("parentId", parentId)
			' The caller source is sent as the text of its integer value.
			_Request.Parameters.Add("callerSource", CType(callerSource, Integer).ToString)

			' The reply is converted to Integer with no null or empty check. Empty or non-numeric
			' text throws InvalidCastException.
			Return Me.WebServiceProvider.Execute(Enums.Job.Group_Save, _Request).ToString
		End Function

		''' <summary>
		''' Unlike Save, this reads the reply with TryParse, so a bad reply gives 0 instead of
		''' throwing. Callers cannot tell a 0 returned by the server from a failed parse.
		''' </summary>
		Public Overrides Function SaveBelongingToGroups(group As Model.Users.Group) As Integer
			Dim _Request As New Provider.Request
			_Request.Parameters.Add("group", group.ToXmlString)
			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_SaveBelongingToGroups, _Request)
			' Starts at 0 so both the empty branch and a failed TryParse leave this value.
			Dim _Result As Integer = 0
			' Empty or unparsable text leaves the result at 0. For example, "12" returns 12 and ""
			' returns 0.
			If Not String.IsNullOrEmpty(_Response.ToString) Then Integer.TryParse(_Response.ToString, _Result)
			Return _Result
		End Function

		''' <summary>
		''' Returns the server's verdict converted from text. With no null check, a null reply takes
		''' the same path as any other text.
		''' </summary>
		Public Overrides Function AddUser(ByVal groupId As Integer, ByVal userId As Integer) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)
			_Request.Parameters.Add("userId", userId)

			' The reply text must convert to Boolean, as True, False or a number; other text
			' throws.
			Return Me.WebServiceProvider.Execute(Enums.Job.Group_AddUser, _Request).ToString
		End Function

		''' <summary>
		''' The reply is discarded, so a failure shows only as an exception from Execute itself.
		''' </summary>
		Public Overrides Sub RemoveUser(ByVal groupId As Integer, ByVal userId As Integer)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)
			_Request.Parameters.Add("userId", userId)

			Me.WebServiceProvider.Execute(Enums.Job.Group_RemoveUser, _Request)
		End Sub

		''' <summary>
		''' The reply is ignored here as well, and no check for the group being in use is made
		''' before the request. InUse is a separate call.
		''' </summary>
		Public Overrides Sub Delete(ByVal groupId As Integer)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)

			Me.WebServiceProvider.Execute(Enums.Job.Group_Delete, _Request)
		End Sub

		''' <summary>
		''' For example, a reply of "2" converts to 2 and returns the UseStatus member with that
		''' value.
		''' </summary>
		Public Overrides Function InUse(ByVal groupId As Integer) As Enums.UseStatus
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)

			' The reply text is converted to its number and then to UseStatus. A number the enum
			' does not list passes through as an undefined value.
			Return CType(Me.WebServiceProvider.Execute(Enums.Job.Group_InUse, _Request).ToString, Enums.UseStatus)
		End Function

		''' <summary>
		''' Sends the id with the name, so the server can judge the name relative to that group.
		''' Unlike the membership checks, a null reply returns False directly.
		''' </summary>
		Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("id", id)
			_Request.Parameters.Add("name", name)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_CheckName, _Request)

			' A null reply counts as False.
			If _Response.ServerReturnedNull = True Then Return False Else Return _Response.ToString
		End Function

		''' <summary>
		''' Strings are parsed without a provider argument, since the list holds plain text values,
		''' not provider-bound groups.
		''' </summary>
		Public Overrides Function LoadLoadAllUsersPrimaryEmails(ByVal groupId As Integer) As GartaNiaObjectList(Of String)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupid", groupId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadAllUsersPrimaryEmails, _Request)

			' A null reply gives Nothing; otherwise the reply is read as a list of strings.
			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of String)
			Return GartaNiaObjectList(Of String).FromXmlString(_Response.ToString)
		End Function

		''' <summary>
		''' The pair is ordered, so swapping the arguments sends the opposite parent-child link.
		''' </summary>
		Public Overrides Sub InsertRelation(ByVal parentId As Integer, ByVal childId As Integer)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("parentId", parentId)
			_Request.Parameters.Add("childId", childId)

			Me.WebServiceProvider.Execute(Enums.Job.Group_InsertRelation, _Request)
		End Sub

		''' <summary>
		''' Uses the same ordered parentId and childId pair as InsertRelation, so undoing a link
		''' needs the arguments in the same order.
		''' </summary>
		Public Overrides Sub DeleteRelation(ByVal parentId As Integer, ByVal childId As Integer)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("parentId", parentId)
			_Request.Parameters.Add("childId", childId)

			Me.WebServiceProvider.Execute(Enums.Job.Group_DeleteRelation, _Request)
		End Sub

		''' <summary>
		''' Only the group id is sent, and what gets removed for that id is decided by the server
		''' job.
		''' </summary>
		Public Overrides Sub RemoveADGroup(ByVal groupId As Integer)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("groupId", groupId)

			Me.WebServiceProvider.Execute(Enums.Job.Group_RemoveAdGroup, _Request)
		End Sub

		''' <summary>
		''' No user parameter is added, so this method does not choose which user counts as current.
		''' </summary>
		Public Overrides Function LoadOrganizationalUnitsForCurrentUser() As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadOrganizationalUnitsForCurrentUser, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function
		''' <summary>
		''' Has the same shape as LoadGroupsByUserId. Only the job differs, which limits the result
		''' to department groups as the server defines them.
		''' </summary>
		Public Overrides Function LoadDepartmentGroupsByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("userId", userId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadDepartmentGroupsByUserId, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function
		''' <summary>
		''' Sends no parameters, and the server supplies the full set of department groups.
		''' </summary>
		Public Overrides Function LoadAllDepartmentGroups() As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadAllDepartmentGroups, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function
		''' <summary>
		''' Only the job differs from LoadGroupsByUserId, so any parent groups in the reply are
		''' added by the server, not gathered here.
		''' </summary>
		Public Overrides Function LoadGroupsByUserIdWithParents(ByVal userId As Integer) As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("userId", userId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_LoadGroupsByUserIdWithParents, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

		''' <summary>
		''' Sends an empty request and parses the reply like the other list loads, so the groups
		''' come back in the same model type.
		''' </summary>
		Public Overrides Function EntraIdLoadAll() As GartaNiaObjectList(Of Model.Users.Group)
			Dim _Request As New Provider.Request

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Group_EntraIdLoadAll, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Group)
			Return GartaNiaObjectList(Of Model.Users.Group).FromXmlString(CType(Me.Provider.Group, ProviderBase(Of Model.Users.Group)), _Response.ToString)
		End Function

#End Region

	End Class
End Namespace
