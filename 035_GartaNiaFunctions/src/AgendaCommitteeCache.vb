' Keeps committees loaded by id in a shared dictionary. The dictionary is created on first access
' and dropped by ClearCache, so the next access starts empty. LoadAgendaCommitteeById serves hits
' from memory and falls back to Committee.LoadById on a miss.
Imports GartaNia.Fundamentals.Model

Public Class AgendaCommitteeCache
    Private Shared _AgendaCommitteeCache As GartaNiaDictionary(Of Integer, Fundamentals.Model.Agenda.Committee)
    Public Shared Property AgendaCommitteeCache() As GartaNiaDictionary(Of Integer, Fundamentals.Model.Agenda.Committee)
        Get
            If _AgendaCommitteeCache Is Nothing Then
                _AgendaCommitteeCache = New GartaNiaDictionary(Of Integer, Fundamentals.Model.Agenda.Committee)
            End If

            Return _AgendaCommitteeCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, Fundamentals.Model.Agenda.Committee))
            _AgendaCommitteeCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        _AgendaCommitteeCache = Nothing
    End Sub

    Public Shared Function LoadAgendaCommitteeById(provider As Provider, agendaCommitteeId As Integer) As Fundamentals.Model.Agenda.Committee
        If AgendaCommitteeCache.ContainsKey(agendaCommitteeId) Then
            Return AgendaCommitteeCache(agendaCommitteeId)
        Else
            ' Only a non-null result is stored, so an id the loader cannot find is queried again
            ' on every call. The entry is keyed by the loaded committee's own Id.
            Dim result As Fundamentals.Model.Agenda.Committee = Fundamentals.Model.Agenda.Committee.LoadById(provider, agendaCommitteeId)
            If result IsNot Nothing Then
                If Not AgendaCommitteeCache.ContainsKey(agendaCommitteeId) Then AgendaCommitteeCache.Add(result.Id, result)
            End If

            Return result
        End If
    End Function
End Class
