' Setting subtype that declares no members beyond those of Setting.
Namespace Objects.Settings
Public Class IntegerSetting
    Inherits Setting

End Class
End Namespace
