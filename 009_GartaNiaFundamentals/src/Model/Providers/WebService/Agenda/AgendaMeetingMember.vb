' Passes agenda meeting member operations to the web service, each as a Provider.Request sent
' through Execute with an Enums.Job code. Members go out serialized by ToXmlString, either one at
' a time in Save or as a whole list in SaveList. They come back as an XML list that
' LoadByMeetingId parses. A null server reply makes the load return Nothing, not an empty list.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Webservice.Agenda
    Public Class AgendaMeetingMember
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaMeetingMember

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

        Public Overrides Function Save(member As GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("member", member.ToXmlString())

            ' The reply text becomes the Integer result by implicit conversion on return.
            ' Non-numeric text throws InvalidCastException.
            Return WebServiceProvider.Execute(Enums.Job.AgendaMeetingMemberSave, request).ToString()
        End Function

        Public Overrides Sub SaveList(meetingId As Integer, membersList As Model.GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember))
            ' A Nothing list sends no request at all. An empty list is still serialized and sent
            ' with the meeting id.
            If membersList IsNot Nothing Then
                Dim request As New Provider.Request()
                request.Parameters.Add("meetingId", meetingId)
                request.Parameters.Add("membersList", membersList.ToXmlString())

                WebServiceProvider.Execute(Enums.Job.AgendaMeetingMemberSaveList, request)
            End If
        End Sub

        Public Overrides Function LoadByMeetingId(meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingMemberLoadByMeetingId, request)

            ' A null reply yields Nothing, so callers must tell that apart from an empty member
            ' list.
            If response.ServerReturnedNull Then Return Nothing

            Dim membersList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember)
            ' Items are parsed with the provider's AgendaMeetingMember member handed to the list
            ' parser along with the reply's XML text.
            membersList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeetingMember).FromXmlString(Me.Provider.AgendaMeetingMember, response.ToString)

            Return membersList
        End Function

        Public Overrides Sub Delete(memberId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("memberId", memberId)

            WebServiceProvider.Execute(Enums.Job.AgendaMeetingMemberDelete, request)
        End Sub

    End Class
End Namespace
