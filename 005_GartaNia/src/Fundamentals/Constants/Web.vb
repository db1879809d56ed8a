Namespace Fundamentals.Constants
    ''' <summary>
    ''' Checks on web values shared by the model and the helper classes.
    ''' </summary>
    Partial Public NotInheritable Class Web

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True for a single plain e-mail address such as "anna@example.com". Nothing, an empty
        ''' text, a display-name form ("Anna &lt;anna@example.com&gt;"), a list or text that is no
        ''' address give False.
        ''' </summary>
        Public Shared Function ValidateEmail(email As String) As Boolean
            If String.IsNullOrWhiteSpace(email) Then
                Return False
            End If
            Dim trimmed As String = email.Trim()
            Try
                Dim address As New System.Net.Mail.MailAddress(trimmed)
                Return String.Equals(address.Address, trimmed, StringComparison.OrdinalIgnoreCase) AndAlso
                    address.Host.Contains(".")
            Catch ex As FormatException
                Return False
            End Try
        End Function

    End Class
End Namespace
