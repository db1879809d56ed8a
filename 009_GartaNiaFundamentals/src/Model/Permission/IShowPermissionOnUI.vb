' Requires implementers to expose one settable Boolean, DisabledGroupOrUser.
Namespace Model.Permission
    Public Interface IShowPermissionOnUI
        Property DisabledGroupOrUser As Boolean
    End Interface
End Namespace
