Namespace Model.Providers.WebService
    Partial Public Class User

        ''' <summary>
        ''' The id of the user of the current Windows account, as the provider asks it when it was made
        ''' without a user (single sign-on): the user of the account's SID, else of its account and
        ''' domain (Environment.UserName / UserDomainName, as the offline storage matches them). Where
        ''' the runtime cannot give the SID (Mono) only the account is asked. 0 when the server knows
        ''' no such user.
        ''' </summary>
        Public Overrides Function LoadUserId() As Int32
            Dim sid As String = Nothing
            Try
                sid = System.Security.Principal.WindowsIdentity.GetCurrent().User.Value
            Catch ex As Exception When TypeOf ex Is NotImplementedException OrElse TypeOf ex Is PlatformNotSupportedException
            End Try

            Dim user As Model.Users.User = Nothing
            If Not String.IsNullOrEmpty(sid) Then user = LoadBySID(sid)
            If user Is Nothing Then user = LoadByAccountAndDomain(Environment.UserName, Environment.UserDomainName)
            Return If(user Is Nothing, 0, user.UserId)
        End Function

    End Class
End Namespace
