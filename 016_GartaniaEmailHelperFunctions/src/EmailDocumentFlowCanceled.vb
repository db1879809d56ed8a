' Builds the mail body telling a user that a document flow was cancelled. For a non-null flow,
' FillTable writes a sentence row from two labels, then a three-column table: flow type link,
' document link and the name of the user who started the flow. No lookup can skip the data row, so
' each call with a flow adds exactly one row and raises CounterRows by one.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Public Class EmailDocumentFlowCanceled
    Inherits EmailContent

    Private _DocumentFlow As DocumentFlow
    ''' <summary>
    ''' Starts at zero and is raised once per FillTable call that receives a flow.
    ''' </summary>
    Private _CounterRows As Integer = 0
    ''' <summary>
    ''' Handed to GetDocumentFlowTypeNameFieldWithLink together with the flow's type id to build the
    ''' first data cell.
    ''' </summary>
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
            ' The label takes no placeholder value, unlike the click-to-view link label of the
            ' completed-flow mail.
            Return Label.GetLabel("@DocFlow_Cancelled", User.Language)
        End Get
    End Property

    Protected Overrides ReadOnly Property LastRowText As String
        Get
            ' -- Klik her for at se emnet i GartaNia.
            Return Label.GetLabel("@DocumentFlow_ClickToView", User.Language)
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
        ' A null flow leaves Controls empty and CounterRows at its current value.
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
            ' Colons in the first label become periods, and two line breaks follow the joined
            ' sentence.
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
            ' Three headers, matched in order by the three data cells added below.
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@General_DocumentFlow", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@general_document", User.Language)))
            Tblr.AddCell(GetHeaderCell(Label.GetLabel("@Search_By", User.Language)))
            Tbl.AddRow(Tblr)

            ' -- Documents.
            Tblr = New HtmlTableRow

            ' The returned text holds a link, so it is added as HTML.
            Dim taskDocumentFlowTypeName As String = GetDocumentFlowTypeNameFieldWithLink(DocumentFlowTypeDict, DocumentFlow.DocumentFlowTypeId, DocumentFlow)
            Me.AddDataHtml(Tblr, taskDocumentFlowTypeName)

            Dim DocumentTitle As String = Me.GetDocumentTitleWithLink(DocumentFlow)
            ' A null or empty title becomes the plain empty-cell text; otherwise the linked title
            ' goes in as HTML.
            If String.IsNullOrEmpty(DocumentTitle) Then
                Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
            Else
                Me.AddDataHtml(Tblr, DocumentTitle)
            End If

            ' The by-column shows the flow's StartedByUserName; a null or empty name becomes the
            ' empty-cell text.
            If Not String.IsNullOrEmpty(DocumentFlow.StartedByUserName) Then
                Me.AddData(Tblr, DocumentFlow.StartedByUserName)
            Else
                Me.AddData(Tblr, Me.EMPTY_CELL_TEXT)
            End If

            Tbl.AddRow(Tblr)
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
