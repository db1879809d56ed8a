Namespace Permission
    ''' <summary>
    ''' Remembers, per user, committee and lock state, whether the user may view the agenda items.
    ''' Open items need the see-agenda permission; closed items also the right to enter decisions
    ''' (or to manage the agenda); double-closed items only the agenda manager. Entries live until
    ''' ClearCache, or until CacheTimeOutSeconds after the last clear.
    ''' </summary>
    Public NotInheritable Class AgendaViewCache

        Private Const CacheTimeOutSeconds As Integer = 600
        Private Shared ReadOnly _Results As New Dictionary(Of String, Boolean)
        Private Shared ReadOnly _SyncObject As New Object()
        Private Shared _CacheLastCleared As Date = Date.MinValue

        Private Sub New()
        End Sub

        Public Shared Sub ClearCache()
            SyncLock _SyncObject
                _Results.Clear()
                _CacheLastCleared = Date.Now
            End SyncLock
        End Sub

        ''' <summary>
        ''' An administrator provider sees everything; a missing user sees nothing.
        ''' </summary>
        Public Shared Function CanViewItems(provider As Fundamentals.Model.Provider, user As Fundamentals.Model.Users.User, committeeId As Integer, lockedType As Fundamentals.Enums.AgendaLockedType) As Boolean
            If provider Is Nothing OrElse user Is Nothing Then Return False
            If provider.IsAdmin Then Return True

            Dim key As String = user.UserId.ToString & "_" & committeeId.ToString & "_" & CInt(lockedType).ToString
            SyncLock _SyncObject
                If _CacheLastCleared = Date.MinValue OrElse (Date.Now - _CacheLastCleared).TotalSeconds > CacheTimeOutSeconds Then
                    _Results.Clear()
                    _CacheLastCleared = Date.Now
                End If
                If _Results.ContainsKey(key) Then Return _Results(key)
            End SyncLock

            Dim permissionCache = AgendaPemissionCache.Instance(provider)
            Dim userId As Integer = user.UserId
            Dim result As Boolean
            Select Case lockedType
                Case Fundamentals.Enums.AgendaLockedType.DoubleClosed
                    result = permissionCache.CheckAgendaPermission(userId, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_AgendaManager)
                Case Fundamentals.Enums.AgendaLockedType.Closed
                    result = permissionCache.CheckAgendaPermission(userId, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_SeeAgendaFolder) AndAlso
                             (permissionCache.CheckAgendaPermission(userId, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_EnterDecisionsAndLockMinutes) OrElse
                              permissionCache.CheckAgendaPermission(userId, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_AgendaManager))
                Case Else
                    result = permissionCache.CheckAgendaPermission(userId, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_SeeAgendaFolder)
            End Select

            SyncLock _SyncObject
                If Not _Results.ContainsKey(key) Then _Results.Add(key, result)
            End SyncLock
            Return result
        End Function

    End Class
End Namespace
