' Reads and writes the records of when notification e-mails were sent, through the web service.
' LoadLast sends the user, e-mail type, notification and parent record to one job and rebuilds the
' model from the XML reply. It returns Nothing when the server returns null. Save sends the model
' as XML and reads back an integer.
Namespace Model.Providers.WebService
	Public Class NotificationEmailSentDates : Inherits Providers.NotificationEmailSentDates
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property

		Public Overrides Function LoadLast(userId As Integer, emailType As Model.Notification.NotificationEmailSentDates.EmailTypes, notificationId As Integer, recordId As Integer, tableId As Fundamentals.Enums.TableId) As Model.Notification.NotificationEmailSentDates

			Dim request As New Provider.Request
			request.Parameters.Add("userId", userId)
			' The e-mail type is sent as its integer value; the table id is added as the enum
			' itself.
			request.Parameters.Add("emailType", CInt(emailType))
			request.Parameters.Add("notificationId", notificationId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("tableId", tableId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadLastEmailSentDates, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.NotificationEmailSentDates.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' The reply is not checked for ServerReturnedNull. Its text goes straight to CInt, which
		''' throws InvalidCastException when the text is not numeric.
		''' </summary>
		Public Overrides Function Save(notificationEmailSentDates As Model.Notification.NotificationEmailSentDates) As Integer

			Dim request As New Provider.Request
			request.Parameters.Add("notificationEmailSentDates", notificationEmailSentDates.ToXmlString)
			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveNotificationEmailSentDates, request).ToString)
		End Function
	End Class
End Namespace
