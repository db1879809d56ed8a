''' <summary>
''' One installed GartaNia product as InstallForm reads it from the registry's uninstall entries.
''' </summary>
Public Class ApplicationInfo
    Public Property DisplayName As String
    Public Property DisplayVersion As String
    Public Property UninstallString As String
End Class
