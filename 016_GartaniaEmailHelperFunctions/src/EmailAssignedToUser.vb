' Builds the HTML body of the mail that tells a user a task notification was assigned to them. The
' constructor stores the recipient and the notification. It also hands the web server and the
' user's language to the base class, so every label lookup is localized. FillTable overrides the
' base hook and puts a sentence row, built from FirstRowText and LastRowText, above a one-row data
' table. That table holds the task's subject link, creator, due date, priority and type.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Users

Public Class EmailAssignedToUser
    Inherits EmailContent

    Private _Notification As TaskNotification


    ''' <summary>
    ''' The user is required, because its Language is read in the base constructor call before
    ''' anything else runs.
    ''' </summary>
    Public Sub New(user As UserInformation, notification As TaskNotification, webServer As String)
        MyBase.New(webServer, user.Language)
        Me.User = user
        _Notification = notification
    End Sub


    Public Property Notification As TaskNotification
        Get
            Return _Notification
        End Get
        Set(value As TaskNotification)
            _Notification = value
        End Set
    End Property


    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' -- Denne opgave er blevet tildelt til dig af %1.
            If Notification.CreatedBy IsNot Nothing Then
                Return Fundamentals.Label.GetLabel("@ns_ThisTaskHasBeenAssignedYouBy",
                                                   User.Language,
                                                   {Notification.CreatedBy.DisplayName})
            Else
                ' -- Denne opgave er blevet tildelt til dig.
                Return Fundamentals.Label.GetLabel("@ns_ThisTaskHasBeenAssignedToYou",
                                                   User.Language)
            End If
        End Get
    End Property


    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' -- Klik her for at se emnet i GartaNia.
            Return Fundamentals.Label.GetLabel("@ns_ClickToSeeTheSubjectInDn",
                                               User.Language,
                                               {GetTaskURL()})
        End Get
    End Property


    Protected Overrides Sub FillTable()

        Me.AddHead()

        Dim BodyElement As New HtmlElement("body")
        Me.Controls.Add(BodyElement)

        Dim MainTable As HtmlTable = Me.GetMainTable
        Dim MainTableRow As HtmlTableRow
        Dim MainTableCell As HtmlTableCell

        ' -- First row.
        MainTableRow = New HtmlTableRow
        MainTableCell = New HtmlTableCell
        ' Colons in the first sentence become periods before the link sentence is appended. Two
        ' line breaks then separate the text from the data table.
        MainTableCell.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
        MainTableRow.AddCell(MainTableCell)
        MainTable.AddRow(MainTableRow)

        ' -- Second row.
        MainTableRow = New HtmlTableRow
        MainTableCell = New HtmlTableCell

        Dim Tbl As HtmlTable = Me.GetDataTable
        Dim Tblr As HtmlTableRow

        ' -- Table header row.
        Tblr = New HtmlTableRow
        Me.AddHeaderSubject(Tblr)
        ' The second column header comes from the assigned-to-user mail type, while its data cell
        ' below holds the creator's display name.
        Tblr.AddCell(Me.GetHeaderCell25Percent(GetAssignedColumnHeader(NotificationEmailSentDates.EmailTypes.Assigned_to_user, User.Language)))
        Me.AddHeaderDueDate(Tblr)
        Me.AddHeaderPriority(Tblr)
        Me.AddHeaderTaskType(Tblr)
        Tbl.AddRow(Tblr)

        ' -- Documents.
        Tblr = New HtmlTableRow
        ' The subject cell is HTML built from the notification id and subject, so it goes in
        ' through AddDataHtml rather than AddData.
        Me.AddDataHtml(Tblr, GetTaskURL(Notification.NotificationId.ToString, _Notification.Subject))
        Me.AddData(Tblr, _Notification.CreatedBy_DisplayName)
        ' The flag is True only when the due date's calendar day is before today. A task due today
        ' or later passes False, and time of day is ignored on both sides.
        If _Notification.DueDate.Date < Date.Now.Date Then
            Me.AddData(Tblr, _Notification.DueDate, True)
        Else
            Me.AddData(Tblr, _Notification.DueDate, False)
        End If
        Me.AddData(Tblr, _Notification.Priority.ToString)
        Me.AddData(Tblr, GetTypeTaskName(_Notification))
        Tbl.AddRow(Tblr)

        ' -- Add table.
        MainTableCell.Children.Add(Tbl)
        MainTableRow.AddCell(MainTableCell)
        MainTable.AddRow(MainTableRow)

        ' -- Add
        BodyElement.Children.Add(MainTable)

    End Sub

End Class
