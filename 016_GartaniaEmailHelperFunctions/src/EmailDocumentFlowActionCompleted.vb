' Builds the mail body announcing that an action of a document flow was completed. The constructor
' keeps the flow, a dictionary of actions and a dictionary of flow types. FillTable looks up the
' action by the flow's DocumentFlowId and, if it finds one, writes a single row with the flow type
' link, document link, the action's response text and its assignee name. CounterRows counts such
' rows so the caller can see whether one was written. The text row above the table is built from
' two labels, neither of which gets a URL argument.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Public Class EmailDocumentFlowActionCompleted
    Inherits EmailContent

    Private _DocumentFlow As DocumentFlow
    ''' <summary>
    ''' Keyed by the flow's DocumentFlowId in FillTable, not by an action id. It may be null, in
    ''' which case no data row is written.
    ''' </summary>
    Private _DocumentFlowActionDict As Dictionary(Of Integer, DocumentFlowAction)
    ''' <summary>
    ''' Starts at zero and is raised by one only when an action row is written.
    ''' </summary>
    Private _CounterRows As Integer = 0
    ''' <summary>
    ''' Passed whole to GetDocumentFlowTypeNameFieldWithLink together with the flow's type id to
    ''' build the first data cell.
    ''' </summary>
    Private _DocumentFlowTypeDict As Dictionary(Of Integer, Model.DocumentFlowType)

    Public Sub New(user As UserInformation,
                   documentFlow As DocumentFlow,
                   documentFlowActionDict As Dictionary(Of Integer, DocumentFlowAction),
                   documentFlowTypeDict As Dictionary(Of Integer, DocumentFlowType),
                   webServer As String)

        MyBase.New(webServer, user.Language)
        Me.User = user
        _DocumentFlow = documentFlow
        _DocumentFlowActionDict = documentFlowActionDict
        _DocumentFlowTypeDict = documentFlowTypeDict

    End Sub

    Private ReadOnly Property DocumentFlow As DocumentFlow
        Get
            Return _DocumentFlow
        End Get
    End Property

    Private ReadOnly Property DocumentFlowActionDict As Dictionary(Of Integer, DocumentFlowAction)
        Get
            Return _DocumentFlowActionDict
        End Get
    End Property

    Protected Overrides ReadOnly Property FirstRowText As String
        Get
            ' -- Dokumentstyringsforløb er blevet færdiggjort.
            Return Label.GetLabel("@DocumentFlow_TaskCompleted",
                                  User.Language)
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' -- Klik her for at se emnet i GartaNia.
            Return Label.GetLabel("@DocumentFlow_ClickToView",
                                  User.Language)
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

    Private ReadOnly Property DocumentFlowTypeDict As Dictionary(Of Integer, Model.DocumentFlowType)
        Get
            Return _DocumentFlowTypeDict
        End Get
    End Property

    Protected Overrides Sub FillTable()
        ' With no flow, nothing is added to Controls and the mail body stays empty.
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
            ' Colons in the first sentence become periods before the second label is appended,
            ' followed by two line breaks.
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
            ' Four header cells, matched one to one by the four cells added in the data row below;
            ' keep both lists in the same order.
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@General_DocumentFlow", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@general_document", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@DocumentFlow_Response", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@DocumentFlow_Assignee", User.Language)))
            Tbl.AddRow(Tblr)

            Dim documentFlowAction As DocumentFlowAction = Nothing

            ' The dictionary may be null or lack the flow's id; in either case the action stays
            ' Nothing.
            If (DocumentFlowActionDict IsNot Nothing) AndAlso (DocumentFlowActionDict.ContainsKey(DocumentFlow.DocumentFlowId)) Then
                documentFlowAction = DocumentFlowActionDict(DocumentFlow.DocumentFlowId)
            End If

            ' When no action is found the body shows only the first row and CounterRows is unchanged.
            If documentFlowAction IsNot Nothing Then

                Tblr = New HtmlTableRow

                ' The returned text holds a link, so it is added as HTML.
                Dim taskDocumentFlowTypeName As String = GetDocumentFlowTypeNameFieldWithLink(DocumentFlowTypeDict, DocumentFlow.DocumentFlowTypeId, DocumentFlow)
                Me.AddDataHtml(Tblr, taskDocumentFlowTypeName)

                Dim DocumentTitle As String = Me.GetDocumentTitleWithLink(DocumentFlow)

                ' A null or empty title becomes the plain empty-cell text so the column keeps its
                ' cell.
                If String.IsNullOrEmpty(DocumentTitle) Then
                    Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
                Else
                    Me.AddDataHtml(Tblr, DocumentTitle)
                End If

                ' Response and assignee are added as plain text. Null or empty values become the
                ' empty-cell text, so the row always has four cells.
                If Not String.IsNullOrEmpty(documentFlowAction.ResponseText) Then
                    Me.AddData(Tblr, documentFlowAction.ResponseText)
                Else
                    Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
                End If

                If Not String.IsNullOrEmpty(documentFlowAction.AssignedToUserName) Then
                    Me.AddData(Tblr, documentFlowAction.AssignedToUserName)
                Else
                    Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
                End If

                Tbl.AddRow(Tblr)
                ' Raised only here, after the row is in the table, so it counts written action
                ' rows.
                Me.CounterRows += 1

                ' -- Add table.
                MainTableCell.Children.Add(Tbl)
                MainTableRow.AddCell(MainTableCell)
                MainTable.AddRow(MainTableRow)

            End If

            ' -- Add
            BodyElement.Children.Add(MainTable)

        End If
    End Sub

End Class
