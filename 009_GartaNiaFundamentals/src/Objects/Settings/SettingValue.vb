' Declares an empty SettingValue class with no members or declared base type.
Namespace Objects.Settings
Public Class SettingValue

End Class
End Namespace
