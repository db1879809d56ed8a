' Stands in for the jobs of the GartaNia application server that the client's forms of the current
' user send: the password change asks whether the user used that password before (the current one or
' one it replaced, which the data keeps per account); the home-directory form
' stores the user's home directory (read back with the user).
Partial Public Class JobHandler

    ''' <summary>
    ''' The client's jobs of the current user's forms of RunJob's Select.
    ''' </summary>
    Private Function RunCurrentUserJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "User_PasswordHistory_AlreadyUsed"
                Return _Data.WasPasswordUsed(Argument(p, "userId"), Argument(p, "password")).ToString()
            Case "User_SetHomeDirectory"
                Dim user As XElement = _Data.FindUser("userId", Argument(p, "userId"))
                If user Is Nothing Then Return String.Empty
                user.SetAttributeValue("homeDirectory", Argument(p, "homeDirectory"))
                _Data.Save()
                Return String.Empty
        End Select
        Return Nothing
    End Function

End Class
