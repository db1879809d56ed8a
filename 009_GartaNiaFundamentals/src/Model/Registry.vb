' Tells whether a registry subkey exists under one of the predefined hives, first mapping the
' PossibleRoots value to the matching Microsoft.Win32.Registry root.
Imports Microsoft.Win32

Namespace Model
    Public Class Registry

        Public Enum PossibleRoots
            HKEY_CLASSES_ROOT
            HKEY_CURRENT_CONFIG
            HKEY_CURRENT_USER
            HKEY_DYNDATA
            HKEY_LOCALE_MACHINE
            HKEY_PERFORMANCE_DATA
            HKEY_USERS
        End Enum

        ''' <summary>
        ''' Opens the subkey read-only and closes it straight away. Returns False when the root maps
        ''' to Nothing or the subkey is missing.
        ''' </summary>
        Public Shared Function KeyExist(rootKey As PossibleRoots, key As String) As Boolean
            Dim r As RegistryKey
            r = GetRegKey(rootKey)
            If r IsNot Nothing Then r = r.OpenSubKey(key, False)
            If CObj(r) Is Nothing Then
                Return False
            Else
                r.Close()
                r = Nothing
                Return True
            End If
        End Function

        Private Shared Function GetRegKey(roots As PossibleRoots) As RegistryKey
            Select Case roots
                Case PossibleRoots.HKEY_CLASSES_ROOT : Return Microsoft.Win32.Registry.ClassesRoot
                Case PossibleRoots.HKEY_CURRENT_CONFIG : Return Microsoft.Win32.Registry.CurrentConfig
                Case PossibleRoots.HKEY_CURRENT_USER : Return Microsoft.Win32.Registry.CurrentUser
                Case PossibleRoots.HKEY_LOCALE_MACHINE : Return Microsoft.Win32.Registry.LocalMachine
                Case PossibleRoots.HKEY_PERFORMANCE_DATA : Return Microsoft.Win32.Registry.PerformanceData
                Case PossibleRoots.HKEY_USERS : Return Microsoft.Win32.Registry.Users
                ' HKEY_DYNDATA has no case of its own and ends here, so KeyExist always reports
                ' False for it.
                Case Else : Return Nothing
            End Select
        End Function

    End Class
End Namespace
