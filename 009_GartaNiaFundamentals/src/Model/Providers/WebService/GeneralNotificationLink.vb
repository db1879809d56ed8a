' Runs general notification link operations on the web service: loading by id, checking a name,
' deleting and saving. Each call builds a Provider.Request, runs the matching Enums.Job through
' Execute and reads the reply. A null reply gives Nothing for a load and False for a name check.
Namespace Model.Providers.WebService
	Public Class GeneralNotificationLink : Inherits Providers.GeneralNotificationLink
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Same cast as in the sibling web-service providers; it throws InvalidCastException if the
		''' base provider is of another type.
		''' </summary>
		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadById(GeneralNotificationLinkId As Integer) As Model.Notification.GeneralNotificationLink

			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationLinkId", GeneralNotificationLinkId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadGeneralNotificationLinkById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.GeneralNotificationLink.FromXml(Provider, response.ToXmlElement)
		End Function

		Public Overrides Function CheckName(GeneralNotificationLinkId As Integer, name As String, notificationId As Integer) As Boolean

			Dim request As New Provider.Request
			' Ids go out as strings here, while LoadById adds the integer itself.
			request.Parameters.Add("generalNotificationLinkId", GeneralNotificationLinkId.ToString)
			request.Parameters.Add("name", name)
			request.Parameters.Add("notificationId", notificationId.ToString)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.CheckGeneralNotificationLinkName, request)

			If response.ServerReturnedNull Then
				Return False
			End If

			' CBool converts the reply text: "True", "False" or numeric text converts, and any
			' other text throws InvalidCastException.
			Return CBool(response.ToString)
		End Function

		Public Overrides Sub Delete(GeneralNotificationLinkId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationLinkId", GeneralNotificationLinkId.ToString)
			' The response is not read, so this method gives the caller no sign of whether the
			' delete succeeded.
			WebServiceProvider.Execute(Enums.Job.DeleteGeneralNotificationLink, request)

		End Sub

		Public Overrides Function InUse(GeneralNotificationLinkId As Integer) As Boolean
			Return Nothing
		End Function
		Public Overrides Function Save(GeneralNotificationLink As Model.Notification.GeneralNotificationLink) As Integer
			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationLink", GeneralNotificationLink.ToXmlString)
			' The link is sent as its XML string. The reply is not checked for ServerReturnedNull;
			' its text goes straight to CInt, which throws InvalidCastException when the text is
			' not numeric.
			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveGeneralNotificationLink, request).ToString)
		End Function

	End Class
End Namespace
