Namespace Permission
    ''' <summary>
    ''' Roles by RoleId, filled once with the metaform field roles and, for an id not found there,
    ''' once with all roles.
    ''' </summary>
    Public NotInheritable Class RoleCache

        Private Shared ReadOnly _Roles As New Dictionary(Of Integer, Fundamentals.Model.Permission.Role)
        Private Shared _MetaformFieldRolesLoaded As Boolean = False
        Private Shared _AllRolesLoaded As Boolean = False
        Private Shared ReadOnly _SyncObject As New Object()

        Private Sub New()
        End Sub

        Private Shared Sub AddRoles(roles As IEnumerable(Of Fundamentals.Model.Permission.Role))
            If roles Is Nothing Then Return
            SyncLock _SyncObject
                For Each role In roles
                    If role IsNot Nothing AndAlso Not _Roles.ContainsKey(role.RoleId) Then _Roles.Add(role.RoleId, role)
                Next
            End SyncLock
        End Sub

        Public Shared Sub LoadAllMetaformFieldRoles(provider As Fundamentals.Model.Provider)
            If _MetaformFieldRolesLoaded Then Return
            Dim roles = Fundamentals.Model.Permission.Role.LoadAllMetaformFieldRoles(provider)
            If roles IsNot Nothing Then AddRoles(roles.Cast(Of Fundamentals.Model.Permission.Role)())
            _MetaformFieldRolesLoaded = True
        End Sub

        Public Shared Function GetRolebyId(provider As Fundamentals.Model.Provider, roleId As Integer) As Fundamentals.Model.Permission.Role
            SyncLock _SyncObject
                If _Roles.ContainsKey(roleId) Then Return _Roles(roleId)
            End SyncLock
            If Not _AllRolesLoaded Then
                Dim roles = Fundamentals.Model.Permission.Role.LoadAll(provider)
                If roles IsNot Nothing Then AddRoles(roles.Cast(Of Fundamentals.Model.Permission.Role)())
                _AllRolesLoaded = True
            End If
            SyncLock _SyncObject
                If _Roles.ContainsKey(roleId) Then Return _Roles(roleId)
            End SyncLock
            Return Nothing
        End Function

    End Class
End Namespace
