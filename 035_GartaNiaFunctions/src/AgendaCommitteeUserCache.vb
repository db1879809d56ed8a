' Resolves the distinct users of a committee by combining its direct members with the users of its
' member groups, and caches the list per committee. Each load first checks the elapsed time. After
' more than CacheTimeOut seconds, both this cache and the shared user cache are cleared. The
' permission-filtered variant builds on the cached list but is recomputed on every call.
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model
Imports System.Linq
Imports CommonEnums

Public Class AgendaCommitteeUserCache
#Region "   Variables"
    ''' <summary>
    ''' Compared against elapsed TotalSeconds, so the unit is seconds.
    ''' </summary>
    Private Const CacheTimeOut As Integer = 600
    ''' <summary>
    ''' Stays at Date.MinValue until the first load, which marks "timer not started".
    ''' </summary>
    Private Shared CacheLastCleared As Date
#End Region
#Region "   Properties"
    Private Shared _CommitteeUserCache As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User))
    Private Shared Property CommitteeUserCache() As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User))
        Get
            If _CommitteeUserCache Is Nothing Then
                _CommitteeUserCache = New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Users.User))
            End If
            Return _CommitteeUserCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Users.User)))
            _CommitteeUserCache = value
        End Set
    End Property
#End Region

#Region "   Private methods"
    ''' <summary> Clear the Committee User cache every_ 600 seconds (10 minutes) </summary>
    Public Shared Sub ClearCache()
        AgendaCommitteeUserCache._CommitteeUserCache = Nothing
        Gartania.CacheHelperFunctions.UserCache.Clear()
    End Sub

    ''' <summary>
    ''' The first call only starts the timer. Later, for example with the last clear at 0 s and a
    ''' call at 601 s, 601 exceeds 600, so both caches clear and the timer restarts from now.
    ''' </summary>
    Private Shared Sub CheckClearCache()
        If CacheLastCleared > Date.MinValue Then
            If (DateTime.Now - CacheLastCleared).TotalSeconds > CacheTimeOut Then
                AgendaCommitteeUserCache.ClearCache()
                CacheLastCleared = DateTime.Now
            End If
        Else
            CacheLastCleared = DateTime.Now
        End If
    End Sub
#End Region
#Region "   Public methods"
    Public Shared Function LoadByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of Users.User)
        CheckClearCache()

        If CommitteeUserCache.ContainsKey(committeeId) Then
            Return CommitteeUserCache(committeeId)
        Else
            Dim result As New GartaNiaObjectList(Of Users.User)

            Dim committeeMemberList As GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember) = AgendaCommitteeMemberCache.LoadByCommitteeId(provider, committeeId)
            For Each committeeMember As Fundamentals.Model.Agenda.CommitteeMember In committeeMemberList
                ' Direct members count only with a positive UserId and a non-empty RoleString.
                ' Each user is fetched through the user cache, and the UserId check prevents
                ' duplicates. These users come first in the result.
                If committeeMember.UserId > 0 Then
                    If Not String.IsNullOrEmpty(committeeMember.RoleString) Then
                        If result.Where(Function(o As User) o.UserId = committeeMember.UserId).Count = 0 Then
                            Dim user As User = Gartania.CacheHelperFunctions.UserCache.UserCache_LoadById(provider, committeeMember.UserId)
                            If user IsNot Nothing Then
                                If Not result.Contains(user) Then result.Add(user)
                            End If
                        End If
                    End If
                End If
            Next

            For Each committeeMember As Fundamentals.Model.Agenda.CommitteeMember In committeeMemberList
                ' Group members are added after the direct ones and are not filtered by
                ' RoleString. A user already present, by reference or by UserId, is skipped.
                If committeeMember.GroupId > 0 Then
                    Dim [Group] = UserGroupCache.LoadByGroupId(provider, committeeMember.GroupId)
                    If [Group] IsNot Nothing AndAlso [Group].Users IsNot Nothing AndAlso [Group].Users.Count > 0 Then
                        For Each user As User In [Group].Users
                            If user IsNot Nothing AndAlso Not result.Contains(user) Then
                                If result.Where(Function(o As User) o.UserId = user.UserId).Count = 0 Then
                                    result.Add(user)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            ' The list is stored even when empty, so committees with no resolvable users are not
            ' rebuilt until the next clear.
            If Not CommitteeUserCache.ContainsKey(committeeId) Then CommitteeUserCache.Add(committeeId, result)
            Return result
        End If
    End Function

    ''' <summary>
    ''' Keeps only committee users who pass the SeeCommittee permission check for this committee.
    ''' The filtered list is new on each call and is not cached.
    ''' </summary>
    Public Shared Function LoadUsersWithSeeCommitteePermissionByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of Users.User)
        Dim result As New GartaNiaObjectList(Of Users.User)
        Dim committeeUserList As GartaNiaObjectList(Of Users.User) = LoadByCommitteeId(provider, committeeId)
        If committeeUserList IsNot Nothing AndAlso committeeUserList.Count > 0 Then
            For Each committeeUser In committeeUserList
                If GartaNia.Functions.Permission.AgendaPemissionCache.CheckAgendaPermission(provider, committeeUser.UserId, committeeId, GartaNia.Fundamentals.Enums.[Function].Agenda_Committees_SeeCommittee) Then
                    result.Add(committeeUser)
                End If
            Next
        End If

        Return result
    End Function
#End Region
End Class
