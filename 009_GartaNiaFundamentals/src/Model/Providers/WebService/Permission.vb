' Sends permission saves, deletes, allow/disallow switches, loads and connect/disconnect
' operations to a remote service. Write methods serialize the given object with ToXmlString, or
' send its ids, run one Job and ignore any response. Read methods return Nothing on a null reply
' (False for IsObjectDisconnected) and otherwise rebuild permissions, permission hash tables,
' lists or a node from the response XML. All traffic goes through WebServiceProvider, the base
' provider cast to WebService.Provider, and the class holds no state of its own.
Imports GartaNia.Fundamentals.Enums 
Imports GartaNia.Fundamentals.Model.Permission

Namespace Model.Providers.WebService

	Public Class Permission
		Inherits Model.Providers.Permission

		' - - - - - - - - - - - - - - - - - - - - 
		' - - Constructor 
		' - - - - - - - - - - - - - - - - - - - - 
		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As Provider
			Get
				' CType throws InvalidCastException when the provider passed to the constructor is
				' not a WebService.Provider, so every call below fails in that case.
				Return CType(MyBase.Provider, WebService.Provider)
			End Get
		End Property

		Public Overrides Sub Save(permission As Model.Permission.Permission)

			Dim request As Provider.Request = New Provider.Request
			' The whole permission is sent as XML text, not just its id, so the server receives
			' every field the object serializes.
			request.Parameters.Add("permission", permission.ToXmlString)

			' The response from Execute is discarded, so Save gives the caller no result and no
			' server-side outcome.
			WebServiceProvider.Execute(Job.SavePermission, request)

		End Sub

		Public Overrides Sub Delete(permission As Model.Permission.Permission)
			Dim request As Provider.Request = New Provider.Request
			' Delete also sends the full serialized permission rather than an id, using the same
			' parameter name as Save.
			request.Parameters.Add("permission", permission.ToXmlString)

			WebServiceProvider.Execute(Job.DeletePermission, request)
		End Sub

		''' <summary>
		''' Allow and Disallow are overloaded by argument type: the compile-time type chooses both
		''' the Job and the parameter name ("organizationalPermission" or "allowablePermission").
		''' </summary>
		Public Overrides Sub Disallow(organizationalPermission As OrganizationalPermission)

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("organizationalPermission", organizationalPermission.ToXmlString)

			WebServiceProvider.Execute(Job.DisallowOrganizationalPermission, request)

		End Sub

		Public Overrides Sub Allow(organizationalPermission As OrganizationalPermission)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("organizationalPermission", organizationalPermission.ToXmlString)

			WebServiceProvider.Execute(Job.AllowOrganizationalPermission, request)
		End Sub

		''' <summary>
		''' Same pattern as the organizational overload, but it runs the allowable-permission Job
		''' under the "allowablePermission" key.
		''' </summary>
		Public Overrides Sub Disallow(allowablePermission As AllowablePermission)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("allowablePermission", allowablePermission.ToXmlString)

			WebServiceProvider.Execute(Job.DisallowAllowablePermission, request)
		End Sub

		Public Overrides Sub Allow(allowablePermission As AllowablePermission)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("allowablePermission", allowablePermission.ToXmlString)

			WebServiceProvider.Execute(Job.AllowAllowablePermission, request)
		End Sub

		Public Overrides Function LoadGroupPermissionById(permissionId As Integer) As Model.Permission.Permission
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("permissionId", permissionId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadGroupPermissionById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The returned element is rebuilt into a Permission with the base Provider passed in;
			' LoadUserPermissionById follows the same steps and differs only in its Job.
			Return Model.Permission.Permission.FromXml(Provider, response.ToXmlElement)
		End Function

		Public Overrides Function LoadUserPermissionById(permissionId As Integer) As Model.Permission.Permission
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("permissionId", permissionId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadUserPermissionById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Permission.Permission.FromXml(Provider, response.ToXmlElement)
		End Function

		Public Overrides Function LoadPermission(tableId As Enums.TableId, recordId As Integer, userId As Integer) As Model.Permission.PermissionHashTable
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermission, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' All three table loaders parse their reply with the same "dictionary" argument; only
			' the Job they send differs.
			Return PermissionHashTable.FromXml(response.ToXmlElement, "dictionary")
		End Function

		Public Overrides Function LoadPermissionOnRoot(tableId As Enums.TableId, recordId As Integer, userId As Integer) As Model.Permission.PermissionHashTable
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermissionOnRoot, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' Same request and parsing as LoadPermission; only Job.LoadPermissionOnRoot is sent
			' instead.
			Return PermissionHashTable.FromXml(response.ToXmlElement, "dictionary")
		End Function

		Public Overrides Function LoadPermissionForNode(tableId As Enums.TableId, recordId As Integer, userId As Integer) As PermissionHashTable
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermissionForNode, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' Same request and parsing as LoadPermission, sent as Job.LoadPermissionForNode.
			Return PermissionHashTable.FromXml(response.ToXmlElement, "dictionary")
		End Function

		Public Overrides Function LoadByNodeIdAndType(nodeId As Integer, nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Permission.Permission)
			If nodeType = NodeType.Shortcut Then nodeType = NodeType.Document ' Shortcuts' permissions are idetical with document's
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("nodeId", nodeId)
			' The possibly remapped node type is sent as its integer value, so a call with (42,
			' Shortcut) sends exactly the same request as (42, Document).
			request.Parameters.Add("nodeType", CInt(nodeType))

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermissionByNodeIdAndType, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return GartaNiaObjectList(Of Model.Permission.Permission).FromXml(Provider.Permission, response.ToXmlElement)
		End Function

		''' <summary>
		''' Here tableId is a plain Integer rather than the TableId enum, and it is sent unchanged.
		''' </summary>
		Public Overrides Function LoadByUserTableAndRecordId(tableId As Integer, recordId As Integer, userId As Integer) As GartaNiaObjectList(Of Model.Permission.Permission)

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermissionByUserTableAndRecordId, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The response is parsed into a Permission list bound to Provider.Permission, the same
			' way LoadByNodeIdAndType does it.
			Return GartaNiaObjectList(Of Model.Permission.Permission).FromXml(Provider.Permission, response.ToXmlElement)
		End Function

		Public Overrides Function GetUserRoles(userId As Integer) As GartaNiaObjectList(Of Model.Permission.Permission)

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetUserRoles, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The user's roles come back as Permission objects, parsed like the other permission
			' lists.
			Return GartaNiaObjectList(Of Model.Permission.Permission).FromXml(Provider.Permission, response.ToXmlElement)
		End Function

#Region "Connect / Disconnect permission"

		Public Overrides Function IsObjectDisconnected(objectId As Integer, objectTableId As Enums.TableId) As Boolean
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("objectId", objectId)
			request.Parameters.Add("objectTableId", CInt(objectTableId))

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsObjectDisconnected, request)

			If response.ServerReturnedNull Then
				' A null reply is reported as False, so callers cannot tell "connected" from "no
				' answer".
				Return False
			End If

			Return CBool(response.ToString)
		End Function

		''' <summary>
		''' Disconnect, Connect and Unroot send the same two parameters and differ only in their
		''' Job; none of them reads the response.
		''' </summary>
		Public Overrides Sub Disconnect(objectId As Integer, objectTableId As Enums.TableId)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("objectId", objectId)
			request.Parameters.Add("objectTableId", CInt(objectTableId))

			WebServiceProvider.Execute(Job.Disconnect, request)
		End Sub

		Public Overrides Sub Connect(objectId As Integer, objectTableId As Enums.TableId)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("objectId", objectId)
			request.Parameters.Add("objectTableId", CInt(objectTableId))

			WebServiceProvider.Execute(Job.Connect, request)
		End Sub

		Public Overrides Sub Unroot(objectId As Integer, objectTableId As Enums.TableId)
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("objectId", objectId)
			request.Parameters.Add("objectTableId", CInt(objectTableId))

			WebServiceProvider.Execute(Job.Unroot, request)
		End Sub

		Public Overrides Function LoadPermissionRootForObject(objectId As Integer, objectTableId As Enums.TableId) As Model.Nodes.NodeBase
			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("objectId", objectId)
			request.Parameters.Add("objectTableId", CInt(objectTableId))

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPermissionRootForObject, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The reply is rebuilt through NodeBase.FromXml with the base Provider, so the caller
			' gets the node that the server reports as the permission root.
			Return Model.Nodes.NodeBase.FromXml(Provider, response.ToXmlElement)
		End Function

#End Region

	End Class

End Namespace
