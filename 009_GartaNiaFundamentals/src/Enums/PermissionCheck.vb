Namespace Enums

    ''' <summary>
    ''' Values the function permission checks pass as the record id of Function.HasPermission. No
    ''' caller names a specific record there, so each stands for "no record" (0): the function is
    ''' checked on its own, not on one object.
    ''' </summary>
    Public Enum PermissionOption
        View = 0
    End Enum

    ''' <summary>See PermissionOption: Allowed asks whether the function is allowed at all (record 0).</summary>
    Public Enum PermissionValue
        Allowed = 0
    End Enum

    ''' <summary>
    ''' Table ids the function permission checks pass: Administrative functions belong to no table
    ''' (0), as the provider's Function.HasPermission takes them.
    ''' </summary>
    Public Enum TableIdList
        Administrative = 0
    End Enum

End Namespace
