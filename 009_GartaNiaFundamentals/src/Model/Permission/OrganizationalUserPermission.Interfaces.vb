Namespace Model.Permission
  Partial Public Class OrganizationalUserPermission
    Inherits OrganizationalPermission
    Implements IShowPermissionOnUI,
               GartaNia.Fundamentals.Model.Permission.IShowUserPermissionOnUI
  End Class
End Namespace
