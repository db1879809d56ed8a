' Requires implementers to expose a settable InheritedType typed as a TableId.
Namespace Model.Permission
    Public Interface IShowAllowablePermissionOnUI
        Property InheritedType As Fundamentals.Enums.TableId
    End Interface
End Namespace
