' Setting a user's home directory, as the client's home directory form (008 EditCurrentUserHDForm.vb) calls it.

Namespace Model.Users
    Partial Public Class User
        ''' <summary>Stores homeDirectory as the home directory of the user userId.</summary>
        Public Shared Sub SetHomeDirectory(provider As Provider, userId As Integer, homeDirectory As String)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.User.SetHomeDirectory(userId, homeDirectory)
        End Sub
    End Class
End Namespace
