Namespace Global.GartaNia.Signing

    ''' <summary>
    ''' Signing helpers the contact providers call. Written from those callers: a contact's stored
    ''' language number is checked against the signing languages (SigningEnums) before it is set.
    ''' </summary>
    Public Class Signing

        ''' <summary>The contact's "not set" language (Contact.Language holds -1 when none is set).</summary>
        Public Const LANGUAGE_NOT_SET As Integer = -1

        ''' <summary>
        ''' Returns language when it is usable for signing, else LANGUAGE_NOT_SET. With
        ''' checkDefined, a number that is no SigningEnums.LanguageType (or is None) is not usable;
        ''' with checkAllowed, a language that is no SigningEnums.AllowedLanguageType is not usable.
        ''' </summary>
        Public Shared Function CheckAndCorrectLanguage(ByVal language As Integer, ByVal checkDefined As Boolean, ByVal checkAllowed As Boolean) As Integer
            If language = LANGUAGE_NOT_SET Then Return LANGUAGE_NOT_SET
            If checkDefined AndAlso (language = CInt(SigningEnums.LanguageType.None) OrElse Not [Enum].IsDefined(GetType(SigningEnums.LanguageType), language)) Then
                Return LANGUAGE_NOT_SET
            End If
            If checkAllowed AndAlso Not [Enum].IsDefined(GetType(SigningEnums.AllowedLanguageType), language) Then
                Return LANGUAGE_NOT_SET
            End If
            Return language
        End Function

    End Class

End Namespace
