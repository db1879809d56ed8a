' Caches user groups by id and expires the whole cache by time. Each public load first calls
' CheckClearCache, which discards the cache once more than 600 seconds have passed since the last
' recorded clear. LoadAll fetches every group once, marks the cache complete, and then answers
' from the cache until it is cleared.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users

Public Class UserGroupCache
	Private Const CacheTimeOut As Integer = 600
	Private Shared CacheLastCleared As DateTime

	Private Shared Sub CheckClearCache()
		' MinValue means no time has been recorded, so the first call only stamps the time.
		' Stamped at 10:00:00, a call at 10:10:01 is 601 seconds later and clears the cache.
		If CacheLastCleared > DateTime.MinValue Then
			If (DateTime.Now - CacheLastCleared).TotalSeconds > CacheTimeOut Then
				ClearCache()
				CacheLastCleared = DateTime.Now
			End If
		Else
			CacheLastCleared = DateTime.Now
		End If
	End Sub


	Private Shared _UserGroupCache As GartaNiaDictionary(Of Integer, Group)

	Public Shared Property GroupCache() As GartaNiaDictionary(Of Integer, Group)
		Get
			If _UserGroupCache Is Nothing Then
				_UserGroupCache = New GartaNiaDictionary(Of Integer, Group)()
			End If
			Return _UserGroupCache
		End Get
		Set(ByVal value As GartaNiaDictionary(Of Integer, Group))
			_UserGroupCache = value
			If value Is Nothing Then
				_AllUserGroupsLoaded = False
			End If
		End Set
	End Property

	Private Shared _AllUserGroupsLoaded As Boolean = False

	Public Shared Function LoadByGroupId(ByVal provider As Provider, ByVal groupId As Integer) As Group
		CheckClearCache()
		If GroupCache.ContainsKey(groupId) Then
			Return GroupCache(groupId)
		Else
			Dim group = Fundamentals.Model.Users.Group.LoadById(provider, groupId)
			' A group that is not found is not cached, so each later lookup of that id goes back
			' to the loader. A found group is stored under its own GroupId.
			If Not group Is Nothing Then
				If Not GroupCache.ContainsKey(groupId) Then
					GroupCache.Add(group.GroupId, group)
				End If
			End If
			Return group
		End If
	End Function

	Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Group)
		CheckClearCache()
		Dim ret As New GartaNiaObjectList(Of Group)
		' The cache is served only after a full load, because groups added one by one through
		' LoadByGroupId do not make it complete.
		If _AllUserGroupsLoaded Then
			For Each group In GroupCache.Values
				ret.Add(group)
			Next
		Else
			ret = Group.LoadAll(provider)
			If ret Is Nothing Then
				ret = New GartaNiaObjectList(Of Group)()
			End If
			For Each group In ret
				If Not GroupCache.ContainsKey(group.GroupId) Then
					GroupCache.Add(group.GroupId, group)
				End If
			Next
			_AllUserGroupsLoaded = True
		End If
		Return ret
	End Function

	''' <summary>
	''' The timestamp is left unchanged here; only CheckClearCache restarts the timeout window.
	''' </summary>
	Public Shared Sub ClearCache()
		_UserGroupCache = Nothing
		_AllUserGroupsLoaded = False
	End Sub

End Class
