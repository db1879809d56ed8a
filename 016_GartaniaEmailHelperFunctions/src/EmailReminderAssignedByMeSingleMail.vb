' Builds the overdue reminder for one task the user assigned, as a single data row under the same
' header layout as the list version. The explanation names the assignee when the notification
' carries an AssignedTo object. Notification must be set before Render, because FirstRowText and
' FillTable both read it without a null check. FillTable is called by the base Render and adds the
' head and then the body to Controls.
Imports Gartania.Fundamentals
Imports Gartania.Fundamentals.Model.Notification
Imports Gartania.Fundamentals.Model.Notification.NotificationEmailSentDates
Imports Gartania.Fundamentals.Model.Users


Public Class EmailReminderAssignedByMeSingleMail
    Inherits EmailContent

#Region "constants"
    Private Const EMAIL_TYPE As EmailTypes = EmailTypes.StatusOverdueAssignedByMeSingleMail
#End Region

#Region "Members"
    Private _Notification As TaskNotification
#End Region

#Region "Constructor"
    Public Sub New(ByVal user As UserInformation, ByVal notification As TaskNotification, ByVal webServer As String)
        ' user.Language is read before User is assigned, so user must be non-null. The base
        ' constructor loads the task-type labels in this language.
        MyBase.New(webServer, user.Language)

        Me.User = user
        _Notification = notification
    End Sub
#End Region

#Region "properties"
    Public Property Notification As TaskNotification
        Get
            Return _Notification
        End Get
        Set(ByVal value As TaskNotification)
            _Notification = value
        End Set
    End Property
#End Region

#Region "over-rides"
    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' The display name is HTML-encoded here because the explanation cell writes this text
            ' as raw markup. Any colon in the name also becomes a period when FillTable processes
            ' it.
            If Me.Notification.AssignedTo IsNot Nothing Then
                Return Label.GetLabel("@ns_taskyouhaveassignedto", User.Language, {System.Net.WebUtility.HtmlEncode(Notification.AssignedTo.DisplayName)})
            Else
                Return Label.GetLabel("@ns_TaskYouHaveAssigned", User.Language)
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' The all-tasks link markup is passed into the label, so this text must go into
            ' InnerHtml, not InnerText.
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
        ' Resolves to the @Task_AssignedTo heading, which matches the assignee column below.
        AddHeaderAssignedToOrBy(dataRowHeader, EmailTypes.StatusOverdueAssignedByMeSingleMail)
        AddHeaderDueDate(dataRowHeader)
        AddHeaderPriority(dataRowHeader)
        AddHeaderTaskType(dataRowHeader)
        dataTable.AddRow(dataRowHeader)

        ' Create the Data Row
        Dim dataRowData As HtmlTableRow = New HtmlTableRow
        ' The id is read through the Notification property and the other fields through
        ' _Notification; both refer to the same object.
        AddDataHtml(dataRowData, GetTaskURL(Notification.NotificationId.ToString, _Notification.Subject))
        ' This column shows AssignedTo_DisplayName, which is read separately from the AssignedTo
        ' object that FirstRowText checks.
        AddData(dataRowData, _Notification.AssignedTo_DisplayName)
        ' Compares dates only, against the server's local date. A task due today is not
        ' highlighted; one due yesterday is shown in red.
        If _Notification.DueDate.Date < DateTime.Now.Date Then
            AddData(dataRowData, _Notification.DueDate, True)
        Else
            AddData(dataRowData, _Notification.DueDate, False)
        End If
        AddData(dataRowData, _Notification.Priority.ToString)
        ' Shows private or internal depending on whether AssignedTo_DisplayName is set.
        AddData(dataRowData, EmailContent.GetTypeTaskName(_Notification))
        dataTable.AddRow(dataRowData)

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
