Namespace Global.GartaNia

    ''' <summary>
    ''' Small text checks and clean-ups the model uses. Written from its callers.
    ''' </summary>
    Public NotInheritable Class TextHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when value is a GUID in one of the usual forms ("N", "D", "B" or "P"); Nothing or
        ''' empty text is not one.
        ''' </summary>
        Public Shared Function IsGuid(ByVal value As String) As Boolean
            If String.IsNullOrWhiteSpace(value) Then Return False
            Dim result As Guid
            Return Guid.TryParse(value.Trim(), result)
        End Function

        ''' <summary>
        ''' The text without the characters an XML document cannot hold (control characters other
        ''' than tab, line feed and carriage return, lone surrogates and U+FFFE/U+FFFF). Nothing
        ''' gives Nothing.
        ''' </summary>
        Public Shared Function RemoveTroublesomeCharacters(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return text
            Dim sb As New System.Text.StringBuilder(text.Length)
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If Char.IsHighSurrogate(c) Then
                    If i + 1 < text.Length AndAlso Char.IsLowSurrogate(text(i + 1)) Then
                        sb.Append(c).Append(text(i + 1))
                        i += 1
                    End If
                ElseIf Char.IsLowSurrogate(c) Then
                    ' a low surrogate without its high one is dropped
                ElseIf c = ChrW(9) OrElse c = ChrW(10) OrElse c = ChrW(13) OrElse (c >= ChrW(&H20) AndAlso c <= ChrW(&HFFFD)) Then
                    sb.Append(c)
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

    End Class

End Namespace
