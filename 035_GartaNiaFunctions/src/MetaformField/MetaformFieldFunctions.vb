' Decides whether the current user holds a given role function on a form field. The see and edit
' checks only fix the function and pass it to the general check. A field with no permissions is
' open to everyone. Otherwise each permission's role is resolved, and the user is allowed if a
' permission whose role carries the function names the user directly, names an "everybody" group,
' or names a group that lists the user.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Functions.Permission

Namespace MetaformField
Public Class MetaformFieldFunctions

    Public Shared Function CheckCurrentUserCanSeeMetaformField(provider As Model.Provider, field As XamlControl) As Boolean
        Return CheckCurrentUserHasMetaformFieldPermission(provider, field, Enums.Function.REVOLVINGMETAFORM_FIELD_SEE)
    End Function

    Public Shared Function CheckCurrentUserCanEditMetaformField(provider As Model.Provider, field As XamlControl) As Boolean
        Return CheckCurrentUserHasMetaformFieldPermission(provider, field, Enums.Function.REVOLVINGMETAFORM_FIELD_EDIT)
    End Function

    Public Shared Function CheckCurrentUserHasMetaformFieldPermission(provider As Model.Provider, field As XamlControl, permissionFunction As Enums.Function) As Boolean
        If field Is Nothing Then Return False
        ' A missing field is denied, while a missing or empty permission list allows access.
        If field.PermissionList Is Nothing OrElse field.PermissionList.Count = 0 Then Return True

        RoleCache.LoadAllMetaformFieldRoles(provider)

        Dim hasPermission = False
        For Each p As Fundamentals.Model.Permission.Permission In field.PermissionList
            If p.Role Is Nothing Then
                ' The resolved role is stored back on the permission, so later checks on the same
                ' field object reuse it.
                p.Role = RoleCache.GetRolebyId(provider, p.RoleId)
            End If
            ' A permission whose role cannot be resolved or has no functions is skipped rather
            ' than treated as a denial.
            If p.Role Is Nothing OrElse p.Role.Functions Is Nothing Then Continue For
            If p.Role.Functions.Where(Function(o As [Function]) o.FunctionId = permissionFunction).Count > 0 Then
                If TypeOf p Is AllowableUserPermission AndAlso DirectCast(p, AllowableUserPermission).UserId = provider.UserId Then
                    hasPermission = True
                    Exit For
                ElseIf TypeOf p Is AllowableGroupPermission Then
                    Dim gp = DirectCast(p, AllowableGroupPermission)
                    ' Group membership is read from the cached group's user list and compared by
                    ' user id.
                    Dim group = UserGroupCache.LoadByGroupId(provider, gp.GroupId)
                    If group IsNot Nothing Then
                        If group.GroupType = Model.Users.Group.GroupTypes.EVERYBODY Then
                            hasPermission = True
                            Exit For
                        ElseIf group IsNot Nothing AndAlso group.Users IsNot Nothing AndAlso group.Users.Count > 0 Then
                            For Each user As Model.Users.User In group.Users
                                If user IsNot Nothing AndAlso user.UserId = provider.UserId Then
                                    hasPermission = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        ' Stays False when no permission both carries the function and matches the user.
        Return hasPermission
    End Function

End Class
End Namespace
