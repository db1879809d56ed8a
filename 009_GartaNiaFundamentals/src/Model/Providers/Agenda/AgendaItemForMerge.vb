' Abstract contract for loading agenda items and their attachments for merging; every data member
' is a loader. Unlike most providers here, its FromXml passes only the element to the model type's
' shared FromXml, without the provider. The item loaders take a meeting id and an AgendaItemType,
' with flags that choose attachment loading and external publishing. The attachment loaders come
' in general, _Internal and _External variants per agenda item, plus an _External variant per
' meeting.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaItemForMerge

        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge
            Return GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge.FromXml(currentElement)
        End Function

        Public MustOverride Function Load(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType, ByVal loadAttachments As Boolean, ByVal loadForExternalPublish As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge)
        ''' <summary>
        ''' LoadSortedList lacks the loadForExternalPublish flag that Load takes, and the two
        ''' decision variants below drop loadAttachments as well.
        ''' </summary>
        Public MustOverride Function LoadSortedList(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType, ByVal loadAttachments As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge)
        Public MustOverride Function LoadSortedListWithPdfDecisions(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge)
        Public MustOverride Function LoadSortedListWithDecisions(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemForMerge)
        Public MustOverride Function LoadAgendaAttachmentsForMerge(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
        Public MustOverride Function LoadAgendaAttachmentsForMerge_Internal(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
        Public MustOverride Function LoadAgendaAttachmentsForMerge_External(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
        Public MustOverride Function LoadAgendaAttachmentsByMeetingId_External(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType) As GartaNiaObjectList(Of AgendaAttachmentForMerge)

    End Class

End Namespace
