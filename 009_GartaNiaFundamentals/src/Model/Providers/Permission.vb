' Declares the storage contract for permissions: saving and deleting them, allowing or disallowing
' organizational and allowable permissions, loading them per record, node, user or id, and
' handling an object's place in the permission tree through connect, disconnect and unroot calls.
' Concrete providers implement every query; this class only keeps the provider and turns XML into
' Permission objects through the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers
    Public MustInherit Class Permission
        Inherits ProviderBase(Of Model.Permission.Permission)

        Public MustOverride Sub Save(ByVal permission As Model.Permission.Permission)

        Public MustOverride Sub Delete(ByVal permission As Model.Permission.Permission)

        ''' <summary>
        ''' Allow and Disallow are overloaded on the permission type, so the compile-time type of
        ''' the argument decides whether the organizational or the allowable variant runs.
        ''' </summary>
        Public MustOverride Sub Disallow(ByVal organizationalPermission As OrganizationalPermission)
        Public MustOverride Sub Allow(ByVal organizationalPermission As OrganizationalPermission)

        Public MustOverride Sub Disallow(ByVal allowablePermission As AllowablePermission)
        Public MustOverride Sub Allow(ByVal allowablePermission As AllowablePermission)

        ''' <summary>
        ''' LoadPermission, LoadPermissionOnRoot and LoadPermissionForNode share the same table,
        ''' record and user key and the same result type, so callers pick one by the permissions
        ''' they need, not by signature.
        ''' </summary>
        Public MustOverride Function LoadPermission(ByVal tableId As Enums.TableId, ByVal recordId As Int32, ByVal UserId As Integer) As Model.Permission.PermissionHashTable
        ''' <summary>
        ''' Loads direct and inherited permissions but not default permissions - these are only loaded on the given node.
        ''' </summary>
        ''' <param name="tableId"></param>
        ''' <param name="recordId"></param>
        ''' <param name="UserId"></param>
        ''' <returns></returns>
        Public MustOverride Function LoadPermissionOnRoot(ByVal tableId As Enums.TableId, ByVal recordId As Int32, ByVal UserId As Integer) As Model.Permission.PermissionHashTable

        Public MustOverride Function LoadPermissionForNode(ByVal tableId As Enums.TableId, ByVal recordId As Int32, ByVal UserId As Integer) As Model.Permission.PermissionHashTable

        Public MustOverride Function LoadByNodeIdAndType(ByVal nodeId As Int32, nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Permission.Permission)

        ''' <summary>
        ''' The table id is a plain Int32 here rather than Enums.TableId, so callers pass the
        ''' numeric table value.
        ''' </summary>
        Public MustOverride Function LoadByUserTableAndRecordId(tableId As Int32, recordId As Int32, userId As Int32) As GartaNiaObjectList(Of Model.Permission.Permission)

        Public MustOverride Function LoadGroupPermissionById(permissionId As Integer) As Model.Permission.Permission

        Public MustOverride Function LoadUserPermissionById(permissionId As Integer) As Model.Permission.Permission

        Public MustOverride Function GetUserRoles(userId As Integer) As GartaNiaObjectList(Of Model.Permission.Permission)

        ''' <summary>
        ''' These members and LoadPermissionRootForObject all identify an object by its id together
        ''' with its table id.
        ''' </summary>
        Public MustOverride Function IsObjectDisconnected(objectId As Integer, objectTableId As Enums.TableId) As Boolean
        Public MustOverride Sub Disconnect(objectId As Integer, objectTableId As Enums.TableId)
        Public MustOverride Sub Connect(objectId As Integer, objectTableId As Enums.TableId)
        Public MustOverride Sub Unroot(objectId As Integer, objectTableId As Enums.TableId)

        Public MustOverride Function LoadPermissionRootForObject(objectId As Integer, objectTableId As Enums.TableId) As Model.Nodes.NodeBase

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Permission.Permission
            Return Model.Permission.Permission.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
