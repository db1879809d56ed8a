' Builds the HTML body of a reminder that lists several tasks for one user in a single table.
' FillTable writes an intro row from FirstRowText and LastRowText, then one header row and one
' data row per notification, each with four columns. The list comes from the constructor or from
' NotificationList and is read only while FillTable runs.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Users

Public Class EmailReminderNotAssignedList
	Inherits EmailContent

	Private Const EMAIL_TYPE As Model.Notification.NotificationEmailSentDates.EmailTypes = Model.Notification.NotificationEmailSentDates.EmailTypes.StatusOverdueNotAssignedList


	Private _NotificationList As Model.GartaNiaObjectList(Of Model.Notification.Notification)

	''' <summary>
	''' The list is held by reference, so changes made to it before rendering show up in the table.
	''' </summary>
	Public Sub New(ByVal user As UserInformation, ByVal notificationList As Model.GartaNiaObjectList(Of Model.Notification.Notification), ByVal webServer As String)
		MyBase.New(webServer, user.Language)
		Me.User = user
		_NotificationList = notificationList

	End Sub

	Public Property NotificationList() As Model.GartaNiaObjectList(Of Model.Notification.Notification)
		Get
			Return _NotificationList
		End Get
		Set(ByVal Value As Model.GartaNiaObjectList(Of Model.Notification.Notification))
			_NotificationList = Value
		End Set
	End Property

	Protected Overrides ReadOnly Property FirstRowText As String
		Get
			Return Fundamentals.Label.GetLabel("@ns_TasksArePrivate", User.Language)
		End Get
	End Property

	Protected Overrides ReadOnly Property LastRowText As String
		Get
			Return Fundamentals.Label.GetLabel("@ns_ClickToSeeTheSubjectInDn", User.Language, {GetTaskURL()})
		End Get
	End Property

	Protected Overrides Sub FillTable()
		AddHead()
		Dim body As New EmailContent.HtmlElement("body")
		Controls.Add(body)

		Dim maintable = GetMainTable()
		Dim firstRow = New EmailContent.HtmlTableRow
		Dim cell = New EmailContent.HtmlTableCell
		cell.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
		firstRow.AddCell(cell)
		maintable.AddRow(firstRow)

		Dim row = New EmailContent.HtmlTableRow
		Dim cell2 = New EmailContent.HtmlTableCell

		Dim table = GetDataTable()
		Dim headerRow = New EmailContent.HtmlTableRow()
		AddHeaderSubject(headerRow)
		AddHeaderDueDate(headerRow)
		AddHeaderPriority(headerRow)
		AddHeaderTaskType(headerRow)

		table.AddRow(headerRow)
		' A Nothing or empty list yields a table with only the header row, while three
		' notifications yield three data rows.
		If NotificationList IsNot Nothing AndAlso NotificationList.Count > 0 Then
			' Each element must be a TaskNotification, because the loop variable is typed that way
			' even though the list holds the base Notification type.
			For Each notification As TaskNotification In NotificationList
				Dim dataRow As New EmailContent.HtmlTableRow
				AddDataHtml(dataRow, GetTaskURL(notification.NotificationId.ToString(), notification.Subject))
				' Only a due day strictly before today passes True, so a task due today is not
				' marked.
				If notification.DueDate.Date < Date.Now.Date Then
					AddData(dataRow, notification.DueDate, True)
				Else
					AddData(dataRow, notification.DueDate, False)
				End If
				AddData(dataRow, notification.Priority.ToString)
				AddData(dataRow, GetTypeTaskName(notification))

				table.AddRow(dataRow)
			Next
		End If

		cell2.Children.Add(table)
		row.AddCell(cell2)
		maintable.AddRow(row)
		body.Children.Add(maintable)
	End Sub

End Class
