' Abstract data-access contract for committee members: saving returns an Integer, deletion is by
' member id, loading is by committee, and ordering can be saved. XML parsing is concrete and
' passes this provider and the element to the model type's shared FromXml.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda


    Public MustInherit Class CommitteeMember
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.CommitteeMember
            Return GartaNia.Fundamentals.Model.Agenda.CommitteeMember.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal committeeMember As GartaNia.Fundamentals.Model.Agenda.CommitteeMember) As Integer
        Public MustOverride Function LoadByCommiteeId(ByVal committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember)
        Public MustOverride Sub Delete(ByVal memberId As Integer)
        ''' <summary>
        ''' Ordering is saved either per member with an explicit sorting number or for a whole list
        ''' through the overload that takes a GartaNiaObjectList.
        ''' </summary>
        Public MustOverride Sub SaveSorting(ByVal memberId As Integer, ByVal sorting As Integer)
        Public MustOverride Sub SaveSorting(ByVal membersList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember))

    End Class

End Namespace
