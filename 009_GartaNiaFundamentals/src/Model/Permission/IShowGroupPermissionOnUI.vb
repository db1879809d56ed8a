' Extends IShowPermissionOnUI, so implementers also carry DisabledGroupOrUser, and adds IsLocal
' and SynchronizeSource properties.
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
    Public Interface IShowGroupPermissionOnUI
        Inherits IShowPermissionOnUI

        Property IsLocal As Group.GroupTypes

        Property SynchronizeSource As Enums.SynchronizeSource
    End Interface
End Namespace
