Namespace Model.Users
    Partial Public Class User

        ''' <summary>
        ''' True when account is one of the development team's accounts, for which the client tracks
        ''' its steps. The accounts are listed (separated by ';') in the application setting
        ''' "DevelopersUkraineAccounts"; without that setting no account is one.
        ''' </summary>
        Public Shared Function IsAccountDevelopersUkraine(account As String) As Boolean
            If String.IsNullOrEmpty(account) Then
                Return False
            End If
            Dim accounts As String = System.Configuration.ConfigurationManager.AppSettings("DevelopersUkraineAccounts")
            If String.IsNullOrEmpty(accounts) Then
                Return False
            End If
            Return accounts.Split(";"c).Any(Function(o) String.Equals(o.Trim(), account.Trim(), StringComparison.OrdinalIgnoreCase))
        End Function

    End Class
End Namespace
