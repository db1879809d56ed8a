' Holds the fixed set of active languages and lets callers test a raw integer against it.
Namespace Fundamentals.Enums

Public Module LanguagesExtension
    ''' <summary>
    ''' Language
    ''' In collection for what we have resources on how activ and full support application language
    ''' </summary>
    Private _SupportedActiveLanguages As Collections.ObjectModel.ReadOnlyCollection(Of Languages)

    ''' <summary>
    ''' Language
    ''' The supported active languages
    ''' </summary>
    Public ReadOnly Property SupportedActiveLanguages As Collections.ObjectModel.ReadOnlyCollection(Of Languages)
        Get


            ' Built once on first read, then reused; the read-only wrapper stops callers from
            ' changing the set of Danish, English and Swedish.
            If _SupportedActiveLanguages Is Nothing Then
                Dim list As New List(Of Languages)
                list.AddRange(New Languages() {Languages.Danish, Languages.English, Languages.Swedish})
                _SupportedActiveLanguages = New ObjectModel.ReadOnlyCollection(Of Languages)(list)
            End If

            Return _SupportedActiveLanguages
        End Get

    End Property


    Public Function IsLanguageInSupportedActiveLanguages(ByVal languageInt As Integer) As Boolean

        ' Zero and negative values are rejected before any enum check.
        If languageInt <= 0 Then
            Return False
        End If

        ' An integer that is no defined Languages value returns False without scanning the set.
        If System.Enum.IsDefined(GetType(Languages), languageInt) Then
            For Each activeLanguage As Languages In SupportedActiveLanguages
                ' Compares the enum member with the integer by its numeric value.
                If activeLanguage = languageInt Then
                    Return True
                End If
            Next

            Return False
        Else
            Return False
        End If

    End Function

End Module


End Namespace
