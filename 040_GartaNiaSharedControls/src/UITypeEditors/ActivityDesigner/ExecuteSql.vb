' Edits an SQL-execution workflow activity: a query plus either a literal connection string or a
' stored database connection picked from a list. The public properties read and write the child
' controls directly, so callers move activity settings in and out through them. The parameterless
' constructor loads all stored connections and binds them to the combo box. Load then initializes
' the SQL editor, validates, enables the controls for the chosen connection mode and fills the
' connection preview. Each change of mode, selection, connection string or query reruns
' ValidateAll(False), and focus and IntelliList events swap the form's Accept and Cancel buttons
' so Enter and Escape reach the SQL editor.
Imports GartaNia.Fundamentals.Model.DatabaseConnection
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model
Imports LabelBase = GartaNia.Fundamentals.Label

Namespace UITypeEditors.ActivityDesigner
Public Class ExecuteSql
    Inherits ActivityPropertiesBaseForm

    Private _IsFormTextSet As Boolean = False

#Region "Properties"

    ''' <summary>
    ''' Filled by FillControls and bound as the combo box's data source; AddConnectionButtonX_Click
    ''' appends newly created connections to it.
    ''' </summary>
    Private Property PredefinedConnection As GartaNiaObjectList(Of DatabaseConnection)

#End Region

#Region "Public properties"

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ConnectionString() As String
        Get
            Return ConnectionStringConnectionEditor.Connection
        End Get
        Set(ByVal value As String)
            ConnectionStringConnectionEditor.Connection = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Query() As String
        Get
            Return SqlEditControl.SqlQueryText
        End Get
        Set(ByVal value As String)
            SqlEditControl.SqlQueryText = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ConnectionId() As Integer
        Get
            ' SelectedValue yields the ConnectionId because FillControls sets ValueMember; with no
            ' selection it is Nothing, which CInt turns into 0.
            Return CInt(ConnectionsComboBoxEx.SelectedValue)
        End Get
        Set(ByVal value As Integer)
            ' Setting SelectedValue selects the bound connection whose ConnectionId matches.
            ConnectionsComboBoxEx.SelectedValue = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property UseConnectionId() As Boolean
        Get
            ' The getter reads only the connection-string checkbox, so it returns True whenever
            ' that box is unchecked.
            Return Not OldConnectionCheckBoxX.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Both checkboxes are written so that they stay opposite after every assignment
            ' through this property.
            OldConnectionCheckBoxX.Checked = Not value
            NewConnectionCheckBoxX.Checked = value
        End Set
    End Property


#End Region

#Region "Constructors"

    Public Sub New(ByVal workflowVersion As WorkflowVersion)

        ' Chaining to the parameterless constructor loads and binds the connections before the
        ' workflow version is stored.
        MyClass.New()
        Me._WorkflowVersion = workflowVersion
    End Sub

    Public Sub New()
        InitializeComponent()

        If Not DesignMode Then
            FillControls()
        End If

    End Sub

#End Region

#Region "Form Methods"

    Private Sub ExecuteSql_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        If Not DesignMode Then
            ' The editor is initialized with TableId and this workflow version's properties.
            SqlEditControl.Initialize(TableId, WorkflowVersion.WorkflowVersionProperties)
            ValidateAll(False)
            UpdateControls()


            'Hack to better display Connection editor
            ConnectionStringConnectionEditor.AutoSize = False
            ' AutoSize is turned off first, otherwise the fixed width of 475 would not hold.
            ConnectionStringConnectionEditor.Width = 475

            UpdateConnectionPreview()
        End If

    End Sub

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Wired to ValueChanged, so the form revalidates on every edit of the connection string.
    ''' </summary>
    Private Sub ConnectionStringConnectionEditor_Validating() Handles ConnectionStringConnectionEditor.ValueChanged
        ValidateAll(False)
    End Sub

    Private Sub SqlEditControl_Validating() Handles SqlEditControl.Validating
        ValidateAll(False)
    End Sub

    Private Sub OldConnectionCheckBoxX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldConnectionCheckBoxX.CheckedChanged
        UpdateControls()
        ValidateAll(False)
    End Sub

    Private Sub NewConnectionCheckBoxX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewConnectionCheckBoxX.CheckedChanged
        UpdateControls()
        ValidateAll(False)
    End Sub

    Private Sub EditConnectionButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConnectionButtonX.Click
        If ConnectionsComboBoxEx.SelectedItem IsNot Nothing Then

            ' Editing works on the bound DatabaseConnection object itself, not on a copy made
            ' here.
            Dim connection As DatabaseConnection = ConnectionsComboBoxEx.SelectedItem
            Dim objectEditFieldContainer = New GartaNia.Client.UserInterface.DatabaseConnection.DatabaseConnectionEditField(connection)
            ' A fresh GUID makes the tab id unique on each click, so repeated clicks open separate
            ' tabs. The dialog result is ignored and the preview is not refreshed afterwards.
            Dim tabIdentification = "DatabaseConnection" + System.Guid.NewGuid().ToString()
            GartaNia.Client.Common.MyApplication.OpenGartaniaObjectDocument(tabIdentification, objectEditFieldContainer, _
                                                                            LabelBase.GetLabel("@General_EditDatabaseConnection"), Me, _
                                                                            Client.ActionModel.Action.OpenerType.Object, _
                                                                            Nothing, Nothing, False, Nothing, Nothing, Nothing)
        End If
    End Sub

    Private Sub AddConnectionButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConnectionButtonX.Click
        Dim connection As DatabaseConnection = DatabaseConnection.Create(Client.Common.MyApplication.Provider)
        Dim objectEditFieldContainer = New GartaNia.Client.UserInterface.DatabaseConnection.DatabaseConnectionEditField(connection)
        Dim tabIdentification = "DatabaseConnection" + System.Guid.NewGuid().ToString()
        ' The new connection joins the list only when the editor returns OK; any other result
        ' discards it.
        If GartaNia.Client.Common.MyApplication.OpenGartaniaObjectDocument(tabIdentification, objectEditFieldContainer, _
                                                                        LabelBase.GetLabel("@General_EditDatabaseConnection"), Me, _
                                                                        Client.ActionModel.Action.OpenerType.Object, _
                                                                        Nothing, Nothing, False, Nothing, Nothing, Nothing) = Windows.Forms.DialogResult.OK Then
            PredefinedConnection.Add(connection)
            UpdateConnectionPreview()
        End If

    End Sub

    Private Sub BodyTaggedTextEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlEditControl.Leave
        ' Restores OK as the default button once focus leaves the SQL editor.
        Me.AcceptButton = OkButtonX
    End Sub

    Private Sub BodyTaggedTextEditor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlEditControl.Enter
        'Change default button to be sure that focus is not lost
        Me.AcceptButton = Nothing
    End Sub

    Private Sub ConnectionsComboBoxEx_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectionsComboBoxEx.SelectedIndexChanged
        UpdateConnectionPreview()
        ValidateAll(False)
    End Sub

#End Region

#Region "Other"

    ''' <summary>
    ''' Shows the server and database of the selected connection. The type line always shows the
    ''' MSSQL label whatever the connection. With no selection the labels keep their earlier text.
    ''' </summary>
    Private Sub UpdateConnectionPreview()
        If ConnectionsComboBoxEx.SelectedItem IsNot Nothing Then
            Dim tmp As DatabaseConnection = ConnectionsComboBoxEx.SelectedItem

            ServerLabelX.Text = LabelBase.GetLabel("@General_ServerAddr", tmp.Server)
            ConnectionTypeLabelX.Text = LabelBase.GetLabel("@General_ConnectionTypeWithParam", LabelBase.GetLabel("@General_MSSQLServer"))
            DatabaseLabelX.Text = LabelBase.GetLabel("@General_Database", tmp.Database)
        End If
    End Sub

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()

        If Not DesignMode Then
            ConnectionStringLabelX.Text = LabelBase.GetLabel("@Connection@ConnectionString")
            QueryLabelX.Text = LabelBase.GetLabel("@Workflow_Query")

            Me.Text = LabelBase.GetLabel("@Workflow_ExecuteSqlActivity")

            OldConnectionCheckBoxX.Text = LabelBase.GetLabel("@Connection@ConnectionString")
            NewConnectionCheckBoxX.Text = LabelBase.GetLabel("@General_PredefinedConnection")
            ConnectionGroupPanel.Text = LabelBase.GetLabel("@General_ChooseDataSourceOrBuildNew")

            EditConnectionButtonX.Text = LabelBase.GetLabel("@general_edit")
            AddConnectionButtonX.Text = LabelBase.GetLabel("@general_add")

            ' The preview labels start with an empty parameter until UpdateConnectionPreview
            ' supplies real values.
            ServerLabelX.Text = LabelBase.GetLabel("@General_ServerAddr", "")
            ConnectionTypeLabelX.Text = LabelBase.GetLabel("@General_ConnectionTypeWithParam", "")
            DatabaseLabelX.Text = LabelBase.GetLabel("@General_Database", "")
        End If
    End Sub

    Private Sub FillControls()
        PredefinedConnection = DatabaseConnection.LoadAll(Client.Common.MyApplication.Provider)

        ' DisplayMember and ValueMember are set before DataSource so the binding uses them from
        ' the start; the ConnectionId property depends on ValueMember.
        ConnectionsComboBoxEx.DisplayMember = "Name"
        ConnectionsComboBoxEx.ValueMember = "ConnectionId"
        ConnectionsComboBoxEx.DataSource = PredefinedConnection
    End Sub

    ''' <summary>
    ''' Despite its name, firstError starts True and turns False on any failed check, so it is the
    ''' overall result. Each check either sets or clears its error, which removes stale marks.
    ''' Example: connection-string mode, empty string, query "SELECT 1" gives an error on the
    ''' connection editor and returns False.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim firstError As Boolean = True

        'Validation for ConnectionId or ConnectionString
        If String.IsNullOrEmpty(ConnectionStringConnectionEditor.Connection) AndAlso OldConnectionCheckBoxX.Checked Then

            ErrorProvider.SetError(ConnectionStringConnectionEditor, LabelBase.GetLabel("@General_ConnectionStringMustBeSet"))
            firstError = False
        Else
            ErrorProvider.SetError(ConnectionStringConnectionEditor, String.Empty)
        End If

        If ConnectionsComboBoxEx.SelectedItem Is Nothing AndAlso NewConnectionCheckBoxX.Checked Then
            ' The missing-selection error is attached to the add button, not to the combo box.
            ErrorProvider.SetError(AddConnectionButtonX, LabelBase.GetLabel("@general_fieldshouldbefilledin"))
            firstError = False
        Else
            ErrorProvider.SetError(AddConnectionButtonX, String.Empty)
        End If

        ' Only a null or empty query fails; whitespace passes.
        If String.IsNullOrEmpty(SqlEditControl.SqlQueryText) Then
            ErrorProvider.SetError(SqlEditControl, LabelBase.GetLabel("@General_QueryMustBeSet"))
            firstError = False
        Else
            ErrorProvider.SetError(SqlEditControl, String.Empty)
        End If

        Return firstError
    End Function

    Private Sub UpdateControls()
        ' Each group follows its own checkbox independently, so the enabled state reflects exactly
        ' what the two boxes hold.
        PanelEx1.Enabled = NewConnectionCheckBoxX.Checked
        ConnectionsComboBoxEx.Enabled = NewConnectionCheckBoxX.Checked
        AddConnectionButtonX.Enabled = NewConnectionCheckBoxX.Checked
        EditConnectionButtonX.Enabled = NewConnectionCheckBoxX.Checked

        ConnectionStringConnectionEditor.Enabled = OldConnectionCheckBoxX.Checked
    End Sub

    Private _IButtonControl As System.Windows.Forms.IButtonControl
    ''' <summary>
    ''' Wired to the editor's IntelliList events, and paired with SqlEditControl_IntelliListOpened,
    ''' which saves the Cancel button into _IButtonControl.
    ''' </summary>
    Private Sub SqlEditControl_IntelliListClosed() Handles SqlEditControl.IntelliListClosed
        'Win7, it loses the cancel button when the SqlEditor is opening to show, not dom the first time,
        'only after the form has been shown at least once.
        Me.CancelButton = _IButtonControl
        ' The saved reference is cleared once it has been put back.
        _IButtonControl = Nothing
    End Sub

    Private Sub SqlEditControl_IntelliListOpened() Handles SqlEditControl.IntelliListOpened
        _IButtonControl = Me.CancelButton
        ' Clearing CancelButton while the list is open lets Escape close the list instead of the
        ' form.
        Me.CancelButton = Nothing
    End Sub

#End Region

End Class
End Namespace
