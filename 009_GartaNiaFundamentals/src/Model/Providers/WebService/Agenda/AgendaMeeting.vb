' Carries out the agenda meeting data operations by passing each call to a remote web service
' rather than working on storage itself. Every method follows one pattern: build a
' Provider.Request, add named parameters, call Execute on the web service provider with a job code
' from Enums.Job, then either ignore the response or turn it into a result. Whole meetings travel
' as XML both ways: ToXmlString on the way out, and FromXml or FromXmlString on the way back. The
' publishing calls also send the caller's current culture name. UpdateFirstAgendaPublishState
' makes a separate LoadById round trip before it sends its own request.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Agenda

    Public Class AgendaMeeting
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaMeeting

        ''' <summary>
        ''' The constructor accepts only a WebService.Provider. That is what lets WebServiceProvider
        ''' hand Me.Provider back as that type without the conversion failing.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private properties"

        ''' <summary>
        ''' Exposes the inherited Provider again, typed as the web service provider, so that Execute
        ''' can be called on it. The conversion is implicit and depends on the constructor having
        ''' accepted only that type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Me.Provider
            End Get
        End Property

#End Region

        Public Overrides Function Save(meeting As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting) As Integer
            Dim request As New Provider.Request()
            ' The whole meeting goes as one XML string under the key "meeting". The server
            ' receives no separate id.
            request.Parameters.Add("meeting", meeting.ToXmlString())

            ' The reply text is converted to the Integer return type implicitly on return. A reply
            ' of "42" yields 42, and non-numeric text throws InvalidCastException.
            Return WebServiceProvider.Execute(Enums.Job.AgendaMeetingSave, request).ToString()
        End Function

        Public Overrides Sub SaveStatus(meetingId As Integer, status As GartaNia.Fundamentals.Model.Agenda.AgendaMeetingStatus)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' The status enum is sent as its underlying integer through CInt, so the server
            ' receives the number and not the member name.
            request.Parameters.Add("status", CInt(status))

            ' The response is discarded. The call matters only for its effect on the server.
            WebServiceProvider.Execute(Enums.Job.AgendaMeetingSaveStatus, request)
        End Sub

        Public Overrides Sub Delete(meetingId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)

            WebServiceProvider.Execute(Enums.Job.AgendaMeetingDelete, request)
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            ' An empty request is enough, because the job code alone tells the server to return
            ' every meeting.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadAll, request)

            ' A null reply from the server becomes Nothing, not an empty list. Callers of this and
            ' the other load methods here must check for Nothing before they iterate.
            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            ' The list is built from the reply's XML text. The provider's AgendaMeeting member is
            ' handed to the parser together with that text.
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadByStatus() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Return Nothing
        End Function

        Public Overrides Function LoadUpcoming(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            ' The server decides which meetings count as upcoming for this job. The client sends
            ' only committeeId.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadUpcoming, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadCompleted(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            ' The request matches LoadUpcoming except for the job code, so the server alone
            ' decides which meetings count as completed.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadCompleted, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadYearsByCommitteeId(committeeId As Integer) As GartaNiaObjectList(Of Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadYearsByCommitteeId, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of Integer)
            ' Years come back as a plain list of integers, so this parse takes only the XML text
            ' and no provider argument, unlike the meeting lists.
            meetingList = GartaNiaObjectList(Of Integer).FromXmlString(response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadByCommitteeId(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadByCommitteeId, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadByCommitteeIdWithInternalPublishData(committeeId As Integer, forMobile As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            ' This differs from LoadByCommitteeId only by the forMobile flag and its own job code.
            ' The reply is parsed the same way.
            request.Parameters.Add("forMobile", forMobile)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadByCommitteeIdWithInternalPublishData, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadByCommitteeAndYear(committeeId As Integer, year As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            ' The year is sent as a bare integer next to committeeId, not as a date. Both values
            ' therefore reach the server as two separate parameters.
            request.Parameters.Add("year", year)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadByCommitteeAndYear, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Function LoadById(meetingId As Integer, loadFilteredMeetingDocuments As Boolean) As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting
            Dim request As New Provider.Request
            request.Parameters.Add("meetingId", meetingId)
            ' The flag is passed through unchanged. Whether filtered documents are included is
            ' settled on the server for this job.
            request.Parameters.Add("loadFilteredMeetingDocuments", loadFilteredMeetingDocuments)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadById, request)

            If response.ServerReturnedNull Then Return Nothing

            ' A single meeting is read from the reply as an XML element by FromXml, not parsed as
            ' a list. Here the whole provider is passed, not its AgendaMeeting member.
            Return GartaNia.Fundamentals.Model.Agenda.AgendaMeeting.FromXml(Me.Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadAvailableForAgendaItemMovement(committeeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            Dim request As New Provider.Request
            request.Parameters.Add("committeeId", committeeId)
            ' Only the committee id is sent. The server picks which of that committee's meetings
            ' are returned for this job.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaMeetingLoadAvailableForAgendaItemMovement, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim meetingList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting)
            meetingList = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaMeeting).FromXmlString(Me.Provider.AgendaMeeting, response.ToString)

            Return meetingList
        End Function

        Public Overrides Sub GenerateInternalPublishedDocumentUpdatedAlerts(meetingId As Integer, publishedDocumentType As Enums.NodeType)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' The document type is cast to its integer value, the same way SaveStatus sends
            ' status.
            request.Parameters.Add("publishedDocumentType", CInt(publishedDocumentType))

            WebServiceProvider.Execute(Enums.Job.AgendaGenerateInternalPublishedDocumentUpdatedAlerts, request)
        End Sub

        Public Overrides Sub UpdateExternalPublishState(meetingId As Integer, publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            request.Parameters.Add("publishAgenda", publishAgenda)
            request.Parameters.Add("publishAppendix", publishAppendix)
            request.Parameters.Add("publishMinutes", publishMinutes)
            ' The culture is read at call time, so the request carries whatever culture the
            ' calling thread has then, such as "en-US".
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)

            WebServiceProvider.Execute(Enums.Job.AgendaMeetingUpdateExternalPublishState, request)
        End Sub

        Public Overrides Sub CopyExternalPdfFilesAndAttachments(meetingId As Integer, currentDateTime As Date)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)
            ' The date becomes an OLE Automation date: a Double that counts whole days from that
            ' format's fixed epoch, with the time of day as the fraction, so 06:00 adds .25.
            ' ToString formats it with the current culture, which is sent as cultureName, so the
            ' decimal separator may be a comma.
            Dim currentDateTimeString As String = currentDateTime.ToOADate().ToString()
            request.Parameters.Add("currentDateTime", currentDateTimeString)

            WebServiceProvider.Execute(Enums.Job.AgendaMeetingCopyExternalPdfFilesAndAttachments, request)
        End Sub

        Public Overrides Sub UpdateFirstAgendaPublishState(meetingId As Integer, publishAgenda As Boolean, publishAppendix As Boolean, publishMinutes As Boolean)
            Dim request As New Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            request.Parameters.Add("publishAgenda", publishAgenda)
            request.Parameters.Add("publishAppendix", publishAppendix)
            request.Parameters.Add("publishMinutes", publishMinutes)
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)

            ' An extra round trip loads the meeting without filtered documents, only to read its
            ' start time. meetingId must resolve to a meeting that loads, because StartLocalTime
            ' is read from the result.
            Dim meeting = GartaNia.Fundamentals.Model.Agenda.AgendaMeeting.LoadById(Provider, meetingId, False)
            ' Only the whole-hour part of this machine's UTC offset at the meeting's start is
            ' kept. An offset of +02:00 sends 2, and +05:30 sends 5 because .Hours drops the
            ' minutes. Using the meeting's time picks the offset in effect then, across
            ' daylight-saving changes.
            Dim localOffsetHours As Integer = TimeZone.CurrentTimeZone.GetUtcOffset(meeting.StartLocalTime).Hours
            request.Parameters.Add("localOffsetHours", localOffsetHours)

            WebServiceProvider.Execute(Enums.Job.AgendaMeetingUpdateFirstPublishState, request)
        End Sub

    End Class

End Namespace
