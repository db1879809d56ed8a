' Abstract data-access contract for attachments on agenda items. Only XML parsing is concrete, and
' it delegates to the model type's shared FromXml with this provider; saving, deleting, sorting,
' loading, versioning and titling are abstract. UpdateAttachments applies an agenda item's added,
' deleted, edited and updated attachment lists together with a sorting map in one call, while
' SaveSorting and SaveSortingList change the ordering alone.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaAttachment
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment
            Return GartaNia.Fundamentals.Model.Agenda.AgendaAttachment.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal agendaAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As Integer
        Public MustOverride Sub Delete(ByVal agendaAttachmentId As Integer)
        Public MustOverride Sub DeleteEntirely(ByVal agendaAttachmentId As Integer)
        Public MustOverride Sub SaveSorting(ByVal agendaAttachmentId As Integer, ByVal sorting As Integer)
        ''' <summary>
        ''' Ordering can be saved one attachment at a time through SaveSorting or as a batch of
        ''' integer pairs here, and the same dictionary shape is the sortingList passed to
        ''' UpdateAttachments.
        ''' </summary>
        Public MustOverride Sub SaveSortingList(ByVal sortingList As GartaNiaDictionary(Of Integer, Integer))
        Public MustOverride Function LoadById(ByVal agendaAttachmentId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment
        Public MustOverride Function LoadByAgendaItemId(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment)
        Public MustOverride Sub UpdateAttachments(ByVal agendaItemId As Integer, ByVal addedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal deletedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal editedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal updatedAttachments As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAttachment), ByVal sortingList As GartaNiaDictionary(Of Integer, Integer))
        ''' <summary>
        ''' These three return a String rather than an id, unlike Save, which returns an Integer, so
        ''' callers must not treat their result as a record key.
        ''' </summary>
        Public MustOverride Function UpdateAttachmentToTheLatestVersion(ByVal agendaAttachmentId As Integer) As String
        Public MustOverride Function CreateAttachment(ByVal addedAttachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment, ByVal agendaItemId As Integer) As String
        Public MustOverride Function SaveTitle(ByVal attachment As GartaNia.Fundamentals.Model.Agenda.AgendaAttachment) As String

    End Class

End Namespace
