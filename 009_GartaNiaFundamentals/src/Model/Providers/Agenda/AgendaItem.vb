' Abstract data-access contract for agenda items as they move between draft folders, queues,
' meetings and committees. XML parsing is concrete through the model type's shared FromXml with
' this provider. Saving, loading, moving, copying, sorting, fixed-item import and decision
' journalizing are all abstract. Save takes a logAction flag and an AgendaItemHistoryAction
' alongside the item.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaItem
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaItem)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaItem
            Return GartaNia.Fundamentals.Model.Agenda.AgendaItem.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal agendaItem As GartaNia.Fundamentals.Model.Agenda.AgendaItem, ByVal logAction As Boolean, ByVal action As AgendaItemHistoryAction) As Integer
        Public MustOverride Function LoadById(ByVal agendaItemId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaItem
        Public MustOverride Function LoadByDecisionId(ByVal decisionId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaItem
        Public MustOverride Sub Delete(ByVal agendaItemId As Integer)
        ''' <summary>
        ''' Both copy methods return an Integer, while the Move and Return methods are Subs, so only
        ''' a copy hands a value back to the caller.
        ''' </summary>
        Public MustOverride Function CopyToAdditionalCommittee(ByVal agendaItem As GartaNia.Fundamentals.Model.Agenda.AgendaItem, ByVal newCommitteeId As Integer) As Integer
        Public MustOverride Function CopyToOutbox(ByVal agendaItemId As Integer) As Integer
        Public MustOverride Sub MoveToOtherCommitteeDraft(ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)
        Public MustOverride Sub MoveToOtherCommitteeQueue(ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)
        Public MustOverride Sub MoveToQueue(ByVal agendaItemId As Integer)
        Public MustOverride Sub MoveToMeeting(ByVal agendaItemId As Integer, ByVal meetingId As Integer)
        Public MustOverride Sub ReturnToDraftFolder(ByVal agendaItemId As Integer)
        Public MustOverride Sub ReturnToQueue(ByVal agendaItemId As Integer)
        ''' <summary>
        ''' Ordering can be changed by swapping two items, by setting one item's sorting value, or
        ''' by passing a whole list to the SaveSorting overload that takes a GartaNiaObjectList.
        ''' </summary>
        Public MustOverride Sub SwitchSorting(ByVal agendaItemId1 As Integer, ByVal agendaItemId2 As Integer)
        Public MustOverride Sub SaveSorting(ByVal agendaItemId As Integer, ByVal sorting As Integer)
        Public MustOverride Sub SaveSorting(ByVal agendaItemsList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItem))

        ''' <summary>
        ''' Import takes two steps: this call lists FixedAgendaItemForImport candidates for a
        ''' committee and meeting, and ImportFixedItem then takes one of them with a meeting id and
        ''' returns an Integer.
        ''' </summary>
        Public MustOverride Function LoadFixedItemsForImport(ByVal committeeId As Integer, ByVal meetingId As Integer) As GartaNiaObjectList(Of FixedAgendaItemForImport)
        Public MustOverride Function ImportFixedItem(meetingId As Integer, item As FixedAgendaItemForImport) As Integer

        Public MustOverride Function LoadOriginatedInCase(meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItem)

        Public MustOverride Sub JournalizeDecision(agendaItemId As Integer)
    End Class

End Namespace
