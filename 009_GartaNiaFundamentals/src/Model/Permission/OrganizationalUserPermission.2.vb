Namespace Model.Permission
  Partial Public Class OrganizationalUserPermission
    Inherits OrganizationalUserPermissionBase
    Implements IShowPermissionOnUI,
               Permission.IShowUserPermissionOnUI
  End Class
End Namespace
