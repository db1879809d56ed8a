' Caches the member list of each meeting in a shared dictionary, mirroring the committee member
' cache. One shared lock covers both clearing and lookup-or-load. A meeting's list is loaded once
' through AgendaMeetingMember.LoadByMeetingId and then served from memory, with callers receiving
' the same list instance.
Imports GartaNia.Fundamentals.Model

Public Class AgendaMeetingMemberCache
#Region "   Properties"
    Private Shared _MeetingMemberCache As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember))
    Private Shared ReadOnly _CacheLock As New Object()
    Private Shared Property MeetingMemberCache() As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember))
        Get
            If _MeetingMemberCache Is Nothing Then
                _MeetingMemberCache = New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember))
            End If

            Return _MeetingMemberCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember)))
            _MeetingMemberCache = value
        End Set
    End Property
#End Region

#Region "   Public methods"
    ''' <summary>
    ''' Holding the lock stops a clear from running while a load is inserting.
    ''' </summary>
    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            AgendaMeetingMemberCache._MeetingMemberCache = Nothing
        End SyncLock
    End Sub

    Public Shared Function LoadByMeetingId(provider As Provider, meetingId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember)
        SyncLock _CacheLock
            If MeetingMemberCache.ContainsKey(meetingId) Then
                Return MeetingMemberCache(meetingId)
            Else
                ' The loader runs inside the lock, so concurrent requests for an uncached meeting
                ' wait instead of loading twice.
                Dim result As GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember) = Fundamentals.Model.Agenda.AgendaMeetingMember.LoadByMeetingId(provider, meetingId)
                ' A null result is cached as an empty list, so meetings without members are not
                ' queried again until ClearCache.
                If result Is Nothing Then result = New GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaMeetingMember)
                MeetingMemberCache.Add(meetingId, result)
                Return result
            End If
        End SyncLock
    End Function
#End Region
End Class
