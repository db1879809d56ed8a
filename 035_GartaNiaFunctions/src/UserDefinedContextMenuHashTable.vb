' Caches user-defined menus in three levels: node type, then object type id, then menu style, then
' the menu itself. Each level is created on demand. GetUserDefinedContextMenu answers from the
' cache or loads the menu through UserDefinedMenu.LoadByInstanceAndType and stores it.
' GetUserDefinedMenuByMenuId first scans one node type's cached menus for a menu id and otherwise
' falls back to that lookup. Clear drops the whole tree, and the MenuCache getter rebuilds an
' empty one on next access.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Enums
Public Class UserDefinedMenuCache

	Private Shared _UserDefinedMenuCache As GartaNiaDictionary(Of NodeType, MenuHashTable)

	Public Shared Property MenuCache() As GartaNiaDictionary(Of NodeType, MenuHashTable)
		Get
			If _UserDefinedMenuCache Is Nothing Then
				_UserDefinedMenuCache = New GartaNiaDictionary(Of NodeType, MenuHashTable)()
			End If
			Return _UserDefinedMenuCache
		End Get
		Set(ByVal value As GartaNiaDictionary(Of NodeType, MenuHashTable))
			_UserDefinedMenuCache = value
		End Set
	End Property


	''' <summary>
	''' objectTypeId defaults to 0, so calls that omit it share the 0 bucket. typeId is only passed
	''' to the loader and is not part of the key, so calls that differ only in typeId get the same
	''' cached menu.
	''' </summary>
	Public Shared Function GetUserDefinedContextMenu(ByVal provider As Provider, ByVal typeId As Integer, ByVal nodeType As NodeType, ByVal menuStyle As UserDefinedMenuStyle, Optional ByVal objectTypeId As Integer = Nothing) As UserDefinedMenu
		If Not MenuCache.ContainsKey(nodeType) Then
			MenuCache.Add(nodeType, New MenuHashTable)
		End If
		If MenuCache(nodeType).ContainsKey(objectTypeId) Then
			If MenuCache(nodeType)(objectTypeId).ContainsKey(menuStyle) Then
				Return MenuCache(nodeType)(objectTypeId)(menuStyle)
			Else
				' A non-positive typeId is only logged; the load still runs with it.
				If typeId <= 0 Then
					LogException.LogFromClient(provider, String.Format("Debug exception: 102771 - Wrong argument typeId: {0}", typeId), False)
				End If
				Dim menu = UserDefinedMenu.LoadByInstanceAndType(provider, typeId, nodeType, menuStyle, objectTypeId)
				' An exception from Add is ignored, and the freshly loaded menu is still returned
				' to the caller.
				Try
					MenuCache(nodeType)(objectTypeId).Add(menuStyle, menu)
				Catch ex As Exception
				End Try
				Return menu
			End If
		Else
			' The style table for a new object type id is created before loading, so the following
			' Add always has a table to write into.
			MenuCache(nodeType).Add(objectTypeId, New MenuStyleHasheTable)
			Dim menu = UserDefinedMenu.LoadByInstanceAndType(provider, typeId, nodeType, menuStyle, objectTypeId)
			Try
				MenuCache(nodeType)(objectTypeId).Add(menuStyle, menu)
			Catch ex As Exception
			End Try
			Return menu
		End If

	End Function

	Public Shared Function GetUserDefinedMenuByMenuId(ByVal provider As Provider, ByVal menuId As Integer, ByVal typeId As Integer, ByVal nodeType As NodeType, ByVal menuStyle As UserDefinedMenuStyle, ByVal objectTypeId As Integer) As UserDefinedMenu
		Dim ret As UserDefinedMenu = Nothing
		Try

			If menuId > 0 AndAlso Not MenuCache Is Nothing Then
				If MenuCache.ContainsKey(nodeType) Then
					Dim nodeTypesHashTable = MenuCache(nodeType)
					If Not nodeTypesHashTable Is Nothing AndAlso nodeTypesHashTable.Count > 0 Then
						' Only menus under the given node type are searched. The first menu whose
						' MenuId matches wins, in the dictionaries' enumeration order.
						For Each nodeTypeValue In nodeTypesHashTable
							If Not nodeTypeValue.Value Is Nothing Then
								Dim typeIdVal = nodeTypeValue.Value
								If Not typeIdVal Is Nothing AndAlso typeIdVal.Count > 0 Then
									For Each typeVal In typeIdVal
										If Not typeVal.Value Is Nothing AndAlso typeVal.Value.MenuId = menuId Then
											Return typeVal.Value
										End If
									Next
								End If
							End If
						Next
					End If
				End If
			End If
			' The fallback runs only when typeId is positive; otherwise an uncached menu id yields
			' Nothing. Exceptions are logged and also yield Nothing.
			If typeId > 0 Then
				ret = GetUserDefinedContextMenu(provider, typeId, nodeType, menuStyle, objectTypeId)
			End If
		Catch ex As Exception
			LogException.LogFromClient(provider, ex, True)
		End Try
		Return ret
	End Function

	Public Shared Sub Clear()
		_UserDefinedMenuCache = Nothing
	End Sub

	''' <summary>
	''' Builds a text dump of the cache tree with item counts, a count of empty slots, and how many
	''' slots share each menu id.
	''' </summary>
	Public Shared Function Debug_GetHierarchy(ByVal provider As Provider) As String
		Try
			Dim ret As New Text.StringBuilder()
			Dim menuIdCountPair As New Dictionary(Of Integer, Integer)
			Dim countNullMenues = 0
			ret.AppendLine(vbTab & String.Format("Debug_GetHierarchy: {0} ", DateTime.Now.ToLongTimeString()))
			For Each nodeTypeKey In MenuCache.Keys
				Dim nodeTypesHashTable = MenuCache(nodeTypeKey)
				If Not nodeTypesHashTable Is Nothing Then
					ret.AppendLine(String.Format("NodeType: {0} ({1}) - Count: {2}", nodeTypeKey.ToString(), CInt(nodeTypeKey).ToString(), nodeTypesHashTable.Count.ToString()))
					For Each objectIdKey In nodeTypesHashTable.Keys
						Dim typeIdVal = nodeTypesHashTable(objectIdKey)
						If Not typeIdVal Is Nothing Then
							ret.AppendLine(vbTab & String.Format("TypeId: {0}  - Count: {1}", objectIdKey.ToString(), typeIdVal.Count.ToString()))
							For Each menuTypeKey In typeIdVal.Keys
								Dim menu = typeIdVal(menuTypeKey)
								If Not menu Is Nothing Then
									Dim itemsCount = 0
									If Not menu.ListItemsWithoutLoad Is Nothing Then
										itemsCount = menu.ListItemsWithoutLoad.Count
									End If
									ret.AppendLine(vbTab & vbTab & String.Format("UserDefinedMenuStyle: {0} ({1}); {2} ({3}) - Count: {4}", menuTypeKey.ToString(), CInt(menuTypeKey).ToString(), menu.DisplayTitle, menu.MenuId.ToString(), itemsCount.ToString()))
									' The same menu id can sit in several slots, and this tally
									' shows how often each one appears.
									If menuIdCountPair.ContainsKey(menu.MenuId) Then
										menuIdCountPair(menu.MenuId) += 1
									Else
										menuIdCountPair.Add(menu.MenuId, 1)
									End If
								Else
									ret.AppendLine(vbTab & vbTab & String.Format("UserDefinedMenuStyle: {0} ({1}) - null", menuTypeKey.ToString(), CInt(menuTypeKey).ToString()))
									countNullMenues += 1
								End If
							Next
						Else
							ret.AppendLine(vbTab & String.Format("TypeId: {0} - null", objectIdKey.ToString()))
						End If
					Next
				Else
					ret.AppendLine(String.Format("NodeType: {0} ({1}) - null", nodeTypeKey.ToString(), CInt(nodeTypeKey).ToString()))
				End If
			Next
			ret.AppendLine(String.Format("----------- CountNullMenues: {0} -----------", countNullMenues.ToString()))
			ret.AppendLine("----------- MenuIdCountPair ------------")
			For Each menuIdCount In menuIdCountPair
				' The call passes typeId 0 and the default node type, so it only scans that node
				' type and never loads. Menus cached under other node types get an empty title
				' here.
				Dim menu = GetUserDefinedMenuByMenuId(provider, menuIdCount.Key, Nothing, Nothing, Nothing, Nothing)
				Dim title As String = String.Empty
				If Not menu Is Nothing Then
					title = menu.DisplayTitle
				End If
				ret.AppendLine(String.Format("{0} - {1} ({2})", menuIdCount.Key.ToString(), menuIdCount.Value.ToString(), title))
			Next
			' If anything fails, the exception text is returned in place of the dump.
			Debug_GetHierarchy = ret.ToString()
		Catch ex As Exception
			Debug_GetHierarchy = ex.ToString()
		End Try
	End Function
	
End Class


''' <summary>
''' Second cache level, keyed by object type id.
''' </summary>
Public Class MenuHashTable
	Inherits GartaNiaDictionary(Of Integer, MenuStyleHasheTable)

End Class

''' <summary>
''' Third cache level, keyed by menu style.
''' </summary>
Public Class MenuStyleHasheTable
	Inherits GartaNiaDictionary(Of UserDefinedMenuStyle, UserDefinedMenu)
End Class
