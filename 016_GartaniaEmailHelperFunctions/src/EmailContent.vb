' Builds localized HTML notification emails about tasks as a small in-memory element tree that is
' serialized to a string. A subclass supplies FillTable, which uses the protected helpers here to
' add to Controls a head holding the shared stylesheet and a body of tables. Render then calls
' FillTable and writes every collected element between html tags. Link helpers join the normalized
' WebServer base with a page suffix and HTML-encode both the href and the text. The task-type
' labels live in thread-static fields that the constructor and Render both reload from the
' instance's language before GetTypeTaskName reads them.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Gartania.Fundamentals
Imports Gartania.Fundamentals.Model.Notification
Imports Gartania.Fundamentals.Model.Notification.NotificationEmailSentDates
Imports Gartania.Fundamentals.Model.Users

Public MustInherit Class EmailContent


#Region "Constants"

    ''' <summary>
    ''' Filled by FormatLink with an already HTML-encoded URL and text, so a quote inside the URL
    ''' cannot end the href attribute early.
    ''' </summary>
    Private Const LINK_TEMPLATE As String = "<a href=""{0}"">{1}</a>"
    Private Const URL_ONE_TASK_SUFFIX As String = "/task.aspx?taskId="
    Private Const URL_ALL_TASK_SUFFIX As String = "/task.aspx?view=allTasks"
    ' Used for Started by , Completed by me and Document Flow Folder Types
    Private Const URL_DOCUMENTFLOW_FOLDERTYPES_TASK_SUFFIX As String = "/task.aspx?view={0}"

#End Region


#Region "Protected Constants"
    ''' <summary>
    ''' Visible text of the overview links built by GetTaskURL() and by the folder-view URL helpers.
    ''' </summary>
    Protected Const APPLICATION_NAME As String = "GartaNia"
    ''' <summary>
    ''' These are kept per thread and set by the constructor and again by Render, so the task
    ''' type text follows the language of the instance being rendered.
    ''' </summary>
    <ThreadStatic()> Protected Shared INTERNAL_TASK As String
    <ThreadStatic()> Protected Shared PRIVATE_TASK As String
    Protected Const EMPTY_CELL_TEXT As String = "        "
#End Region



#Region "members"

    ''' <summary>
    ''' Top-level elements that Render writes in insertion order. FillTable appends to this list
    ''' through Controls, and nothing in this class clears it.
    ''' </summary>
    Private _Controls As List(Of HtmlElement)
    ''' <summary>
    ''' Subclasses set this after the base constructor runs. Its Language drives every header label
    ''' and RenderSubject, so it must be non-null before any of those are called.
    ''' </summary>
    Private _User As UserInformation
    Private _WebServer As String
    ''' <summary>
    ''' Kept so that Render can reload the thread-static task-type labels in the same language the
    ''' constructor used.
    ''' </summary>
    Private _LanguageId As Integer

#End Region

#Region "styles"

    ''' <summary>
    ''' Written into the style element through InnerText, which HTML-encodes it. The text holds no
    ''' characters that encoding changes, so the CSS arrives intact. Its class names match those set
    ''' by GetMainTable, GetDataTable, GetHeaderCell and GetDataCell.
    ''' </summary>
    Protected Const Style As String = "body, tbody { font-family: segoe ui, sans-serif; font-size: 12px; } " _
                                      & ".MainTable { width: 100%; padding: 2px; margin: 0px; border-collapse: collapse; } " _
                                      & ".DataTable { border: 1px solid lightgrey; width: 100%; padding: 2px; margin: 0px; border-collapse: collapse; } " _
                                      & ".TableHeader { background-color: lightgrey; font-weight: normal; padding: 4px; padding-left: 10px; } " _
                                      & ".TableData { padding: 6px; padding-left: 10px; padding-right: 50px; border-bottom: 1px solid lightgrey; } " _
                                      & ".TableDataHighLight { color: red; padding: 6px; padding-left: 10px; padding-right: 50px; border-bottom: 1px solid lightgrey; } " _
                                      & "a { text-decoration: none; color: cornflowerblue; }"

#End Region

#Region "abstract"

    ''' <summary>
    ''' Render calls this each time it runs. It must add the head and body elements to Controls,
    ''' normally through AddHead and the table helpers.
    ''' </summary>
    Protected MustOverride Sub FillTable()

    Protected MustOverride ReadOnly Property FirstRowText As String
    Protected MustOverride ReadOnly Property LastRowText As String

#End Region

#Region "constructor"
    ''' <summary>
    ''' The server address is normalized first, and the task-type labels are loaded for this thread
    ''' so that GetTypeTaskName works even before Render.
    ''' </summary>
    Protected Sub New(ByVal webServer As String, ByVal languageId As Integer)
        Me.WebServer = CheckCorrectWebServerAddress(webServer)

        _LanguageId = languageId
        INTERNAL_TASK = Label.GetLabel("@ns_InternalTask", languageId)
        PRIVATE_TASK = Label.GetLabel("@ns_PrivateTask", languageId)

        _Controls = New List(Of HtmlElement)()
    End Sub

    Private Function CheckCorrectWebServerAddress(ByVal fullAddress As String) As String
        Dim correctAddress As String = String.Empty
        Dim position As Integer = fullAddress.LastIndexOf("/"c)
        If position >= 0 Then
            correctAddress = fullAddress.Substring(0, position)
        Else
            correctAddress = fullAddress
        End If
        Return correctAddress
    End Function

#End Region

#Region "Objects"

    ''' <summary>
    ''' Exposes the live list itself, so subclasses add elements directly and those elements appear
    ''' in Render's output in the order they were added.
    ''' </summary>
    Protected ReadOnly Property Controls As List(Of HtmlElement)
        Get
            Return _Controls
        End Get
    End Property

#End Region



#Region "Methods"

    Public Function RenderSubject(ByVal subject As String) As String
        Return Label.GetLabel("@Notification_Task", User.Language, {subject})
    End Function

    ''' <summary>
    ''' The task-type labels are reloaded before FillTable because they are thread-static, and
    ''' another instance on this thread may have loaded a different language. FillTable appends to
    ''' Controls and the list is not cleared here, so a second Render on the same instance writes
    ''' the earlier elements plus another head and body.
    ''' </summary>
    Public Sub Render(ByVal writer As TextWriter)
        writer.Write("<html>")
        INTERNAL_TASK = Label.GetLabel("@ns_InternalTask", _LanguageId)
        PRIVATE_TASK = Label.GetLabel("@ns_PrivateTask", _LanguageId)
        FillTable()
        For Each ctrl As HtmlElement In _Controls
            writer.Write(ctrl.Render())
        Next
        writer.Write("</html>")
    End Sub

    ''' <summary>
    ''' Renders into a StringWriter that wraps a StringBuilder. The builder keeps its contents after
    ''' the Using block disposes the writer.
    ''' </summary>
    Public Function RenderToString() As String
        Dim stringBuilder As StringBuilder = New System.Text.StringBuilder
        Using stringWriter As New System.IO.StringWriter(stringBuilder)
            Render(stringWriter)
        End Using
        Return stringBuilder.ToString()
    End Function

    Public Property User As UserInformation
        Get
            Return _User
        End Get
        Set(ByVal value As UserInformation)
            _User = value
        End Set
    End Property

    Protected Property WebServer As String
        Get
            Return _WebServer
        End Get
        Set(ByVal value As String)
            _WebServer = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a head element whose only child is the shared Style. FillTable should call this first
    ''' so that the head comes before the body in Controls.
    ''' </summary>
    Protected Sub AddHead()
        Dim head As HtmlElement = New HtmlElement("head")

        Dim styleElement As HtmlElement = New HtmlElement("style")
        styleElement.InnerText = EmailContent.Style
        head.Children.Add(styleElement)

        _Controls.Add(head)
    End Sub

    ''' <summary>
    ''' The subject and assigned columns get 25% width each, and the due date, priority and type
    ''' columns share the rest of the row.
    ''' </summary>
    Protected Sub AddHeaderSubject(ByVal row As HtmlTableRow)
        row.AddCell(GetHeaderCell25Percent(Label.GetLabel("@General_Subject", User.Language)))
    End Sub

    Protected Sub AddHeaderAssignedToOrBy(ByVal row As HtmlTableRow, ByVal emailType As NotificationEmailSentDates.EmailTypes)
        row.AddCell(GetHeaderCell25Percent(GetAssignedColumnHeader(emailType, User.Language)))
    End Sub

    Protected Sub AddHeaderDueDate(ByVal row As HtmlTableRow)
        row.AddCell(GetHeaderCell(Label.GetLabel("@General_DueDate", User.Language)))
    End Sub

    Protected Sub AddHeaderPriority(ByVal row As HtmlTableRow)
        row.AddCell(GetHeaderCell(Label.GetLabel("@Task_Priority", User.Language)))
    End Sub

    Protected Sub AddHeaderTaskType(ByVal row As HtmlTableRow)
        row.AddCell(GetHeaderCell(Label.GetLabel("@EmailContent_Type", User.Language)))
    End Sub

    Protected Function GetHeaderCell(ByVal text As String) As HtmlTableCell
        Dim ctrl As New HtmlTableCell With {.InnerText = text}
        ctrl.Attributes.Add("class", "TableHeader")

        Return ctrl
    End Function

    Protected Function GetHeaderCell25Percent(ByVal text As String) As HtmlTableCell
        Dim ctrl As New HtmlTableCell With {.InnerText = text}
        ctrl.Attributes.Add("class", "TableHeader")
        ctrl.Attributes.Add("width", "25%")

        Return ctrl
    End Function

    Protected Function GetMainTable() As HtmlTable
        Dim table As HtmlTable = New HtmlTable
        table.Attributes.Add("class", "MainTable")

        Return table
    End Function

    Protected Function GetDataTable() As HtmlTable
        Dim table As HtmlTable = New HtmlTable
        table.Attributes.Add("class", "DataTable")

        Return table
    End Function

    ''' <summary>
    ''' Plain-text cell whose InnerText is HTML-encoded on render, so any markup in the text is
    ''' shown literally.
    ''' </summary>
    Protected Function AddData(ByVal row As HtmlTableRow, ByVal text As String) As HtmlTableCell
        Dim ctrl As HtmlTableCell = GetDataCell()
        ctrl.InnerText = text
        row.AddCell(ctrl)

        Return ctrl
    End Function

    ''' <summary>
    ''' HtmlElement.Render writes InnerHtml verbatim, so callers must pass HTML that is already
    ''' encoded, such as FormatLink output.
    ''' </summary>
    Protected Function AddDataHtml(ByVal row As HtmlTableRow, ByVal html As String) As HtmlTableCell
        Dim ctrl As HtmlTableCell = GetDataCell()
        ctrl.InnerHtml = html
        row.AddCell(ctrl)

        Return ctrl
    End Function

    ''' <summary>
    ''' An overdue date swaps the TableData class for TableDataHighLight, which renders it in red.
    ''' ToShortDateString follows the current thread culture, not the user's language.
    ''' </summary>
    Protected Function AddData(ByVal row As HtmlTableRow, ByVal myDate As Date, ByVal overdue As Boolean) As HtmlTableCell
        Dim ctrl As HtmlTableCell = GetDataCell()
        If overdue Then
            ctrl.Attributes("class") = "TableDataHighLight"
        End If
        ctrl.InnerText = myDate.ToShortDateString()
        row.AddCell(ctrl)

        Return ctrl
    End Function

    ''' <summary>
    ''' Nests a whole element, for example a data table, inside a new data cell.
    ''' </summary>
    Protected Function AddData(ByVal row As HtmlTableRow, ByVal control As HtmlElement) As HtmlTableCell
        Dim ctrl As HtmlTableCell = GetDataCell()
        ctrl.Children.Add(control)
        row.AddCell(ctrl)

        Return ctrl
    End Function

    Private Function GetDataCell() As HtmlTableCell
        Dim ctrl As New HtmlTableCell
        ctrl.Attributes.Add("class", "TableData")

        Return ctrl
    End Function

    Protected ReadOnly Property BodyStyle As String
        Get
            Return "font-family: verdana;" & _
                   "font-size:11pt;"
        End Get
    End Property

    Protected ReadOnly Property TableStyle As String
        Get
            Return "border-style:none;" & _
                   "border-size:0px;" & _
                   "padding:0px;" & _
                   "margin:0px;" & _
                   "borderbottom-style:solid;" & _
                   "borderbottom-size:2px;" & _
                   "font-size:11pt;"
        End Get
    End Property

    Protected ReadOnly Property TableHeaderStyle As String
        Get
            Return "background-color:darkred;" & _
                   "color: white;" & _
                   "font-weight: bolder;"
        End Get
    End Property

    Protected ReadOnly Property TableDataStyle As String
        Get
            Return "background-color:lightblue;"
        End Get
    End Property

    Protected ReadOnly Property TableDataHighLightStyle As String
        Get
            Return "background-color: lightblue;" & _
                   "color: red;"
        End Get
    End Property

    Protected Shared Function GetAssignedColumnHeader(ByVal emailType As NotificationEmailSentDates.EmailTypes, ByVal languageId As Integer) As String
        Select Case emailType
            Case NotificationEmailSentDates.EmailTypes.StatusOverdueAssignedByMeSingleMail, NotificationEmailSentDates.EmailTypes.StatusOverdueAssignedByMeList
                Return Label.GetLabel("@Task_AssignedTo", languageId)

            Case NotificationEmailSentDates.EmailTypes.AssignedList, NotificationEmailSentDates.EmailTypes.StatusOverdueAssignedToMeList
                Return Label.GetLabel("@Task_AssignedBy", languageId)

            Case NotificationEmailSentDates.EmailTypes.AssignedSingleMail, NotificationEmailSentDates.EmailTypes.AssignedToUserList
                Return Label.GetLabel("@Task_Assigned", languageId)
        End Select

        Return String.Empty
    End Function


    ''' <summary>
    ''' A task whose assignee display name is Nothing or empty is labeled private, and any other
    ''' task is labeled internal. Both labels come from the thread-static fields, so they are
    ''' Nothing on a thread where neither the constructor nor Render has run.
    ''' </summary>
    Protected Shared Function GetTypeTaskName(ByVal taskNotification As Gartania.Fundamentals.Model.Notification.TaskNotification) As String
        If taskNotification Is Nothing Then
            Return String.Empty
        End If
        If taskNotification.AssignedTo_DisplayName Is Nothing OrElse taskNotification.AssignedTo_DisplayName = String.Empty Then
            Return PRIVATE_TASK
        Else
            Return INTERNAL_TASK
        End If
    End Function

    ''' <summary>
    ''' Encodes both parts, so a subject such as "A &amp; B" is shown literally. An ampersand in a
    ''' query string becomes &amp;amp; inside the href, which browsers read back as a plain
    ''' ampersand.
    ''' </summary>
    Private Shared Function FormatLink(ByVal url As String, ByVal text As String) As String
        Return String.Format(LINK_TEMPLATE, WebUtility.HtmlEncode(url), WebUtility.HtmlEncode(text))
    End Function

    ''' <summary>
    ''' The task number is appended without URL encoding; only the finished href is HTML-encoded.
    ''' </summary>
    Protected Function GetTaskURL(ByVal TaskNumber As String, ByVal friendlyNameURL As String) As String
        Dim URL As String = WebServer & URL_ONE_TASK_SUFFIX & TaskNumber
        Return FormatLink(URL, friendlyNameURL)
    End Function

    Protected Function GetTaskURL() As String
        Dim URL As String = WebServer & URL_ALL_TASK_SUFFIX
        Return FormatLink(URL, APPLICATION_NAME)
    End Function

    ''' <summary>
    ''' Fills the view parameter with the enum member's name in lower case, so a member named X
    ''' gives /task.aspx?view=x.
    ''' </summary>
    Protected Function GetCompletedStartedByMeTasksURL(ByVal folderType As Gartania.Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes) As String
        Dim URL As String = WebServer & URL_DOCUMENTFLOW_FOLDERTYPES_TASK_SUFFIX
        URL = String.Format(URL, folderType.ToString.ToLower)
        Return FormatLink(URL, APPLICATION_NAME)
    End Function

    ''' <summary>
    ''' Builds the same URL shape as GetCompletedStartedByMeTasksURL, but takes a NotificationFolder
    ''' folder type.
    ''' </summary>
    Protected Function GetAssignedToMeTasksURL(ByVal folderType As Fundamentals.Model.Notification.NotificationFolder.FolderTypes) As String
        Dim URL As String = WebServer & URL_DOCUMENTFLOW_FOLDERTYPES_TASK_SUFFIX
        URL = String.Format(URL, folderType.ToString.ToLower)
        Return FormatLink(URL, APPLICATION_NAME)
    End Function

    ''' <summary>
    ''' Returns a composite format string, not a finished URL. Callers fill {0} with the numeric
    ''' table id and {1} with the item number through String.Format.
    ''' </summary>
    Protected Function GetDNOUrl() As String
        Return WebServer & "/DnoLink.aspx?tableId={0}&itemnumber={1}"
    End Function

    ''' <summary>
    ''' Returns an empty string for a Nothing flow, which GetDocumentFlowTypeNameFieldWithLink
    ''' treats as "no link". Otherwise the item number is the DocumentFlowId under the document-flow
    ''' table id.
    ''' </summary>
    Private Function GetDocumentFlowDNOUrl(ByVal documentFlow As Model.DocumentFlow) As String
        If documentFlow Is Nothing Then Return String.Empty
        Dim tableId As Gartania.Fundamentals.Enums.TableId = Fundamentals.Enums.TableId.ReceivedOrDistribute_DocumentFlow
        Return String.Format(WebServer & "/DnoLink.aspx?tableId={0}&itemnumber={1}", CInt(tableId), documentFlow.DocumentFlowId)
    End Function

    ''' <summary>
    ''' For a table id whose integer value is 5 and number "17", the link target is
    ''' WebServer/DnoLink.aspx?tableId=5&amp;itemnumber=17 and the link text is the given name.
    ''' </summary>
    Protected Function GetNameFieldWithLink(ByVal name As String, ByVal tableId As Gartania.Fundamentals.Enums.TableId, ByVal number As String) As String
        Dim url As String = String.Format(GetDNOUrl(), CInt(tableId), number)
        Return FormatLink(url, name)
    End Function

    ''' <summary>
    ''' Returns an empty string unless the flow exists, DocumentId is positive, and both the
    ''' reference title and the reference number are set. The link target and the number in
    ''' parentheses come from the attached Document, not from DocumentId or ReferenceNumber. For
    ''' title "Plan" and document number "D-7" the text is "Plan (D-7)". When Document is Nothing,
    ''' the item number and the link text both stay empty.
    ''' </summary>
    Protected Function GetDocumentTitleWithLink(ByVal documentFlow As Model.DocumentFlow) As String
        If documentFlow Is Nothing OrElse documentFlow.DocumentId <= 0 OrElse String.IsNullOrEmpty(documentFlow.ReferenceTitle) OrElse String.IsNullOrEmpty(documentFlow.ReferenceNumber) Then
            Return String.Empty
        End If

        Dim documentId As String = String.Empty
        Dim documentNumber As String = String.Empty
        If documentFlow.Document IsNot Nothing Then
            documentId = documentFlow.Document.Id.ToString
            documentNumber = documentFlow.Document.Number
        End If

        Dim documentTitle As String = documentFlow.ReferenceTitle
        Dim url As String = String.Format(GetDNOUrl(), CInt(Fundamentals.Enums.TableId.Document_DocumentBase), documentId)
        Dim referenceFileWithTitle As String = String.Empty
        If Not String.IsNullOrEmpty(documentNumber) And Not String.IsNullOrEmpty(documentTitle) Then
            referenceFileWithTitle = String.Format("{0} ({1})", documentTitle, documentNumber)
        End If
        Return FormatLink(url, referenceFileWithTitle)
    End Function

    ''' <summary>
    ''' Returns an empty string if there is no dictionary, the id is unknown, the entry is Nothing,
    ''' there is no flow, or the flow URL is empty. Otherwise the link text is the type's name and
    ''' the target is the document-flow record.
    ''' </summary>
    Protected Function GetDocumentFlowTypeNameFieldWithLink(ByVal documentFlowTypeDict As Dictionary(Of Integer, Model.DocumentFlowType), ByVal documentFlowTypeId As Integer, ByVal documentFlow As Model.DocumentFlow) As String
        If documentFlowTypeDict Is Nothing Then Return String.Empty
        If Not documentFlowTypeDict.ContainsKey(documentFlowTypeId) Then Return String.Empty
        Dim documentflowType As Model.DocumentFlowType = documentFlowTypeDict(documentFlowTypeId)
        If documentflowType Is Nothing Then Return String.Empty
        If documentFlow Is Nothing Then Return String.Empty

        Dim url As String = GetDocumentFlowDNOUrl(documentFlow)
        If String.IsNullOrEmpty(url) Then Return String.Empty
        Return FormatLink(url, documentflowType.Name)
    End Function

#End Region

#Region "Nested Classes"

#Region "HTML"

    ''' <summary>
    ''' A minimal element tree that keeps attributes and children in insertion order. Each element
    ''' renders its own tag, then its text, then its children recursively.
    ''' </summary>
    Protected Class HtmlElement
#Region "Properties"

        Public Property TagName As String
        Public Property InnerText As String
        Public Property InnerHtml As String
        Public Property Attributes As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Public Property Children As List(Of HtmlElement) = New List(Of HtmlElement)

#End Region

#Region "Constructor"

        Public Sub New(ByVal tagName As String)
            Me.TagName = tagName
        End Sub

#End Region

#Region "Render Method"

        Public Function Render() As String
            Dim sb As StringBuilder = New StringBuilder
            sb.Append("<")
            sb.Append(TagName)
            For Each kvp As KeyValuePair(Of String, String) In Attributes
                ' Attribute names are written raw and their values are HTML-encoded, so a quote
                ' inside a value cannot end the attribute.
                sb.AppendFormat(" {0}=""{1}""", kvp.Key, System.Net.WebUtility.HtmlEncode(kvp.Value))
            Next
            sb.Append(">")
            ' InnerText wins when both are set, and it is encoded. InnerHtml is written only when
            ' InnerText is empty, and it is not encoded. The children follow in either case.
            If Not String.IsNullOrEmpty(InnerText) Then sb.Append(System.Net.WebUtility.HtmlEncode(InnerText)) Else If Not String.IsNullOrEmpty(InnerHtml) Then sb.Append(InnerHtml)
            For Each child As HtmlElement In Children
                sb.Append(child.Render)
            Next
            ' The closing tag is always written, even for an element with no content.
            sb.AppendFormat("</{0}>", TagName)
            Return sb.ToString
        End Function

#End Region

    End Class

    Protected Class HtmlTableCell
        Inherits HtmlElement

        Public Sub New()
            MyBase.New("td")
        End Sub
    End Class

    Protected Class HtmlTableRow
        Inherits HtmlElement

        ''' <summary>
        ''' Builds a new filtered list on each call, so adding to that list does not change the row;
        ''' use AddCell instead.
        ''' </summary>
        Public ReadOnly Property Cells As List(Of HtmlTableCell)
            Get
                Return Children.OfType(Of HtmlTableCell).ToList
            End Get
        End Property

        Public Sub New()
            MyBase.New("tr")
        End Sub

        Public Sub AddCell(ByVal cell As HtmlTableCell)
            Children.Add(cell)
        End Sub
    End Class

    Protected Class HtmlTable
        Inherits HtmlElement

#Region "Properties"
        ''' <summary>
        ''' Builds a new filtered list on each call, so adding to that list does not change the
        ''' table; use AddRow instead.
        ''' </summary>
        Public ReadOnly Property Rows As List(Of HtmlTableRow)
            Get
                Return Children.OfType(Of HtmlTableRow).ToList
            End Get
        End Property
#End Region
#Region "Constructor"
        Public Sub New()
            MyBase.New("table")
        End Sub
#End Region

#Region "Method"
        Public Sub AddRow(row As HtmlTableRow)
            Children.Add(row)
        End Sub
#End Region

    End Class

#End Region

#End Region

End Class
