' Abstract data-access contract for agenda item history entries: an entry can be saved, returning
' an Integer, and all entries for one agenda item can be loaded as a list. XML parsing is concrete
' and passes this provider and the element to the model type's shared FromXml.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda


    Public MustInherit Class AgendaItemHistory
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemHistory)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaItemHistory
            Return GartaNia.Fundamentals.Model.Agenda.AgendaItemHistory.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(agendaItemHistory As GartaNia.Fundamentals.Model.Agenda.AgendaItemHistory) As Integer
        Public MustOverride Function LoadByAgendaItemId(agendaItemId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaItemHistory)

    End Class

End Namespace
