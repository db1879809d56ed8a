' Declares an empty SettingGroup class with no members or declared base type.
Namespace Objects.Settings
Public Class SettingGroup

End Class
End Namespace
