' Sends agenda committee operations to the web service, one Provider.Request per call, executed
' under an Enums.Job code. Committees travel as XML: ToXmlString when saving or generating files,
' FromXml for a single load, and FromXmlString for lists. Scalar answers arrive as reply text and
' are converted with CInt or CBool. The external publishing calls carry the caller's culture name,
' and the HTML generation also carries a timestamp as an OLE Automation date.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Webservice.Agenda
    Public Class Committee
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.Committee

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

        Public Overrides Sub Delete(id As Integer)
            Dim request As New Provider.Request()
            ' Only the id is sent. The response is discarded.
            request.Parameters.Add("id", id)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeDelete, request)
        End Sub

        Public Overrides Function Save(committee As Model.Agenda.Committee) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("committee", committee.ToXmlString())

            ' CInt converts the reply text explicitly. "17" gives 17, fractional text rounds to
            ' the nearest even integer so "2.5" gives 2, and non-numeric text throws
            ' InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Enums.Job.AgendaCommitteeSave, request).ToString())
        End Function

        Public Overrides Function LoadById(ByVal id As Integer) As Model.Agenda.Committee
            Dim request As New Provider.Request()
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaCommitteeLoadById, request)
            If response.ServerReturnedNull Then Return Nothing

            ' A single committee is built from the reply's XML element using the whole provider,
            ' whereas the list loads below pass Me.Provider.AgendaCommittee.
            Return GartaNia.Fundamentals.Model.Agenda.Committee.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function CheckName(name As String, Id As Integer) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("name", name)
            request.Parameters.Add("id", Id)

            ' CBool turns the reply text into the result. It accepts "True" or "False", and also
            ' numeric text, where "0" gives False and any other number gives True. Any other text
            ' throws InvalidCastException.
            Return CBool(WebServiceProvider.Execute(Enums.Job.AgendaCommitteeCheckName, request).ToString())
        End Function

        Public Overrides Sub UpdateName(id As Integer, name As String)
            Dim request As New Provider.Request()
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeUpdateName, request)
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee)
            Dim request As New Provider.Request()
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaCommitteeLoadAll, request)
            ' A null reply yields Nothing, not an empty list.
            If response.ServerReturnedNull Then Return Nothing

            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee).FromXmlString(Me.Provider.AgendaCommittee, response.ToString)

        End Function


        Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee)
            Dim request As New Provider.Request()
            ' The request and parsing are the same as in LoadAll. Only the job code differs, so
            ' the server decides which committees are returned.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaCommitteeLoadAllAllowed, request)
            If response.ServerReturnedNull Then Return Nothing

            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee).FromXmlString(Me.Provider.AgendaCommittee, response.ToString)

        End Function

        Public Overrides Sub RepublishExternally(id As Integer, year As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("id", id)
            request.Parameters.Add("year", year)
            ' The culture is taken from the calling thread at call time, for example "en-US".
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeRepublishExternally, request)
        End Sub

        Public Overrides Sub RecreateExternalFoldersStructure(id As Integer, year As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("id", id)
            ' Unlike RepublishExternally, this sends no culture name, only the id and the year.
            request.Parameters.Add("year", year)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeRecreateExternalFoldersStructure, request)
        End Sub

        Public Overrides Sub GenerateAndSaveExternalHtmlFile(committee As Model.Agenda.Committee, year As Integer, currentDateTime As Date)
            Dim request As New Provider.Request()
            ' The full committee is sent as XML rather than just its id.
            request.Parameters.Add("committee", committee.ToXmlString())
            request.Parameters.Add("year", year)
            Dim cultureName As String = Globalization.CultureInfo.CurrentCulture.Name
            request.Parameters.Add("cultureName", cultureName)
            ' As in CopyExternalPdfFilesAndAttachments, the timestamp becomes an OLE Automation
            ' Double formatted with the current culture, and that culture's name travels with it
            ' in cultureName.
            Dim currentDateTimeString As String = currentDateTime.ToOADate().ToString()
            request.Parameters.Add("currentDateTime", currentDateTimeString)

            WebServiceProvider.Execute(Enums.Job.AgendaCommitteeGenerateAndSaveExternalHtmlFile, request)
        End Sub

    End Class
End Namespace
