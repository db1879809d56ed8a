Namespace Microsoft.WindowsAPICodePack.Dialogs
    Public Class Dummy
    End Class
End Namespace
Namespace Microsoft.WindowsAPICodePack.Shell
    Public Class Dummy
    End Class
End Namespace
Namespace Microsoft.WindowsAPICodePack.Shell.PropertySystem
    Public Class Dummy
    End Class
End Namespace
Namespace Microsoft.WindowsAPICodePack.Taskbar
    Public Class Dummy
    End Class
End Namespace
