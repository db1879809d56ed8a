' Opens help pages via Process.Start, returning False instead of throwing when the input is empty,
' no help link exists or starting fails.
Imports GartaNia.Fundamentals
Public Class GartaNiaHelp

    Public Shared Function ShowHelp([alias] As String, user As Model.Users.User) As Boolean
        Try
            If String.IsNullOrEmpty([alias]) Then Return False
            ' The alias is passed into the @General_HelpUrlPath label; getting the key back
            ' unchanged means no such label exists, so no help opens.
            Dim url As String = Label.GetLabel("@General_HelpUrlPath", user, [alias].Trim)
            If url = "@General_HelpUrlPath" Then Return False 'Nenasel navazujici help
            Process.Start(url)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function ShowHelpByManualUrl(gartaNiaManualUrl As String) As Boolean
        Try
            If String.IsNullOrEmpty(gartaNiaManualUrl) Then Return False
            Process.Start(gartaNiaManualUrl)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
