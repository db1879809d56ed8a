' Builds the HTML body of a reminder mail telling one user about a single task assigned to them.
' FillTable writes an intro row from FirstRowText and LastRowText, then nests a five-column task
' table inside the main table. All three read the User and Notification set by the constructor, so
' both must be present when FillTable runs.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Users

Public Class EmailReminderAssignedToMeSingleMail
	Inherits EmailContent

	''' <summary>
	''' Selects the caption of the assignment column in the data table header.
	''' </summary>
	Private Const EMAIL_TYPE As Fundamentals.Model.Notification.NotificationEmailSentDates.EmailTypes = Fundamentals.Model.Notification.NotificationEmailSentDates.EmailTypes.StatusOverdueAssignedToMeSingleMail

	Private _Notification As Model.Notification.TaskNotification

	''' <summary>
	''' The base constructor receives the user's language, so the user must not be Nothing.
	''' </summary>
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

	Protected Overrides ReadOnly Property FirstRowText As String
		Get
			' When there is a creator, the label names who assigned the task; when there is none,
			' the generic label is used.
			If Notification.CreatedBy IsNot Nothing Then
				Return Fundamentals.Label.GetLabel("@ns_ThisTaskHasBeenAssignedYouBy", User.Language, {Notification.CreatedBy.DisplayName})
			Else
				Return Fundamentals.Label.GetLabel("@ns_ThisTaskHasBeenAssignedToYou", User.Language)
			End If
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
		' Every colon in the first text becomes a period, including one inside a creator's name,
		' before the link sentence and two line breaks are appended.
		cell.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
		firstRow.AddCell(cell)
		maintable.AddRow(firstRow)

		Dim row = New EmailContent.HtmlTableRow
		Dim cell2 = New EmailContent.HtmlTableCell

		Dim table = GetDataTable()
		Dim headerRow = New EmailContent.HtmlTableRow()
		AddHeaderSubject(headerRow)
		headerRow.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(EMAIL_TYPE, User.Language)))
		AddHeaderDueDate(headerRow)
		AddHeaderPriority(headerRow)
		AddHeaderTaskType(headerRow)

		table.AddRow(headerRow)

		Dim dataRow As New EmailContent.HtmlTableRow
		AddDataHtml(dataRow, GetTaskURL(Notification.NotificationId.ToString(), _Notification.Subject))
		' An empty string still fills the cell, so the five data cells stay aligned with the five
		' header cells.
		AddData(dataRow, If(Notification.CreatedBy IsNot Nothing, Notification.CreatedBy.DisplayName, String.Empty))
		' Compares calendar days only: a task due earlier today gets False, and one due yesterday
		' at 23:59 gets True.
		If _Notification.DueDate.Date < Date.Now.Date Then
			AddData(dataRow, _Notification.DueDate, True)
		Else
			AddData(dataRow, _Notification.DueDate, False)
		End If
		AddData(dataRow, _Notification.Priority.ToString)
		AddData(dataRow, GetTypeTaskName(_Notification))

		table.AddRow(dataRow)

		cell2.Children.Add(table)
		row.AddCell(cell2)
		maintable.AddRow(row)
		body.Children.Add(maintable)
	End Sub

End Class
