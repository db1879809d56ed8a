' Handles notification reminders through the web service. Loading by notification or by id,
' deleting and saving each send one Enums.Job through Execute. SetNextReminder, ChangeActive and
' LoadToRemind throw an Exception whenever they are called. Loaders return Nothing when the server
' returns null.
Namespace Model.Providers.WebService
	Public Class NotificationReminder : Inherits Providers.NotificationReminder
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property
		''' <summary>
		''' Returns all reminders for one notification, parsed from the reply text into a list.
		''' </summary>
		Public Overrides Function LoadByNotificationId(notificationId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReminder)

			Dim request As New Provider.Request
			request.Parameters.Add("notificationId", notificationId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadReminderByNotificationId, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim reminders As New GartaNiaObjectList(Of Model.Notification.NotificationReminder)
			reminders = GartaNiaObjectList(Of Model.Notification.NotificationReminder).FromXmlString(Provider.NotificationReminder, response.ToString)

			Return reminders
		End Function

		Public Overrides Sub SetNextReminder(reminderId As Integer)
			Throw New Exception("Not implemented")
		End Sub

		Public Overrides Sub ChangeActive(reminderId As Integer, Active As Boolean)
			Throw New Exception("Not implemented")
		End Sub

		Public Overrides Function LoadToRemind() As GartaNiaObjectList(Of Model.Notification.NotificationReminder)
			Throw New Exception("Not implemented")
		End Function

		Public Overrides Function LoadById(NotificationReminderId As Integer) As Model.Notification.NotificationReminder

			Dim request As New Provider.Request
			' The reminder id is sent under the key "reminderId", not under the parameter's own
			' name.
			request.Parameters.Add("reminderId", NotificationReminderId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadReminderById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.NotificationReminder.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' Uses the same "reminderId" key as LoadById, here with the id as a string; the response
		''' is not read.
		''' </summary>
		Public Overrides Sub Delete(NotificationReminderId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("reminderId", NotificationReminderId.ToString)
			WebServiceProvider.Execute(Enums.Job.DeleteReminder, request)

		End Sub

		Public Overrides Function Save(NotificationReminder As Model.Notification.NotificationReminder) As Integer
			Dim request As New Provider.Request
			' The reminder is sent as its XML string. CInt parses the reply text and throws
			' InvalidCastException if the text is not numeric.
			request.Parameters.Add("notificationReminder", NotificationReminder.ToXmlString)
			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveNotificationReminder, request).ToString)
		End Function

	End Class
End Namespace
