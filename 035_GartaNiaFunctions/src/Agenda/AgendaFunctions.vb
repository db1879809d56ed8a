Namespace Agenda
    ''' <summary>
    ''' What the current user (provider.UserId) may see or edit in an agenda committee. Every
    ''' answer comes from the committee's agenda permissions through AgendaPemissionCache, where an
    ''' administrator always passes.
    ''' </summary>
    Partial Public NotInheritable Class AgendaFunctions

        Private Sub New()
        End Sub

        Private Shared Function HasCommitteePermission(provider As Fundamentals.Model.Provider, committeeId As Integer, functionId As Fundamentals.Enums.[Function]) As Boolean
            If provider Is Nothing Then Return False
            Return Permission.AgendaPemissionCache.CheckAgendaPermission(provider, provider.UserId, committeeId, functionId)
        End Function

        ''' <summary>
        ''' Items in the draft (case management) folder or in the queue (inbox) folder. The user's
        ''' own items need the folder's see permission, other users' items the see-others one.
        ''' </summary>
        Public Shared Function CheckCurrentUserCanSeeAgendaItemsInDraftOrQueueFolder(provider As Fundamentals.Model.Provider, document As Fundamentals.Model.Document) As Boolean
            If provider Is Nothing OrElse document Is Nothing OrElse document.AgendaItem Is Nothing Then Return False
            Dim committeeId As Integer = document.AgendaItem.CommitteeId
            Dim isOwnItem As Boolean = (document.CreatedBy = provider.UserId)
            Dim folderType = document.AgendaItem.FolderType
            If folderType = Fundamentals.Enums.AgendaCommitteeChild.QueueFolder OrElse folderType = Fundamentals.Enums.AgendaCommitteeChild.Inbox Then
                If isOwnItem Then Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Inbox_SeeInboxFolderAndOwnDocuments)
                Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Inbox_SeeOthersDocuments)
            Else
                If isOwnItem Then Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_CaseManagement_SeeCaseManagementFolder)
                Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_CaseManagement_SeeOthersDocuments)
            End If
        End Function

        Public Shared Function IsCurrentUserAllowedToSeeMeetingsFolder(provider As Fundamentals.Model.Provider, committeeId As Integer) As Boolean
            Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_SeeAgendaFolder)
        End Function

        Public Shared Function CheckCurrentUserCanSeeAgendaItemsInMeeting(provider As Fundamentals.Model.Provider, committeeId As Integer) As Boolean
            Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_SeeAgendaFolder)
        End Function

        ''' <summary>
        ''' The outbox holds the items handled by the agenda manager, so only an agenda manager sees it.
        ''' </summary>
        Public Shared Function IsCurrentUserAllowedToSeeAgendaOutbox(provider As Fundamentals.Model.Provider, committeeId As Integer) As Boolean
            Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_AgendaManager)
        End Function

        ''' <summary>
        ''' Fixed items are put on meetings, so the right to create and edit meetings shows them.
        ''' </summary>
        Public Shared Function IsCurrentUserAllowedToSeeFixedItemsFolder(provider As Fundamentals.Model.Provider, committeeId As Integer) As Boolean
            Return HasCommitteePermission(provider, committeeId, Fundamentals.Enums.[Function].Agenda_Agenda_CreateEditMeetings)
        End Function

        Public Shared Function IsCurrentUserAllowedToEditAgendaCommittee(provider As Fundamentals.Model.Provider, committeeFolderId As Integer) As Boolean
            Return HasCommitteePermission(provider, committeeFolderId, Fundamentals.Enums.[Function].Agenda_Committees_CommitteeAdministrator)
        End Function

    End Class
End Namespace
