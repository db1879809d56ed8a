' Sends report type relation loads and saves to the server through the web service provider, using
' Enums.Job values. A save sends the whole relation list for one report and table in a single
' request. A load returns the relations of one report parsed from XML, or Nothing when the server
' returns null.
Namespace Model.Providers.WebService
Public Class ReportTypeRelation
		Inherits Model.Providers.ReportTypeRelation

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

#Region " Delete "
		Public Overrides Sub Delete(ByVal reportTypeRelationId As Integer)
        End Sub
#End Region

#Region " LoadByReportId "
		Public Overrides Function LoadByReportId(ByVal reportId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportTypeRelation)

            Dim request As New WebService.Provider.Request

            request.Parameters.Add("reportId", reportId)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadReportTypeRelationsByReportId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Each relation is built through the provider's ReportTypeRelation member while
                ' the list XML is parsed.
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportTypeRelation).FromXmlString(Provider.ReportTypeRelation, response.ToString)
            End If
        End Function
#End Region

#Region " Save "
		Public Overloads Overrides Sub Save(ByVal reportId As Integer, ByVal tableId As Enums.TableId, ByVal reportTypeRelations As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportTypeRelation))
            Dim request As New WebService.Provider.Request

            ' The list travels as one XML string together with reportId and tableId, and the
            ' response is not read.
            request.Parameters.Add("reportTypeRelationList", reportTypeRelations.ToXmlString)
            request.Parameters.Add("reportId", reportId)
            request.Parameters.Add("tableId", tableId)

            WebServiceProvider.Execute(Enums.Job.SaveReportTypeRelation, request)
        End Sub
#End Region

#End Region
	End Class
End Namespace
