' Provides a dialog for editing an ExecuteWebRequestActivityData: URL, body, HTTP method, response
' parsing type, request headers and response property mappings. On Load, outside design mode, the
' URL and body boxes are initialized with the workflow's table id and properties, then
' Fillcontrols copies the activity data into two BindingLists shown in grids, and ApplyLabels sets
' the captions. The grid buttons and the property edit dialog change only those lists. ApplyValues
' writes the form state back into the same ActivityData object, and IsDerivedValid requires a
' non-empty URL.
Imports System.ComponentModel
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Client.Common
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Workflow.Activities

Namespace UITypeEditors.ActivityDesigner
Public Class ExecuteWebRequest
#Region "Declares"
    ''' <summary>
    ''' Activity data being edited; Fillcontrols reads it and ApplyValues overwrites its fields and
    ''' clears and refills its dictionaries in place, so it must be set before the form loads.
    ''' </summary>
    Private _ActivityData As ExecuteWebRequestActivityData
    ''' <summary>
    ''' Editable copy of the activity's header dictionary, bound to the headers grid; changes reach
    ''' the activity only through ApplyValues.
    ''' </summary>
    Private _Headers As BindingList(Of Header)
    ''' <summary>
    ''' Editable copy of the activity's property path dictionary, reusing Header so that Key holds
    ''' the property and Value the mapping, as the grid captions show.
    ''' </summary>
    Private _PropertyPathList As BindingList(Of Header)
#End Region

#Region "Class Declares"
    ''' <summary>
    ''' Key/value row type for both grids; a row added by AddHeader starts with both values Nothing.
    ''' </summary>
    Public Class Header
        Public Property Key As String
        Public Property Value As String
    End Class
#End Region

#Region "Properties"
    Property ActivityData() As ExecuteWebRequestActivityData
        Get
            Return _ActivityData
        End Get
        Set(ByVal value As ExecuteWebRequestActivityData)
            _ActivityData = value
        End Set
    End Property

    Private Property Headers As BindingList(Of Header)
        Get
            Return _Headers
        End Get
        Set(value As BindingList(Of Header))
            _Headers = value
        End Set
    End Property

    Private Property PropertyPathList As BindingList(Of Header)
        Get
            Return _PropertyPathList
        End Get
        Set(value As BindingList(Of Header))
            _PropertyPathList = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Stores the workflow version that Load and the property edit dialogs read for table id and
    ''' workflow properties.
    ''' </summary>
    Public Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        Me.New()
        _WorkflowVersion = workflowVersion
    End Sub

    ''' <summary>
    ''' Leaves the workflow version unset, while Load dereferences WorkflowVersion outside design
    ''' mode.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
    End Sub

#Region "Functions"
    ''' <summary>
    ''' Items are appended on every call, so this runs once from Load. Setting SelectedIndex raises
    ''' the SelectedIndexChanged handlers, which is why the method is selected before the body is
    ''' filled: for GET the handler clears the body, and the stored body is then written afterwards.
    ''' </summary>
    Private Sub Fillcontrols()

        'Add values to method combobox
        MethodComboBoxEx.Items.Add("GET")
        ' The order of these items maps onto RequestMethod as stored value minus one, so 1 is GET,
        ' 2 POST, 3 PUT and 4 DELETE; for example RequestMethod 3 selects index 2, PUT.
        MethodComboBoxEx.Items.Add("POST")
        MethodComboBoxEx.Items.Add("PUT")
        MethodComboBoxEx.Items.Add("DELETE")

        'Get and set method
        MethodComboBoxEx.SelectedIndex = ActivityData.RequestMethod - 1

        'Disable body if method is GET
        If MethodComboBoxEx.SelectedIndex + 1 = 1 Then
            ' Matches what the method handler does for GET, so the body box starts disabled.
            BodyTextBoxX.Enabled = False
        End If

        'Add values to response type combobox
        ResponseTypeComboBoxEx.Items.Add("No parsing")
        ' ResponceType uses the same minus-one mapping: 1 is no parsing, 2 JSON, 3 XML. Index 0
        ' makes the handler disable the mappings grid.
        ResponseTypeComboBoxEx.Items.Add("JSON")
        ResponseTypeComboBoxEx.Items.Add("XML")

        'Get and set response type
        ResponseTypeComboBoxEx.SelectedIndex = ActivityData.ResponceType - 1

        'Fill url
        UrlTextBoxX.TaggedText = ActivityData.Url

        'Fill body
        BodyTextBoxX.TaggedText = ActivityData.Body

        'Create new instance defining headers
        Headers = New BindingList(Of Header)

        'Create new instance defining property paths
        PropertyPathList = New BindingList(Of Header)

        'Fill headers
        For Each itemheader As KeyValuePair(Of String, String) In ActivityData.Headers
            ' Each dictionary entry is copied into a new row, so edits in the grid never touch
            ' ActivityData directly.
            Dim newHeader As New Header
            newHeader.Key = itemheader.Key
            newHeader.Value = itemheader.Value
            Headers.Add(newHeader)
        Next

        'Fill properties
        For Each itemheader As KeyValuePair(Of String, String) In ActivityData.PropertyPaths
            Dim newHeader As New Header
            newHeader.Key = itemheader.Key
            newHeader.Value = itemheader.Value
            PropertyPathList.Add(newHeader)
        Next

        'Match binding source to new list

        HeadersBindingSource.DataSource = Headers
        ' The grids are bound through the binding sources, so adding or removing rows in the lists
        ' shows up in the grids.
        HeadersDataGridViewX.DataSource = HeadersBindingSource

        PropertyPathBindingSource.DataSource = PropertyPathList
        PropertiesDataGridViewX.DataSource = PropertyPathBindingSource

    End Sub


    ''' <summary>
    ''' Converts combo indices back to the 1-based stored values, for example index 0 (GET) becomes
    ''' 1, then rebuilds both dictionaries from the grid lists.
    ''' </summary>
    Public Sub ApplyValues()

        'Apply url to activity data
        ActivityData.Url = UrlTextBoxX.TaggedText

        'Apply body to activity data
        ActivityData.Body = BodyTextBoxX.TaggedText

        'Apply request method to activity data
        ActivityData.RequestMethod = MethodComboBoxEx.SelectedIndex + 1

        'Apply response type to activity data
        ActivityData.ResponceType = ResponseTypeComboBoxEx.SelectedIndex + 1

        'Clear all headers
        ActivityData.Headers.Clear()

        'Apply headers to activity data
        For Each thisHeader In Headers
            ' Rows without a key are dropped, including blank rows created by AddHeader and never
            ' filled in.
            If (Not String.IsNullOrEmpty(thisHeader.Key)) Then
                ' For duplicate keys the first row wins; with two Accept rows only the upper one
                ' is stored.
                If Not ActivityData.Headers.ContainsKey(thisHeader.Key) Then
                    ActivityData.Headers.Add(thisHeader.Key, thisHeader.Value)
                End If
            End If
        Next

        'Clear all property paths
        ActivityData.PropertyPaths.Clear()

        'Apply property paths to activity data
        For Each thisHeader In PropertyPathList
            ' Property paths skip the empty-key check used for headers; duplicate keys again keep
            ' the first row.
            If Not ActivityData.PropertyPaths.ContainsKey(thisHeader.Key) Then
                ActivityData.PropertyPaths.Add(thisHeader.Key, thisHeader.Value)
            End If
        Next
    End Sub

    Private Sub ApplyLabels()

        UrlLabelX.Text = Fundamentals.Label.GetLabel("@General_URL")
        MethodLabelX.Text = Fundamentals.Label.GetLabel("@WebRequest_Method")
        HeadersLabelX.Text = Fundamentals.Label.GetLabel("@WebRequest_Headers")
        BodyLabelX.Text = Fundamentals.Label.GetLabel("@WebRequest_Body")
        RequestTabItem.Text = Fundamentals.Label.GetLabel("@WebRequest_Request")
        ResponseTabItem.Text = Fundamentals.Label.GetLabel("@WebRequest_Response")
        ' Column indices assume the key column is first and the value column second in both grids.
        HeadersDataGridViewX.Columns(0).HeaderText = Fundamentals.Label.GetLabel("@WebRequest_Key")
        HeadersDataGridViewX.Columns(1).HeaderText = Fundamentals.Label.GetLabel("@WebRequest_Value")
        PropertiesDataGridViewX.Columns(0).HeaderText = Fundamentals.Label.GetLabel("@Property_Property")
        PropertiesDataGridViewX.Columns(1).HeaderText = Fundamentals.Label.GetLabel("@WebRequest_Mapping")
        AddHeaderButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
        DeleteHeaderButtonItem.Text = Fundamentals.Label.GetLabel("@General_Delete")
        AddItemButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
        EditButtonItem.Text = Fundamentals.Label.GetLabel("@General_Edit")
        DeleteButtonItem.Text = Fundamentals.Label.GetLabel("@General_Delete")
        ResponseLabelX.Text = Fundamentals.Label.GetLabel("@WebRequest_ParseResponse")
        PropertyListLabelX.Text = Fundamentals.Label.GetLabel("@WebRequest_Mappings")

        'Refresh datagridviews
        HeadersDataGridViewX.Refresh()
        PropertiesDataGridViewX.Refresh()

    End Sub

    ''' <summary>
    ''' Appends an empty row for the user to fill in the grid; it is ignored on apply if the key
    ''' stays empty.
    ''' </summary>
    Private Sub AddHeader()

        'Add new header
        Dim newHeader As New Header
        Headers.Add(newHeader)

        'Refresh DataGridview
        HeadersDataGridViewX.Refresh()

    End Sub

    ''' <summary>
    ''' Acts on the first selected row only and asks for confirmation, naming its key.
    ''' </summary>
    Private Sub DeleteHeader()

        'Check is header is selected
        If HeadersDataGridViewX.SelectedRows.Count <> 0 Then
            'Get index of selected item
            Dim selectedIndex As Integer = HeadersDataGridViewX.SelectedRows(0).Index

            'Remove item
            If MyApplication.MsgBox(Fundamentals.Label.GetLabel("@General_ConfirmDeleteName", Headers(selectedIndex).Key), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Fundamentals.Label.GetLabel("@WebRequest_DeleteHeader"), Nothing, "") = MsgBoxResult.Yes Then
                Headers.RemoveAt(HeadersDataGridViewX.SelectedRows(0).Index)

                'Refresh datagridview
                HeadersDataGridViewX.Refresh()
            End If

        End If

    End Sub

    ''' <summary>
    ''' The new row is handed to ResponsePropertyEditForm together with the workflow properties, and
    ''' it is added to the list only when the dialog returns OK.
    ''' </summary>
    Private Sub AddPropertyPath()

        'Creating new instance of websequest property
        Dim newProperty As New Header

        'Showing property edit form
        Dim propertyEditForm As New ResponsePropertyEditForm
        propertyEditForm.ResponseProperty = newProperty
        propertyEditForm.WorkflowProperties = WorkflowVersion.WorkflowVersionProperties
        If propertyEditForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'Add new propery to list
            PropertyPathList.Add(newProperty)

            'Refresh datagridview
            PropertiesDataGridViewX.Refresh()

        End If


    End Sub

    ''' <summary>
    ''' Passes the existing list object to the dialog rather than a copy; the grid is refreshed only
    ''' on OK.
    ''' </summary>
    Private Sub EditPropertyPath()

        'Check if item is selected
        If PropertiesDataGridViewX.SelectedRows.Count <> 0 Then

            'Get index of selected item
            Dim selectedIndex As Integer = PropertiesDataGridViewX.SelectedRows(0).Index

            'Get selected property
            Dim property2Edit As Header = PropertyPathList(selectedIndex)

            'Showing property edit form
            Dim propertyEditForm As New ResponsePropertyEditForm
            propertyEditForm.ResponseProperty = property2Edit
            propertyEditForm.WorkflowProperties = WorkflowVersion.WorkflowVersionProperties
            If propertyEditForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'Refreshing datagridview
                PropertiesDataGridViewX.Refresh()

            End If


        End If

    End Sub

    ''' <summary>
    ''' Like DeleteHeader: first selected row only, confirmed by the user.
    ''' </summary>
    Private Sub DeletePropertyPath()

        'Check is header is selected
        If PropertiesDataGridViewX.SelectedRows.Count <> 0 Then
            'Get index of selected item
            Dim selectedIndex As Integer = PropertiesDataGridViewX.SelectedRows(0).Index

            'Remove  item
            If MyApplication.MsgBox(Fundamentals.Label.GetLabel("@General_ConfirmDeleteName", PropertyPathList(selectedIndex).Key), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Fundamentals.Label.GetLabel("@WebRequest_DeletePropertyPath"), Nothing, "") = MsgBoxResult.Yes Then
                PropertyPathList.RemoveAt(PropertiesDataGridViewX.SelectedRows(0).Index)

                'Refresh datagridview
                PropertiesDataGridViewX.Refresh()
            End If

        End If


    End Sub
#End Region

#Region "Overrides"
    ''' <summary>
    ''' The URL is mandatory; the error icon is set when it is empty and cleared otherwise, so the
    ''' message disappears once the field is filled.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim result As Boolean = True

        'Checking for url
        If String.IsNullOrEmpty(UrlTextBoxX.TaggedText) Then
            Me.ErrorProvider.SetError(UrlTextBoxX, Fundamentals.Label.GetLabel("@General_mandatory"))
            result = False
        Else
            Me.ErrorProvider.SetError(UrlTextBoxX, String.Empty)
        End If

        Return result
    End Function
#End Region

#Region "EventHandling"

    ''' <summary>
    ''' In the designer, WorkflowVersion and ActivityData are not available, so initialization is
    ''' skipped there.
    ''' </summary>
    Private Sub ExecuteWebRequest_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not DesignMode Then

            'Initializing textboxes
            UrlTextBoxX.Initialize(WorkflowVersion.Workflow.TableId, WorkflowVersion.WorkflowVersionProperties)
            ' The text boxes are initialized before Fillcontrols assigns their TaggedText.
            BodyTextBoxX.Initialize(WorkflowVersion.Workflow.TableId, WorkflowVersion.WorkflowVersionProperties)

            'Filling contols
            Fillcontrols()

            'Applying labels
            ApplyLabels()
        End If
    End Sub

    Private Sub AddHeaderButtonItem_Click(sender As Object, e As EventArgs) Handles AddHeaderButtonItem.Click
        AddHeader()
    End Sub

    Private Sub DeleteHeaderButtonItem_Click(sender As Object, e As EventArgs) Handles DeleteHeaderButtonItem.Click
        DeleteHeader()
    End Sub

    Private Sub AddItemButtonItem_Click(sender As Object, e As EventArgs) Handles AddItemButtonItem.Click
        AddPropertyPath()
    End Sub

    Private Sub ResponseTypeComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ResponseTypeComboBoxEx.SelectedIndexChanged
        ' Index 0 is "No parsing", where mappings have no use, so both the grid and its button bar
        ' are disabled; the mappings already in the list are kept.
        If ResponseTypeComboBoxEx.SelectedIndex = 0 Then
            PropertiesDataGridViewX.Enabled = False
            PropertiesRibbonBar.Enabled = False
        Else
            PropertiesDataGridViewX.Enabled = True
            PropertiesRibbonBar.Enabled = True
        End If
    End Sub


    Private Sub EditButtonItem_Click(sender As Object, e As EventArgs) Handles EditButtonItem.Click
        EditPropertyPath()
    End Sub

    Private Sub DeleteButtonItem_Click(sender As Object, e As EventArgs) Handles DeleteButtonItem.Click
        DeletePropertyPath()
    End Sub

    Private Sub BodyTextBoxX_Enter(sender As Object, e As EventArgs) Handles BodyTextBoxX.Enter
        ' Removing AcceptButton stops the Enter key in the body box from triggering the form's
        ' accept button; nothing shown here restores it.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub MethodComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MethodComboBoxEx.SelectedIndexChanged
        ' Index 0 is GET. The body is cleared as well as disabled, so ApplyValues stores an empty
        ' body for GET requests.
        If MethodComboBoxEx.SelectedIndex + 1 = 1 Then
            BodyTextBoxX.Enabled = False
            BodyTextBoxX.TaggedText = String.Empty
        Else
            BodyTextBoxX.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Revalidates the whole form whenever the URL box raises its custom validation event, which
    ''' keeps the mandatory URL error current.
    ''' </summary>
    Private Sub UrlTextBoxX_CustomValidating() Handles UrlTextBoxX.CustomValidating
        'Validate all fields
        ValidateAll(False)
    End Sub


#End Region

End Class
End Namespace
