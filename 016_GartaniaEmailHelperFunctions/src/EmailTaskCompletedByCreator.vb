' Builds the HTML body of the email sent when a task is completed, addressed to the user given to
' the constructor. The base class is constructed with the web server and that user's language.
' FillTable adds the head, a body element and a main table. The main table's first row holds the
' intro text, and its second row nests a task table with one header row and one data row.
' FirstRowText and LastRowText supply the intro text and need Notification and User to be set
' first.
Imports GartaNia.Fundamentals

Public Class EmailTaskCompletedByCreator
    Inherits EmailContent


    Property Notification As Model.Notification.TaskNotification
    Public Sub New(ByVal user As Model.Users.UserInformation, ByVal notification As Model.Notification.TaskNotification, webServer As String)
        MyBase.New(webServer, user.Language)
        Me.User = user
        Me.Notification = notification
    End Sub
    Protected Overrides Sub FillTable()
        Me.AddHead()

        Dim element As New HtmlElement("body") 'Alleen voor gmail
        MyBase.Controls.Add(element)

        Dim mainTable As EmailContent.HtmlTable = GetMainTable()

        'Eerste rij
        Dim mainRow1 As New HtmlTableRow
        Dim cell1 As New HtmlTableCell
        ' Each colon in the first text becomes a period before the last text and two line breaks
        ' are appended.
        cell1.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
        mainRow1.AddCell(cell1)

        mainTable.AddRow(mainRow1)

        'Tweede rij (Table Tasks)
        Dim mainRow2 As New HtmlTableRow
        Dim cell2 As New HtmlTableCell

        Dim taskTable As EmailContent.HtmlTable = GetDataTable()

        'Header van tabel
        Dim row As New HtmlTableRow
        AddHeaderSubject(row)
        row.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(Model.Notification.NotificationEmailSentDates.EmailTypes.EmailCreator_TaskCompleted, User.Language)))
        AddHeaderDueDate(row)
        AddHeaderPriority(row)
        AddHeaderTaskType(row)
        taskTable.AddRow(row)

        Dim row2 As New HtmlTableRow
        AddDataHtml(row2, GetTaskURL(Notification.NotificationId.ToString(), Notification.Subject))
        AddData(row2, Notification.CreatedBy_DisplayName)
        ' Only the date parts are compared, so a task due earlier today passes False, while one
        ' due yesterday passes True.
        If Notification.DueDate.Date < Date.Now.Date Then
            AddData(row2, Notification.DueDate, True)
        Else
            AddData(row2, Notification.DueDate, False)
        End If
        AddData(row2, Notification.Priority.ToString)
        AddData(row2, GetTypeTaskName(Notification))
        taskTable.AddRow(row2)

        cell2.Children.Add(taskTable)
        mainRow2.AddCell(cell2)
        mainTable.AddRow(mainRow2)

        element.Children.Add(mainTable)

    End Sub

    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' Without a creator, the label that takes no name is used, so no display name is read
            ' from Nothing.
            If Not Notification.CreatedBy Is Nothing Then
                Return Label.GetLabel("@ns_ThisTaskHasBeenCompletedBy", User.Language, Notification.CreatedBy.DisplayName)
            Else
                Return Label.GetLabel("@ns_ThisTaskHasBeenCompleted", User.Language)
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            Return Label.GetLabel("@ns_ClickToSeeTheSubjectInDn", User.Language, GetTaskURL())
        End Get
    End Property

End Class
