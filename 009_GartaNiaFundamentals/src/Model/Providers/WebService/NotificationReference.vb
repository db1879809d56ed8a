' Manages notification references through the web service: load by id, load all for a
' notification, load all for a parent record, save and delete. Each method sends one Enums.Job
' with named parameters through Execute. Loaders return Nothing when the server returns null. Save
' returns the reply text parsed as an integer.
Namespace Model.Providers.WebService
	Public Class NotificationReference : Inherits Providers.NotificationReference
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' The id is added as an integer here, while Delete sends it as a string.
		''' </summary>
		Public Overrides Function LoadById(notificationReferenceId As Integer) As Model.Notification.NotificationReference

			Dim request As New Provider.Request
			request.Parameters.Add("notificationReferenceId", notificationReferenceId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadNotificationReferenceById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.NotificationReference.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' The reference is sent as its XML string. The reply text goes to CInt without a
		''' ServerReturnedNull check and throws InvalidCastException if the text is not numeric.
		''' </summary>
		Public Overrides Function Save(notificationReference As Model.Notification.NotificationReference) As Integer
			Dim request As New Provider.Request
			request.Parameters.Add("notificationReference", notificationReference.ToXmlString)

			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveNotificationReference, request).ToString)
		End Function

		''' <summary>
		''' The response is not read, so a failed delete does not reach the caller from this method.
		''' </summary>
		Public Overrides Sub Delete(notificationReferenceId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("notificationReferenceId", notificationReferenceId.ToString)
			WebServiceProvider.Execute(Enums.Job.DeleteNotificationReference, request)
		End Sub

		''' <summary>
		''' Gets every reference attached to one notification. The reply text is parsed into the
		''' list in one call.
		''' </summary>
		Public Overrides Function LoadByNotification(notificationId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)

			Dim request As New Provider.Request
			request.Parameters.Add("notificationId", notificationId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadAllNotificationReferencesByNotification, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notifications As New GartaNiaObjectList(Of Model.Notification.NotificationReference)
			notifications = GartaNiaObjectList(Of Model.Notification.NotificationReference).FromXmlString(Provider.NotificationReference, response.ToString)

			Return notifications
		End Function

		''' <summary>
		''' Gets the references for the parent object identified by tableId and recordId, rather
		''' than for a notification.
		''' </summary>
		Public Overrides Function LoadByParent(tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)
			Dim request As New Provider.Request
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadAllNotificationReferencesByParentObject, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notifications As New GartaNiaObjectList(Of Model.Notification.NotificationReference)
			notifications = GartaNiaObjectList(Of Model.Notification.NotificationReference).FromXmlString(Provider.NotificationReference, response.ToString)

			Return notifications

		End Function

	End Class
End Namespace
