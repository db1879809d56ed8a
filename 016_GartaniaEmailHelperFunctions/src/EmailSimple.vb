' Builds the HTML body of a free-text message about a task, sent to one user. FillTable stacks
' four parts in order: an intro row naming the other party, the encoded message, a caption row,
' and a five-column table describing the task. FirstRowText takes the name from the task's creator
' or from its assignee, depending on who receives the mail.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Users

Public Class EmailSimple
	Inherits EmailContent

	Private _MessageText As String

	Private _Notification As TaskNotification

	''' <summary>
	''' messageText must not be Nothing, because rendering calls Trim on it.
	''' </summary>
	Public Sub New(ByVal user As UserInformation, ByVal notification As TaskNotification, ByVal messageText As String, ByVal webServer As String)
		MyBase.New(webServer, user.Language)
		Me.User = user
		_Notification = notification
		_MessageText = messageText

	End Sub

	Public Property Notification() As TaskNotification
		Get
			Return _Notification
		End Get
		Set(ByVal Value As TaskNotification)
			_Notification = Value
		End Set
	End Property

	Protected Overrides ReadOnly Property FirstRowText As String
		Get
			Dim retValue As String = Nothing
			Dim userinfo As UserInformation
			' CreatedBy must be set. When the recipient created the task, the assignee is named;
			' otherwise the creator is named.
			If User.UserId = Notification.CreatedBy.UserId Then
				userinfo = Notification.AssignedTo
				' When the assignee has no name, this writes the recipient's own name into that
				' object, which changes it for any later reader of the notification.
				If userinfo IsNot Nothing AndAlso String.IsNullOrEmpty(userinfo.DisplayName) Then
					userinfo.DisplayName = User.DisplayName
				End If
			Else
				userinfo = Notification.CreatedBy
			End If
			' When there is no one to name, the getter returns Nothing, which FillTable turns into
			' an empty string.
			If userinfo IsNot Nothing Then
				retValue = Fundamentals.Label.GetLabel("@ns_MessageFrom0", User.Language, {userinfo.DisplayName}) & vbNewLine
			End If
			Return retValue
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
		cell.InnerHtml = If(FirstRowText, String.Empty).Replace(":", ".") & " " & LastRowText & "<br><br>"
		firstRow.AddCell(cell)
		maintable.AddRow(firstRow)

		Dim firstMessageRow = New EmailContent.HtmlTableRow
		Dim firstMessageRowCell = New EmailContent.HtmlTableCell
		' Encoding happens before the line-break swap, so markup typed into the message shows as
		' text while the inserted br tags stay live. Only CR LF pairs are converted; lone line
		' feeds are left as they are.
		Dim taskNote = System.Net.WebUtility.HtmlEncode(_MessageText.Trim())
		taskNote = taskNote.Replace(vbNewLine, "<br>")
		firstMessageRowCell.InnerHtml = taskNote & vbNewLine
		firstMessageRow.AddCell(firstMessageRowCell)
		maintable.AddRow(firstMessageRow)

		Dim secondMessageRow = New EmailContent.HtmlTableRow
		Dim secondMessageRowCell = New EmailContent.HtmlTableCell
		secondMessageRowCell.InnerText = Fundamentals.Label.GetLabel("@Email_RelatedTask", User.Language) & vbNewLine
		secondMessageRow.AddCell(secondMessageRowCell)
		maintable.AddRow(secondMessageRow)

		Dim row = New EmailContent.HtmlTableRow
		Dim cell2 = New EmailContent.HtmlTableCell

		Dim table = GetDataTable()
		Dim headerRow = New EmailContent.HtmlTableRow()
		AddHeaderSubject(headerRow)
		headerRow.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(NotificationEmailSentDates.EmailTypes.EmailSimple, User.Language)))
		AddHeaderDueDate(headerRow)
		AddHeaderPriority(headerRow)
		AddHeaderTaskType(headerRow)

		table.AddRow(headerRow)

		Dim dataRow As New EmailContent.HtmlTableRow
		AddDataHtml(dataRow, GetTaskURL(_Notification.NotificationId.ToString(), Notification.Subject))
		' The assignee's name fills the column headed by the EmailSimple caption.
		AddData(dataRow, _Notification.AssignedTo_DisplayName)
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
