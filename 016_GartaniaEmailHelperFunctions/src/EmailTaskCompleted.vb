' Builds the HTML body of a mail reporting that a task was completed. FillTable writes a fixed
' intro label with the link sentence, then a five-column table with one header row and one data
' row for the task held in Notification.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Users

Public Class EmailTaskCompleted
	Inherits EmailContent

	Private Const EMAIL_TYPE As Fundamentals.Model.Notification.NotificationEmailSentDates.EmailTypes = Fundamentals.Model.Notification.NotificationEmailSentDates.EmailTypes.StatusOverdueAssignedToMeSingleMail

	Private _Notification As Model.Notification.TaskNotification

	Public Sub New(ByVal user As UserInformation, ByVal notification As Model.Notification.TaskNotification, ByVal webServer As String)
		MyBase.New(webServer, user.Language)
		Me.User = user
		_Notification = notification

	End Sub

	Public Property Notification() As Model.Notification.TaskNotification
		Get
			Return _Notification
		End Get
		Set(ByVal Value As Model.Notification.TaskNotification)
			_Notification = Value
		End Set
	End Property

	''' <summary>
	''' A fixed label in the recipient's language, independent of the notification.
	''' </summary>
	Protected Overrides ReadOnly Property FirstRowText As String
		Get
			Return Fundamentals.Label.GetLabel("@ns_thistaskhasbeencompleted", User.Language)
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
		' Any colon in the label becomes a period before the link sentence and two line breaks are
		' appended.
		cell.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
		firstRow.AddCell(cell)
		maintable.AddRow(firstRow)

		Dim row = New EmailContent.HtmlTableRow
		Dim cell2 = New EmailContent.HtmlTableCell

		Dim table = GetDataTable()
		Dim headerRow = New EmailContent.HtmlTableRow()
		AddHeaderSubject(headerRow)
		' The assignment column caption comes from the EmailSimple type, and the data row below
		' fills that column with the assignee's name.
		headerRow.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(Fundamentals.Model.Notification.NotificationEmailSentDates.EmailTypes.EmailSimple, User.Language)))
		AddHeaderDueDate(headerRow)
		AddHeaderPriority(headerRow)
		AddHeaderTaskType(headerRow)

		table.AddRow(headerRow)

		Dim dataRow As New EmailContent.HtmlTableRow
		AddDataHtml(dataRow, GetTaskURL(_Notification.NotificationId.ToString(), Notification.Subject))
		AddData(dataRow, _Notification.AssignedTo_DisplayName)
		' A completed task still gets True here when its due day is before today.
		If _Notification.DueDate.Date < Date.Now.Date Then
			AddData(dataRow, _Notification.DueDate, True)
		Else
			AddData(dataRow, _Notification.DueDate, False)
		End If
		AddData(dataRow, _Notification.Priority.ToString)
		AddData(dataRow, GetTypeTaskName(_Notification))

		' The data table goes into the nested cell, and the main table is attached to the body
		' last, after all of its rows exist.
		table.AddRow(dataRow)

		cell2.Children.Add(table)
		row.AddCell(cell2)
		maintable.AddRow(row)
		body.Children.Add(maintable)

	End Sub

End Class
