' Works with notifications through the web service: loading single items, lists filtered by type,
' user or task list, and workflow tasks; saving, deleting, moving and reassigning; sending
' reminder and task e-mails; and building a shortcut link. Each method fills a Provider.Request
' with named parameters and runs one Enums.Job through the shared Execute call. For the Boolean
' and e-mail methods, the parameter values decide which job runs. CreateLinkToDNO calls LoadById
' first, so a link costs a server round trip and is only built for a notification the server
' returns.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Notification.Notification

Namespace Model.Providers.WebService
	Public Class Notification : Inherits Providers.Notification
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property
		''' <summary>
		''' Builds the query string from the notification the server returns, so a missing
		''' notification gives an empty string rather than a link.
		''' </summary>
		Public Overrides Function CreateLinkToDNO(notificationId As Integer, action As Enums.TypeDNOShortcutAction) As String

			' isLoadParts is False because only the notification's id is needed here, not its
			' parts.
			Dim loadedNotification = LoadById(notificationId, False)
			If loadedNotification Is Nothing Then
				Return String.Empty
			End If

			Dim webserverUrl As String = ""
			' Chooses the custom web server's URL when the provider's LoggedUserUsed flag is set,
			' and the default web server's URL otherwise.
			If WebServiceProvider.LoggedUserUsed Then
				webserverUrl = GartaNia.ApplicationContext.CurrentCustomWebServer.Url
			Else
				webserverUrl = GartaNia.ApplicationContext.CurrentWebServer.Url
			End If

			If Not String.IsNullOrEmpty(webserverUrl) Then

				' Keeps everything up to and including the last slash. For example,
				' "a/b/service.asmx" has its last slash at index 3, so Substring(0, 4) gives
				' "a/b/" and the link path becomes "a/b/dnolink.aspx". If the URL has no slash,
				' LastIndexOf returns -1, the prefix is empty and the link path is just
				' "dnolink.aspx".
				Dim lastDashPosition = webserverUrl.LastIndexOf("/"c)
				Dim webserverUrlPath = webserverUrl.Substring(0, lastDashPosition + 1)
				Dim linkPath As String = webserverUrlPath + "dnolink.aspx"
				' The table id is sent as its integer value and action.ToString gives the enum
				' member's name. itemNumber uses the id the server returned, not the argument.
				Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}", linkPath, CInt(Enums.TableId.Notification).ToString, loadedNotification.NotificationId.ToString, action.ToString)
			End If

			Return String.Empty
		End Function

		Public Overrides Function SendEmailReminder(reminderType As ReminderEmailType, notificationId As Integer, createdById As Integer, assignedToId As Integer, webServer As String) As Boolean

			' All five parameters are sent whichever reminder job is chosen below.
			Dim request As New Provider.Request
			request.Parameters.Add("reminderType", CInt(reminderType))
			request.Parameters.Add("notificationId", notificationId)
			request.Parameters.Add("createdById", createdById)
			request.Parameters.Add("assignedToId", assignedToId)
			request.Parameters.Add("webServer", webServer)
			Dim response As Provider.Response
			' TaskCreated and TaskCompletedByCreator each have their own job. Every other reminder
			' type, including ones added later, falls through to the due-date reminder job.
			If reminderType = ReminderEmailType.TaskCreated Then
				response = WebServiceProvider.Execute(Enums.Job.Send_EmailReminderNotificationCreated, request)
			ElseIf reminderType = ReminderEmailType.TaskCompletedByCreator Then
				response = WebServiceProvider.Execute(Enums.Job.Send_EmailReminderNotificationCompleted, request)
			Else
				response = WebServiceProvider.Execute(Enums.Job.Send_EmailReminderNotificationDue, request)
			End If

			If response.ServerReturnedNull Then
				Return False
			End If

			Return CBool(response.ToString)
		End Function

		''' <summary>
		''' Returns the notifications matching the type and filter for the record identified by
		''' tableId and recordId; a null reply gives Nothing rather than an empty list.
		''' </summary>
		Public Overrides Function LoadAllByType(type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)
			Dim request As New Provider.Request
			request.Parameters.Add("type", CInt(type))
			request.Parameters.Add("filterType", CInt(filterType))
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadAllNotificationsByType, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notifications As New GartaNiaObjectList(Of Model.Notification.Notification)
			notifications = GartaNiaObjectList(Of Model.Notification.Notification).FromXmlString(Provider.Notification, response.ToString)

			Return notifications
		End Function

		''' <summary>
		''' This overload adds the user and a task-list id string and runs a different job,
		''' LoadAllNotificationsByTypeAndUser.
		''' </summary>
		Public Overrides Function LoadAllByType(type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer, userId As Integer, taskListIdList As String) As GartaNiaObjectList(Of Model.Notification.Notification)

			Dim request As New Provider.Request
			request.Parameters.Add("type", CInt(type))
			request.Parameters.Add("filterType", CInt(filterType))
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			request.Parameters.Add("userId", userId)
			' taskListIdList is passed as one string exactly as the caller gives it; no splitting
			' or checking happens here.
			request.Parameters.Add("taskListIdList", taskListIdList)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadAllNotificationsByTypeAndUser, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notifications As New GartaNiaObjectList(Of Model.Notification.Notification)
			notifications = GartaNiaObjectList(Of Model.Notification.Notification).FromXmlString(Provider.Notification, response.ToString)

			Return notifications
		End Function

		''' <summary>
		''' The optional flags default to False and are always sent, so the server receives all four
		''' parameters on every call.
		''' </summary>
		Public Overrides Function LoadById(notificationId As Integer, isLoadParts As Boolean, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As Model.Notification.Notification
			Dim request As New Provider.Request
			request.Parameters.Add("notificationId", notificationId)
			request.Parameters.Add("isLoadParts", isLoadParts)
			request.Parameters.Add("logAction", logAction)
			request.Parameters.Add("loadConversations", loadConversations)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadNotificationById, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.Notification.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' Looks up the task for one workflow instance, event number and assignee; it returns
		''' Nothing when the server sends back null.
		''' </summary>
		Public Overrides Function LoadWorkflowTask(workflowInstanceId As Integer, eventNumber As Integer, assignedToId As Integer) As Model.Notification.Notification
			Dim request As New Provider.Request
			request.Parameters.Add("workflowInstanceId", workflowInstanceId)
			request.Parameters.Add("eventNumber", eventNumber)
			request.Parameters.Add("assignedToId", assignedToId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadNotificationWorkflowTask, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Return Model.Notification.Notification.FromXml(Provider, response.ToXmlElement)
		End Function

		''' <summary>
		''' discardAnotherUserChanges goes to the server with the notification XML. CInt reads the
		''' reply text as the integer result and throws InvalidCastException if the text is not
		''' numeric.
		''' </summary>
		Public Overrides Function Save(Notification As Model.Notification.Notification, discardAnotherUserChanges As Boolean) As Integer

			Dim request As New Provider.Request
			request.Parameters.Add("notification", Notification.ToXmlString)
			request.Parameters.Add("discardAnotherUserChanges", discardAnotherUserChanges)
			Return CInt(WebServiceProvider.Execute(Enums.Job.SaveNotification, request).ToString)
		End Function

		Public Overrides Sub Delete(notificationId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("notificationId", notificationId.ToString)
			WebServiceProvider.Execute(Enums.Job.DeleteNotification, request)
		End Sub

		''' <summary>
		''' Sends both ids to the MoveTask job and ignores the response.
		''' </summary>
		Public Overrides Sub Move(moveTaskId As Integer, moveToId As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("moveTaskId", moveTaskId)
			request.Parameters.Add("moveToId", moveToId)
			WebServiceProvider.Execute(Enums.Job.MoveTask, request)
		End Sub

		''' <summary>
		''' Only TaskAssignedTo and TaskCompleted send anything. Every other type returns False
		''' without contacting the server.
		''' </summary>
		Public Overrides Function SendEmail(type As ReminderEmailType, createdById As Integer, assignedToId As Integer, subject As String, text As String, notificationId As Integer, webServer As String) As Boolean
			Dim request As New Provider.Request
			request.Parameters.Add("type", CInt(type).ToString)
			request.Parameters.Add("createdById", createdById.ToString)
			request.Parameters.Add("assignedToId", assignedToId.ToString)
			request.Parameters.Add("subject", subject)
			request.Parameters.Add("text", text)
			request.Parameters.Add("notificationId", notificationId.ToString)
			request.Parameters.Add("webServer", webServer)
			Dim response As Provider.Response

			Select Case type
				Case ReminderEmailType.TaskAssignedTo
					response = WebServiceProvider.Execute(Enums.Job.SendEmailTaskAssignedTo, request)
				Case ReminderEmailType.TaskCompleted
					response = WebServiceProvider.Execute(Enums.Job.SendEmailTaskCompleted, request)
				Case Else
					Return False
			End Select

			' Reply text that begins with "<exception>" means the server reported an error, and it
			' counts as not sent. Other text goes through CBool, which throws InvalidCastException
			' if the text is not True, False or numeric.
			If response.ToString.StartsWith("<exception>") Then
				Return False
			End If
			Return CBool(response.ToString)
		End Function

		''' <summary>
		''' Same filters as LoadAllByType, narrowed to a single task list through taskListId.
		''' </summary>
		Public Overrides Function LoadAllByList(taskListId As Integer, type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)
			Dim request As New Provider.Request
			request.Parameters.Add("taskListId", taskListId)
			request.Parameters.Add("type", CInt(type))
			request.Parameters.Add("filterType", CInt(filterType))
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)
			Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.LoadAllNotificationsByList, request)

			If response.ServerReturnedNull Then
				Return Nothing
			End If

			Dim notifications As New GartaNiaObjectList(Of Model.Notification.Notification)
			notifications = GartaNiaObjectList(Of Model.Notification.Notification).FromXmlString(Provider.Notification, response.ToString)

			Return notifications
		End Function

		''' <summary>
		''' Sends the workflow instance and event number to DisableWorkflowTasks; no result comes
		''' back to the caller.
		''' </summary>
		Public Overrides Sub DisableWorkflowTasks(workflowInstanceId As Integer, eventNumber As Integer)
			Dim request As New Provider.Request
			request.Parameters.Add("workflowInstanceId", workflowInstanceId)
			request.Parameters.Add("eventNumber", eventNumber)
			WebServiceProvider.Execute(Enums.Job.DisableWorkflowTasks, request)
		End Sub

		Public Overrides Sub Reassign(documentId As Integer, userId As Integer)
			Dim request As New Provider.Request
			' The key is all lower case, as it stands; keys are sent exactly as written.
			request.Parameters.Add("documentid", documentId)
			request.Parameters.Add("userId", userId)
			WebServiceProvider.Execute(Enums.Job.ReassignNotification, request)
		End Sub
	End Class
End Namespace
