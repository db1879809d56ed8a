' Abstract data-access contract for notes on a parent record, where the parent is identified by an
' id together with a NodeType, so one provider serves notes on more than one kind of parent. Save
' returns an Integer and Delete takes the note id. XML parsing goes through the model type's
' shared FromXml with this provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaNote
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaNote)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaNote
            Return GartaNia.Fundamentals.Model.Agenda.AgendaNote.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal agendaNote As GartaNia.Fundamentals.Model.Agenda.AgendaNote) As Integer
        Public MustOverride Sub Delete(ByVal agendaNoteId As Integer)
        Public MustOverride Function LoadByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaNote)

    End Class

End Namespace
