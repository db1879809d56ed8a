' Handles general notification types through the web service: load one or all, check a name, test
' whether a type is in use, delete and save. Each method sends a single Enums.Job through the
' shared Execute call with a Provider.Request of named parameters. Null replies become Nothing for
' loads and False for the Boolean checks. Delete and InUse are separate calls, and neither one
' triggers the other.
Namespace Model.Providers.WebService
	Public Class GeneralNotificationType : Inherits Providers.GeneralNotificationType
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadById(GeneralNotificationTypeId As Integer) As Model.Notification.GeneralNotificationType

			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationTypeId", GeneralNotificationTypeId)
			' A null reply means the server found nothing to return, and the caller gets Nothing.
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadGeneralNotificationTypeById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.GeneralNotificationType.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' One request with no parameters returns every type. The whole reply text, not an
		''' XmlElement, goes to FromXmlString, which builds the full list in one pass.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Notification.GeneralNotificationType)

			Dim request As New Provider.Request
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadGeneralNotificationTypes, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim GeneralNotificationTypeList As New GartaNiaObjectList(Of Model.Notification.GeneralNotificationType)
			GeneralNotificationTypeList = GartaNiaObjectList(Of Model.Notification.GeneralNotificationType).FromXmlString(Provider.GeneralNotificationType, response.ToString)

			Return GeneralNotificationTypeList
		End Function

		Public Overrides Function CheckName(GeneralNotificationTypeId As Integer, name As String) As Boolean

			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationTypeId", GeneralNotificationTypeId.ToString)
			request.Parameters.Add("name", name)
			' A name check that comes back null counts as False rather than raising an error.
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.CheckGeneralNotificationTypeName, request)

			If response.ServerReturnedNull Then
				Return False
			End If

			Return CBool(response.ToString)
		End Function

		Public Overrides Sub Delete(GeneralNotificationTypeId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationTypeId", GeneralNotificationTypeId.ToString)
			WebServiceProvider.Execute(Enums.Job.DeleteGeneralNotificationType, request)

		End Sub

		Public Overrides Function InUse(GeneralNotificationTypeId As Integer) As Boolean
			Dim request As New Provider.Request
			request.Parameters.Add("generalNotificationTypeId", GeneralNotificationTypeId.ToString)
			' A null reply is read as not in use (False). Otherwise the reply text goes through
			' CBool, which throws InvalidCastException for text other than True, False or a
			' number.
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.CheckGeneralNotificationTypeInUse, request)
			If response.ServerReturnedNull Then Return False
			Return CBool(response.ToString)
		End Function

		Public Overrides Function Save(GeneralNotificationType As Model.Notification.GeneralNotificationType) As Integer
			Dim request As New Provider.Request
			' This parameter key is capitalised, unlike the camelCase keys in the other savers;
			' keys are sent exactly as written. CInt throws InvalidCastException if the reply text
			' is not numeric.
			request.Parameters.Add("GeneralNotificationType", GeneralNotificationType.ToXmlString)
			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveGeneralNotificationType, request).ToString)
		End Function
	End Class
End Namespace
