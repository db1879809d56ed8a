' Decides whether a user may perform an agenda function in a committee. It matches the user's
' groups, including parent groups, against the committee's member entries, then reads each
' matching member's stored permissions. Groups, member lists and member permissions are loaded
' through the provider on first use and kept in hashtables until ClearCache. A shared dictionary
' keeps one instance per provider UserId, and the shared CheckAgendaPermission grants admins
' everything before it delegates to that instance.
Imports GartaNia.Fundamentals
Namespace Permission
Public Class AgendaPemissionCache
	Inherits Fundamentals.Cache.CacheBase
	Private Property Provider As Fundamentals.Model.Provider
	Private StoredPermissions As New Hashtable
	Private UserMemberRelationCache As New Hashtable
	Private MembersPermissionsCache As New Hashtable
	Private UserGroupsCache As New Hashtable

	Public Sub New(provider As Fundamentals.Model.Provider)
		Me.Provider = provider
	End Sub

	''' <summary>
	''' The base cache is cleared first, then every local table is emptied so the next check reloads
	''' from the provider.
	''' </summary>
	Public Overrides Sub ClearCache()
		MyBase.ClearCache()
		StoredPermissions = New Hashtable
		If UserMemberRelationCache IsNot Nothing Then UserMemberRelationCache.Clear()
		If MembersPermissionsCache IsNot Nothing Then MembersPermissionsCache.Clear()
		If UserGroupsCache IsNot Nothing Then UserGroupsCache.Clear()
	End Sub

	Public Function CheckAgendaPermission(userId As Integer, committeeId As Integer, functionId As Fundamentals.Enums.Function) As Boolean
		' These two function values decide the result with no lookup or cache access.
		If functionId = Fundamentals.Enums.Function.NotDefined Then Return True
		If functionId = Fundamentals.Enums.Function.ForbiddenWithoutCheck Then Return False
		CheckClearCache()

		' Member lists are cached per user and committee pair, e.g. user 12 in committee 7 gives
		' the key '12_7'.
		Dim relationKey As String = userId.ToString & "_" & committeeId.ToString
		Dim userGroups As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Users.Group)
		If UserGroupsCache.ContainsKey(userId) Then
			userGroups = UserGroupsCache(userId)
		Else
			userGroups = Fundamentals.Model.Users.Group.LoadGroupsByUserIdWithParents(Provider, userId)
			If Not UserGroupsCache.ContainsKey(userId) Then
				UserGroupsCache.Add(userId, userGroups)
			End If
		End If

		Dim membersInRelation As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember)
		If UserMemberRelationCache.ContainsKey(relationKey) Then
			membersInRelation = UserMemberRelationCache(relationKey)
		Else
			Dim result As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember) = Fundamentals.Model.Agenda.CommitteeMember.LoadByCommitteeId(Provider, committeeId)
			If result IsNot Nothing AndAlso result.Count > 0 Then
				' The filter keeps entries for the user and every group entry. Whether the user
				' belongs to that group is decided later, against userGroups.
				Dim relevantMembers = result.Where(Function(Item As Fundamentals.Model.Agenda.CommitteeMember) (Item.UserId = userId Or Item.GroupId > 0))
				membersInRelation = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember)(From Item In relevantMembers)
				If Not UserMemberRelationCache.ContainsKey(relationKey) Then
					UserMemberRelationCache.Add(relationKey, membersInRelation)
				End If
			Else
				' An empty list is cached too, so a committee with no members is not queried
				' again.
				If Not UserMemberRelationCache.ContainsKey(relationKey) Then
					UserMemberRelationCache.Add(relationKey, New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember))
				End If
			End If
		End If

		' One granting entry is enough. A group entry is checked only when one of the user's
		' groups has the same GroupId.
		For Each member In membersInRelation
			If member.UserId = userId Then
				If CheckMemberPermissions(member.Id, committeeId, functionId) Then Return True
				Continue For
			End If

			If member.GroupId > 0 Then
				For Each group In userGroups
					If group.GroupId = member.GroupId Then
						If CheckMemberPermissions(member.Id, committeeId, functionId) Then Return True
						Exit For
					End If
				Next
			End If
		Next
		Return False
	End Function

	Private Function CheckMemberPermissions(memberId As Integer, committeeId As Integer, functionId As Fundamentals.Enums.Function) As Boolean
		' Permissions are cached by member id alone. A Nothing result is not cached, so it is
		' reloaded on the next call and counts as denied.
		If MembersPermissionsCache.ContainsKey(memberId) Then
			Return CType(MembersPermissionsCache(memberId), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(functionId)
		Else
			Dim permissionData As Fundamentals.Model.Permission.PermissionHashTable = Fundamentals.Model.Permission.Permission.LoadPermission(Provider, Fundamentals.Enums.TableId.AgendaCommitteeMember, committeeId, memberId)
			If Not permissionData Is Nothing Then
				If Not MembersPermissionsCache.ContainsKey(memberId) Then
					MembersPermissionsCache.Add(memberId, permissionData)
				End If
				Return permissionData.HasPermission(functionId)
			End If
		End If

		Return False
	End Function

#Region "Support of singleton per user"
	Private Shared _InstanceCache As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, AgendaPemissionCache) 'Provider.UserId = key

	Public Shared ReadOnly Property InstanceCache As Fundamentals.Model.GartaNiaDictionary(Of Integer, AgendaPemissionCache)
		Get
			If _InstanceCache Is Nothing Then _InstanceCache = New Fundamentals.Model.GartaNiaDictionary(Of Integer, AgendaPemissionCache)
			Return _InstanceCache
		End Get
	End Property

	''' <summary>
	''' An instance keeps the provider it was created with, even when a later caller passes another
	''' provider with the same UserId.
	''' </summary>
	Public Shared ReadOnly Property Instance(provider As Fundamentals.Model.Provider) As AgendaPemissionCache
		Get
			If InstanceCache.ContainsKey(provider.UserId) Then
				Return InstanceCache(provider.UserId)
			Else
				Dim newObject As New AgendaPemissionCache(provider)
				If Not InstanceCache.ContainsKey(provider.UserId) Then
					InstanceCache.Add(provider.UserId, newObject)
				End If
				Return newObject
			End If
		End Get
	End Property

	Public Shared Function CheckAgendaPermission(provider As Fundamentals.Model.Provider, userId As Integer,
												 committeeId As Integer, functionId As Fundamentals.Enums.Function) As Boolean
		' Admins are granted every function, even ForbiddenWithoutCheck, before any cache is
		' touched.
		If provider.IsAdmin Then Return True
		Dim actualInstance = Instance(provider)
		If Not actualInstance Is Nothing Then Return actualInstance.CheckAgendaPermission(userId, committeeId, functionId)
		Return False
	End Function

	''' <summary>
	''' This drops every per-user instance together with its caches.
	''' </summary>
	Public Shared Sub Clear()
		InstanceCache.Clear()
	End Sub
#End Region

End Class
End Namespace
