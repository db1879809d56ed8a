' Keeps the current user's preferences in a shared cache keyed by preference type, and hands out
' lists or single preference objects. Initialize must be called first, because the lazy
' AllUserPreferences getter and every load read SharedProvider and its UserId. The first read
' loads all of the user's preferences at once. Types missing from that load are fetched on each
' request. GetPreferenceByType falls back to a new, unsaved preference with type-specific
' defaults.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Preferences
Public Class PreferencesCache
    Public Const AB_CONTACT_DEFAULT_TABLEID As TableId = TableId.Contact

    Private Shared _SharedProvider As Provider
    ''' <summary>
    ''' Lazily filled map from preference type to the user's preferences; Nothing means not loaded
    ''' yet, so the next read reloads everything.
    ''' </summary>
    Private Shared _AllUserPreferences As GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of UserPreferences))

    Private Shared Property SharedProvider As Provider
        Get
            Return _SharedProvider
        End Get
        Set(value As Provider)
            _SharedProvider = value
        End Set
    End Property

    Private Shared ReadOnly Property AllUserPreferences As GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of UserPreferences))
        Get
            ' An empty dictionary replaces a Nothing load result, so the property never returns
            ' Nothing and stays filled until ClearCache.
            If IsNothing(_AllUserPreferences) Then
                _AllUserPreferences = UserPreferences.LoadAllByUserId(SharedProvider, SharedProvider.UserId)

                If IsNothing(_AllUserPreferences) Then
                    _AllUserPreferences = New GartaNiaDictionary(Of UserPreferencesEnum, GartaNiaObjectList(Of UserPreferences))()
                End If
            End If
            Return _AllUserPreferences
        End Get
    End Property

    Public Shared Sub Initialize(provider As Provider)
        SharedProvider = provider
    End Sub

    Public Shared Sub ClearCache()
        ' Dropping the whole dictionary makes the next AllUserPreferences read call
        ' LoadAllByUserId again.
        _AllUserPreferences = Nothing
    End Sub

    Public Shared Sub ClearCache(type As UserPreferencesEnum)
        ' Reads the field rather than the property, so clearing one type never triggers a full
        ' load.
        If Not _AllUserPreferences Is Nothing AndAlso _AllUserPreferences.ContainsKey(type) Then
            _AllUserPreferences.Remove(type)
        End If
    End Sub

    Public Shared Function GetPreferencesListByType(type As UserPreferencesEnum) As GartaNiaObjectList(Of UserPreferences)
        Dim result As GartaNiaObjectList(Of UserPreferences)

        If AllUserPreferences.ContainsKey(type) Then
            result = AllUserPreferences(type)
        Else
            ' A type absent from the cache is fetched on each call and is not added to the
            ' dictionary.
            result = SharedProvider.UserPreferences.LoadByUserIdNew(SharedProvider.UserId, type)
        End If

        'Не нужно возвращать NULL, а лучше пустой список
        If result Is Nothing Then
            result = New GartaNiaObjectList(Of UserPreferences)
        End If

        Return result
    End Function

    Public Shared Function GetPreferenceByType(type As UserPreferencesEnum) As UserPreferences
        Dim result As UserPreferences

        ' The list is never Nothing here, so Count can be read directly; with two or more entries
        ' only the first is used.
        Dim list As GartaNiaObjectList(Of UserPreferences) = GetPreferencesListByType(type)
        If list.Count > 0 Then result = list.Item(0)

        'Не нужно возвращать NULL
        If result Is Nothing Then
            result = CreateNewPreferenceByType(type)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Same lookup as GetPreferenceByType, but an empty list gives Nothing instead of a newly
    ''' created default.
    ''' </summary>
    Public Shared Function GetPreferenceByTypeOrNothing(type As UserPreferencesEnum) As UserPreferences
        Dim result As UserPreferences

        Dim list As GartaNiaObjectList(Of UserPreferences) = GetPreferencesListByType(type)
        If list.Count > 0 Then result = list.Item(0)

        Return result
    End Function

    Public Shared Function GetSearchPreferences() As GartaNiaObjectList(Of SearchUserPreferences)
        Dim result As GartaNiaObjectList(Of SearchUserPreferences) = New GartaNiaObjectList(Of SearchUserPreferences)

        Dim list As GartaNiaObjectList(Of UserPreferences) = GetPreferencesListByType(UserPreferencesEnum.SearchPreferences)
        If Not list Is Nothing AndAlso list.Count > 0 Then
            For Each item As UserPreferences In list
                result.Add(item)
            Next
        End If

        Return result
    End Function

    Public Shared Function GetAddressBookSearchPreferences() As GartaNiaObjectList(Of AddressBookSearchUserPreferences)
        Dim result As GartaNiaObjectList(Of AddressBookSearchUserPreferences) = New GartaNiaObjectList(Of AddressBookSearchUserPreferences)

        Dim list As GartaNiaObjectList(Of UserPreferences) = GetPreferencesListByType(UserPreferencesEnum.AddressBookSearchPreferences)
        If Not list Is Nothing AndAlso list.Count > 0 Then
            For Each item As UserPreferences In list
                result.Add(item)
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Builds a preference for the current user without saving or caching it, so each call for an
    ''' empty type returns a distinct object.
    ''' </summary>
    Private Shared Function CreateNewPreferenceByType(type As UserPreferencesEnum) As UserPreferences
        Dim result As UserPreferences = UserPreferences.Create(SharedProvider, type)
        result.UserId = SharedProvider.UserId

        ' Настраиваем нужные параметры
        Select Case type
            Case UserPreferencesEnum.AddressBookPreferences
                Dim prefs As AddressBookUserPreferences = result
                prefs.FilterOption = AddressBookUserPreferences.FilterOptions.Both
            Case UserPreferencesEnum.SearchMailListPreferences
                Dim prefs As SearchMailListUserPreferences = result
                ' A new mail-list search defaults to a one-day range of today and a type id from
                ' MailListTypeCashe.
                prefs.DateFrom = Today
                prefs.DateTo = Today
                prefs.MailListTypeId = MailListTypeCashe.Instance.GetMailListTypeIdIfItSingular()
        End Select

        Return result
    End Function

End Class
