' Sends survey display state to the server through the web service provider. IsShown asks whether
' a survey has been shown, and MarkAsShown records it. Both send the survey id under the key
' "surveyId" with an Enums.Job value.
Namespace Model.Providers.WebService
Public Class Survey
		Inherits GartaNia.Fundamentals.Model.Providers.Survey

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
		Public Overrides Sub Delete(ByVal surveyId As Integer)
			Throw New NotImplementedException
		End Sub
#End Region

#Region " LoadAll "
		Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Survey)
			Throw New NotImplementedException
		End Function
#End Region

#Region " LoadById "
		Public Overrides Function LoadById(ByVal surveyId As Integer) As Model.LicenseManager.Survey
			Throw New NotImplementedException
		End Function
#End Region

#Region " Save "

		Public Overrides Function Save(ByVal survey As Model.LicenseManager.Survey) As Integer
			Throw New NotImplementedException
		End Function

#End Region

#Region " Load By Customer "

		Public Overrides Function LoadByCustomer(ByVal customerName As String, encryptedDatabaseNameHash As Byte()) As Model.LicenseManager.Survey
			Throw New NotImplementedException
		End Function

#End Region

#Region " IsShown "
		Public Overrides Function IsShown(surveyId As Integer) As Boolean
			Dim request As New WebService.Provider.Request
			request.Parameters.Add("surveyId", surveyId)

			Dim response = WebServiceProvider.Execute(Enums.Job.IsSurveyShown, request)

			' A null server result counts as not shown, so IsShown returns False.
			If response.ServerReturnedNull Then
				Return False
			Else
				' CBool parses text such as "True" or "1" as True and "0" as False; other text
				' throws.
				Return CBool(response.ToString)
			End If
		End Function
#End Region

#Region " MarkAsShown "
		Public Overrides Sub MarkAsShown(surveyId As Integer)
			Dim request As New WebService.Provider.Request
			request.Parameters.Add("surveyId", surveyId)

			' The response is discarded, so no confirmation reaches the caller.
			WebServiceProvider.Execute(Enums.Job.MarkSurveyAsShown, request)

		End Sub
#End Region

#End Region

	End Class
End Namespace
