' Extends the UI permission contract with user-only data: a user type, hidden and synchronized
' flags, and an access relation, each readable and settable.
Namespace Model.Permission
    ''' <summary>
    ''' DisabledGroupOrUser comes in through IShowPermissionOnUI.
    ''' </summary>
    Public Interface IShowUserPermissionOnUI
        Inherits IShowPermissionOnUI

        Property UserType As Fundamentals.Enums.UserType
        Property IsUserHidden As Boolean
        Property IsSynchronizedUser As Boolean
        Property AccessRelation As Fundamentals.Enums.UserAccessRelation
    End Interface
End Namespace
