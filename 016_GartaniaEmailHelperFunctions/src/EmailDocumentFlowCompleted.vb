' Builds the mail body telling a user that a whole document flow is completed. The text row links
' to the Completed folder of flows started by the user. FillTable writes one four-column row: flow
' type link, document link, due date and the flow's status count list. Each FillTable call with a
' non-null flow adds one row and raises CounterRows by one, while a null flow leaves the body
' empty.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Users
Public Class EmailDocumentFlowCompleted
    Inherits EmailContent

    Private _DocumentFlow As DocumentFlow
    Private _CounterRows As Integer = 0
    Private _DocumentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType)

    Public Sub New(user As UserInformation, documentFlow As DocumentFlow, documentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType), webServer As String)
        MyBase.New(webServer, user.Language)
        Me.User = user
        _DocumentFlow = documentFlow
        _DocumentFlowTypeDict = documentFlowTypeDict
    End Sub

    Private ReadOnly Property DocumentFlow As DocumentFlow
        Get
            Return _DocumentFlow
        End Get
    End Property
    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            Return Label.GetLabel("@DocumentFlow_FlowCompleted", User.Language)
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' URL of the Completed folder type, filled into the placeholder of the see-list label.
            Dim TaskURL As String = GetCompletedStartedByMeTasksURL(DocumentFlowFolder.FolderTypes.Completed)
            Return Label.GetLabel("@DocumentFlow_SeeCompleteListOfCompletedFlows", User.Language, {TaskURL})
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

    Private ReadOnly Property DocumentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType)
        Get
            Return _DocumentFlowTypeDict
        End Get
    End Property

    Protected Overrides Sub FillTable()
        ' With no flow, neither head nor body is added to Controls.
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
            ' Colons in the first label become periods before the link sentence is appended.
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
            ' Four headers; the data row below adds exactly four cells in the same order.
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@General_DocumentFlow", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@general_document", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@General_DueDate", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@DocumentFlow_Responses", User.Language)))
            Tbl.AddRow(Tblr)

            ' -- Documents.
            Tblr = New HtmlTableRow

            ' HTML link cell built from the type dictionary and the flow's type id, so it goes in
            ' through AddDataHtml.
            Dim taskDocumentFlowTypeName As String = GetDocumentFlowTypeNameFieldWithLink(DocumentFlowTypeDict, DocumentFlow.DocumentFlowTypeId, DocumentFlow)
            Me.AddDataHtml(Tblr, taskDocumentFlowTypeName)


            Dim DocumentTitle As String = Me.GetDocumentTitleWithLink(DocumentFlow)
            ' A null or empty title becomes the plain empty-cell text; a linked title is added as
            ' HTML.
            If String.IsNullOrEmpty(DocumentTitle) Then
                Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
            Else
                Me.AddDataHtml(Tblr, DocumentTitle)
            End If

            ' -- DueDate.
            If GartaNia.Fundamentals.General.IsDateRealDate(DocumentFlow.DueDate) Then
                If DocumentFlow.DueDate.Date < Date.Now.Date Then
                    Me.AddData(Tblr, DocumentFlow.DueDate, True)
                Else
                    Me.AddData(Tblr, DocumentFlow.DueDate, False)
                End If
            Else
                Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
            End If

            Dim DocumentFlowActionCompletedCellContent As String = DocumentFlow.DisplayStatusCountList

            If String.IsNullOrEmpty(DocumentFlowActionCompletedCellContent) Then
                DocumentFlowActionCompletedCellContent = Me.EMPTY_CELL_TEXT
            Else
                ' CRLF pairs become <br> so each line of the list shows on its own line in the
                ' HTML cell. For example, "A" CRLF "B" becomes "A<br>B", while a lone LF is left
                ' as it is.
                DocumentFlowActionCompletedCellContent = DocumentFlowActionCompletedCellContent.Replace(vbCrLf, "<br>")
            End If

            ' Always added as HTML, because the content may now contain <br> tags; the empty-cell
            ' text goes through the same call.
            Me.AddDataHtml(Tblr, DocumentFlowActionCompletedCellContent)

            Tbl.AddRow(Tblr)
            ' Raised after the row is in the table, once per call with a flow.
            Me.CounterRows += 1

            ' -- Add table.
            MainTableCell.Children.Add(Tbl)
            MainTableRow.AddCell(MainTableCell)
            MainTable.AddRow(MainTableRow)

            ' -- Add
            BodyElement.Children.Add(MainTable)

        End If
    End Sub

End Class
