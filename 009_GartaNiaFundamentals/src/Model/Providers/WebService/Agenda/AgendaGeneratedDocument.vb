' Forwards operations on generated agenda documents to a remote service. Each method fills a new
' Request with named parameters and runs it through the web-service provider's Execute under its
' own job code. Enum arguments are sent as their integer values. Document creation resolves the
' document service URL on the client and reads the current culture name, sending both along with
' the meeting data. Load results are rebuilt from the reply's XML or text, and a reply flagged
' null becomes Nothing, which for Save's Integer result means 0.
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.Webservice.Agenda
    Public Class AgendaGeneratedDocument
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaGeneratedDocument

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub
        Private ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return CType(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property
        Public Overrides Function Save(ByVal agendaDocument As GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument) As Integer
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaDocument", agendaDocument.ToXmlString())
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_Save, request)
            ' A null reply returns Nothing, which VB turns into 0 for this Integer function;
            ' otherwise the reply text is converted to Integer, e.g. "17" becomes 17.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function
        Public Overrides Sub Delete(ByVal agendaGeneratedDocumentId As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaGeneratedDocumentId", agendaGeneratedDocumentId)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_Delete, request)
        End Sub
        ''' <summary>
        ''' Same parameter as Delete and only a different job code, so the difference in effect lies
        ''' with the service.
        ''' </summary>
        Public Overrides Sub DeleteEntirely(ByVal agendaGeneratedDocumentId As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaGeneratedDocumentId", agendaGeneratedDocumentId)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_DeleteEntirely, request)
        End Sub
        Public Overrides Sub DeleteEntirelyByMeetingId(ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' The agenda type is sent as its integer value, so the enum's numeric values must stay
            ' in line with what the service reads.
            request.Parameters.Add("agendaType", CInt(agendaType))
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_DeleteEntirelyByMeetingId, request)
        End Sub

        Public Overrides Function LoadById(ByVal agendaGeneratedDocumentId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaGeneratedDocumentId", agendaGeneratedDocumentId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument.FromXml(Provider, response.ToXmlElement)
            End If
        End Function
        Public Overrides Function LoadFilteredByMeetingId(meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)

            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadFilteredByMeetingId, request)

            ' LoadFilteredByMeetingId and LoadByMeetingId send the same parameter and parse the
            ' same way; only the job code differs, so any filtering happens on the service side.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument).FromXmlString(Provider.AgendaGeneratedDocument, response.ToString)
            End If
        End Function
        Public Overrides Function LoadByMeetingId(ByVal meetingId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadByMeetingId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaGeneratedDocument).FromXmlString(Provider.AgendaGeneratedDocument, response.ToString)
            End If
        End Function
        Public Overrides Sub CreateAgendaDocument(meetingId As Integer, agendaType As Enums.AgendaItemType, lockedStatus As Enums.AgendaLockedType, isProforma As Boolean)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()

            ' The document service URL is resolved on the client from this provider and sent as a
            ' request parameter.
            Dim documentServiceUrl As String = GartaNia.Fundamentals.Model.Document.GetDocumentServiceUrl(WebServiceProvider)
            ' CurrentCulture.Name gives a tag such as "en-US" from the calling thread at the
            ' moment of the call, so a thread with a different culture sends a different value.
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("documentServiceUrl", documentServiceUrl)
            request.Parameters.Add("cultureName", cultureName)

            request.Parameters.Add("meetingId", meetingId)
            ' Both enums travel as integers; reordering or renumbering their members would change
            ' what the service receives.
            request.Parameters.Add("agendaType", CInt(agendaType))
            request.Parameters.Add("lockedStatus", CInt(lockedStatus))
            request.Parameters.Add("isProforma", isProforma)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_CreateAgendaDocument, request)
        End Sub

        ''' <summary>
        ''' Returns the reply text, or Nothing when the reply is flagged null; this is a null string
        ''' rather than String.Empty, so callers must test for Nothing.
        ''' </summary>
        Public Overrides Function CreateAllDecisionsPdf(meetingId As Integer) As String
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' Only the culture name and meeting id are sent here; unlike CreateAgendaDocument, no
            ' document service URL is included.
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("meetingId", meetingId)

            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_CreateAllDecisionsPdf, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function
    End Class
End Namespace
