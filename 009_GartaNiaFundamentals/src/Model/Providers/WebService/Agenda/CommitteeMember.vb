' Sends committee member loading, saving, deleting and ordering to the web service as
' Provider.Request calls to Execute. Members are parsed from the reply XML when loaded and
' serialized by ToXmlString when saved. Sorting has two overloads: one sets a single member's
' value by id, the other sends a whole list in one call.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Webservice.Agenda

    Public Class CommitteeMember
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.CommitteeMember

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private properties"

        Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Me.Provider
            End Get
        End Property

#End Region

        Public Overrides Function LoadByCommiteeId(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember)
            Dim request As New Provider.Request()
            request.Parameters.Add("committeeId", committeeId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaCommitteeMemberLoadByCommitteeId, request)

            ' A null reply returns Nothing. Otherwise the list is parsed with the provider's
            ' AgendaCommitteeMember member.
            If response.ServerReturnedNull Then Return Nothing
            Dim membersList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember)
            membersList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.CommitteeMember).FromXmlString(Me.Provider.AgendaCommitteeMember, response.ToString)

            Return membersList
        End Function

        Public Overrides Function Save(committeeMember As GartaNia.Fundamentals.Model.Agenda.CommitteeMember) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("committeeMember", committeeMember.ToXmlString)

            ' The reply text is converted to the Integer result implicitly on return, so
            ' non-numeric text throws InvalidCastException.
            Return WebServiceProvider.Execute(Enums.Job.AgendaCommitteeMemberSave, request).ToString()
        End Function

        Public Overrides Sub Delete(memberId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("memberId", memberId)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeMemberDelete, request)
        End Sub

        ''' <summary>
        ''' Sets one member's sorting value, so reordering several members this way costs one
        ''' request each.
        ''' </summary>
        Public Overrides Sub SaveSorting(memberId As Integer, sorting As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("memberId", memberId)
            request.Parameters.Add("sorting", sorting)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeMemberSaveSorting, request)
        End Sub

        Public Overrides Sub SaveSorting(membersList As Model.GartaNiaObjectList(Of Model.Agenda.CommitteeMember))
            ' A Nothing list sends nothing. Otherwise the whole list goes as XML under a separate
            ' job, so the sorting of all its members travels in a single request.
            If membersList IsNot Nothing Then
                Dim request As New Provider.Request()
                request.Parameters.Add("membersList", membersList.ToXmlString)

                WebServiceProvider.Execute(Enums.Job.AgendaCommitteeMemberSaveSorting_All, request)
            End If
        End Sub
    End Class
End Namespace
