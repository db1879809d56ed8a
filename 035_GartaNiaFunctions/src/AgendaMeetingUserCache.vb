' Builds and caches, per meeting id, the users who take part in a meeting: members recorded as
' single users plus the users of member groups. LoadByMeetingId reads members from
' AgendaMeetingMemberCache, resolves them through the shared UserCache and UserGroupCache, and
' stores the list in a shared dictionary. The SeeMeeting variant filters that list per committee.
' Every LoadByMeetingId call first runs CheckClearCache, which drops this cache, the member cache
' and the user cache after 600 seconds.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Enums

Imports GartaNia.Functions.Permission

Public Class AgendaMeetingUserCache

    Private Const CacheTimeOut As Integer = 600
    Private Shared CacheLastCleared As Date
    Private Shared _MeetingUserCache As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User))

    ''' <summary>
    ''' Also clears the member and user caches, so the next lookup rebuilds from fresh data.
    ''' </summary>
    Public Shared Sub ClearCache()
        _MeetingUserCache = Nothing

        AgendaMeetingMemberCache.ClearCache()

        Gartania.CacheHelperFunctions.UserCache.Clear()
    End Sub

    Private Shared Sub CheckClearCache()
        ' A default Date means the timer has not started, so the first call only records the time.
        ' Example: if the timer started at 10:00:00, a call at 10:10:01 (601 s) clears the caches,
        ' but one at 10:10:00 (600 s) does not.
        If (CacheLastCleared > Nothing) Then
            If Date.Now.Subtract(CacheLastCleared).TotalSeconds > CacheTimeOut Then
                ClearCache()
                CacheLastCleared = Date.Now
            End If
        Else
            CacheLastCleared = Date.Now
        End If
    End Sub

    Private Shared Property MeetingUserCache() As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User))
        Get
            If _MeetingUserCache Is Nothing Then
                _MeetingUserCache = New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User))
            End If

            Return _MeetingUserCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of User)))
            _MeetingUserCache = value
        End Set
    End Property

    ''' <summary>
    ''' The returned list is the same instance held in the cache, so a caller's changes are seen by
    ''' later callers.
    ''' </summary>
    Public Overloads Shared Function LoadByMeetingId(provider As Provider, meetingId As Integer) As GartaNiaObjectList(Of User)
        CheckClearCache()

        If MeetingUserCache.ContainsKey(meetingId) Then
            Return MeetingUserCache(meetingId)
        Else
            Dim returnValue As New GartaNiaObjectList(Of User)
            Dim objectList As GartaNiaObjectList(Of AgendaMeetingMember) = AgendaMeetingMemberCache.LoadByMeetingId(provider, meetingId)

            ' Direct users come first. Ids of zero or less and users the user cache cannot find
            ' are skipped, and a UserId already listed is not looked up again.
            For Each record In objectList
                If record.RecordId > 0 AndAlso record.TableId = TableId.Personer_9_aspx Then
                    If returnValue.Where(Function(o As User)
                                             Return (o.UserId = record.RecordId)
                                         End Function).Count = 0 Then

                        Dim foundUser = Gartania.CacheHelperFunctions.UserCache.UserCache_LoadById(provider, record.RecordId)

                        If foundUser IsNot Nothing AndAlso Not returnValue.Contains(foundUser) Then
                            returnValue.Add(foundUser)
                        End If
                    End If
                End If
            Next

            ' Groups come second, and each member is added only if its UserId is new. Example:
            ' user 5 and group 7 with users 5 and 8 give [5, 8].
            For Each record In objectList
                If record.RecordId > 0 AndAlso record.TableId = TableId.Grupper_23_aspx Then
                    Dim userGroup = UserGroupCache.LoadByGroupId(provider, record.RecordId)
                    If userGroup IsNot Nothing AndAlso userGroup.Users IsNot Nothing AndAlso userGroup.Users.Count > 0 Then
                        For Each groupUser In userGroup.Users
                            If groupUser IsNot Nothing AndAlso Not returnValue.Contains(groupUser) Then
                                If returnValue.Where(Function(o As User)
                                                         Return (o.UserId = groupUser.UserId)
                                                     End Function).Count = 0 Then
                                    returnValue.Add(groupUser)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            If Not MeetingUserCache.ContainsKey(meetingId) Then
                MeetingUserCache.Add(meetingId, returnValue)
            End If

            Return returnValue
        End If
    End Function

    ''' <summary>
    ''' Rebuilt on every call, keeping in order the cached meeting users who pass the SeeMeeting
    ''' check for the committee; the list is empty when the meeting has no users.
    ''' </summary>
    Public Overloads Shared Function LoadUsersWithSeeMeetingPermissionByMeetingId(provider As Provider, meetingId As Integer, committeeId As Integer) As GartaNiaObjectList(Of User)
        Dim returnValue As GartaNiaObjectList(Of User) = New GartaNiaObjectList(Of User)

        Dim userObjectList As GartaNiaObjectList(Of User) = LoadByMeetingId(provider, meetingId)

        If userObjectList IsNot Nothing AndAlso userObjectList.Count > 0 Then
            For Each meetingUser In userObjectList
                If AgendaPemissionCache.CheckAgendaPermission(provider, meetingUser.UserId, committeeId, Enums.Function.SeeMeeting) Then
                    returnValue.Add(meetingUser)
                End If
            Next
        End If

        Return returnValue
    End Function
End Class
