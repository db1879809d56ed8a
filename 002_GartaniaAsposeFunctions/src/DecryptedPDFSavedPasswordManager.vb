''' <summary>
''' Keeps one password per user account in an in-memory list. Both methods hold a lock on that list,
''' so concurrent set and get calls see a consistent set of entries. Setting a password for an
''' account already present overwrites its password. Otherwise it adds a new entry. Reading returns
''' the stored password, or an empty string when the account has no entry.
''' </summary>
Public Class DecryptedPDFSavedPasswordManager
    Private _SavedPassowrdForPDFDecryption As List(Of SavedPassword)

    Public Sub New()
        _SavedPassowrdForPDFDecryption = New List(Of SavedPassword)
    End Sub

    Public Sub SetSavedPasswordForPdfDecryption(ByVal userAccount As String, ByVal password As String)
        SyncLock _SavedPassowrdForPDFDecryption
            If _SavedPassowrdForPDFDecryption Is Nothing Then _SavedPassowrdForPDFDecryption = New List(Of SavedPassword)
            ' The first match is taken. Because a new entry is added only when no match exists,
            ' each account has at most one entry.
            Dim savedPwd As SavedPassword = _SavedPassowrdForPDFDecryption.Where(Function(o) o.UserAccount = userAccount).FirstOrDefault
            If savedPwd Is Nothing Then
                _SavedPassowrdForPDFDecryption.Add(New SavedPassword(userAccount, password))
            Else
                savedPwd.Password = password
            End If
        End SyncLock
    End Sub

    Public Function GetSavedPasswordForPdfDecryption(ByVal userAccount As String) As String
        SyncLock _SavedPassowrdForPDFDecryption
            If _SavedPassowrdForPDFDecryption Is Nothing Then Return ""
            Dim savedPwd As SavedPassword = _SavedPassowrdForPDFDecryption.Where(Function(o) o.UserAccount = userAccount).FirstOrDefault
            If savedPwd IsNot Nothing Then Return savedPwd.Password
            Return ""
        End SyncLock
    End Function

    ''' <summary>
    ''' Mutable entry that pairs an account with its password. Updates change the password in place,
    ''' so a match found in the list is edited directly.
    ''' </summary>
    Public Class SavedPassword
        Public UserAccount, Password As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal userAccount As String, ByVal password As String)
            Me.UserAccount = userAccount
            Me.Password = password
        End Sub
    End Class
End Class
