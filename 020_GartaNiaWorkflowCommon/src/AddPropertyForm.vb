' Runs a dialog that creates a workflow version property or edits one, setting its name and data
' type. The base constructor fills the type list and caps name length. The edit constructor flags
' the given property as being edited and binds it without writing the name back. The new-property
' constructor creates a property and preselects the first type. ValidateAll runs on load, when the
' name loses focus, on type change and on OK. OK writes the name and marks the property changed,
' and closing clears the edit flag.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Extentions
Imports DevComponents.Editors
Imports GartaNia.Fundamentals

Public Class AddPropertyForm


    Private Property Provider As Provider
    ''' <summary>
    ''' The property being created or edited; the binding source and the type combo write into it.
    ''' </summary>
    Property [Property] As WorkflowVersionProperty
    Property WorkflowVersion As WorkflowVersion

  Public Property PropertyName As String
    Get
      Return PropertyNameTextBox.Text
    End Get
    Set(ByVal value As String)
      PropertyNameTextBox.Text = value
    End Set
  End Property

  ''' <summary>
  ''' Shared setup that both other constructors call first, so the combo is filled before either one
  ''' selects an item.
  ''' </summary>
  Public Sub New(ByVal prov As Provider)
    InitializeComponent()
    Provider = prov
    FillListInputFromEnum()
    ' Typed names stay under the 255-character limit that ValidateAll checks, though text set in
    ' code is not capped.
    PropertyNameTextBox.MaxLength = 200
  End Sub

  Public Sub New(ByVal editedProperty As WorkflowVersionProperty, ByVal version As WorkflowVersion,
                 ByVal prov As Provider)
    Me.New(prov)
    Me.WorkflowVersion = version

    ' CheckIsNameUnique skips items with this flag, so the edited property's own name is not
    ' reported as a duplicate; FormClosed clears it.
    editedProperty.IsEdited = True
    [Property] = editedProperty
    WorkflowVersionPropertyBindingSource.DataSource = [Property]
    ' The name reaches the property only when OK is accepted.
    For Each nameBinding As System.Windows.Forms.Binding In PropertyNameTextBox.DataBindings
      nameBinding.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.Never
    Next
    ' Selects the item whose Tag equals the current DataType; if none matches, nothing is selected
    ' and ValidateAll reports the type as missing.
    For Each item As ComboItem In PropertyTypeComboBox.Items
      If CType(item.Tag, Integer) = editedProperty.DataType Then
        PropertyTypeComboBox.SelectedItem = item
      End If
    Next
        SetLabels(False)
  End Sub

  Public Sub New(ByVal version As WorkflowVersion, ByVal prov As Provider)
    Me.New(prov)
    Me.WorkflowVersion = version

    [Property] = WorkflowVersionProperty.Create(Provider)
    WorkflowVersionPropertyBindingSource.DataSource = [Property]
    ' Selecting the first item raises SelectedIndexChanged, which copies its Tag into DataType, so
    ' a new property starts as Relationship.
    If PropertyTypeComboBox.Items.Count > 0 Then
      PropertyTypeComboBox.SelectedItem = PropertyTypeComboBox.Items(0)
    End If
    SetLabels(True)
  End Sub

    Private Sub SetLabels(ByVal isNewObject As Boolean)
        If isNewObject = True Then
            Text = Label.GetLabel("@General_NewProperty", Provider)
        Else
            Text = Label.GetLabel("@Property_EditProperty", Provider)
        End If
        NameLabel.Text = Label.GetLabel("@General_Name", Provider)
        TypeLabel.Text = Label.GetLabel("@General_Type", Provider)
        OkButton.Text = Label.GetLabel("@General_OK", Provider)
        CloseButton.Text = Label.GetLabel("@General_Cancel", Provider)
    End Sub

  Private Sub FillListInputFromEnum()
    ' The list holds a single choice, Relationship, whose enum value is kept in Tag for
    ' SelectedIndexChanged and the edit constructor.
    PropertyTypeComboBox.Items.Clear()
    Dim item As New ComboItem
    item.Text = EnumValueToLabel.EnumValueToString(WorkflowPropertyDataTypes.Relationship)
    item.Tag = WorkflowPropertyDataTypes.Relationship
    PropertyTypeComboBox.Items.Add(item)
  End Sub

  Private Function ValidateAll() As Boolean
    ErrorProvider.Clear()
    Dim result As Boolean = True

    ' Trimming goes through the setter, so the text box shows the trimmed name too.
    PropertyName = PropertyName.Trim()

    If String.IsNullOrEmpty(PropertyName) Then
      result = False
      ErrorProvider.SetError(Me.PropertyNameTextBox,
                             Label.GetLabel("@Workflow_NameMustBeFilled", Provider))
    ElseIf PropertyNameTextBox.Text.Length > 255 Then
      result = False
      ErrorProvider.SetError(Me.PropertyNameTextBox,
                             Label.GetLabel("@General_EnteredNameTooLong", Provider))
    Else
      ' A letter or underscore followed by letters, digits or underscores, with a letter or digit
      ' after any leading '_'; e.g. "x" and "_a1" pass, "1a" and "__" do not.
      Dim nameRegex As New Regex("(?=_*(\p{L}|\d))(\p{L}|_)(\p{L}|\d|_){0,254}")
      ' The pattern has no anchors, so a name passes only when one match spans its full length;
      ' e.g. "a-b" yields matches "a" and "b", neither of length 3.
      Dim isCorrectName As Boolean = False
      Dim matches As MatchCollection = nameRegex.Matches(PropertyName)
      If matches IsNot Nothing AndAlso matches.Count <> 0 Then
        For Each nameMatch As Match In matches
          If nameMatch.Value.Length = PropertyName.Length Then
            isCorrectName = True
          End If
        Next
      End If

      If Not isCorrectName Then
        ErrorProvider.SetError(Me.PropertyNameTextBox,
                               "Please enter correct name (only letters, digits and _ allowed; can not begin from digit; can not contain only '_')")
        result = False
      ElseIf Not CheckIsNameUnique() Then
        ErrorProvider.SetError(Me.PropertyNameTextBox, "Property with given name already exists")
        result = False
      End If

    End If

    If (PropertyTypeComboBox.SelectedItem Is Nothing) Then
      result = False
      ErrorProvider.SetError(Me.PropertyTypeComboBox,
                             Label.GetLabel("@Property_DataTypeMustBeFilled", Provider))
    End If

    Return result
  End Function

  ''' <summary>
  ''' Returns True when there is no version to compare against. Method names are compared
  ''' case-insensitively, e.g. "Total" clashes with a method "total".
  ''' </summary>
  Private Function CheckIsNameUnique() As Boolean
    If WorkflowVersion Is Nothing Then
      Return True
    End If

    If WorkflowVersion.WorkflowVersionProperties IsNot Nothing Then
      For Each prop As WorkflowVersionProperty In WorkflowVersion.WorkflowVersionProperties
        If prop.IsNameEqualTo(PropertyName) AndAlso prop.IsEdited = False Then Return False
      Next
    End If

    If WorkflowVersion.WorkflowVersionMethods IsNot Nothing Then
            For Each method As WorkflowVersionMethod In WorkflowVersion.WorkflowVersionMethods
                If method.MethodName.ToLower = PropertyName.ToLower AndAlso method.IsEdited = False Then Return False
            Next
        End If

    Return True
  End Function

  Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
    ' EndEdit commits the other bound fields. The name binding never updates on its own, so the
    ' name reaches the property only through WriteValue after validation passes.
    Me.WorkflowVersionPropertyBindingSource.EndEdit()
    If Not ValidateAll() Then
      Exit Sub
    End If
    For Each nameBinding As System.Windows.Forms.Binding In PropertyNameTextBox.DataBindings
      nameBinding.WriteValue()
    Next
    ' Flags the property as changed for code that reads it after the dialog returns OK.
    [Property].IsChanged = True
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub PropertyTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles PropertyTypeComboBox.SelectedIndexChanged
    ValidateAll()

    If PropertyTypeComboBox.SelectedItem IsNot Nothing Then
      [Property].DataType = CType(CType(PropertyTypeComboBox.SelectedItem, ComboItem).Tag, WorkflowPropertyDataTypes)
    End If
  End Sub

  Private Sub PropertyNameTextBox_Validating(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles PropertyNameTextBox.Validating
    ValidateAll()
  End Sub

  Private Sub FrmProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Runs after both OK and Cancel, so the property counts again in later uniqueness checks.
    Me.Property.IsEdited = False
  End Sub

  Private Sub FrmProperty_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    ' Validating on load shows errors at once, e.g. the empty name of a new property.
    ValidateAll()
  End Sub
End Class
