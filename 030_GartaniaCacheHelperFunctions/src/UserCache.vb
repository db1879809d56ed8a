' Caches users by UserId and user information records in two shared, lazily created dictionaries,
' loading from the User and UserInformation model on a miss. The _AllUsersLoaded flag records that
' a full load has filled Cache, letting UserCache_LoadAll answer from memory; assigning Nothing to
' Cache or calling Clear resets it, while Clear leaves UserInformationCache untouched.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Public Class UserCache

    Private Shared _UserCache As GartaNiaDictionary(Of Integer, User)
    ''' <summary>
    ''' Only UserCache_LoadAll sets this to True.
    ''' </summary>
    Private Shared _AllUsersLoaded As Boolean = False

    Public Shared Property Cache As GartaNiaDictionary(Of Integer, User)
        Get
            If _UserCache Is Nothing Then
                _UserCache = New GartaNiaDictionary(Of Integer, User)()
            End If
            Return _UserCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, User))
            _UserCache = value
            If value Is Nothing Then
                _AllUsersLoaded = False
            End If
        End Set
    End Property

    Public Shared Function UserCache_LoadById(provider As Provider, userId As Integer) As User
        Try
            If Cache.ContainsKey(userId) Then
                Return Cache(userId)
            End If

            Dim cacheUser As User = User.LoadById(provider, userId, False, False)
            If cacheUser IsNot Nothing Then
                Cache.Add(cacheUser.UserId, cacheUser)
            End If
            Return cacheUser
        Catch ex As Exception
            ' Any failure while using the cache falls back to a direct load whose result is not
            ' stored.
            Return User.LoadById(provider, userId, False, False)
        End Try
    End Function
    Public Shared Function UserCache_LoadAll(provider As Provider) As GartaNiaObjectList(Of User)
        Dim usersList As New GartaNiaObjectList(Of User)()

        ' The count check means a full load that returned no users is repeated on the next call;
        ' the cached branch returns every cached user, including ones added earlier by
        ' UserCache_LoadById.
        If _AllUsersLoaded = True AndAlso Cache.Count > 0 Then
            For Each cachedUser In Cache.Values
                usersList.Add(cachedUser)
            Next
            Return usersList
        End If

        usersList = User.LoadAll(provider)

        For Each cachedUser In usersList
            ' Users already cached are kept as they are, and the list returned is the freshly
            ' loaded one rather than the cache contents.
            If Cache.ContainsKey(cachedUser.UserId) = False Then
                Cache.Add(cachedUser.UserId, cachedUser)
            End If
        Next
        _AllUsersLoaded = True
        Return usersList
    End Function

    Private Shared _UserInformationCache As GartaNiaDictionary(Of Integer, UserInformation)
    Public Shared Property UserInformationCache As GartaNiaDictionary(Of Integer, UserInformation)
        Get
            If _UserInformationCache Is Nothing Then
                _UserInformationCache = New GartaNiaDictionary(Of Integer, UserInformation)()
            End If
            Return _UserInformationCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, UserInformation))
            _UserInformationCache = value
        End Set
    End Property

    Public Shared Function UserInformationCache_LoadById(provider As Provider, UserInformationId As Integer) As UserInformation
        If UserInformationCache.ContainsKey(UserInformationId) Then
            Return UserInformationCache(UserInformationId)
        Else
            Dim cacheUserInformation As UserInformation = UserInformation.LoadById(provider, UserInformationId)
            ' The records for ids -2 and -10 get their UserId forced to the requested id before
            ' being stored.
            If (UserInformationId = -2) Then
                cacheUserInformation.UserId = -2
            ElseIf (UserInformationId = -10) Then
                cacheUserInformation.UserId = -10
            End If
            ' Entries are keyed by the record's UserId, so a later call hits the cache only when
            ' that UserId equals the id that was requested.
            If cacheUserInformation IsNot Nothing AndAlso Not UserInformationCache.ContainsKey(cacheUserInformation.UserId) Then
                UserInformationCache.Add(cacheUserInformation.UserId, cacheUserInformation)
            End If
            Return cacheUserInformation
        End If
    End Function

    Public Shared Sub Clear()
        Cache.Clear()

        _AllUsersLoaded = False
    End Sub

End Class
