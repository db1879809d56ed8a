' Builds the mail body telling a user that a document flow step was assigned to them. The
' constructor stores the flow and two lookup dictionaries: one maps an integer key to a
' notification id, the other maps flow type ids to types. FillTable reads the notification id for
' the flow from the first dictionary. Only when that id is positive does it add a data row of task
' link, document link and due date, and CounterRows counts these rows for the caller. The text row
' above the table links to the user's assigned-to-me task folder.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Users


Public Class EmailDocumentFlowActionAssigned
    Inherits EmailContent

    Private _DocumentFlow As DocumentFlow
    ''' <summary>
    ''' Looked up in FillTable with the flow's DocumentFlowId as key; the value is the notification
    ''' id placed in the task link. May be null.
    ''' </summary>
    Private _DocumentFlowActionIdNotificationIdDict As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Maps DocumentFlowTypeId to its type and is used only for the type name shown in the task
    ''' link. May be null or lack the key.
    ''' </summary>
    Private _DocumentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType)
    ''' <summary>
    ''' Starts at zero and grows by one for each data row FillTable adds, so a caller can tell
    ''' whether the body holds a task row.
    ''' </summary>
    Private _CounterRows As Integer = 0

    Public Sub New(user As UserInformation,
                   documentFlow As DocumentFlow,
                   documentFlowActionIdNotificationIdDict As Dictionary(Of Integer, Integer),
                   documentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType),
                   webServer As String)

        MyBase.New(webServer, user.Language)
        Me.User = user
        _DocumentFlow = documentFlow
        _DocumentFlowTypeDict = documentFlowTypeDict
        _DocumentFlowActionIdNotificationIdDict = documentFlowActionIdNotificationIdDict

    End Sub

    Private ReadOnly Property DocumentFlow As DocumentFlow
        Get
            Return _DocumentFlow
        End Get
    End Property

    Private ReadOnly Property DocumentFlowActionIdNotificationIdDict As Dictionary(Of Integer, Integer)
        Get
            Return _DocumentFlowActionIdNotificationIdDict
        End Get
    End Property

    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' -- Emne %1 er blevet tildelt til dig.
            Return Label.GetLabel("@DocumentFlow_TaskAssignedToYou",
                                  User.Language)
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' The link targets the AssignedToMe folder type and fills the placeholder of the
            ' open-task-list label.
            Dim TaskURL As String = GetAssignedToMeTasksURL(NotificationFolder.FolderTypes.AssignedToMe)
            Return Label.GetLabel("@DocFlow_OpenCompleteTaskList", User.Language, {TaskURL})
        End Get
    End Property

    Private ReadOnly Property DocumentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType)
        Get
            Return _DocumentFlowTypeDict
        End Get
    End Property

    Public Property CounterRows As Integer
        Get
            Return _CounterRows
        End Get
        Set(value As Integer)
            _CounterRows = value
        End Set
    End Property

    Protected Overrides Sub FillTable()

        ' With no flow, nothing is added to Controls, not even the head.
        If DocumentFlow IsNot Nothing Then

            Me.AddHead()

            Dim BodyElement As New HtmlElement("body")
            Me.Controls.Add(BodyElement)

            Dim MainTable As HtmlTable = Me.GetMainTable
            Dim MainTableRow As HtmlTableRow
            Dim MainTableCell As HtmlTableCell

            ' -- First row.
            MainTableRow = New HtmlTableRow
            MainTableCell = New HtmlTableCell
            MainTableCell.InnerHtml = FirstRowText.Replace(":", ".") & " " & LastRowText & "<br><br>"
            MainTableRow.AddCell(MainTableCell)
            MainTable.AddRow(MainTableRow)

            ' -- Second row.
            MainTableRow = New HtmlTableRow
            MainTableCell = New HtmlTableCell

            Dim tbl As HtmlTable = Me.GetDataTable
            Dim tblr As HtmlTableRow

            ' -- Table header row.
            tblr = New HtmlTableRow
            ' Three header cells, matched one to one by the three cells of the data row below;
            ' change both together.
            tblr.AddCell(Me.GetHeaderCell(Label.GetLabel("@DocumentFlow_Task", User.Language)))
            tblr.AddCell(Me.GetHeaderCell(Label.GetLabel("@general_document", User.Language)))
            tblr.AddCell(Me.GetHeaderCell(Label.GetLabel("@General_DueDate", User.Language)))
            tbl.AddRow(tblr)

            ' -1 stands for "no notification". It stays -1 when the dictionary is null or has no
            ' entry for this flow id, and a stored id of zero or less is treated the same way by
            ' the check below.
            Dim noticationId As Integer = -1
            If (DocumentFlowActionIdNotificationIdDict IsNot Nothing) AndAlso (DocumentFlowActionIdNotificationIdDict.ContainsKey(DocumentFlow.DocumentFlowId)) Then
                noticationId = DocumentFlowActionIdNotificationIdDict(DocumentFlow.DocumentFlowId)
            End If

            ' Without a positive id, the body element is left without the main table and
            ' CounterRows is unchanged.
            If noticationId > 0 Then
                ' -- Documents.
                tblr = New HtmlTableRow

                ' Falls back to an empty name when the dictionary, the key or the stored type is
                ' missing. The task link is then still built, only with empty text.
                Dim DocumentFlowTypeName = String.Empty
                If (DocumentFlowTypeDict IsNot Nothing) AndAlso (DocumentFlowTypeDict.ContainsKey(DocumentFlow.DocumentFlowTypeId)) Then
                    Dim documentFlowType As DocumentFlowType = DocumentFlowTypeDict(DocumentFlow.DocumentFlowTypeId)
                    If documentFlowType IsNot Nothing Then
                        DocumentFlowTypeName = documentFlowType.Name
                    End If
                End If

                Dim TaskURL As String = Me.GetTaskURL(noticationId.ToString, DocumentFlowTypeName)
                Me.AddDataHtml(tblr, TaskURL)

                Dim DocumentTitle As String = Me.GetDocumentTitleWithLink(DocumentFlow)
                ' A null or empty title becomes the plain empty-cell text; a real title holds a
                ' link and goes in as HTML.
                If String.IsNullOrEmpty(DocumentTitle) Then
                    Me.AddData(tblr, Me.EMPTY_CELL_TEXT)
                Else
                    Me.AddDataHtml(tblr, DocumentTitle)
                End If
                ' Dates rejected by IsDateRealDate show the empty-cell text. Otherwise the flag is
                ' True only when the due day is before today: due yesterday gives True, due today
                ' gives False.
                If GartaNia.Fundamentals.General.IsDateRealDate(DocumentFlow.DueDate) Then
                    If DocumentFlow.DueDate.Date < Date.Now.Date Then
                        Me.AddData(tblr, DocumentFlow.DueDate, True)
                    Else
                        Me.AddData(tblr, DocumentFlow.DueDate, False)
                    End If
                Else
                    Me.AddData(tblr, Me.EMPTY_CELL_TEXT)
                End If

                tbl.AddRow(tblr)
                Me.CounterRows += 1

                ' -- Add table.
                MainTableCell.Children.Add(tbl)
                MainTableRow.AddCell(MainTableCell)
                MainTable.AddRow(MainTableRow)

                ' -- Add
                BodyElement.Children.Add(MainTable)
            End If

        End If

    End Sub

End Class
