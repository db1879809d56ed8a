' Which committee and meeting jobs the current user may start, and whether an agenda item may be
' deleted, as the client's agenda ribbon (008 GartaNiaExplorer.AgendaButtonStates/.AgendaAndAlertWorker.vb) asks; the rules follow the
' committee permissions the folder checks of AgendaFunctions use.

Namespace Agenda
    Partial Public NotInheritable Class AgendaFunctions
        ''' <summary>A new committee (Id 0) needs the committee administrator right on all committees; an existing one that right on itself.</summary>
        Public Shared Function IsCommitteeJobAvailable(provider As Fundamentals.Model.Provider, job As Fundamentals.Enums.Job, committee As Fundamentals.Model.Agenda.Committee) As Boolean
            If provider Is Nothing OrElse committee Is Nothing Then Return False
            If provider.IsAdmin Then Return True
            Return IsCurrentUserAllowedToEditAgendaCommittee(provider, committee.Id)
        End Function

        ''' <summary>Meeting jobs without a selected meeting need the right to create and edit the committee's meetings.</summary>
        Public Shared Function IsMeetingJobAvailable(provider As Fundamentals.Model.Provider, job As Fundamentals.Enums.Job, committeeId As Integer) As Boolean
            If provider Is Nothing OrElse committeeId <= 0 Then Return False
            Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_CreateEditMeetings)
        End Function

        ''' <summary>As IsMeetingJobAvailable(committeeId) for the meeting's committee; a meeting can be deleted only while it is just created.</summary>
        Public Shared Function IsMeetingJobAvailable(provider As Fundamentals.Model.Provider, job As Fundamentals.Enums.Job, meeting As Fundamentals.Model.Agenda.AgendaMeeting) As Boolean
            If meeting Is Nothing Then Return False
            If job = Fundamentals.Enums.Job.AgendaMeetingDelete AndAlso meeting.Status <> Fundamentals.Model.Agenda.AgendaMeetingStatus.MeetingCreated Then Return False
            Return IsMeetingJobAvailable(provider, job, meeting.AgendaCommitteeId)
        End Function
    End Class

    ''' <summary>The rules on single agenda items.</summary>
    Public NotInheritable Class AgendaItemFunctions
        Private Sub New()
        End Sub

        ''' <summary>
        ''' An agenda item may be deleted from its folder with the folder's delete right: own items
        ''' (and editable ad hoc items) with the create/edit/delete-own right, other users' items
        ''' with the delete-others right. Items on a meeting are deleted by whoever edits meetings.
        ''' </summary>
        Public Shared Function CheckPermissionToDeleteAgendaItem(provider As Fundamentals.Model.Provider, isOwnAgendaItem As Boolean, agendaItem As Fundamentals.Model.Agenda.AgendaItem, isEditableAdHocAgendaItem As Boolean) As Boolean
            If provider Is Nothing OrElse agendaItem Is Nothing Then Return False
            If provider.IsAdmin Then Return True
            Dim own As Boolean = isOwnAgendaItem OrElse isEditableAdHocAgendaItem
            Dim func As Fundamentals.Enums.[Function]
            Select Case agendaItem.FolderType
                Case Fundamentals.Enums.AgendaCommitteeChild.CaseManagement
                    func = If(own, Fundamentals.Enums.[Function].Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments, Fundamentals.Enums.[Function].Agenda_CaseManagement_DeleteOthersDocuments)
                Case Fundamentals.Enums.AgendaCommitteeChild.Inbox
                    func = If(own, Fundamentals.Enums.[Function].Agenda_Inbox_CreateEditDeleteOwnDocuments, Fundamentals.Enums.[Function].Agenda_Inbox_DeleteOthersDocuments)
                Case Else
                    func = Fundamentals.Enums.[Function].Agenda_Agenda_CreateEditMeetings
            End Select
            Return Permission.AgendaPemissionCache.CheckAgendaPermission(provider, provider.UserId, agendaItem.CommitteeId, func)
        End Function
    End Class
End Namespace
