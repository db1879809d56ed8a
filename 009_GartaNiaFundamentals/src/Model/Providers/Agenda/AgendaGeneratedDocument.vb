' Abstract data-access contract for documents generated for an agenda meeting. XML parsing is
' concrete and hands each element and this provider to the model type's shared FromXml; everything
' else is abstract. Documents are addressed either by their own id or by meeting id, and deletion
' and creation by meeting are also scoped by an AgendaItemType.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda


    Public MustInherit Class AgendaGeneratedDocument
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument
            Return GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal agendaDocument As GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument) As Integer
        Public MustOverride Sub Delete(ByVal agendaGeneratedDocumentId As Integer)
        Public MustOverride Sub DeleteEntirely(ByVal agendaGeneratedDocumentId As Integer)
        ''' <summary>
        ''' Needs an AgendaItemType besides the meeting id, like CreateAgendaDocument, which takes
        ''' the same pair plus a locked status and a proforma flag.
        ''' </summary>
        Public MustOverride Sub DeleteEntirelyByMeetingId(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType)
        Public MustOverride Function LoadById(ByVal agendaGeneratedDocumentId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument
        ''' <summary>
        ''' LoadFilteredByMeetingId and LoadByMeetingId share a signature, so which filter applies
        ''' depends only on which one is called.
        ''' </summary>
        Public MustOverride Function LoadFilteredByMeetingId(ByVal meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument)
        Public MustOverride Function LoadByMeetingId(ByVal meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument)
        Public MustOverride Sub CreateAgendaDocument(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType, ByVal lockedStatus As AgendaLockedType, ByVal isProforma As Boolean)
        Public MustOverride Function CreateAllDecisionsPdf(ByVal meetingId As Integer) As String


    End Class


End Namespace
