' Windows Forms dialog for creating or editing one workflow version property: its name and its
' data type. Either constructor first runs the parameterless one, which fills the type combo. The
' edit path binds the given property and flags it IsEdited, and the new path creates a fresh
' property; both then pick a combo entry. ValidateAll runs on load, on name validation, on each
' type change and on OK. OK commits the bound edits, validates, sets IsChanged and closes with OK,
' and closing always clears IsEdited.
Imports DevComponents.Editors
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow
Imports System.Text.RegularExpressions

Public Class FrmProperty
    Public Property [Property] As WorkflowVersionProperty
    Public Property WorkflowVersion As WorkflowVersion
    Public Property PropertyName As String
        Get
            Return Me.PropertyNameTextBox.Text
        End Get
        Set(value As String)
            Me.PropertyNameTextBox.Text = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        FillListInputFromEnum()
        ' Typing is capped at 200 characters, below the 255 limit checked in ValidateAll.
        PropertyNameTextBox.MaxLength = 200
    End Sub

    Public Sub New(ByVal workflowVersionProperty As WorkflowVersionProperty, ByVal workflowVersion As WorkflowVersion)
        Me.New()
        Me.WorkflowVersion = workflowVersion
        ' IsEdited makes CheckIsNameUnique skip this property, so keeping its own name does not
        ' count as a duplicate.
        workflowVersionProperty.IsEdited = True
        ' Property is assigned before any combo selection because the SelectedIndexChanged handler
        ' writes DataType into it.
        Me.[Property] = workflowVersionProperty
        WorkflowVersionPropertyBindingSource.DataSource = Me.[Property]
        For Each item As ComboItem In PropertyTypeComboBox.Items
            ' Items are matched by their integer Tag against the enum value. If no Tag matches,
            ' nothing is selected and ValidateAll reports a missing data type.
            If CInt(item.Tag) = CType(workflowVersionProperty.DataType, Integer) Then
                PropertyTypeComboBox.SelectedItem = item
            End If
        Next
        SetLabels(False)
    End Sub

    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        Me.New()
        Me.WorkflowVersion = workflowVersion

        Me.[Property] = WorkflowVersionProperty.Create(My.MyApplication.Provider)
        WorkflowVersionPropertyBindingSource.DataSource = Me.[Property]
        ' The item count is checked so an empty list leaves nothing selected.
        If PropertyTypeComboBox.Items.Count > 0 Then
            PropertyTypeComboBox.SelectedItem = PropertyTypeComboBox.Items(0)
        End If
        SetLabels(True)
    End Sub

    Private Sub SetLabels(ByVal isNewObject As Boolean)
        If isNewObject = True Then
            Me.Text = Label.GetLabel("@General_NewProperty", My.MyApplication.Provider)
        Else
            Me.Text = Label.GetLabel("@Property_EditProperty", My.MyApplication.Provider)
        End If
        Me.NameLabel.Text = Label.GetLabel("@General_Name", My.MyApplication.Provider)
        Me.TypeLabel.Text = Label.GetLabel("@General_Type", My.MyApplication.Provider)

        Me.OkButton.Text = Label.GetLabel("@General_OK", My.MyApplication.Provider)
        Me.CloseButton.Text = Label.GetLabel("@General_Cancel", My.MyApplication.Provider)
    End Sub


    ''' <summary>
    ''' Only one choice, the string type, is offered. Its Tag holds the enum value that the
    ''' constructors and the selection handler convert back through CInt.
    ''' </summary>
    Private Sub FillListInputFromEnum()
        PropertyTypeComboBox.Items.Clear()
        Dim propertyTypeItem As New ComboItem
        propertyTypeItem.Text = EnumValueToLabel.EnumValueToString(WorkflowPropertyDataTypes.System_String)
        propertyTypeItem.Tag = WorkflowPropertyDataTypes.System_String
        PropertyTypeComboBox.Items.Add(propertyTypeItem)
    End Sub

#Region "Validation"
    Private Function ValidateAll() As Boolean
        ErrorProvider.Clear()

        Dim isValid As Boolean = True
        ' Writing the trimmed value back through the setter updates the text box, so every later
        ' check sees the trimmed name.
        PropertyName = PropertyName.Trim
        If String.IsNullOrEmpty(PropertyName) Then
            isValid = False
            ErrorProvider.SetError(Me.PropertyNameTextBox, Label.GetLabel("@Workflow_NameMustBeFilled", My.MyApplication.Provider))
        ElseIf PropertyNameTextBox.Text.Length > 255 Then
            isValid = False
            ErrorProvider.SetError(Me.PropertyNameTextBox, Label.GetLabel("@General_EnteredNameTooLong", My.MyApplication.Provider))
        Else
            ' The pattern is not anchored and needs a letter or digit after any leading '_', so a
            ' name made only of '_' never matches.
            Dim r As Regex = New Regex("(?=_*(\p{L}|\d))(\p{L}|_)(\p{L}|\d|_){0,254}")
            Dim isSpecialRegexCheckOk As Boolean = False
            Dim matches As MatchCollection = r.Matches(PropertyName)
            If Not matches Is Nothing AndAlso matches.Count <> 0 Then
                For Each m As Match In matches
                    ' Only a match spanning the whole name counts, which works like anchors. For
                    ' example, "_a1" matches with length 3 and passes. "1abc" only matches "abc"
                    ' (3 of 4 characters), so a leading digit fails.
                    If m.Value.Length = PropertyName.Length Then
                        isSpecialRegexCheckOk = True
                    End If
                Next
            End If
            If Not isSpecialRegexCheckOk Then
                ErrorProvider.SetError(Me.PropertyNameTextBox, "Please enter correct name (only letters, digits and _ allowed; can not begin from digit; can not contain only '_')")
                isValid = False
            ElseIf CheckIsNameUnique() = False Then
                ErrorProvider.SetError(Me.PropertyNameTextBox, "Property with given name already exists")
                isValid = False
            End If
        End If

        ' This check runs whatever the name result was, so both controls can show errors at once.
        If PropertyTypeComboBox.SelectedItem Is Nothing Then
            isValid = False
            ErrorProvider.SetError(Me.PropertyTypeComboBox, Label.GetLabel("@Property_DataTypeMustBeFilled", My.MyApplication.Provider))
        End If

        Return isValid
    End Function

    Private Function CheckIsNameUnique() As Boolean
        ' With no workflow version there is nothing to compare against, so any name is accepted.
        If WorkflowVersion Is Nothing Then
            Return True
        End If
        If Not WorkflowVersion.WorkflowVersionProperties Is Nothing Then
            For Each p As WorkflowVersionProperty In WorkflowVersion.WorkflowVersionProperties
                If p.IsNameEqualTo(PropertyName) AndAlso p.IsEdited = False Then
                    Return False
                End If
            Next
        End If
        ' Property names must not clash with method names either; that comparison lowercases both
        ' sides, so "Total" and "total" collide.
        If Not WorkflowVersion.WorkflowVersionMethods Is Nothing Then
            For Each m As WorkflowVersionMethod In WorkflowVersion.WorkflowVersionMethods
                If m.MethodName.ToLower = PropertyName.ToLower AndAlso m.IsEdited = False Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

#End Region

#Region "Event handlers"

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' EndEdit pushes pending bound values into Property before validation and before IsChanged
        ' is set.
        WorkflowVersionPropertyBindingSource.EndEdit()
        If ValidateAll() Then
            Me.[Property].IsChanged = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PropertyTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PropertyTypeComboBox.SelectedIndexChanged
        ' Validation runs before DataType is copied, so the error for a missing type reflects the
        ' current selection.
        ValidateAll()
        If PropertyTypeComboBox.SelectedItem IsNot Nothing Then
            Me.[Property].DataType = CType(CInt(CType(PropertyTypeComboBox.SelectedItem, ComboItem).Tag), WorkflowPropertyDataTypes)
        End If
    End Sub

    Private Sub PropertyNameTextBox_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles PropertyNameTextBox.Validating
        ' e.Cancel is never set, so focus can leave the box with errors shown; only OK is blocked
        ' by them.
        ValidateAll()
    End Sub

    Private Sub FrmProperty_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing IsEdited puts this property back into later uniqueness checks, whether the
        ' dialog ended with OK or Cancel.
        Me.[Property].IsEdited = False
    End Sub

    Private Sub FrmProperty_Load(sender As Object, e As EventArgs) Handles Me.Load
        ValidateAll()
    End Sub
#End Region

End Class
