' The permission look-ups of the client's (008) main window on the permission caches of
' CommonFunctions, written from their callers there.

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions
        ''' <summary>The cached permissions of the object id in table tableId (loaded when not cached yet).</summary>
        Public Shared Function PermissionOf(tableId As Global.GartaNia.Fundamentals.Enums.TableId, id As Integer) As ClientObjects.Permission
            Select Case tableId
                Case Global.GartaNia.Fundamentals.Enums.TableId.File : Return FilePermission(id)
                Case Global.GartaNia.Fundamentals.Enums.TableId.FileFolder : Return FileFolderPermission(id)
                Case Global.GartaNia.Fundamentals.Enums.TableId.OUFolder : Return OuFolderPermission(id)
                Case Global.GartaNia.Fundamentals.Enums.TableId.Document : Return DocumentPermission(id)
                Case Else : Return New ClientObjects.Permission(Global.GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(Provider, tableId, id))
            End Select
        End Function

        ''' <summary>Drops the cached permissions of the object id in table tableId, so they are loaded anew.</summary>
        Public Shared Sub RemoveCachedPermission(tableId As Global.GartaNia.Fundamentals.Enums.TableId, id As Integer)
            SyncLock _SyncRoot
                Select Case tableId
                    Case Global.GartaNia.Fundamentals.Enums.TableId.File : _FilePermissions.Remove(id)
                    Case Global.GartaNia.Fundamentals.Enums.TableId.FileFolder : _FileFolderPermissions.Remove(id)
                    Case Global.GartaNia.Fundamentals.Enums.TableId.OUFolder : _OuFolderPermissions.Remove(id)
                    Case Global.GartaNia.Fundamentals.Enums.TableId.Document : _DocumentPermissions.Remove(id)
                End Select
            End SyncLock
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.Common
    Partial Public NotInheritable Class PermissionCashe
        ''' <summary>Drops the cached permissions of the object, so they are loaded anew.</summary>
        Public Shared Sub RemovePermissionFromHashTable(id As Integer, tableId As Global.GartaNia.Fundamentals.Enums.TableId)
            CommonFunctions.RemoveCachedPermission(tableId, id)
        End Sub

        ''' <summary>The permissions of the object id in table tableId.</summary>
        Public Shared Function GetPermissionHashTable(id As Integer, tableId As Global.GartaNia.Fundamentals.Enums.TableId) As ClientObjects.Permission
            Return CommonFunctions.PermissionOf(tableId, id)
        End Function

        ''' <summary>Whether the user has the function on the object id in table tableId.</summary>
        Public Shared Function HasPermission(id As Integer, tableId As Global.GartaNia.Fundamentals.Enums.TableId, func As Global.GartaNia.Fundamentals.Enums.Function) As Boolean
            Dim permission As ClientObjects.Permission = CommonFunctions.PermissionOf(tableId, id)
            Return permission IsNot Nothing AndAlso permission.HasPermission(func)
        End Function

        ''' <summary>The permissions of a tree or grid item (anything with Id and Type, the node type).</summary>
        Public Shared Function GetPermission(item As Object) As ClientObjects.Permission
            If item Is Nothing Then Return Nothing
            Dim nodeType As Global.GartaNia.Fundamentals.Enums.NodeType = CType(item.Type, Global.GartaNia.Fundamentals.Enums.NodeType)
            Return CommonFunctions.PermissionOf(Global.GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(nodeType, True), CInt(item.Id))
        End Function

        ''' <summary>Whether the user has the function on every item of the list (tree or grid items).</summary>
        Public Shared Function HasPermissionByOuItemList(items As IEnumerable, func As Global.GartaNia.Fundamentals.Enums.Function) As Boolean
            If items Is Nothing Then Return False
            For Each item As Object In items
                Dim permission As ClientObjects.Permission = GetPermission(item)
                If permission Is Nothing OrElse Not permission.HasPermission(func) Then Return False
            Next
            Return True
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.ClientObjects
    Partial Public Class Permission
        ''' <summary>The functions the user userId may use on the object recordId of table tableId (loaded from the server).</summary>
        Public Sub New(tableId As Global.GartaNia.Fundamentals.Enums.TableId, recordId As Integer, userId As Integer, Optional provider As Global.GartaNia.Fundamentals.Model.Provider = Nothing)
            Me.New(Global.GartaNia.Fundamentals.Model.Permission.Permission.LoadPermission(If(provider, Global.GartaNia.Client.Common.MyApplication.Provider), tableId, recordId, userId))
            Me.TableId = tableId
            Me.RecordId = recordId
        End Sub

        ''' <summary>The table and the record the permissions were loaded for (0 when built from a table of functions).</summary>
        Public ReadOnly Property TableId As Global.GartaNia.Fundamentals.Enums.TableId
        Public ReadOnly Property RecordId As Integer
    End Class
End Namespace
