' Members the client's (008) main window uses on 003's login form, written from their callers there
' (GartaNiaExplorer.ExternalPublishWorkflow/.BasicSettings.vb).

Namespace Global.GartaNia.Client
    Partial Public Class LoginForm
        ''' <summary>The name under which the Microsoft (Entra ID) sign-in of the OS account is kept in the credential store.</summary>
        Public Const MSLoginOSAccStorageKey As String = "GartaNia_MSLogin_OSAccount"
    End Class
End Namespace
