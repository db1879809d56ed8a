''' <summary>
''' The name of the operating system this process runs on, worked out from
''' Environment.OSVersion: a Windows version number gives its product name, anything else gives
''' the version string the runtime reports.
''' </summary>
Public NotInheritable Class OSVersionInfo

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Name As String
        Get
            Dim os As OperatingSystem = Environment.OSVersion
            If os.Platform <> PlatformID.Win32NT Then Return os.VersionString
            Dim v As Version = os.Version
            Select Case v.Major
                Case 10
                    Return If(v.Build >= 22000, "Windows 11", "Windows 10")
                Case 6
                    Select Case v.Minor
                        Case 0 : Return "Windows Vista"
                        Case 1 : Return "Windows 7"
                        Case 2 : Return "Windows 8"
                        Case 3 : Return "Windows 8.1"
                    End Select
                Case 5
                    Return If(v.Minor = 0, "Windows 2000", "Windows XP")
            End Select
            Return os.VersionString
        End Get
    End Property

End Class
