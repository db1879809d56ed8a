' Abstract data-access contract for agenda meetings, covering saving and status changes, many
' committee-scoped loaders, internal and external publishing, and email notifications. XML parsing
' is concrete and hands this provider and each element to the model type's shared FromXml;
' everything else is abstract. The EmailNotification members form a save, load and delete set:
' SaveForSend takes a meeting, a user id list string and a document NodeType, LoadForSend returns
' EmailNotification values, and DeleteSentItems takes an id list string.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaMeeting
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting
            Return GartaNia.Fundamentals.Model.Agenda.AgendaMeeting.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal meeting As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting) As Integer
        Public MustOverride Sub SaveStatus(ByVal meetingId As Integer, ByVal status As AgendaMeetingStatus)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadByStatus() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadAvailableForAgendaItemMovement(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadUpcoming(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadCompleted(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadYearsByCommitteeId(committeeId As Integer) As GartaNiaObjectList(Of Integer)
        Public MustOverride Function LoadByCommitteeId(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadByCommitteeIdWithInternalPublishData(committeeId As Integer, forMobile As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        Public MustOverride Function LoadByCommitteeAndYear(ByVal committeeId As Integer, ByVal year As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
        ''' <summary>
        ''' The loadFilteredMeetingDocuments flag lets this one call choose between the two ways of
        ''' loading the meeting's documents.
        ''' </summary>
        Public MustOverride Function LoadById(ByVal meetingId As Integer, loadFilteredMeetingDocuments As Boolean) As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting
        Public MustOverride Sub Delete(ByVal meetingId As Integer)
        Public MustOverride Sub GenerateInternalPublishedDocumentUpdatedAlerts(ByVal meetingId As Integer, publishedDocumentType As NodeType)
        ''' <summary>
        ''' UpdateExternalPublishState and UpdateFirstAgendaPublishState take the same three Boolean
        ''' flags in the order agenda, appendix, minutes, so a swapped argument would silently
        ''' publish the wrong part.
        ''' </summary>
        Public MustOverride Sub UpdateExternalPublishState(ByVal meetingId As Integer, ByVal publishAgenda As Boolean, ByVal publishAppendix As Boolean, ByVal publishMinutes As Boolean)
        Public MustOverride Sub CopyExternalPdfFilesAndAttachments(meetingId As Integer, currentDateTime As Date)
        Public MustOverride Sub UpdateFirstAgendaPublishState(ByVal meetingId As Integer, ByVal publishAgenda As Boolean, ByVal publishAppendix As Boolean, ByVal publishMinutes As Boolean)
        ''' <summary>
        ''' userIdList here and idList in EmailNotification_DeleteSentItems are Strings rather than
        ''' typed lists, so several ids travel in one string.
        ''' </summary>
        Public MustOverride Sub EmailNotification_SaveForSend(ByVal meetingId As Integer, userIdList As String, publishedDocumentType As NodeType)
        Public MustOverride Function EmailNotification_LoadForSend() As GartaNiaObjectList(Of EmailNotification)
        Public MustOverride Sub EmailNotification_DeleteSentItems(ByVal idList As String)

    End Class

End Namespace
