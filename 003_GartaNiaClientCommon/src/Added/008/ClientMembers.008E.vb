' Members the client's (008) main window uses on 003's action runner and login form, written from
' their callers there (GartaNiaExplorer.81/.83.vb).

Namespace Global.GartaNia.Client.ActionModel
    Partial Public Class Action
        Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (hWnd As IntPtr) As Boolean

        ''' <summary>Brings the main window of a running Outlook to the front (nothing when Outlook does not run).</summary>
        Public Shared Sub SetOutlookInForeground()
            Try
                For Each process As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("OUTLOOK")
                    If process.MainWindowHandle <> IntPtr.Zero Then
                        SetForegroundWindow(process.MainWindowHandle)
                        Exit For
                    End If
                Next
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is System.ComponentModel.Win32Exception
            End Try
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client
    Partial Public Class LoginForm
        ''' <summary>The name under which the Microsoft (Entra ID) sign-in of the OS account is kept in the credential store.</summary>
        Public Const MSLoginOSAccStorageKey As String = "GartaNia_MSLogin_OSAccount"
    End Class
End Namespace
