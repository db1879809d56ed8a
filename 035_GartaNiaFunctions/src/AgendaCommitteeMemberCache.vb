' Caches the member list of each committee in a shared dictionary. One shared lock guards both
' clearing and lookup-or-load, so a single thread fills a given committee's entry at a time.
' Callers receive the cached list object itself, not a copy.
Imports GartaNia.Fundamentals.Model

Public Class AgendaCommitteeMemberCache
#Region "   Properties"
    Private Shared _CommitteeMemberCache As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember))
    Private Shared ReadOnly _CacheLock As New Object()
    Private Shared Property CommitteeMemberCache() As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember))
        Get
            If _CommitteeMemberCache Is Nothing Then
                _CommitteeMemberCache = New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember))
            End If

            Return _CommitteeMemberCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember)))
            _CommitteeMemberCache = value
        End Set
    End Property
#End Region

#Region "   Public methods"
    ''' <summary>
    ''' Taking the lock keeps a clear from interleaving with a load that is adding an entry.
    ''' </summary>
    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            _CommitteeMemberCache = Nothing
        End SyncLock
    End Sub

    Public Shared Function LoadByCommitteeId(provider As Provider, committeeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember)
        SyncLock _CacheLock
            If CommitteeMemberCache.ContainsKey(committeeId) Then
                Return CommitteeMemberCache(committeeId)
            Else
                Dim result As GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember) = Fundamentals.Model.Agenda.CommitteeMember.LoadByCommitteeId(provider, committeeId)
                ' A null loader result becomes an empty list and is cached. Committees without
                ' members are therefore not reloaded until the cache is cleared.
                If result Is Nothing Then result = New GartaNiaObjectList(Of Fundamentals.Model.Agenda.CommitteeMember)
                CommitteeMemberCache.Add(committeeId, result)
                Return result
            End If
        End SyncLock
    End Function
#End Region
End Class
