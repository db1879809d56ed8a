Namespace Fundamentals.Constants
    Partial Public NotInheritable Class Web

        ''' <summary>
        ''' True when every entry of the list (entries split at separator; empty entries, e.g. after
        ''' a trailing separator, are skipped) is a valid single address by ValidateEmail, and there
        ''' is at least one entry.
        ''' </summary>
        Public Shared Function IsValidEmailList(emailList As String, separator As Char) As Boolean
            If String.IsNullOrWhiteSpace(emailList) Then
                Return False
            End If
            Dim entries = emailList.Split(separator).Where(Function(entry) Not String.IsNullOrWhiteSpace(entry)).ToList()
            Return entries.Count > 0 AndAlso entries.All(Function(entry) ValidateEmail(entry))
        End Function

    End Class
End Namespace
