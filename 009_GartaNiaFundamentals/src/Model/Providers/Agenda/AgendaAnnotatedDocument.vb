' Abstract data-access contract for annotated agenda documents, each linked to an original
' document and one of its versions. XML parsing is concrete and delegates to the model type's
' shared FromXml with this provider. Saving, deleting and the lookups are abstract, for a concrete
' provider to implement.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaAnnotatedDocument
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument
            Return GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal agendaAnnotatedDocument As GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument) As Integer
        Public MustOverride Sub Delete(ByVal agendaAnnotatedDocumentId As Integer)
        ''' <summary>
        ''' This lookup narrows to one user and one original version and returns a single document,
        ''' whereas LoadAllByOriginal filters on the original document id alone and returns a list.
        ''' </summary>
        Public MustOverride Function LoadByOriginal(ByVal userId As Integer, ByVal originalDocumentId As Integer, ByVal originalDocumentVersionId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument
        Public MustOverride Function LoadAllByOriginal(ByVal originalDocumentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaAnnotatedDocument)
        Public MustOverride Sub DeleteByMeetingId(ByVal meetingId As Integer)

    End Class

End Namespace
