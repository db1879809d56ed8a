' Caches users and user information by id in shared dictionaries, loading misses from the User and
' UserInformation model classes. A flag records whether the full user list has been loaded, so
' that UserCache_LoadAll can answer from memory. Setting UserCache to Nothing or calling Clear
' resets that flag.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

''' <summary>
''' Because the attribute's error flag is True, any code referring to this class fails to compile.
''' </summary>
<Obsolete("This class is obsolete. Use CacheHelperFunctions project", True)>
Public Class UserCache
    Private Shared _UserCache As GartaNiaDictionary(Of Integer, User)
    Private Shared _UserInformationCache As GartaNiaDictionary(Of Integer, UserInformation)

    Public Shared Property UserCache As GartaNiaDictionary(Of Integer, User)
        Get
            If IsNothing(_UserCache) Then
                _UserCache = New GartaNiaDictionary(Of Integer, User)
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

    Private Shared _AllUsersLoaded As Boolean = False

    Public Shared Function UserCache_LoadById(provider As Provider, userId As Integer) As User
        Dim result As User

        Try
            If UserCache.ContainsKey(userId) Then
                Return UserCache(userId)
            Else
                Dim newUser As User = User.LoadById(provider, userId, False, False)

                If Not IsNothing(newUser) Then
                    UserCache.Add(newUser.UserId, newUser)
                End If

                result = newUser
            End If
        Catch ex As Exception
            result = User.LoadById(provider, userId, False, False)
        End Try

        Return result
    End Function

    Public Shared Function UserCache_LoadAll(provider As Provider) As GartaNiaObjectList(Of User)
        Dim result As GartaNiaObjectList(Of User) = New GartaNiaObjectList(Of User)

        ' Cached values are used only after a full load and while the cache is not empty; users
        ' cached one at a time never count as a full list.
        If _AllUsersLoaded AndAlso UserCache.Count > 0 Then
            For Each cachedUser As User In UserCache.Values
                result.Add(cachedUser)
            Next

            Return result
        Else
            result = User.LoadAll(provider)

            For Each loadedUser As User In result
                ' Users already in the cache keep their cached instance, so the returned list may
                ' hold different objects for them than the cache does.
                If Not UserCache.ContainsKey(loadedUser.UserId) Then
                    UserCache.Add(loadedUser.UserId, loadedUser)
                End If
            Next

            _AllUsersLoaded = True

            Return result
        End If
    End Function

    Public Shared Property UserInformationCache As GartaNiaDictionary(Of Integer, UserInformation)
        Get
            If IsNothing(_UserInformationCache) Then
                _UserInformationCache = New GartaNiaDictionary(Of Integer, UserInformation)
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
            Dim newUserInformation As UserInformation = UserInformation.LoadById(provider, UserInformationId)

            ' For an id of -2, UserId on the loaded record is set to -2 before the record is
            ' cached.
            If UserInformationId = -2 AndAlso Not IsNothing(newUserInformation) Then
                newUserInformation.UserId = -2
            End If

            If Not IsNothing(newUserInformation) Then
                ' The indexer stores the record under the requested id and overwrites any existing
                ' entry.
                UserInformationCache(UserInformationId) = newUserInformation
            End If

            Return newUserInformation
        End If
    End Function

    Public Shared Sub Clear()
        ' Only the user cache and its flag are reset; UserInformationCache keeps its entries.
        UserCache.Clear()
        _AllUsersLoaded = False
    End Sub
End Class
