' Sends license reload requests and queries for the count of other active users to the server
' through the web service provider's Execute method, using a fresh Request for each call.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice
	Public Class License
		Inherits Model.Providers.License

#Region " Constructor "
		Public Sub New(provider As Providers.WebService.Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region " Private Properties "
		Private ReadOnly Property WebServiceProvider As Webservice.Provider
			Get
				' The constructor only accepts a Webservice.Provider, and this cast relies on
				' Provider still holding that type; any other type throws InvalidCastException.
				Return DirectCast(Me.Provider, Webservice.Provider)
			End Get
		End Property
#End Region

#Region " Public Methods "

#Region " Delete "
		Public Overrides Sub Delete(licenseId As Integer)
		End Sub
#End Region

#Region " InUse "

		Public Overrides Function InUse(licenseId As Integer) As Boolean
		End Function

#End Region

#Region " ExistsAllowedModules "

		Public Overrides Function ExistsAllowedModules(licenseId As Integer) As Boolean
		End Function

#End Region

#Region " LoadById "
		Public Overrides Function LoadById(licenseId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.License
		End Function
#End Region

#Region " LoadEncriptedLicense "
		Public Overrides Function LoadEncriptedLicense() As String
		End Function
#End Region

#Region " LoadByInstallationId "
		Public Overrides Function LoadByInstallationId(installationId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.License)
		End Function
#End Region

#Region " Save "
		Public Overrides Function Save(license As GartaNia.Fundamentals.Model.LicenseManager.License) As Integer
		End Function
#End Region

#Region " ReloadLicence "
		Public Overrides Sub ReloadLicense()
			' The request carries no parameters, so the Job value alone selects the server action,
			' and any response is ignored.
			Dim request As New Model.Providers.WebService.Provider.Request

			WebServiceProvider.Execute(Job.ReloadLicense, request)
		End Sub
#End Region

#Region " GetCountOtherActiveUsers "
		Public Overrides Function GetCountOtherActiveUsers(guid As String) As String
			Dim request As New Model.Providers.WebService.Provider.Request
			' The guid is passed through as given, with no check that it is well formed.
			request.Parameters.Add("guid", guid)

			Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.GetCountOtherActiveUser, request)

			If response.ServerReturnedNull Then
				Return String.Empty
			Else
				' The count comes back as raw text and is returned without parsing; a null server
				' result gives String.Empty, so callers converting it to a number must handle the
				' empty case.
				Return response.ToString
			End If

		End Function
#End Region

#End Region
	End Class
End Namespace
