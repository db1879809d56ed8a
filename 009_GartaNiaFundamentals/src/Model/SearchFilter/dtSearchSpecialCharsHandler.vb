Namespace Model.SearchFilter
Public Class dtSearchSpecialCharsHandler

    Private Shared _SubstitutionDictionary As Dictionary(Of Char, Char)

    ''' <summary>
    ''' Built on first access, and every later call returns the same Dictionary instance. A caller
    ''' that edits it changes the substitution for all users.
    ''' </summary>
    Public Shared ReadOnly Property SubstitutionDictionary As Dictionary(Of Char, Char)
        Get
            If _SubstitutionDictionary Is Nothing Then

                ' Here we will store only those characters, that give a hard times to dtSearch
                ' If needed we should add them here, in order to substitute them also

                _SubstitutionDictionary = New Dictionary(Of Char, Char)

                ' Dictionary.Add throws on a repeated key, so a character added twice makes the
                ' first read of this property fail.
                With _SubstitutionDictionary
                    ' it seems, that the condition operators are processed !!!!
                    ' so good substitution symbol must be quite unrecognizable
                    ' like operators 
                    .Add("="c, "ɐ"c)
                    .Add("-"c, "ɑ"c)
                    .Add("&"c, "ɒ"c)
                    .Add("."c, "ɓ"c)
                    .Add("_"c, "ɔ"c)
                    .Add(";"c, "ɕ"c)
                    .Add(":"c, "ɖ"c)
                    .Add("+"c, "ɗ"c)
                    .Add("@"c, "ɘ"c)
                    .Add("!"c, "ə"c)
                    ' The key is the typographic right single quote (U+2019), not the ASCII
                    ' apostrophe.
                    .Add("’"c, "ɚ"c)
                    .Add("`"c, "ɛ"c)
                    .Add("%"c, "ɜ"c)
                    .Add("#"c, "ɝ"c)
                    .Add("/"c, "ɞ"c)
                    .Add("\"c, "ɟ"c)

                End With

            End If

            Return _SubstitutionDictionary
        End Get
    End Property


End Class
End Namespace
