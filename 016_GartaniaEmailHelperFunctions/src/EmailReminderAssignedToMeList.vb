' Builds the overdue reminder that lists the tasks assigned to the user, with one data row per
' notification. The layout matches the assigned-by-me list, except that the second column shows
' who created each task, under the @Task_AssignedBy heading. FillTable runs from the base Render
' and adds the head and then the body to Controls. The task-type column is still decided by the
' assignee display name.
Imports Gartania.Fundamentals
Imports Gartania.Fundamentals.Model.Notification
Imports Gartania.Fundamentals.Model.Notification.NotificationEmailSentDates
Imports Gartania.Fundamentals.Model.Users

Public Class EmailReminderAssignedToMeList
    Inherits EmailContent

#Region "constants"
    Private Const EMAIL_TYPE As EmailTypes = EmailTypes.StatusOverdueAssignedToMeList
#End Region

#Region "Members"
    Private _NotificationList As Model.GartaNiaObjectList(Of Notification)
#End Region

#Region "Constructor"
    Public Sub New(ByVal user As UserInformation, ByVal notificationList As Model.GartaNiaObjectList(Of Notification), ByVal webServer As String)
        ' user.Language is read before User is assigned, so user must be non-null. The base
        ' constructor loads the task-type labels in this language.
        MyBase.New(webServer, user.Language)

        Me.User = user
        _NotificationList = notificationList
    End Sub
#End Region

#Region "properties"
    Public Property NotificationList As Model.GartaNiaObjectList(Of Notification)
        Get
            Return _NotificationList
        End Get
        Set(value As Model.GartaNiaObjectList(Of Notification))
            _NotificationList = value
        End Set
    End Property
#End Region

#Region "over-rides"
    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            Return Label.GetLabel("@ns_TasksAssignedToYou", User.Language)
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' The all-tasks link markup is passed into the label, so the explanation cell below
            ' uses InnerHtml.
            Return Label.GetLabel("@ns_ClickToSeeTheSubjectInDn", User.Language, {GetTaskURL()})
        End Get
    End Property

    Protected Overrides Sub FillTable()
        AddHead()

        Dim body As HtmlElement = New HtmlElement("body")
        Me.Controls.Add(body)

        ' Create the Main Table (Explanation + Data Table)
        Dim mainTable As HtmlTable = GetMainTable()

        ' Create the Explanation
        Dim mainRowWith As HtmlTableRow = New HtmlTableRow
        Dim explanationCell As HtmlTableCell = New HtmlTableCell
        ' REMOVE the :!
        explanationCell.InnerHtml = String.Concat(FirstRowText.Replace(":", "."), " ", LastRowText, "<br><br>")
        mainRowWith.AddCell(explanationCell)
        mainTable.AddRow(mainRowWith)

        ' Create the Data Table
        Dim mainRowData As HtmlTableRow = New HtmlTableRow
        Dim mainDataCell As HtmlTableCell = New HtmlTableCell
        Dim dataTable As HtmlTable = GetDataTable()

        ' Create the Header Row - Definition
        Dim dataRowHeader As HtmlTableRow = New HtmlTableRow
        ' Add the Header cells
        AddHeaderSubject(dataRowHeader)
        ' Builds the header cell directly instead of through AddHeaderAssignedToOrBy. The result
        ' is the same 25% cell with the @Task_AssignedBy heading.
        dataRowHeader.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(EmailTypes.StatusOverdueAssignedToMeList, User.Language)))

        AddHeaderDueDate(dataRowHeader)
        AddHeaderPriority(dataRowHeader)
        AddHeaderTaskType(dataRowHeader)
        dataTable.AddRow(dataRowHeader)

        ' A Nothing or empty list leaves only the header row. Otherwise each item must be a
        ' TaskNotification, or the loop's conversion throws.
        If NotificationList IsNot Nothing AndAlso NotificationList.Count > 0 Then
            ' Create a Data Row for every notification
            For Each myNotification As TaskNotification In NotificationList
                Dim dataRowData As HtmlTableRow = New HtmlTableRow
                AddDataHtml(dataRowData, GetTaskURL(myNotification.NotificationId.ToString, myNotification.Subject))
                ' The creator's name fills the column headed @Task_AssignedBy.
                AddData(dataRowData, myNotification.CreatedBy_DisplayName)
                ' Compares dates only, against the server's local date. A task due today is not
                ' highlighted; one due yesterday is shown in red.
                If myNotification.DueDate.Date < DateTime.Now.Date Then
                    AddData(dataRowData, myNotification.DueDate, True)
                Else
                    AddData(dataRowData, myNotification.DueDate, False)
                End If
                AddData(dataRowData, myNotification.Priority.ToString)
                ' Shows private or internal depending on whether an assignee display name is set,
                ' not on the creator.
                AddData(dataRowData, EmailContent.GetTypeTaskName(myNotification))
                dataTable.AddRow(dataRowData)
            Next
        End If
        ' Add Data Table to main Table
        mainDataCell.Children.Add(dataTable)
        ' The data table sits in the single cell of the main table's second row, below the
        ' explanation row.
        mainRowData.AddCell(mainDataCell)
        mainTable.AddRow(mainRowData)
        body.Children.Add(mainTable)
    End Sub

#End Region

End Class
