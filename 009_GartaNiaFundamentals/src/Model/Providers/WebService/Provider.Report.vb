' Sends report operations to the server through the web service provider: name checks, loads of
' all reports or by id, type or table, saves, deletes and report generation. Each call builds a
' Request with named parameters and runs it with a Job value. It converts the response into a
' Boolean, an integer, a report, a report list or raw text. Lists are parsed by FromXmlString with
' the provider's Report member, and single reports by Report.FromXml from an XML element. A null
' result maps to Nothing, which becomes False or 0 in the Boolean and integer methods.
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService
Public Class Report
		Inherits Model.Providers.Report

#Region " Constructor "
		Public Sub New(ByVal provider As WebService.Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region " Private Properties "
		Private ReadOnly Property WebServiceProvider As WebService.Provider
			Get
				' The constructor only accepts a WebService.Provider, and this cast relies on
				' Provider still holding that type; any other type throws InvalidCastException.
				Return DirectCast(Me.Provider, WebService.Provider)
			End Get
		End Property
#End Region

#Region " Public Methods "

#Region " CheckName "
		Public Overrides Function CheckName(ByVal reportId As Integer, ByVal name As String) As Boolean
            Dim request As New WebService.Provider.Request

            request.Parameters.Add("reportId", reportId)
            request.Parameters.Add("name", name)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.CheckReportName, request)

            ' Returning Nothing from a Boolean function yields False, so a null server result
            ' reads as a failed check.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' CBool accepts "True"/"False" or numeric text, where "0" gives False and any
                ' other number gives True; other text throws.
                Return CBool(response.ToString)
            End If
        End Function
#End Region

#Region " LoadAll "
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)

            Dim request As New WebService.Provider.Request

            ' No parameters are added, so the Job value alone selects the full report list.
            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllReports, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report).FromXmlString(Provider.Report, response.ToString)
            End If

        End Function
#End Region

#Region " LoadDefinitionsByTableId "

        ''' <param name="tableId">The tableid</param>
        Public Overrides Function LoadDefinitionsByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)

            Dim request As New WebService.Provider.Request
            ' Only reports for one table come back, parsed the same way as LoadAll.
            request.Parameters.Add("tableId", tableId)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadReportDefinitionsByTableId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report).FromXmlString(Provider.Report, response.ToString)
            End If

        End Function
#End Region

#Region " LoadById "
		Public Overrides Function LoadById(ByVal reportId As Integer) As Model.LicenseManager.Reporting.Report
            Dim request As New WebService.Provider.Request

            request.Parameters.Add("reportId", reportId)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadReportById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A single report is built from the response's XML element rather than from list
                ' text.
                Return Model.LicenseManager.Reporting.Report.FromXml(Provider, response.ToXmlElement)
            End If
        End Function
#End Region

#Region " Save "
		Public Overrides Function Save(ByVal report As Model.LicenseManager.Reporting.Report) As Integer
            Dim request As New WebService.Provider.Request

            request.Parameters.Add("report", report.ToXmlString)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveReport, request)

            If response.ServerReturnedNull Then
                ' Nothing in an Integer function returns 0, so 0 signals that the server sent no
                ' id.
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If
        End Function
#End Region

#Region " Delete "
		Public Overrides Sub Delete(ByVal reportId As Integer)
            Dim request As New WebService.Provider.Request

            request.Parameters.Add("reportId", reportId)

            ' The response is not read, so the caller gets no confirmation of the delete.
            WebServiceProvider.Execute(Job.DeleteReport, request)
        End Sub
#End Region

#Region " LoadByType "
        ''' <param name="typeId">The typeid</param>
        ''' <param name="tableId">The tableid</param>
        Public Overrides Function LoadByType(ByVal typeId As Integer, ByVal tableId As TableId, ByVal checkPermissions As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)

            Dim request As New WebService.Provider.Request

            request.Parameters.Add("typeId", typeId)
            request.Parameters.Add("tableId", tableId)
            ' checkPermissions is only forwarded to the server, and no permission check happens
            ' locally.
            request.Parameters.Add("checkPermissions", checkPermissions)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadReportsByType, request)

            ' Early return on null; otherwise the list is parsed the same way as in LoadAll.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report).FromXmlString(Provider.Report, response.ToString)

        End Function
#End Region

#Region " LoadReportDefinition "

		Public Overloads Overrides Function LoadReportDefinition(ByVal reportId As Integer, ByVal installationId As Integer, ByVal version As String) As String
		End Function

		Public Overloads Overrides Function LoadReportDefinition(ByVal reportId As Integer, ByVal customerName As String, encryptedDatabaseNameHash As Byte(), ByVal version As String) As String
		End Function

#End Region

#Region " LoadReportHeaders "

		Public Overloads Overrides Function LoadReportHeaders(installationId As Integer, version As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
		End Function

		Public Overloads Overrides Function LoadReportHeaders(customerName As String, encryptedDatabaseNameHash() As Byte, version As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
		End Function

#End Region

#Region " GenerateAndSave "
		Public Overrides Function GenerateAndSave(ByVal report_id As Integer, parameters As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportParameter)) As String
            Dim request As New WebService.Provider.Request

            ' The key here is "report_id", unlike the "reportId" used by the other report calls.
            request.Parameters.Add("report_id", report_id)
            ' parameters must not be Nothing, since ToXmlString is called on it directly.
            request.Parameters.Add("parameters", parameters.ToXmlString)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Job.ReportGenerate, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' The generated result comes back as raw text and is returned unparsed; a null result
            ' gives Nothing.
            Return response.ToString()
        End Function
#End Region

#Region " LoadReportDefinitionByCustomer "
		Public Overrides Function LoadReportDefinitionByCustomer(ByVal reportId As Integer, ByVal customerName As String, encryptedDatabaseNameHash As Byte(), ByVal version As String) As Model.LicenseManager.Reporting.Report
		End Function
#End Region

#Region " LoadReportDefinitionByInstallationId "
		Public Overrides Function LoadReportDefinitionByInstallationId(ByVal reportId As Integer, ByVal installationId As Integer, ByVal version As String) As Model.LicenseManager.Reporting.Report
		End Function
#End Region

#Region "CheckIfSpecialModuleEnabledByInstallationId"

		Public Overrides Function CheckIfSpecialModuleEnabledByInstallationId(ByVal installationId As Integer, ByVal moduleId As Integer) As Boolean
			Throw New NotImplementedException
		End Function

#End Region

#End Region
	End Class
End Namespace
