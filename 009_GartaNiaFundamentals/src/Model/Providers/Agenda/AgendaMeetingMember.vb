' Abstract storage contract for agenda meeting members. FromXml builds a member from an XML
' element by delegating to the model type with this instance's Provider. Subclasses implement
' saving one member or a whole list, loading by meeting, and deleting.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaMeetingMember
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember
            Return GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember.FromXml(Me.Provider, currentElement)
        End Function

        ''' <summary>
        ''' Saving a single member returns an Integer, unlike SaveList, which returns nothing.
        ''' </summary>
        Public MustOverride Function Save(ByVal member As GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember) As Integer
        ''' <summary>
        ''' The meeting id is passed separately from the member list.
        ''' </summary>
        Public MustOverride Sub SaveList(ByVal meetingId As Integer, ByVal membersList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember))
        ''' <summary>
        ''' Members are read back per meeting as a GartaNiaObjectList, the same list type SaveList
        ''' accepts.
        ''' </summary>
        Public MustOverride Function LoadByMeetingId(ByVal meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember)
        ''' <summary>
        ''' Deletes by member id alone, with no meeting id.
        ''' </summary>
        Public MustOverride Sub Delete(ByVal memberId As Integer)

    End Class

End Namespace
